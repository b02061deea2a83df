' Declares the HTC sensor DLL entry points, the SENSORDATA record they fill and the shared sensor
' handle, plus vibration calls from aygshell. Form2 opens the sensor into hwnd and reads
' SENSORDATA through that handle on each timer tick.
Option Strict Off

Module gsensor
    Public Declare Function HTCSensorOpen Lib "HTCSensorSDK.dll" (ByVal sensor As Integer) As Integer
    Public Declare Function HTCSensorClose Lib "HTCSensorSDK.dll" (ByVal handle As Integer)
    Public Declare Function HTCSensorGetDataOutput Lib "HTCSensorSDK.dll" (ByVal handle As Integer, ByRef data As SENSORDATA) As Integer

    ''' <summary>
    ''' Passed ByRef to native code, so field order and sizes must stay as declared.
    ''' </summary>
    Structure SENSORDATA
        Dim TiltX As Short  'Nicht alle Felder werden verwendet
        Dim TiltY As Short
        Dim Orientation As Short
        Dim Unknown1 As Short
        Dim AngleY As Integer
        Dim AngleX As Integer
        Dim Unknown2 As Integer
    End Structure

    Public hwnd As Integer
    Public nx, ny, dx(10), dy(10), kx, ky, k45, n, gx, gy As Integer

    Declare Function VibratePlay Lib "aygshell" Alias "Vibrate" (ByVal cvn As Integer, ByVal rgvn As IntPtr, ByVal fRepeat As Boolean, ByVal dwTimeout As Integer) As Integer
    Declare Function VibrateStop Lib "aygshell" ()
End Module
