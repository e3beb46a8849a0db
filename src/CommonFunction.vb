' Shared helpers: one reads the distinct operator numbers from a user's two feed tables in an
' SQLite file, one opens a path or address with the desktop handler, and one quotes the table
' names used in that SQL. The connection is closed in Finally when it was opened, and whatever was
' read is returned.
Imports System.Data.SQLite

Public Class CommonFunction

    Public Shared Function Get_QCenter_Friends(fileName As String, selfUin As String) As List(Of String)
        Dim connect As SQLiteConnection
        Dim command As SQLiteCommand
        Dim result As New List(Of String)
        Dim value As UInteger
        Try
            connect = New SQLiteConnection("Data Source=" & fileName)
            command = New SQLiteCommand("", connect)
            connect.Open()
            ' Each subquery keeps the row with the highest _id for every opUin, so a number
            ' appears at most once per table. The second table's numbers are appended after the
            ' first, so a number found in both tables is listed twice.
            command.CommandText = "select opUin from " & QuoteName("FriendFeed_" & selfUin) & " where _id in (select max(_id) from " & QuoteName("FriendFeed_" & selfUin) & " group by opUin)"

            Using reader As SQLiteDataReader = command.ExecuteReader()
                While reader.Read
                    value = reader.Item(0)
                    result.Add(value.ToString)
                End While
            End Using

            command.CommandText = "select opUin from " & QuoteName("RemindFeed_" & selfUin) & " where _id in (select max(_id) from " & QuoteName("RemindFeed_" & selfUin) & " group by opUin)"

            Using reader As SQLiteDataReader = command.ExecuteReader()
                While reader.Read
                    value = reader.Item(0)
                    result.Add(value.ToString)
                End While
            End Using

        Catch ex As Exception

        Finally
            If Not connect Is Nothing Then
                If connect.State = System.Data.ConnectionState.Open Then connect.Close()
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Opens a document or a web address with the desktop's own handler. Mono's shell execute
    ''' gives up on a file that is not executable and on an address, so there xdg-open is asked.
    ''' </summary>
    Public Shared Sub OpenWithShell(target As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Process.Start("xdg-open", """" & target & """")
        Else
            Process.Start(target)
        End If
    End Sub

    ''' <summary>
    ''' Wraps a table name in double quotes and doubles any quote inside it, so a"b becomes "a""b".
    ''' Nothing gives an empty quoted name.
    ''' </summary>
    Private Shared Function QuoteName(name As String) As String
        If name Is Nothing Then name = ""
        Return """" & name.Replace("""", """""") & """"
    End Function

End Class
