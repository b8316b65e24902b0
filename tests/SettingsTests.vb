''' <summary>BizCB010E10, E20, E30 and E70: settings per brand and part division.</summary>
Public Class SettingsTests

    ''' <summary>
    ''' E10 saves through the TA_CB010 table, reloads it, and checks GetKeyCheck, which takes the
    ''' part division before the brand.
    ''' </summary>
    <Fact>
    Public Sub E10SavesLoadsAndChecksItsKey()
        Clear("TA_CB010")
        ' Retrieving first gives a DataSet that already holds a TA_CB010 table with its columns,
        ' so AddRow can set them by name.
        Dim ds As DataSet = Retrieve(New BizCB010E10(), "P_BRAND", "B1", "P_PART_DIV", "A")
        AddRow(ds.Tables("TA_CB010"), "BRAND", "B1", "PART_DIV", "A", "APPLY_FDATE", "20260101", "APPLY_TDATE", "20261231", "STOCK_RETURN_DAY", 10)
        ' This B2 row is saved but must not come back, because the retrieve below filters on
        ' P_BRAND B1 and expects exactly one row.
        AddRow(ds.Tables("TA_CB010"), "BRAND", "B2", "PART_DIV", "A", "APPLY_FDATE", "20260101", "APPLY_TDATE", "20261231")
        Call New BizCB010E10().DataUpdate(ds)

        Dim rows As DataRowCollection = Retrieve(New BizCB010E10(), "P_BRAND", "B1", "P_PART_DIV", "A").Tables("TA_CB010").Rows
        Assert.Equal(1, rows.Count)
        Assert.Equal(10, CInt(rows(0)("STOCK_RETURN_DAY")))
        Dim biz As New BizCB010E10()
        Assert.Equal(1, biz.GetKeyCheck("A", "B1", "20260101", "20261231"))
        ' Only the end date differs from the saved row (20261130 against 20261231), and the result
        ' drops to 0, so the end date is part of the compared key.
        Assert.Equal(0, biz.GetKeyCheck("A", "B1", "20260101", "20261130"))
    End Sub

    <Fact>
    Public Sub E20SavesLoadsAndChecksItsKey()
        Clear("TA_CB020")
        Dim ds As DataSet = Retrieve(New BizCB010E20(), "P_BRAND", "B1", "P_PART_DIV", "A")
        AddRow(ds.Tables("TA_CB020"), "PART_DIV", "A", "BRAND", "B1", "INTEREST_GB", "1", "APPLY_FDATE", "20260101", "INTEREST_RATE", 1.25D)
        Call New BizCB010E20().DataUpdate(ds)

        Dim rows As DataRowCollection = Retrieve(New BizCB010E20(), "P_BRAND", "B1", "P_PART_DIV", "A").Tables("TA_CB020").Rows
        Assert.Equal(1.25D, CDec(rows(0)("INTEREST_RATE")))
        Dim biz As New BizCB010E20()
        Assert.Equal(1, biz.GetKeyCheck("A", "B1", "1", "20260101"))
        ' Only INTEREST_GB differs from the saved row ("2" against "1"), and the result is 0.
        Assert.Equal(0, biz.GetKeyCheck("A", "B1", "2", "20260101"))
    End Sub

    <Fact>
    Public Sub E30SavesLoadsAndFailsOnADuplicateKey()
        Clear("TA_CB030")
        Dim ds As DataSet = Retrieve(New BizCB010E30(), "P_BRAND", "B1", "P_PART_DIV", "A")
        AddRow(ds.Tables("TA_CB030"), "BRAND", "B1", "PART_DIV", "A", "DEMAND_YYMM", "202601", "DEMAND_GB", "1", "DEMAND_SEQ", 1, "LOAN_BDATE", "20260125")
        Call New BizCB010E30().DataUpdate(ds)
        ' Reloading leaves the saved 202601 row unchanged, so the next DataUpdate only inserts the
        ' two rows added below.
        ds = Retrieve(New BizCB010E30(), "P_BRAND", "B1", "P_PART_DIV", "A")
        Assert.Equal("20260125", CStr(ds.Tables("TA_CB030").Rows(0)("LOAN_BDATE")))

        AddRow(ds.Tables("TA_CB030"), "BRAND", "B1", "PART_DIV", "A", "DEMAND_YYMM", "202602", "DEMAND_GB", "1", "DEMAND_SEQ", 1)
        ' This row repeats the saved 202601 key, while the 202602 row above is new.
        AddRow(ds.Tables("TA_CB030"), "BRAND", "B1", "PART_DIV", "A", "DEMAND_YYMM", "202601", "DEMAND_GB", "1", "DEMAND_SEQ", 1)
        Assert.ThrowsAny(Of Exception)(Function() New BizCB010E30().DataUpdate(ds))
        ' The count stays at 1, so the valid 202602 row was not kept either when the duplicate
        ' failed.
        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM TA_CB030")))
    End Sub

    <Fact>
    Public Sub E70SavesLoadsAndChecksADateAgainstItsRange()
        Clear("TA_CB060")
        Dim ds As DataSet = Retrieve(New BizCB010E70(), "P_BRAND", "B1", "P_PART_DIV", "A")
        AddRow(ds.Tables("TA_CB060"), "BRAND", "B1", "PART_DIV", "A", "PART_NO", "P1", "DEMAND_GB", "1", "DEMAND_YYMM", "202601", "DEMAND_SEQ", 1,
               "FDATE", "20260110", "TDATE", "20260120")
        Call New BizCB010E70().DataUpdate(ds)
        Assert.Equal("20260120", CStr(Retrieve(New BizCB010E70(), "P_BRAND", "B1", "P_PART_DIV", "A").Tables("TA_CB060").Rows(0)("TDATE")))

        Dim biz As New BizCB010E70()
        ' ChkFromToDate takes the brand before the part division, the reverse of GetKeyCheck.
        Assert.Equal(1, biz.ChkFromToDate("B1", "A", "P1", "1", "202601", 1, "20260115"))
        Assert.Equal(1, biz.ChkFromToDate("B1", "A", "P1", "1", "202601", 1, "20260110"))
        ' The dates 20260110 and 20260120 both return 1, so both range ends are inclusive, and
        ' 20260121 returns 0.
        Assert.Equal(1, biz.ChkFromToDate("B1", "A", "P1", "1", "202601", 1, "20260120"))
        Assert.Equal(0, biz.ChkFromToDate("B1", "A", "P1", "1", "202601", 1, "20260121"))
    End Sub

End Class
