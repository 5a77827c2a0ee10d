' Stand-in for W10MPCL's ShellShortcut: there is no COM here, so the target and the arguments
' are read from the .lnk file itself, in the Shell Link binary format.
Imports System.IO
Imports System.Text

Public Class ShellShortcut
    Public ReadOnly Path As String = ""
    Public ReadOnly Arguments As String = ""

    Public Sub New(linkPath As String)
        Using r As New BinaryReader(File.OpenRead(linkPath))
            r.BaseStream.Position = &H14
            Dim flags As Integer = r.ReadInt32()
            r.BaseStream.Position = &H4C
            ' HasLinkTargetIDList: the ID list is skipped.
            If (flags And &H1) <> 0 Then r.BaseStream.Seek(r.ReadUInt16(), SeekOrigin.Current)
            ' HasLinkInfo: the local base path and the common path suffix make the target.
            If (flags And &H2) <> 0 Then
                Dim size As Integer = r.ReadInt32()
                r.BaseStream.Position -= 4
                Dim info As Byte() = r.ReadBytes(size)
                If (BitConverter.ToInt32(info, 8) And &H1) <> 0 Then
                    Path = AnsiString(info, BitConverter.ToInt32(info, 16)) & AnsiString(info, BitConverter.ToInt32(info, 24))
                End If
            End If
            ' The string data, up to the command-line arguments: name, relative path, working folder.
            For Each flag In {&H4, &H8, &H10, &H20}
                If (flags And flag) = 0 Then Continue For
                Dim count As Integer = r.ReadUInt16()
                Dim text As String = If((flags And &H80) <> 0, Encoding.Unicode.GetString(r.ReadBytes(count * 2)), Encoding.Default.GetString(r.ReadBytes(count)))
                If flag = &H20 Then Arguments = text
            Next
        End Using
    End Sub

    Private Shared Function AnsiString(data As Byte(), offset As Integer) As String
        Return Encoding.Default.GetString(data, offset, Array.IndexOf(data, CByte(0), offset) - offset)
    End Function
End Class
