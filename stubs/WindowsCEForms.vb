' Stand-in for Microsoft.WindowsCE.Forms of the .NET Compact Framework on the phone: the screen
' orientation, with each change reported as a line.
Namespace Microsoft.WindowsCE.Forms
    Public Enum ScreenOrientation
        Angle0 = 0
        Angle90 = 1
        Angle180 = 2
        Angle270 = 3
    End Enum

    Public Class SystemSettings
        Private Shared current As ScreenOrientation

        Public Shared Property ScreenOrientation As ScreenOrientation
            Get
                Return current
            End Get
            Set(value As ScreenOrientation)
                If value <> current Then DeviceReport.Report("screen orientation " & value.ToString())
                current = value
            End Set
        End Property
    End Class
End Namespace
