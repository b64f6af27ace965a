' Stand-in for Windows Script Host's WScript.Shell (COM automation): CreateObject("WScript.Shell").CreateShortcut(...)
' On Linux a shortcut is a freedesktop .desktop file; Save writes one beside the requested .lnk name.
Imports System.Runtime.InteropServices

<ComVisible(True), ProgId("WScript.Shell")>
Public Class WScriptShell
    Public Function CreateShortcut(sArchivo As String) As WScriptAccesoDirecto
        Return New WScriptAccesoDirecto With {.FullName = sArchivo}
    End Function
End Class

Public Class WScriptAccesoDirecto
    Public Property FullName As String
    Public Property TargetPath As String = ""
    Public Property WindowStyle As Integer = 1
    Public Sub Save()
        Dim sDestino As String = System.IO.Path.ChangeExtension(FullName, ".desktop")
        Dim sExec As String = """" & TargetPath & """"
        If TargetPath.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) Then sExec = "mono " & sExec
        System.IO.File.WriteAllText(sDestino, "[Desktop Entry]" & vbLf & "Type=Application" & vbLf &
            "Name=" & System.IO.Path.GetFileNameWithoutExtension(FullName) & vbLf & "Exec=" & sExec & vbLf)
    End Sub
End Class
