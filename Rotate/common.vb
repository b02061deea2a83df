' Gathers the native declarations and helpers the other modules share, plus module-level state.
' That state includes the settings fields s1, c2, c3 and t that lesen fills and main reads, tx for
' main's power-off latch, and Pfad, the program folder from apath. The helpers cover simulated key
' presses, process start, cursor state, path building, an about box, an about file for an external
' viewer, and file playback through PlaySound.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Reflection
Imports Microsoft.VisualBasic
Imports System.Threading
Module common

    '***************************************************************************************************************************************
    ' Deklaration der Sendmessage Funktion in Visual Basic.NET für Windows Mobile 5.0/6.0
    Declare Function SendMessage Lib "Coredll.dll" Alias "SendMessageW" (ByVal hwnd As Integer, _
    ByVal wMsg As Integer, _
    ByVal wParam As Integer, _
    ByVal lParam As String) _
    As Integer
    Declare Function GetUserDefaultLangID Lib "Coredll" () As Integer
    '*************************************************************************************************************************************
    ' Tasteneingaben simulieren
    ' Virtual key Konstanten
    Public Sub SoftReset()
        ' user input data 0
        ' buffer to hold returned data NULL
        ' byes expected to be returned
        Const IOCTL_HAL_REBOOT As Integer = &H101003C
        Dim result As Boolean
        Dim bytesReturned As Long
        result = KernelIoControl(IOCTL_HAL_REBOOT, "", 0, "", 0, bytesReturned)

    End Sub
    Declare Sub keybd_event Lib "Coredll.dll" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)
    '*************************************************************************************************************************************
    '*************************************************************************************************************************************
    Declare Function ProgrammTimeStart Lib "Telvotra_Net" (ByVal AppName As String, ByVal day As Int32, ByVal month As Int32, ByVal year As Int32, ByVal hours As Int32, ByVal minutes As Int32, ByVal second As Int32) As Int32
    Declare Function ProgrammTimeClear Lib "Telvotra_Net" (ByVal AppName As String) As Int32

    Public s1 As Boolean, c2 As Boolean, c3 As Boolean
    Public t, Power
    Public tx As Boolean

    Declare Function KernelIoControl Lib "Coredll" (ByVal dwIoControlCode As Integer, _
        ByVal lpInBuf As String, _
        ByVal nInBufSize As Integer, _
        ByVal lpOutBuf As String, _
        ByVal lnOutBufferSize As Integer, _
        ByVal lpBytesReturned As Integer) As Boolean

    Declare Function CreateProcess Lib "Coredll.dll" Alias "CreateProcessW" (ByVal lpApplicationName As String, _
        ByVal lpCommandLine As String, _
        ByVal lpProcessAttributes As Integer, _
        ByVal lpThreadAttributes As Integer, _
        ByVal bInheritHandles As Integer, _
        ByVal dwCreationFlags As Integer, _
        ByVal lpEnvironment As Integer, _
        ByVal lpCurrentDirectory As Integer, _
        ByVal lpStartupInfo As Integer, _
        ByVal lpProcessInformation As Integer) As Integer

    Public Pfad, Sprache, ver, exe, app As Object

    Sub readSprache()
        ' And 255 keeps the primary language part of the ID: &H407 and &H807 both give 7, so
        ' Sprache becomes 0, while &H409 gives 9 and Sprache becomes 1.
        Dim langId As Object = GetUserDefaultLangID() And 255
        If langId = 7 Then Sprache = 0 Else Sprache = 1 'Angabe 0/1 Deutsch/Englisch
    End Sub
    Sub shortCUT(ByVal Ziel, ByVal Anwendung)
        ' The length adds 2 for the quotes around the path: an Anwendung of \Windows\a.exe has 14
        ' characters and yields 16#"\Windows\a.exe".
        Dim exe = Len(Anwendung) + 2 & "#" & """" & Anwendung & """" 'Variable exe bestimmen : (Länge des Anwendungspfades + "#" & "/" & Anwendungspfad & "/"
        Dim Writer As System.IO.StreamWriter  'Textdatei mit Verknüfungsinformationen erstellen                   
        Writer = System.IO.File.CreateText(Ziel)
        Writer.WriteLine(exe)
        Writer.Flush()
        Writer.Close()
    End Sub

    Sub turnOFF()
        Const VK_ONOFF As Byte = &HDF
        ' Flag 0 presses and flag 2 (key up) releases VK_ONOFF, so the pair acts like one press of
        ' the power key.
        keybd_event(VK_ONOFF, 0, 0, 0)
        keybd_event(VK_ONOFF, 0, 2, 0)
    End Sub
    Sub ProgrammInfo()
        Const l As Object = vbNewLine, mail As Object = "Mail: info@mobile-apps.example", tel As Object = "Tel: 0000 0000000"
        Dim inet As Object, emsg As Object
        ' A Sprache of 0 selects the German text; any other value gives the English text, which
        ' leaves out the phone line.
        If Sprache = 0 Then 'Auswahl nach der Sprache
            inet = "Internet: www.mobile-apps.example"
            emsg = "© 2005 Mobile Apps" & l & "Autor: Max Mustermann" & l & "Musterstadt (Deutschland)" & l & "Version: " & ver & l & mail & l & inet & l & tel
        Else
            inet = "Web: www.mobile-apps.example/en"
            emsg = "© 2005 Mobile Apps" & l & "Author: Max Mustermann" & l & "Musterstadt (Germany)" & l & "Version: " & ver & l & mail & l & inet
        End If
        Dim a As New System.Reflection.AssemblyName
        Dim title = a.Name

        MsgBox(emsg, vbInformation, title) 'Ausgabe der Meldung und des Dialogfeld Titels
    End Sub
    Sub Programminfo2()
        On Error Resume Next
        ' list with Text
        Pfad = apath()
        Dim textDe, textEn As Object
        Dim Writer1 As System.IO.StreamWriter
        Dim appName = app
        ' The version line appends the creation date of the file Pfad & exe in short date format
        ' (2).
        Dim ver2 = ver & " Time: " & FormatDateTime(File.GetCreationTime(Pfad & exe), 2)
        Dim Agemsg
        If Sprache = 0 Then Agemsg = textDe
        If Sprache = 1 Then Agemsg = textEn
        ' The suffix is [Demo] while Share is True and [Full] otherwise.
        If Share = True Then appName = app & " [Demo]" Else appName = app & " [Full]"
        Dim ax1 As Object = (Pfad & "About.ini")
        ' About.ini is written in the order name, version, message, and it is closed before
        ' about.exe from the same folder is started.
        Writer1 = System.IO.File.CreateText(ax1)
        Writer1.WriteLine(appName)
        Writer1.WriteLine(ver2)
        Writer1.WriteLine(Agemsg)
        Writer1.Flush()
        Writer1.Close()
        Shellx(Pfad & "about.exe", "")
    End Sub
    '***********************************************************************************************************************************************
    Function Shellx(ByVal Dateiname As String, ByVal optionx As String)
        On Error Resume Next
        ' Only the application name and command line are passed, with every other argument 0; the
        ' function returns CreateProcess's result, which is nonzero on success.
        Shellx = CreateProcess(Dateiname, optionx, 0, 0, 0, 0, 0, 0, 0, 0)
    End Function
    Sub mouse(ByVal strState As Object)
        On Error Resume Next
        ' Only 11 selects the wait cursor; main passes 0 so the default cursor shows.
        If strState = 11 Then
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Else
            Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    Function apath() As Object
        Const a1 As Object = "\"
        ' Location is the full path of the running file, and only its directory is kept here.
        Dim ax As Object = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location)
        ' Mid with only a start position returns the last character, and a backslash is appended
        ' only when it is missing: \Program Files\Rotate becomes \Program Files\Rotate\, while a
        ' root \ stays as is.
        If Mid(ax, Len(ax)) <> "\" Then
            apath = ax & a1
        Else
            apath = ax
        End If
    End Function
    '***********************************************************************************************************************************************
    'Ton
    Sub Sleep(ByVal zeit As Object)
        ' zeit is in milliseconds and is converted from Object to Integer for Thread.Sleep; main
        ' passes 250.
        System.Threading.Thread.Sleep(zeit)
    End Sub
    '*************************************************************************************************************************************
    '*************************************************************************************************************************************
    Public Class Helpers
        ''' <summary>
        ''' Declared with a Char array; Sound.Play passes a String that is converted to the array,
        ''' so the string must carry its own terminating null.
        ''' </summary>
        Public Declare Function PlaySound Lib "coredll.dll" ( _
        ByVal szSound() As Char, _
        ByVal hMod As IntPtr, _
        ByVal flags As PlaySoundFlags) As Integer

        ' Methode PlaySound im Namespace Platform Invoke Pinvoke Konstanten
        <Flags()> _
        Public Enum PlaySoundFlags As Integer
            ''' <summary>
            ''' Values mirror the native PlaySound flags; SND_SYNC is 0, so any call without
            ''' SND_ASYNC waits until playback ends.
            ''' </summary>
            SND_SYNC = &H0
            SND_ASYNC = &H1
            SND_NODEFAULT = &H2
            SND_MEMORY = &H4
            SND_LOOP = &H8
            SND_NOSTOP = &H10
            SND_NOWAIT = &H2000
            SND_ALIAS = &H10000
            SND_ALIAS_ID = &H110000
            SND_FILENAME = &H20000
            SND_RESOURCE = &H40004
        End Enum
    End Class
    Public Class Sound : Inherits Helpers
        Public Sub Play(ByVal strFileName As String)
            ' Only SND_FILENAME is set, so strFileName is treated as a file path and Play blocks
            ' until the sound has finished.
            PlaySound(strFileName & vbNullChar, _
            IntPtr.Zero, _
            PlaySoundFlags.SND_FILENAME)
        End Sub
    End Class
End Module
