Imports System.IO
Imports System.Text

Namespace comm
    Public Class FileStream
        Public Shared Sub SaveFile(filename As String, content As String)
            Dim sw As StreamWriter = Nothing
            Dim dir As String = ""
            dir = filename.Substring(0, filename.LastIndexOf(Path.DirectorySeparatorChar) + 1)
            '父目录不存在则创建
            If Not Directory.Exists(dir) Then
                Directory.CreateDirectory(dir)
            End If
            Try
                sw = New StreamWriter(filename, False, Encoding.Default)
                sw.Write(content)
            Catch ex As Exception
            Finally
                If Not sw Is Nothing Then
                    sw.Close()
                End If
            End Try
        End Sub
    End Class
End Namespace
