Namespace pRoMiSeUtil
    Public Module pRoMiSeUtil
        Public Function FormatDateTimeForMySQL(ByVal dateValue As DateTime) As String
            ' Invariant culture keeps the pattern's digits and separators fixed, giving MySQL's
            ' DATETIME text in 24-hour time.
            Return dateValue.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
        End Function
    End Module
End Namespace
