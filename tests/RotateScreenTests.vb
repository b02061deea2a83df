Imports System.Reflection
Imports Microsoft.WindowsCE.Forms
Imports RotateScreen

''' <summary>
''' Runs Form2 inside the test process, driving its boxes and menu items directly and checking
''' settings.ini, the message boxes and the device report.
''' </summary>
Public Class RotateScreenTests
    Inherits PhoneTest

    ReadOnly notices As New List(Of String)
    ReadOnly language As String = Environment.GetEnvironmentVariable("LANG")
    Dim closer As Timer
    Dim form As Form2

    ' Each test begins as a first run of the trial, in English, with the sensor lying flat.
    Sub New()
        SetTrial(Nothing, Nothing)
        Environment.SetEnvironmentVariable("LANG", "C.UTF-8")
        Tilt(0, 0, 0)
    End Sub

    Public Overrides Sub Dispose()
        ' Both are Nothing in a test that never called Open or CloseNotices, hence the
        ' null-conditional calls.
        form?.Dispose()
        closer?.Dispose()
        Environment.SetEnvironmentVariable("LANG", language)
        MyBase.Dispose()
    End Sub

    ' Starts closing each message box as it opens, keeping its text, as a user reads and closes it.
    Sub CloseNotices()
        ' A Windows Forms timer ticks on the UI thread whenever messages are pumped, including
        ' inside a message box's own modal loop.
        closer = New Timer With {.Interval = 100}
        AddHandler closer.Tick,
            Sub()
                ' Boxes are found by type name, and their text is read from a non-public field,
                ' which are details of the Windows Forms implementation the tests run on; ToList
                ' is needed because closing a box changes OpenForms.
                For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                    notices.Add(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                    box.Close()
                Next
            End Sub
        closer.Start()
    End Sub

    ' Opens Form2 as Module1.main does at the program's start.
    Function Open(ParamArray settings() As String) As Form2
        WriteSettings(settings)
        CloseNotices()
        ' Module fields are shared and keep their values between tests in this process, so they
        ' are reset before each form is made.
        Rotate.common.Power = False
        RotateScreen.shareware.Share = True
        form = New Form2
        ' Show rather than ShowDialog returns at once; the form's events then run only while
        ' WaitUntil calls DoEvents.
        form.Show()
        Return form
    End Function

    <Theory>
    <InlineData("C.UTF-8", True, "Sensor: ready", "This is a 7-days demo version")>
    <InlineData("de_DE.UTF-8", False, "Sensor: nicht erkannt", "Dies ist eine 7-Tage-Demoversion")>
    Sub OpensWithTheSettingsTheSensorAndTheTrialNotice(lang As String, sensor As Boolean, status As String, notice As String)
        Environment.SetEnvironmentVariable("LANG", lang)
        ' Without the file named by HTC_SENSOR, the form is expected to report no sensor.
        If Not sensor Then IO.File.Delete(SensorFile)
        Open("True", "False", "480", "True")
        Assert.Equal({True, False, True}, {form.CheckBox1.Checked, form.CheckBox2.Checked, form.CheckBox3.Checked})
        Assert.Equal(status, form.Label1.Text)
        Assert.StartsWith(notice, notices.Single())
    End Sub

    <Fact>
    Sub TimerShowsBothAnglesAndRaisesTheScale()
        ' With the scale at 480, x = 240 gives Asin(0.5) = 30 degrees.
        Tilt(240, 0, 0)
        Open("False", "False", "480", "False")
        Assert.True(WaitUntil(Function() form.Label2.Text = "Angel X: 30° (240)"))
        Assert.Equal("Angel Y: 0° (0)", form.Label3.Text)
        ' 600 exceeds the scale of 480, so the form is expected to raise the scale to 600 and save
        ' it as the third line, making Asin(600/600) 90 degrees.
        Tilt(600, -100, 0)
        Assert.True(WaitUntil(Function() form.Label2.Text = "Angel X: 90° (600)"))
        Assert.Equal("600", Settings()(2))
    End Sub

    <Fact>
    Sub TiltTurnsTheScreenWithRotationTicked()
        ' The orientation is a shared field that outlives earlier tests, so it is set back first;
        ' otherwise a leftover Angle90 would satisfy the wait at once.
        SystemSettings.ScreenOrientation = ScreenOrientation.Angle0
        Tilt(480, 0, 0)
        Open("False", "True", "480", "False")
        Assert.True(WaitUntil(Function() SystemSettings.ScreenOrientation = ScreenOrientation.Angle90))
    End Sub

    ' OK saves the boxes; with rotation on it sets up autostart and starts rotate.exe, with rotation
    ' off it removes autostart.
    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Sub OkSavesTheSettingsAndSetsUpAutostart(rotation As Boolean)
        ' Both shortcuts exist beforehand, so with rotation off the test sees them removed, and
        ' with rotation on it sees them rewritten.
        For Each shortcut In KeptFiles.Skip(1).Take(2)
            IO.File.WriteAllText(shortcut, "")
        Next
        Open("False", (Not rotation).ToString(), "480", "False")
        form.CheckBox2.Checked = rotation
        form.CheckBox3.Checked = True
        form.MenuItem2.PerformClick()
        Assert.Equal({"False", rotation.ToString(), "480", "True"}, Settings())
        Dim program = Rotate.common.apath() & "rotate.exe"
        For Each shortcut In KeptFiles.Skip(1).Take(2)
            Assert.Equal(rotation, IO.File.Exists(shortcut))
            If rotation Then Assert.Equal(Len(program) + 2 & "#""" & program & """", IO.File.ReadAllLines(shortcut).Single())
        Next
        Assert.Equal(rotation, Reported().Contains("process start " & program))
    End Sub

    <Fact>
    Sub CancelLeavesTheSettingsAsTheyWere()
        Open("False", "True", "480", "True")
        form.CheckBox2.Checked = False
        form.MenuItem1.PerformClick()
        Assert.Equal({"False", "True", "480", "True"}, Settings())
    End Sub

    <Fact>
    Sub SamsungBoxCopiesTheDriverFilesOnce()
        IO.File.Delete("\windows\htcapi.dll")
        IO.File.Delete("\windows\htcsensorsdk.dll")
        Open("False", "False", "480", "False")
        ' Set as a click sets it: Mono raises CheckStateChanged for CheckState, not for Checked.
        form.CheckBox1.CheckState = CheckState.Checked
        Assert.Equal(IO.File.ReadAllText(Folder & "api.dll"), IO.File.ReadAllText("\windows\htcapi.dll"))
        Assert.Equal(IO.File.ReadAllText(Folder & "sensorsdk.dll"), IO.File.ReadAllText("\windows\htcsensorsdk.dll"))
        form.CheckBox1.CheckState = CheckState.Unchecked
        form.CheckBox1.CheckState = CheckState.Checked
        ' Skip(1) drops the trial notice from opening; the second tick finds the driver files in
        ' place and only says so.
        Assert.Equal({"The G-Sensor was enabled now.", "The G-Sensor is already enabled."}, notices.Skip(1))
    End Sub

    <Fact>
    Sub AnExpiredTrialClosesTheWindow()
        ' Both copies hold a date ten days back, past the seven-day demo.
        SetTrial(StoredDate(10), StoredDate(10))
        WriteSettings("False", "False", "480", "False")
        CloseNotices()
        Dim stayedOpen = False
        ' If the window is still open after five seconds, the guard records it and ends the
        ' message loop, so main returns and the test fails rather than hanging.
        Dim guard As New Timer With {.Interval = 5000, .Enabled = True}
        AddHandler guard.Tick,
            Sub()
                stayedOpen = True
                Application.Exit()
            End Sub
        RotateScreen.Module1.main()
        guard.Dispose()
        Assert.False(stayedOpen)
        Assert.StartsWith("The 7-days demo has expired.", notices.Single())
    End Sub
End Class
