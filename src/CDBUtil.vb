Namespace POSMySQL.POSControl
    Public Class CDBUtil

        Public Function EstablishConnection() As MySqlConnection
            ' The connection string comes from the ConnectionString app setting. The connection is
            ' returned already open, and the caller owns closing it.
            Dim objCnn As New MySqlConnection(ConfigurationManager.AppSettings("ConnectionString"))
            objCnn.Open()
            Return objCnn
        End Function

        'Values are passed as parameters @p0, @p1, ...
        Public Function List(ByVal strSQL As String, ByVal objCnn As MySqlConnection, ByVal objTran As MySqlTransaction, ByVal ParamArray values() As Object) As DataTable
            Dim dt As New DataTable
            ' Fill runs the command on objCnn and leaves an already open connection open. Passing
            ' Nothing for objTran runs it outside any transaction.
            Dim da As New MySqlDataAdapter(MakeCommand(strSQL, objCnn, objTran, values))
            da.Fill(dt)
            Return dt
        End Function

        Public Function sqlExecute(ByVal strSQL As String, ByVal objCnn As MySqlConnection, ByVal objTran As MySqlTransaction, ByVal ParamArray values() As Object) As Integer
            ' Returns the affected row count reported by ExecuteNonQuery.
            Return MakeCommand(strSQL, objCnn, objTran, values).ExecuteNonQuery()
        End Function

        Private Function MakeCommand(ByVal strSQL As String, ByVal objCnn As MySqlConnection, ByVal objTran As MySqlTransaction, ByVal values() As Object) As MySqlCommand
            Dim cmd As New MySqlCommand(strSQL, objCnn, objTran)
            ' Names follow array position, so values(2) binds @p2. With no values, no parameters
            ' are added.
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return cmd
        End Function
    End Class

    ''' <summary>
    ''' Declares no members.
    ''' </summary>
    Public Class FormatClass
    End Class
End Namespace
