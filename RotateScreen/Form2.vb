''' <summary>
''' Settings form that loads saved options from settings.ini in the program folder, opens the tilt
''' sensor and, on each timer tick, turns the raw tilt readings into angles, shows them and, when
''' automatic rotation is checked, switches the screen orientation. Form2_Load runs initsprache,
''' ShareReg, lesen and the sensor open before it sets Power, so checkbox handlers ignore the values
''' restored during load. The shared fields s1, c2, t and c3 carry state between the form, lesen and
''' speichern. Confirming through MenuItem2 copies the checkboxes into those fields, updates the
''' autostart shortcuts and saves.
''' </summary>
Public Class Form2

    Private Sub Form2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Rotieren des Bildschirms über den Winkel-Sensor
        On Error Resume Next
        initsprache()
        ShareReg()
        lesen()
        CheckBox1.Checked = s1
        CheckBox2.Checked = c2
        CheckBox3.Checked = c3
        ' A zero t, from a missing or unreadable settings file, is replaced by 480, since the
        ' timer divides by t.
        If t = 0 Then t = 480
        ' A nonzero handle counts as a found sensor and stays in the shared hwnd for the timer
        ' reads.
        hwnd = HTCSensorOpen(1)
        If hwnd Then
            If Sprache = 0 Then Label1.Text = "Sensor: vorhanden"
            If Sprache = 1 Then Label1.Text = "Sensor: ready"
        Else
            If Sprache = 0 Then Label1.Text = "Sensor: nicht erkannt"
            If Sprache = 1 Then Label1.Text = "Sensor: not found"
        End If
        ' Set last so that CheckBox1_CheckStateChanged, which returns while Power is False, does
        ' not copy anything while the saved state is applied above.
        Power = True
    End Sub


    Sub initsprache()
        readSprache()
        ' The designer captions are used for Sprache 0, and any other value switches them to
        ' English.
        If Sprache = 0 Then Exit Sub
        Text = "Settings"
        MenuItem1.Text = "Cancel"
        CheckBox2.Text = "Use rotation automatically"
        CheckBox3.Text = "Toun off at turn back"
        Label9.Text = "Please move the device more than ones in all directions."
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Close()
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        mouse(11)
        s1 = CheckBox1.Checked
        c2 = CheckBox2.Checked
        c3 = CheckBox3.Checked
        autostart()
        speichern()
        mouse(0)
        Close()
    End Sub

    Sub autostart()
        On Error Resume Next
        Pfad = apath()
        Dim putdata As System.IO.StreamWriter
        Dim autodest = "\windows\autostart\rotate.lnk"
        Dim startdest = "\windows\startup\rotate.lnk"
        If c2 = True Then
            Dim d = Pfad & "rotate.exe"
            ' The shortcut text is the length, a #, then the quoted path, and the 2 counts the two
            ' quote marks, so a 13-character path gives 15#"path".
            Dim A = Len(d) + 2 & "#" & """" & d & """"
            putdata = System.IO.File.CreateText(autodest)
            putdata.WriteLine(A)
            putdata.Flush()
            putdata.Close()
            putdata = System.IO.File.CreateText(startdest)
            putdata.WriteLine(A)
            putdata.Flush()
            putdata.Close()
            ' The settings file holds c2 as False for a second, then the checkbox value, and only
            ' after that is rotate.exe launched.
            c2 = False
            speichern()
            Sleep(1000)
            c2 = CheckBox2.Checked
            speichern()
            Sleep(1000)
            Shellx(d, "")
        Else
            ' When unchecked, both shortcuts are deleted, and errors such as a missing file are
            ' skipped by On Error Resume Next.
            System.IO.File.Delete(autodest)
            System.IO.File.Delete(startdest)
        End If
    End Sub

    Private Sub Label2_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label2.ParentChanged
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        On Error Resume Next

        Dim d As SENSORDATA

        Call HTCSensorGetDataOutput(hwnd, d)
        Dim tiltx = d.TiltX
        Dim ty = d.TiltY
        Dim oz = d.Orientation


        ' t tracks the largest tilt seen on either axis, so positive readings give Asin a ratio of
        ' at most 1, and each new maximum is saved at once.
        If tiltx > t Then
            t = tiltx
            speichern()
        End If
        If ty > t Then
            t = ty
            speichern()
        End If
        ' Example: tiltx 240 with t 480 gives Asin(0.5), which is 30 degrees, formatted with no
        ' decimals.
        Dim ax = FormatNumber(Math.Asin(tiltx / t) * 180 / Math.PI, 0)
        Dim ay = FormatNumber(Math.Asin(ty / t) * 180 / Math.PI, 0)

        If Sprache = 0 Then
            Label2.Text = "Winkel X: " & ax & "° (" & tiltx & ")"
            Label3.Text = "Winkel Y: " & ay & "° (" & ty & ")"
        Else
            Label2.Text = "Angel X: " & ax & "° (" & tiltx & ")"
            Label3.Text = "Angel Y: " & ay & "° (" & ty & ")"
        End If


        If CheckBox2.Checked = True Then
            ' Each branch needs one angle past 60 in magnitude with the other inside a band, so ax
            ' 0 with ay 70 selects Angle0, and ax -70 with ay 0 selects Angle270.
            If (ax >= -30) And (ax <= 30) And (ay > 60) Then
                ' Any matched orientation clears tx, which re-arms the turn-off check below.
                tx = False
                WindowsCE.Forms.SystemSettings.ScreenOrientation = WindowsCE.Forms.ScreenOrientation.Angle0
            End If
            If (ax <= -60) And (ay >= -30) Then
                tx = False
                WindowsCE.Forms.SystemSettings.ScreenOrientation = WindowsCE.Forms.ScreenOrientation.Angle270
            End If
            If (ax >= 60) And (ay > -30) Then
                tx = False
                WindowsCE.Forms.SystemSettings.ScreenOrientation = WindowsCE.Forms.ScreenOrientation.Angle90
            End If
            If (ax >= -30) And (ax <= 30) And (ay < -60) Then
                tx = False
                WindowsCE.Forms.SystemSettings.ScreenOrientation = WindowsCE.Forms.ScreenOrientation.Angle180
            End If
            ' With c3 set, an Orientation reading of 900 or more flashes the LED for 200 ms and
            ' calls turnOFF, and tx blocks any repeat until a rotation branch clears it.
            If (oz >= 900) And Not (tx) And (c3) Then
                tx = True
                led(True)
                Sleep(200)
                led(False)
                turnOFF()
            End If
        End If


    End Sub

    Private Sub CheckBox1_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckStateChanged
        On Error Resume Next
        If Power = False Then Exit Sub
        If CheckBox1.Checked = True Then
            'Aktivieren der Sensoren
            t = 480
            Dim a = "\windows\htcapi.dll"
            Dim s = "\windows\htcsensorsdk.dll"
            ' The DLLs are copied from the program folder only when either one is missing from
            ' \windows, and success is judged by checking again that both exist after the copies.
            If System.IO.File.Exists(a) And System.IO.File.Exists(s) Then
                If Sprache = 0 Then MsgBox("Der G-Sensor ist bereis aktiviert.")
                If Sprache = 1 Then MsgBox("The G-Sensor is already enabled.")
                Exit Sub
            Else
                Dim ah = Pfad & "api.dll"
                Dim sh = Pfad & "sensorsdk.dll"
                System.IO.File.Copy(ah, a)
                System.IO.File.Copy(sh, s)
                If System.IO.File.Exists(a) And System.IO.File.Exists(s) Then
                    If Sprache = 0 Then MsgBox("Der G-Sensor wurde aktiviert.")
                    If Sprache = 1 Then MsgBox("The G-Sensor was enabled now.")
                Else
                    If Sprache = 0 Then MsgBox("Der G-Sensor konnte nicht aktiviert werden.")
                    If Sprache = 1 Then MsgBox("The G-Sensor could not be enabled.")
                End If
            End If
        End If

    End Sub

    Sub lesen()
        On Error Resume Next
        Pfad = apath()
        Dim getdata = Pfad & "settings.ini"
        Dim gets As System.IO.StreamReader
        gets = System.IO.File.OpenText(getdata)
        ' Lines are read in the order speichern writes them: s1, c2, t, c3. With a missing file
        ' the fields stay unchanged, because errors are skipped.
        s1 = gets.ReadLine()
        c2 = gets.ReadLine()
        t = gets.ReadLine()
        c3 = gets.ReadLine()
        gets.Close()

    End Sub

    Sub speichern()
        On Error Resume Next
        Pfad = apath()
        Dim putdata = Pfad & "settings.ini"
        Dim puts As System.IO.StreamWriter
        ' CreateText replaces the whole file on each call, so all four values are always written
        ' together.
        puts = System.IO.File.CreateText(putdata)
        puts.WriteLine(s1)
        puts.WriteLine(c2)
        puts.WriteLine(t)
        puts.WriteLine(c3)
        puts.Flush()
        puts.Close()
    End Sub

End Class
