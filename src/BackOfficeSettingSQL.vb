Namespace BackOfficeSettingSQL
    Public Module BackOfficeSettingSQL

        ''' <summary>
        ''' A positive settingID returns that one setting whatever settingFor is. Zero or below
        ''' lists every row of settingFor in SettingID order, so (settingFor 3, settingID 0) returns
        ''' all SettingFor 3 rows.
        ''' </summary>
        Public Function ListMemberActivateReNewSetting(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal settingFor As Integer, ByVal settingID As Integer) As DataTable
            If settingID > 0 Then
                Return dbUtil.List("SELECT * FROM MemberActivateReNewSetting WHERE SettingID = @p0", objCnn, Nothing, settingID)
            End If
            Return dbUtil.List("SELECT * FROM MemberActivateReNewSetting WHERE SettingFor = @p0 ORDER BY SettingID", objCnn, Nothing, settingFor)
        End Function

        Public Function AddNewMemberActivateReNewSetting(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTran As MySqlTransaction, ByVal settingFor As Integer, ByVal description As String, ByVal expireDateType As Integer, ByVal expireDateNumber As Integer, ByVal isAtEndOfMonthYear As Integer, ByVal isDefault As Integer, ByVal staffID As Integer, ByVal updateDate As String) As Integer
            Dim dt As DataTable
            ' The insert and LAST_INSERT_ID run in one batch on the same connection and
            ' transaction, so the ID read back is this row's. @p0 to @p7 follow the argument
            ' order.
            dt = dbUtil.List("INSERT INTO MemberActivateReNewSetting (SettingFor, Description, MemberExpireDateType, NumberOfExpireDate, IsAtEndOfMonthYear, IsDefaultSetting, UpdateStaffID, UpdateDate) " &
                "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7); SELECT LAST_INSERT_ID()", objCnn, objTran, settingFor, description, expireDateType, expireDateNumber, isAtEndOfMonthYear, isDefault, staffID, updateDate)
            Return CInt(dt.Rows(0)(0))
        End Function

        Public Sub UpdateMemberActivateReNewSetting(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTran As MySqlTransaction, ByVal settingID As Integer, ByVal description As String, ByVal expireDateType As Integer, ByVal expireDateNumber As Integer, ByVal isAtEndOfMonthYear As Integer, ByVal isDefault As Integer, ByVal staffID As Integer, ByVal updateDate As String)
            ' settingID binds @p0 and is used only in the WHERE clause. SettingFor is not among
            ' the columns set, so an update never moves a setting to another kind.
            dbUtil.sqlExecute("UPDATE MemberActivateReNewSetting SET Description = @p1, MemberExpireDateType = @p2, NumberOfExpireDate = @p3, IsAtEndOfMonthYear = @p4, IsDefaultSetting = @p5, " &
                "UpdateStaffID = @p6, UpdateDate = @p7 WHERE SettingID = @p0", objCnn, objTran, settingID, description, expireDateType, expireDateNumber, isAtEndOfMonthYear, isDefault, staffID, updateDate)
        End Sub

        Public Sub DeleteMemberActivateReNewSettingAllMemberGroup(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTran As MySqlTransaction, ByVal settingID As Integer)
            ' Removes every member-group row of the setting and leaves the setting row itself in
            ' place.
            dbUtil.sqlExecute("DELETE FROM MemberActivateReNewSettingMemberGroup WHERE SettingID = @p0", objCnn, objTran, settingID)
        End Sub

        'One row of values for AddMemberActivateReNewSettingMemberGroup; rows are joined with ", "
        Public Function StringForAddMemberActivateReNewSettingMemberGroup(ByVal settingID As Integer, ByVal memberGroupID As Integer) As String
            ' For example, settingID 12 and memberGroupID -1 give "(12, -1)".
            Return "(" & settingID & ", " & memberGroupID & ")"
        End Function

        Public Sub AddMemberActivateReNewSettingMemberGroup(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTran As MySqlTransaction, ByVal strValues As String)
            ' strValues is appended after VALUES as SQL text, so it must hold one or more rows as
            ' built by StringForAddMemberActivateReNewSettingMemberGroup. An empty string leaves
            ' no rows, and MySQL rejects the statement.
            dbUtil.sqlExecute("INSERT INTO MemberActivateReNewSettingMemberGroup (SettingID, MemberGroupID) VALUES " & strValues, objCnn, objTran)
        End Sub
    End Module
End Namespace
