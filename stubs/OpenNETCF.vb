' Stand-in for the OpenNETCF library on the phone: the tray icon, handed on to Windows Forms'
' own, and the notification LEDs, each effect reported as a line.
Namespace OpenNETCF.Windows.Forms
    Public Class NotifyIcon
        Private ReadOnly tray As New System.Windows.Forms.NotifyIcon()

        Public Property Text As String
            Get
                Return tray.Text
            End Get
            Set(value As String)
                tray.Text = value
            End Set
        End Property

        Public Property Icon As System.Drawing.Icon
            Get
                Return tray.Icon
            End Get
            Set(value As System.Drawing.Icon)
                tray.Icon = value
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return tray.Visible
            End Get
            Set(value As Boolean)
                tray.Visible = value
                DeviceReport.Report(If(value, "tray icon shown", "tray icon hidden"))
            End Set
        End Property

        Public Sub Dispose()
            tray.Dispose()
            DeviceReport.Report("tray icon removed")
        End Sub
    End Class
End Namespace

Namespace OpenNETCF.WindowsCE.Notification
    Public Class Led
        Public Enum LedState
            Off = 0
            [On] = 1
        End Enum

        ''' <summary>
        ''' In this stub the call only reports the state, unlike OpenNETCF, whose SetLedStatus
        ''' switches the phone's notification LED.
        ''' </summary>
        Public Sub SetLedStatus(led As Integer, state As LedState)
            DeviceReport.Report("notification LED " & led & " " & state.ToString())
        End Sub
    End Class
End Namespace
