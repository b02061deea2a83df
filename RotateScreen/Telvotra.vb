Imports System.Runtime.InteropServices

''' <summary>
''' Each member calls the export of the same name in Telvotra_Net. ExactSpelling stops any lookup of
''' an A or W suffixed name, so the export names must match exactly.
''' </summary>
Module Telvotra
    <DllImport("Telvotra_Net", EntryPoint:="VideoOffOn", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
      Public Sub VideoOffOn(ByVal hwnd As Integer, ByVal onoff As Boolean)
        'This does the real work.
    End Sub

    <DllImport("Telvotra_Net", EntryPoint:="GetLedCount", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
      Public Function GetLedCount() As Integer
        'This does the real work.
    End Function

    <DllImport("Telvotra_Net", EntryPoint:="SetLedStatus", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
      Public Function SetLedStatus(ByVal LED As Integer, ByVal Status As Integer) As Integer
        'This does the real work.
    End Function

    <DllImport("Telvotra_Net", EntryPoint:="TurnOffSound", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
      Public Function TurnOffSound() As Integer
        'This does the real work.
    End Function
End Module
