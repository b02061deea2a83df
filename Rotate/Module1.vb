' Polls the tilt sensor every 250 ms, converts its two tilt readings to degrees and rotates the
' screen to match. Every pass first calls lesen, which reloads c2, t and c3 from settings.ini, so
' changes to that file take effect while the loop runs. A c2 of False ends the loop.
Imports OpenNETCF.WindowsCE
Imports OpenNETCF.Windows.Forms
Module Module1
    ''***********************************************************************************************************************************************
    Sub main()
        On Error Resume Next
        hwnd = HTCSensorOpen(1)
        Share = True
        If ShareReg() = 3 Then Exit Sub

        Dim notifyIcon1 As OpenNETCF.Windows.Forms.NotifyIcon = New OpenNETCF.Windows.Forms.NotifyIcon()
        notifyIcon1.Text = ""
        common.Pfad = apath()
        Dim a As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim image = New System.Drawing.Icon(a.GetManifestResourceStream("Rotate.touchscreen.ico"))
        notifyIcon1.Icon = image
        notifyIcon1.Visible = True

        common.mouse(0)
        Dim sensor As gsensor.SENSORDATA = New gsensor.SENSORDATA
x1:
        common.Sleep(250)
        Call lesen()
        If ShareReg() = 3 Then Exit Sub
        HTCSensorGetDataOutput(hwnd, sensor)
        Dim x = sensor.TiltX
        Dim y = sensor.TiltY
        Dim z = sensor.Orientation
        ' Each reading becomes the arcsine of its share of t, in whole degrees: with t = 1000 and
        ' TiltX = 500, Asin(0.5) gives 30.
        Dim gx = FormatNumber(Math.Asin(x / t) * 180 / Math.PI, 0)
        Dim gy = FormatNumber(Math.Asin(y / t) * 180 / Math.PI, 0)

        ' The four ranges below cannot overlap, and tilts between them keep the current
        ' orientation, which leaves a dead zone around each boundary.
        If c2 = True Then

            If (gx >= -30) And (gx <= 30) And (gy > 60) Then
                tx = False
                Microsoft.WindowsCE.Forms.SystemSettings.ScreenOrientation = Microsoft.WindowsCE.Forms.ScreenOrientation.Angle0
            End If
            If (gx <= -60) And (gy >= -30) Then
                tx = False
                Microsoft.WindowsCE.Forms.SystemSettings.ScreenOrientation = Microsoft.WindowsCE.Forms.ScreenOrientation.Angle270
            End If
            If (gx >= 60) And (gy > -30) Then
                tx = False
                Microsoft.WindowsCE.Forms.SystemSettings.ScreenOrientation = Microsoft.WindowsCE.Forms.ScreenOrientation.Angle90
            End If
            If (gx >= -30) And (gx <= 30) And (gy < -60) Then
                tx = False
                Microsoft.WindowsCE.Forms.SystemSettings.ScreenOrientation = Microsoft.WindowsCE.Forms.ScreenOrientation.Angle180
            End If
            ' tx is set here and cleared only when a pass matches a rotation range, so the LED,
            ' vibration and turnOFF sequence does not run again until such a pass.
            If (z >= 900) And (tx = False) And (c3 = True) Then

                tx = True
                candle.led(True)
                vibration(200)
                candle.led(False)
                turnOFF()
            End If

        End If
        If c2 = True Then GoTo x1
        notifyIcon1.Dispose()
    End Sub
    '*************************************************************************************************************************

    Sub lesen()
        On Error Resume Next
        Pfad = apath()
        Dim xpath = Pfad + "settings.ini"
        Dim Reader1 As System.IO.StreamReader
        ' If the file cannot be opened, each following read fails and is skipped, so the fields
        ' keep their last values.
        Reader1 = System.IO.File.OpenText(xpath)
        s1 = Reader1.ReadLine
        c2 = Reader1.ReadLine
        t = Reader1.ReadLine
        c3 = Reader1.ReadLine
        Reader1.Close()
    End Sub

End Module
