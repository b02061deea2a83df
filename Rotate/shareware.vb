' Enforces a seven-day trial period. ShareReg records the first-run date, encoded by CodePW, in
' two registry locations, and later decodes it with DecodePW to decide whether the trial is still
' running. Share must be True for any check to happen. The result is 2 while days remain and 3
' once the trial has expired or the two stored copies disagree. Sprache chooses the German (0) or
' English (1) message text.
Imports Microsoft.Win32

Module shareware
Public Share As Boolean
Public Demo As Boolean
    Function ShareReg()
        On Error Resume Next
        ' With Share False the function exits without setting a result, so callers get Nothing
        ' rather than 2 or 3.
        If Share = False Then Exit Function

        Dim Key1 As RegistryKey
        Dim Key2 As RegistryKey
        Dim Key3 As RegistryKey
        Dim str1 As String
        Dim str2 As String
        Dim strTime As Object
        Dim Time As Date
        Dim LastDay As Date
        Dim munits As Object
        Dim action As Object
        Dim mOpt As Object

        Dim n As Object = "20"
        Dim Tolerance As Object = 7

        ' Each subkey is created before it is opened for writing, so OpenSubKey finds it on the
        ' first run.
        Key3 = Registry.LocalMachine.OpenSubKey("Software", True)
        Key3.CreateSubKey("Telvotra")
        Key1 = Registry.LocalMachine.OpenSubKey("Software\Telvotra", True)

        Key2 = Registry.ClassesRoot.OpenSubKey("CLSID", True)
        Key2.CreateSubKey("{2ACAB547-4DB5-4d04-846C-486955B4C149}")
        Key3 = Registry.ClassesRoot.OpenSubKey("CLSID\{2ACAB547-4DB5-4d04-846C-486955B4C149}", True)

        str1 = Key1.GetValue(n, "0")
        str2 = Key3.GetValue(n, "0")

        ' If value "20" is missing from the first location, this is treated as the first run. The
        ' encoded current date is written to both locations and read back.
        If str1 = "0" Then
            strTime = CodePW(FormatDateTime(Date.Now, DateFormat.ShortDate))
            Key1.SetValue(n, strTime)
            str1 = Key1.GetValue(n)
            Key3.SetValue(n, strTime)
            str2 = Key3.GetValue(n)
        End If

        ' Copies that differ skip straight to the expired result.
        If str1 = str2 Then

            Time = DecodePW(str1)

            LastDay = DateAdd(DateInterval.Day, Tolerance, Time)

            ' Example: a date of today gives munits 7, shown as 8 days. Seven days ago gives 0,
            ' shown as today. Eight days ago gives -1 and expires. A future date pushes munits
            ' above Tolerance, which also expires.
            munits = DateDiff(DateInterval.Day, Now, LastDay)

            If munits >= 0 And munits <= Tolerance Then

                If Sprache = 0 Then mOpt = (munits + 1) & " Tage"
                If Sprache = 1 Then mOpt = (munits + 1) & " days"

                If Sprache = 0 Then
                    If munits = 0 Then mOpt = " Heute"
                End If

                If Sprache = 1 Then
                    If munits = 0 Then mOpt = " today"
                End If

                If Sprache = 0 Then action = "Dies ist eine " & Tolerance & "-Tage-Demoversion, es sind alle Funktionen verfügbar. Sie können das Programm noch " & mOpt & " benutzen. Wenn Ihnen das Programm gefällt, dann können Sie es auf www.mobilesoft.example kaufen."

                If Sprache = 1 Then action = "This is a " & Tolerance & "-days demo version, all functions available. You still can use the program " & mOpt & ". If you like the program, then you can buy it at www.mobilesoft.example/asp/en."

                ShareReg = 2

                Exit Function
            End If
        End If
99:
        If Sprache = 0 Then action = "Die " & Tolerance & "-Tage Demo ist abgelaufen. Wenn Ihnen das Programm gefällt, dann können Sie es auf www.mobilesoft.example kaufen."

        If Sprache = 1 Then action = "The " & Tolerance & "-days demo has expired. If you like the program, then you can buy it at www.mobilesoft.example/asp/en."

        ShareReg = 3
        Exit Function

    End Function

    ''' <summary>
    ''' Reverses CodePW by subtracting 128 from each character code. The short-date text it returns
    ''' is converted to Date by the caller.
    ''' </summary>
    Function DecodePW(ByVal Pw)

        On Error Resume Next
        Dim n As Object
        Dim strText As Object = ""

        For n = 1 To Len(Pw)
            strText = strText & Chr((Asc(Mid(Pw, n, 1)) - 128))
        Next
        DecodePW = strText

    End Function

    ''' <summary>
    ''' Adds 128 to each character code so the stored date is not plain text. DecodePW undoes this.
    ''' </summary>
    Function CodePW(ByVal Pw)

        On Error Resume Next
        Dim n As Object
        Dim strText As Object = ""

        For n = 1 To Len(Pw)
            strText = strText & Chr((Asc(Mid(Pw, n, 1)) + 128))
        Next
        CodePW = strText

    End Function


End Module
