''' <summary>
''' Holds a set of characters read from a file and counts how many characters of a text belong to
''' it. ReadChars joins all lines with no separator and replaces the earlier set. With "a" loaded,
''' "aab" gives 2.
''' </summary>
Public Class HighFreChar
    Private Shared str As String = ""

    Public Shared Sub ReadChars(fileName As String)
        Dim sr As New IO.StreamReader(fileName, System.Text.Encoding.Default)
        str = ""
        While Not sr.EndOfStream
            str &= sr.ReadLine
        End While
        sr.Close()
    End Sub

    Public Shared Function Contains(c As Char) As Boolean
        Return str.Contains(c)
    End Function

    Public Shared Function MatchCount(text As String) As Integer
        Dim result As Integer = 0

        Dim i As Integer
        For i = 0 To text.Length - 1
            If Contains(text(i)) Then
                result += 1
            End If
        Next
        Return result
    End Function

End Class
