''' <summary>
''' ShareReg enforces a seven-day trial when Share is True. On first run it encodes today's short
''' date with CodePW and stores it under the same value name in two registry keys, then compares the
''' two stored copies on each call. While they match and expiry lies zero to seven days ahead, it
''' shows the remaining days in German or English according to sprache and returns. Otherwise it
''' shows an expiry notice and exits the application. DecodePW undoes CodePW.
''' </summary>
Module shareware
    'Die Voll Version
    Public Share As Boolean

    'Oder Die Demo Version
    Public Demo As Boolean

    Sub ShareReg()
        ' Any failing call, such as a registry access, is skipped and execution carries on with
        ' the next line.
        On Error Resume Next
        If Share = False Then Exit Sub

        Dim Val As String
        Dim Val2 As String
        '###############################
        '###############################
        '###############################
        '###############################
        Dim DateText As Object
        ' Hier stehen die Regestrymethoden  !!!!
        '###############################
        '###############################
        '###############################
        '###############################
        
        Dim PW, DiffDays
        Dim Firstdate, lastdate As Date
        ' PW is the value name read and written in both keys.
        PW = "20"

        Dim HKeyLocMachine As Microsoft.Win32.RegistryKey
        Dim KPath As Microsoft.Win32.RegistryKey

        HKeyLocMachine = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software", True)
        HKeyLocMachine.CreateSubKey("Telvotra")

        KPath = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Telvotra", True)
        Dim ClassesRoot As Microsoft.Win32.RegistryKey

        ClassesRoot = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("CLSID", True)
        ClassesRoot.CreateSubKey("{2ACAB547-4DB5-4d04-846C-486955B4C149}")

        Dim SpezialPath As Microsoft.Win32.RegistryKey

        SpezialPath = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("CLSID\{2ACAB547-4DB5-4d04-846C-486955B4C149}", True)

        ' The default "0" is returned when the value is absent, which marks a first run.
        Val = KPath.GetValue(PW, "0")
        Val2 = SpezialPath.GetValue(PW, "0")
        If Val = "0" Then
            Dim NewCode As Object
            ' Both locations get the same encoded date, and both are reread so Val and Val2 hold
            ' what was stored.
            NewCode = CodePW(FormatDateTime(Date.Now, DateFormat.ShortDate))
            KPath.SetValue(PW, NewCode)
            Val = KPath.GetValue(PW)
            SpezialPath.SetValue(PW, NewCode)
            Val2 = SpezialPath.GetValue(PW)

        End If

        Dim x As Object
        ' Only matching copies are accepted; a mismatch falls through to the expiry message.
        If Val = Val2 Then
            Firstdate = DecodePW(Val)
            ' Example: first run on day 0 gives lastdate on day 7; on day 2 DiffDays is 5 and the
            ' message reads 6 days.
            lastdate = DateAdd(DateInterval.Day, 7, Firstdate)
            DiffDays = DateDiff(DateInterval.Day, Now, lastdate, _
            FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)

            If DiffDays >= 0 Then
                If DiffDays <= 7 Then

                    If sprache = 0 Then 'Deutsch
                        x = DiffDays + 1 & " Tage"
                    End If

                    If sprache = 1 Then 'English
                        x = DiffDays + 1 & " days"
                    End If

                    ' The zero case replaces the count text set just above, so these checks must
                    ' follow it.
                    If sprache = 0 Then 'Deutsch
                        If DiffDays = 0 Then
                            x = " Heute"
                        End If
                    End If

                    If sprache = 1 Then 'English
                        If DiffDays = 0 Then
                            x = " today"
                        End If
                    End If

                    If sprache = 0 Then 'Deutsch
                        DateText = "Dies ist eine " & 7 & _
                        "-Tage-Demoversion, es sind alle Funktionen verfügbar. Sie können das Programm noch " & x & " benutzen. " & _
                        "Wenn Ihnen das Programm gefällt, dann können Sie es auf www.vendor-de.example kaufen."
                    End If

                    If sprache = 1 Then 'English
                        DateText = "This is a " & 7 & _
                        "-days demo version, all functions available. You still can use the program " & x & ". " & _
                        "If you like the program, then you can buy it at www.vendor-net.example/asp/en."
                    End If

                    MsgBox(DateText, MsgBoxStyle.Information, "Demo...")

                    Exit Sub
                End If
            End If
        End If

99:
        ' Reached when the copies differ or DiffDays is negative or above 7.
        If sprache = 0 Then 'Deutsch
            DateText = "Die " & 7 & "-Tage Demo ist abgelaufen. Wenn Ihnen das Programm gefällt, dann können Sie es auf www.vendor-de.example kaufen."
        End If
        If sprache = 1 Then 'English
            DateText = "The " & 7 & _
            "-days demo has expired. If you like the program, then you can buy it at www.vendor-net.example/asp/en."
        End If

        MsgBox(DateText, MsgBoxStyle.Information, "Demo...")
        System.Windows.Forms.Application.Exit()

    End Sub

    ''' <summary>
    ''' Subtracts 128 from each character code, reversing the shift applied by CodePW.
    ''' </summary>
    Function DecodePW(ByVal Pw) As Object
        On Error Resume Next
        Dim temp, i As Object
        temp = ""
        For i = 1 To Len(Pw)
            temp = temp & Chr(Asc(Mid(Pw, CInt(i), 1)) - 128)
        Next
        DecodePW = temp
    End Function

    ''' <summary>
    ''' Adds 128 to each character code of the text, building the stored form one character at a
    ''' time.
    ''' </summary>
    Function CodePW(ByVal Pw) As Object
        On Error Resume Next
        Dim temp, i As Object
        temp = ""
        For i = 1 To Len(Pw)
            temp = temp & Chr(Asc(Mid(Pw, CInt(i), 1)) + 128)
        Next
        CodePW = temp
    End Function
End Module
