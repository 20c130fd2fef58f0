Imports System.Runtime.InteropServices
Namespace RecoIO
''' <summary>
''' The four clipboard functions of user32.dll that Form1 calls. Window and memory handles go as
''' 4-byte integers, as Form1 passes them.
''' </summary>
Public Class Clipbrd

    <DllImport("user32.dll", EntryPoint:="OpenClipboard")> _
    Public Shared Function OpenClipboard(ByVal hWnd As Integer) As Integer
    End Function

    <DllImport("user32.dll", EntryPoint:="EmptyClipboard")> _
    Public Shared Function EmptyClipboard() As Integer
    End Function

    <DllImport("user32.dll", EntryPoint:="SetClipboardData")> _
    Public Shared Function SetClipboardData(ByVal Format As Integer, ByVal hMem As Integer) As Integer
    End Function

    <DllImport("user32.dll", EntryPoint:="CloseClipboard")> _
    Public Shared Function CloseClipboard() As Integer
    End Function

End Class
End Namespace
