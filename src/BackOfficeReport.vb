Namespace POSBackOfficeReport
    Public Module BackOfficeReport

        'The texts of one page (fileNameID) from the language file in myDir
        Public Function GetLanguageDataTable(ByVal myDir As String, ByVal langFileName As String, ByVal fileNameID As Integer, ByVal langID As Integer) As DataTable
            Dim ds As New DataSet
            ds.ReadXml(IO.Path.Combine(myDir, langFileName))
            ' Keeps only the rows of the file's first table whose FileNameID equals the page
            ' number, and ToTable copies them into a standalone table.
            Return New DataView(ds.Tables(0), "FileNameID = '" & fileNameID & "'", "", DataViewRowState.CurrentRows).ToTable()
        End Function

        Public Function GetLanguageText(ByVal dtLangData As DataTable, ByVal textID As Integer, ByVal langColumnName As String, ByVal defaultText As String) As String
            ' If several rows share the TextID, the first one wins. With none, defaultText comes
            ' back, though a missing langColumnName would still throw on the indexer below.
            Dim rows() As DataRow = dtLangData.Select("TextID = '" & textID & "'")
            If rows.Length = 0 Then
                Return defaultText
            End If
            Return rows(0)(langColumnName).ToString
        End Function
    End Module
End Namespace
