' Wraps one OleDb connection, one command and one data adapter, all created by OpenDataBase, which
' must run before any other method. The adapter uses that same command for selects and inserts, so
' each call overwrites its CommandText. The batch overloads send Begin, Commit and Rollback
' Transaction as plain SQL text through that command. Failures come back as a new plain Exception
' carrying only the original message.
Imports System.Data.OleDb
Public Class OLEDB_IOAccess
    Private DataCnn As OleDbConnection
    Private DataCmd As OleDbCommand
    Private DataAdp As OleDbDataAdapter

    Public Function OpenDataBase(ByVal ConnStr As String) As Boolean
        Try
            DataCnn = New OleDbConnection(ConnStr)
            DataCmd = New OleDbCommand()
            DataAdp = New OleDbDataAdapter()

            DataCnn.Open()

            DataCmd.Connection = DataCnn
            DataCmd.CommandType = CommandType.Text
            ' Both adapter slots point to the one shared command, so QueryData and InsertData must
            ' not overlap.
            DataAdp.InsertCommand = DataCmd
            DataAdp.SelectCommand = DataCmd

            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Sub CloseConn()
        DataCnn.Close()
    End Sub

    Public Function QueryData(ByVal strSQL As String) As DataSet
        Dim DatSet As DataSet = New DataSet()
        Try
            DataCmd.CommandText = strSQL
            ' Fill places the first result table in the DataSet under the adapter's default name.
            DataAdp.Fill(DatSet)
            Return DatSet
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Function QueryData(ByVal SQLs() As String) As DataSet
        Dim DatSet As DataSet = New DataSet()
        Try
            For Each strSQL As String In SQLs
                ' Results whose tables share a name are merged into one table rather than kept
                ' side by side.
                DatSet.Merge(QueryData(strSQL))
            Next
            Return DatSet
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Function InsertData(ByVal strSQL As String) As Boolean
        Try
            DataCmd.CommandText = strSQL
            DataCmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    'SQLs包含Transaction SQL语句
    Public Function InsertData(ByVal SQLs() As String) As Integer
        Dim i As Integer
        Try
            Call InsertData("Begin Transaction")
            For i = 0 To SQLs.Length - 1
                ' Empty entries are skipped but still counted, so {"A","","B"} returns 3.
                If SQLs(i) <> "" Then
                    If Not InsertData(SQLs(i)) Then Return 0
                End If
            Next
            Call InsertData("Commit Transaction")
            Return SQLs.Length
        Catch ex As Exception
            ' Rollback runs on the same connection before the error is rethrown.
            InsertData("Rollback Transaction")
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Function InsertData(ByVal SQLs As ArrayList) As Integer
        Dim i As Integer
        Try
            Call InsertData("Begin Transaction")
            For i = 0 To SQLs.Count - 1
                ' ArrayList items are Object, so this comparison and the call below bind late.
                If SQLs(i) <> "" Then
                    If InsertData(SQLs(i)) = False Then Return 0
                End If
            Next
            Call InsertData("Commit Transaction")
            Return SQLs.Count
        Catch ex As Exception
            InsertData("Rollback Transaction")
            Throw New Exception(ex.Message)
        End Try
    End Function
End Class
