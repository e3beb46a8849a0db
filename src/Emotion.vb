''' <summary>
''' Loads a table that maps byte codes to emoticon names and uses it to turn codes embedded in
''' message text into readable tags. ReadEmotion must run first: it empties both shared arrays, then
''' appends each line with exactly two space-separated fields, the first as a byte and the second as
''' its name at the same index, so the arrays stay parallel. getEmoText returns the name at the
''' first matching index, or "未知" when there is none. ReplaceEmo finds each Chr(20) marker, reads
''' the next character's code, and replaces every copy of that two-character pair with "[表情=name]".
''' </summary>
Public Class Emotion
    Public Shared expV() As Byte = New Byte() {}
    Public Shared expT() As String = New String() {}

    Public Shared Sub ReadEmotion(ByVal fileName As String)
        ReDim expV(-1)
        ReDim expT(-1)

        Dim n As Integer
        Try
            Using sr As New IO.StreamReader(fileName, System.Text.Encoding.Default)
                Dim data() As String

                While Not sr.EndOfStream
                    data = sr.ReadLine().Split(" ")
                    If data.Length = 2 Then
                        n = expV.Length
                        ReDim Preserve expV(n), expT(n)
                        expV(n) = data(0)
                        expT(n) = data(1)
                    End If
                End While

            End Using
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Function getEmoText(ByVal value As Byte) As String
        Dim i As Integer = Array.IndexOf(expV, value)
        If i >= 0 Then
            Return expT(i)
        Else
            Return "未知"
        End If
    End Function

    Public Shared Function ReplaceEmo(ByVal text As String) As String
        Dim n As Integer = 0
        Dim c As Byte
        n = text.IndexOf(Chr(20), n)
        Try
            While n >= 0
                c = AscW(text.Substring(n + 1, 1))
                text = text.Replace(text.Substring(n, 2), "[表情=" & getEmoText(c) & "]")
                n = text.IndexOf(Chr(20), n)
            End While

        Catch ex As Exception

        End Try

        Return text
    End Function

End Class
