' Sends an on/off request to a device driver through DeviceIoControl. led opens CIF1: and sends
' its code with 1 for on or 2 for off. When the open or the request fails, led calls ledsamsung,
' which opens CAM1: and sends its own code with 1 or 0. Both methods work through the same
' module-level fields and close their handle before returning.
Imports System.Runtime.InteropServices 'namespace InteropServices
Imports Microsoft.VisualBasic
Module candle
    '***************************************************************************************************************************************
    Public Const GENERIC_READ = &H80000000 '0x80000000 /* generic read access */
    Public Const GENERIC_WRITE = &H40000000 '0x40000000 /* generic write access */
    Public Const FILE_SHARE_WRITE = &H2 '0x2 /* file can be written by non-exclusive opening */
    Public Const FILE_SHARE_READ = &H1 '0x1 /* file can be read by non-exclusive opening */
    Public Const OPEN_EXISTING = 3 'equ 3 /* open existing; fail if the file is missing */
    Public Const FILE_ATTRIBUTE_NORMAL = &H80 '0x00000080 /* there are no other attributes set */
    '***************************************************************************************************************************************
    Declare Function CreateFile Lib "Coredll" Alias "CreateFileW" _
     (ByVal lpFileName As String, _
     ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, _
     ByVal lpSecurityAttributes As Integer, _
     ByVal dwCreationDisposition As Integer, _
     ByVal dwFlagsAndAttributes As Integer, _
     ByVal hTemplateFile As Integer) As Integer

    Declare Function DeviceIoControl Lib "coredll" (ByVal hDevice As Integer, ByVal dwIoControlCode As Integer, ByRef lpInBuffer As Integer, ByVal nInBufferSize As Integer, ByRef lpOutBuffer As Integer, ByVal nOutBufferSize As Integer, ByRef lpBytesReturned As Integer, ByVal lpOverlapped As Integer) As Integer
    Declare Function CloseHandle Lib "CoreDll.dll" Alias "CloseHandle" (ByVal hEvent As Integer) As Boolean
    ''' <summary>
    ''' Untyped fields shared by both methods; when led falls back, ledsamsung overwrites what led
    ''' stored in them.
    ''' </summary>
    Public deviceName, hDevice, code1, code2, z1

    Sub ledsamsung(onoff as Boolean)
        On Error Resume Next
        deviceName = "CAM1:"
        ' Share mode 0 asks for exclusive access, so the open fails while another handle to the
        ' device is held.
        hDevice = CreateFile(deviceName, GENERIC_READ Or GENERIC_WRITE, 0, 0, OPEN_EXISTING, FILE_ATTRIBUTE_NORMAL, 0)

        code1 = 1911
        code2 = 1911
        If onoff Then
            z1 = 1
        End If
        If onoff = False Then
            z1 = 0
        End If

        Dim Zahl As Integer, retWert As Integer
        Dim dw1 As Integer

        Const p As Integer = 0
        ' z1 goes by reference as the input buffer with size Len(z1); the output buffer p has size
        ' 0, so nothing is read back.
        retWert = DeviceIoControl(hDevice, code1, z1, Len(z1), p, 0, dw1, 0)
        z1 = Zahl
        code1 = retWert
        CloseHandle(hDevice)
    End Sub
    Sub led(onoff as Boolean)
        On Error Resume Next
        deviceName = "CIF1:"
        hDevice = CreateFile(deviceName, GENERIC_READ Or GENERIC_WRITE, 0, 0, OPEN_EXISTING, FILE_ATTRIBUTE_NORMAL, 0)
        ' A handle of 0 is treated as a failed open, and the same onoff value is passed to
        ' ledsamsung.
        If hDevice = 0 Then CloseHandle(hDevice) : ledsamsung(onoff) : Exit Sub
        code1 = -1879039980
        If onoff Then
            z1 = 1
        End If
        If onoff = False Then
            z1 = 2
        End If


        Dim Zahl As Integer, retWert As Integer
        Dim dw1 As Integer

        Const p As Integer = 0
        retWert = DeviceIoControl(hDevice, code1, z1, Len(z1), p, 0, dw1, 0)

        z1 = Zahl
        code1 = retWert
        ' DeviceIoControl returns 0 on failure, so a rejected request also falls back to
        ' ledsamsung.
        If code1 = 0 Then CloseHandle(hDevice) : ledsamsung(onoff) : Exit Sub
        CloseHandle(hDevice)
    End Sub
End Module
