''' <summary>
''' Round-trips TA_CB900 rows through BizCB010E90: it saves added rows, reloads them by P_USER_ID,
''' edits one, deletes one and checks the table with direct queries.
''' </summary>
Public Class BizCB010E90Tests

    <Fact>
    Public Sub SavedRowsLoadBackAndChangesAndDeletesReachTheTable()
        Clear("TA_CB900")
        Dim ds As DataSet = Retrieve(New BizCB010E90(), "P_USER_ID", "U90")
        AddRow(ds.Tables("TA_CB900"), "USER_ID", "U90", "IO_DATE", "20260101", "PERMISSION_DATE_FR", "20260101", "PERMISSION_DATE_TO", "20260131")
        AddRow(ds.Tables("TA_CB900"), "USER_ID", "U90", "IO_DATE", "20260201", "PERMISSION_DATE_FR", "20260201", "PERMISSION_DATE_TO", "20260228")
        ' The other user's row counts toward the 3 rows written, but the U90 reload must not
        ' return it.
        AddRow(ds.Tables("TA_CB900"), "USER_ID", "OTHER", "IO_DATE", "20260101")
        Assert.Equal(3, New BizCB010E90().DataUpdate(ds))

        ds = Retrieve(New BizCB010E90(), "P_USER_ID", "U90")
        Dim rows As DataRowCollection = ds.Tables("TA_CB900").Rows
        Assert.Equal(2, rows.Count)
        Assert.Equal("20260131", CStr(rows(0)("PERMISSION_DATE_TO")))
        rows(0)("PERMISSION_DATE_TO") = "20260115"
        rows(1).Delete()
        ' Two writes: the update of the first row and the delete of the second.
        Assert.Equal(2, New BizCB010E90().DataUpdate(ds))

        Assert.Equal("20260115", CStr(Scalar("SELECT PERMISSION_DATE_TO FROM TA_CB900 WHERE USER_ID = :P_USER_ID AND IO_DATE = :P_IO_DATE", "P_USER_ID", "U90", "P_IO_DATE", "20260101")))
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM TA_CB900 WHERE IO_DATE = :P_IO_DATE", "P_IO_DATE", "20260201")))
        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM TA_CB900 WHERE USER_ID = :P_USER_ID", "P_USER_ID", "OTHER")))
    End Sub

End Class
