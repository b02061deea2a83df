''' <summary>
''' Runs Rotate.exe as its own Mono process, steering it through the sensor file and settings.ini
''' and reading its effects from the device report. Writing c2 as False ends its loop, which is how
''' each test stops the process it started. The last two tests instead call the trial check in this
''' process, with dates stored in both copies.
''' </summary>
Public Class RotateTests
    Inherits PhoneTest

    Dim running As Process

    ' Starts Rotate.exe from this folder, as the phone does, on a first run of the trial unless
    ' the test stored a date.
    Sub StartRotate(ParamArray settings() As String)
        WriteSettings(settings)
        ' With UseShellExecute off, the child inherits this process's environment, so HTC_SENSOR,
        ' DEVICE_REPORT and LIGHT_DEVICES reach Rotate.exe.
        running = Process.Start(New ProcessStartInfo("mono", """" & Folder & "Rotate.exe""") With {.UseShellExecute = False})
    End Sub

    Sub New()
        SetTrial(Nothing, Nothing)
    End Sub

    Public Overrides Sub Dispose()
        ' A failed wait leaves the process polling, so it is killed before the files are restored.
        If running IsNot Nothing AndAlso Not running.HasExited Then running.Kill()
        Environment.SetEnvironmentVariable("LIGHT_DEVICES", Nothing)
        MyBase.Dispose()
    End Sub

    <Fact>
    Sub ScreenFollowsTheTiltUntilRotationIsTurnedOff()
        Tilt(480, 0, 0)
        StartRotate("False", "True", "480", "False")
        Assert.True(WaitUntil(Function() Reported().Contains("screen orientation Angle90")))
        Tilt(-480, 0, 0)
        Assert.True(WaitUntil(Function() Reported().Contains("screen orientation Angle270")))
        Tilt(0, 480, 0)
        Assert.True(WaitUntil(Function() Reported().Contains("screen orientation Angle0")))
        Tilt(0, -480, 0)
        Assert.True(WaitUntil(Function() Reported().Contains("screen orientation Angle180")))
        WriteSettings("False", "False", "480", "False")
        Assert.True(running.WaitForExit(5000))
        Assert.Equal({"tray icon shown", "tray icon removed"}, Reported().Where(Function(l) l.StartsWith("tray")))
    End Sub

    ' Without CIF1: the light is switched through CAM1:.
    <Theory>
    <InlineData(Nothing, "CIF1: code -1879039980 value 1", "CIF1: code -1879039980 value 2")>
    <InlineData("CAM1:", "CAM1: code 1911 value 1", "CAM1: code 1911 value 0")>
    Sub FaceDownFlashesAndSwitchesOffOnceUntilTurnedBack(lights As String, lightOn As String, lightOff As String)
        Environment.SetEnvironmentVariable("LIGHT_DEVICES", lights)
        Dim faceDown = {"camera light " & lightOn, "notification LED 1 On", "notification LED 1 Off", "camera light " & lightOff, "key 0xDF down", "key 0xDF up"}
        Dim presses = Function() Reported().Count(Function(l) l = "key 0xDF up")
        Tilt(0, 0, 1000)
        StartRotate("False", "True", "480", "True")
        ' z = 1000 is at least 900 while tx starts False, so the face-down action runs; the second
        ' of sleep then shows that no second press happens while the phone stays face down, and
        ' Skip(1) drops the tray line.
        Assert.True(WaitUntil(Function() presses() = 1))
        Threading.Thread.Sleep(1000)
        Assert.Equal(faceDown, Reported().Skip(1))
        ' Applying Angle90 clears tx, so lying face down again gives a second press.
        Tilt(480, 0, 0)
        Assert.True(WaitUntil(Function() Reported().Contains("screen orientation Angle90")))
        Tilt(0, 0, 1000)
        Assert.True(WaitUntil(Function() presses() = 2))
        WriteSettings("False", "False", "480", "True")
        Assert.True(running.WaitForExit(5000))
    End Sub

    <Fact>
    Sub AnExpiredTrialEndsRotateBeforeTheTrayIcon()
        ' Ten days back exceeds the trial, so ShareReg gives 3 and main returns before the tray
        ' icon exists, leaving the report empty and the exit code 0.
        SetTrial(StoredDate(10), StoredDate(10))
        StartRotate("False", "True", "480", "False")
        Assert.True(running.WaitForExit(10000))
        Assert.Equal(0, running.ExitCode)
        Assert.Empty(Reported())
    End Sub

    <Fact>
    Sub AFirstRunStoresTheDateInBothCopies()
        Rotate.shareware.Share = True
        Assert.Equal(2, Rotate.shareware.ShareReg())
        Assert.Equal(StoredDate(0), TrialCopy(0))
        Assert.Equal(StoredDate(0), TrialCopy(1))
    End Sub

    <Fact>
    Sub CopiesThatDifferEndTheTrial()
        SetTrial(StoredDate(0), StoredDate(1))
        Rotate.shareware.Share = True
        Assert.Equal(3, Rotate.shareware.ShareReg())
    End Sub
End Class
