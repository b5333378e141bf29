' Stand-in for Windows Script Host's WScript.Shell, which can't be had here. CreateObject finds
' this class by its ProgId. Only what Form1 calls is here: CreateShortcut(path).TargetPath, read
' from the shortcut file itself.
<Runtime.InteropServices.ProgId("WScript.Shell")>
Public Class WshShell

    Public Function CreateShortcut(ByVal path As String) As WshShortcut
        Return New WshShortcut(path)
    End Function

End Class

Public Class WshShortcut

    Public ReadOnly Property TargetPath As String = ""

    Public Sub New(ByVal path As String)
        If path.EndsWith(".url", StringComparison.OrdinalIgnoreCase) Then
            ' The URL= line of the [InternetShortcut] section.
            Dim section As String = ""
            For Each l As String In IO.File.ReadAllLines(path)
                If l.StartsWith("[") Then
                    section = l.Trim()
                ElseIf section.Equals("[InternetShortcut]", StringComparison.OrdinalIgnoreCase) AndAlso l.StartsWith("URL=", StringComparison.OrdinalIgnoreCase) Then
                    TargetPath = l.Substring(4).Trim()
                    Exit For
                End If
            Next
        Else
            ' Shell Link (.lnk): the 76-byte header, the optional item id list, then the LinkInfo,
            ' whose local base path and common path suffix make up the target's local path.
            Dim b As Byte() = IO.File.ReadAllBytes(path)
            Dim flags As Integer = BitConverter.ToInt32(b, 20)
            Dim p As Integer = 76
            If (flags And 1) <> 0 Then p += 2 + BitConverter.ToUInt16(b, p)
            If (flags And 2) <> 0 AndAlso (BitConverter.ToInt32(b, p + 8) And 1) <> 0 Then
                TargetPath = CString(b, p + BitConverter.ToInt32(b, p + 16)) & CString(b, p + BitConverter.ToInt32(b, p + 24))
            End If
        End If
    End Sub

    Private Shared Function CString(ByVal b As Byte(), ByVal start As Integer) As String
        Return Text.Encoding.Default.GetString(b, start, Array.IndexOf(b, CByte(0), start) - start)
    End Function

End Class
