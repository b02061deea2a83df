' Declares the tilt-sensor library calls and the SENSORDATA record that main fills on each poll.
' It also defines vibration, which turns notification LED 1 on for timex milliseconds and then
' off, blocking the caller meanwhile.
Imports OpenNETCF.WindowsCE
Module gsensor
    '************************************************************************************************************************************
    Public hwnd As Integer
    Declare Function HTCSensorOpen Lib "HTCSensorSDK.dll" (ByVal sensor As Integer) As Integer
    Declare Function HTCSensorClose Lib "HTCSensorSDK.dll" (ByVal handle As Integer)
    Declare Function HTCSensorGetDataOutput Lib "HTCSensorSDK.dll" (ByVal handle As Integer, ByRef data As SENSORDATA) As Integer
    ''' <summary>
    ''' Fields must keep this order and size to match the native data the sensor call writes; main
    ''' reads only TiltX, TiltY and Orientation.
    ''' </summary>
    Public Structure SENSORDATA
        Public TiltX As Short
        Public TiltY As Short
        Public Orientation As Short
        Public Unknown1 As Short
        Public AngleY As Integer
        Public AngleX As Integer
        Public Unknown2 As Integer
    End Structure
    '********************************************************************************************************************************************
    Public dx(10) As Integer, dy(10) As Integer
    Declare Function VibratePlay Lib "aygshell" Alias "Vibrate" (ByVal cvn As Integer, ByVal rgvn As IntPtr, ByVal fRepeat As Boolean, ByVal dwTimeout As Integer) As Integer

    Declare Function VibrateStop Lib "aygshell" ()
    ''' <summary>
    ''' main declares its own local gx and gy, which hide these fields inside main.
    ''' </summary>
    Public nx As Integer, ny As Integer, kx As Integer, ky As Integer, k45 As Integer, n As Integer, gx As Integer, gy As Integer
    Sub vibration(timex as Object)
        Dim myleda As OpenNETCF.WindowsCE.Notification.Led
        myleda = New OpenNETCF.WindowsCE.Notification.Led()
        myleda.SetLedStatus(1, OpenNETCF.WindowsCE.Notification.Led.LedState.On)
        System.Threading.Thread.Sleep(timex)
        myleda.SetLedStatus(1, OpenNETCF.WindowsCE.Notification.Led.LedState.Off)


		End Sub


End Module
