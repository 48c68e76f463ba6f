Namespace POSDBSQLFront
    Public Module POSUtilSQL
        Public Function GetServerCurrentDateTime(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection) As DateTime
            ' The time comes from the database server's clock through NOW(), not from this
            ' machine's clock.
            Return CDate(dbUtil.List("SELECT NOW()", objCnn, Nothing).Rows(0)(0))
        End Function
    End Module
End Namespace
