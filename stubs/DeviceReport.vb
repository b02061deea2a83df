' Part of the phone's stand-ins: writes one device effect as a line, to standard output, or
' appended to the file named by DEVICE_REPORT, as coredll.c does.
Friend Module DeviceReport
    Sub Report(line As String)
        Dim name = Environment.GetEnvironmentVariable("DEVICE_REPORT")
        If String.IsNullOrEmpty(name) Then Console.WriteLine(line) Else IO.File.AppendAllText(name, line & vbLf)
    End Sub
End Module
