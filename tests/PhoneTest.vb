Imports Microsoft.Win32

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Base of the tests: the phone's state that a test changes (settings.ini, the trial's two stored
' copies, the files in \windows) is kept and put back afterwards. The sensor file and the device
' report lie in the test's own folder.
Public MustInherit Class PhoneTest
    Implements IDisposable

    Protected Shared ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "/"
    Protected Shared ReadOnly SensorFile As String = Folder & "sensor.txt"
    Shared ReadOnly ReportFile As String = Folder & "report.txt"
    Shared ReadOnly TrialKeys As String() = {"Software\Telvotra", "CLSID\{2ACAB547-4DB5-4d04-846C-486955B4C149}"}
    Shared ReadOnly TrialRoots As RegistryKey() = {Registry.LocalMachine, Registry.ClassesRoot}
    Protected Shared ReadOnly KeptFiles As String() = {Folder & "settings.ini", "\windows\autostart\rotate.lnk", "\windows\startup\rotate.lnk", "\windows\htcapi.dll", "\windows\htcsensorsdk.dll"}
    ReadOnly trial As Object() = {TrialCopy(0), TrialCopy(1)}
    ReadOnly trialKeysFound As Boolean() = {TrialKeyFound(0), TrialKeyFound(1)}
    ReadOnly files As Byte()() = KeptFiles.Select(Function(f) If(IO.File.Exists(f), IO.File.ReadAllBytes(f), Nothing)).ToArray()

    Sub New()
        Environment.SetEnvironmentVariable("HTC_SENSOR", SensorFile)
        Environment.SetEnvironmentVariable("DEVICE_REPORT", ReportFile)
        IO.File.Delete(ReportFile)
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        SetTrial(trial(0), trial(1))
        For i = 0 To 1
            If Not trialKeysFound(i) Then TrialRoots(i).DeleteSubKeyTree(TrialKeys(i))
        Next
        For i = 0 To KeptFiles.Length - 1
            If files(i) Is Nothing Then IO.File.Delete(KeptFiles(i)) Else IO.File.WriteAllBytes(KeptFiles(i), files(i))
        Next
    End Sub

    Shared Function TrialKeyFound(i As Integer) As Boolean
        Using key = TrialRoots(i).OpenSubKey(TrialKeys(i))
            Return key IsNot Nothing
        End Using
    End Function

    Shared Function TrialCopy(i As Integer) As Object
        Using key = TrialRoots(i).OpenSubKey(TrialKeys(i))
            Return key?.GetValue("20")
        End Using
    End Function

    ' Stores the trial's two copies of its date, removing a copy that is Nothing, as before a first
    ' run. A value is set first, so that a removal reaches the file even where this process holds
    ' an older view of it.
    Shared Sub SetTrial(first As Object, second As Object)
        Dim values = {first, second}
        For i = 0 To 1
            Using key = TrialRoots(i).CreateSubKey(TrialKeys(i))
                key.SetValue("20", If(values(i), ""))
                If values(i) Is Nothing Then key.DeleteValue("20")
            End Using
        Next
    End Sub

    Shared Function StoredDate(daysAgo As Integer) As Object
        Return Rotate.shareware.CodePW(FormatDateTime(Today.AddDays(-daysAgo), DateFormat.ShortDate))
    End Function

    Shared Sub WriteSettings(ParamArray lines() As String)
        IO.File.WriteAllLines(KeptFiles(0), lines)
    End Sub

    Shared Function Settings() As String()
        Return IO.File.ReadAllLines(KeptFiles(0))
    End Function

    Shared Sub Tilt(x As Integer, y As Integer, z As Integer)
        IO.File.WriteAllText(SensorFile, x & " " & y & " " & z)
    End Sub

    Shared Function Reported() As String()
        Return If(IO.File.Exists(ReportFile), IO.File.ReadAllLines(ReportFile), New String() {})
    End Function

    ' Waits, with the window's events handled, until done gives True or ten seconds have passed.
    Shared Function WaitUntil(done As Func(Of Boolean)) As Boolean
        Dim ends = Now.AddSeconds(10)
        Do Until done() OrElse Now > ends
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Return done()
    End Function
End Class
