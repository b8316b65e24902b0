''' <summary>BizCB010E80, E81 and E82: date ranges with sequence numbers, range checks and look-ups.</summary>
Public Class DateRangeTests

    ''' <summary>
    ''' Four users: E02 and E03 share the name Kang, and E04 has USE_YN "N", which GetEmpNo treats
    ''' as not found.
    ''' </summary>
    Private Shared Sub AddUsers()
        Clear("ST00400")
        For Each user As String() In {({"E01", "Hong", "Y"}), ({"E02", "Kang", "Y"}), ({"E03", "Kang", "Y"}), ({"E04", "Yoon", "N"})}
            Execute("INSERT INTO ST00400 (USER_ID, USER_NAME, USE_YN) VALUES (:P_USER_ID, :P_USER_NAME, :P_USE_YN)",
                    "P_USER_ID", user(0), "P_USER_NAME", user(1), "P_USE_YN", user(2))
        Next
    End Sub

    <Fact>
    Public Sub E80SavesLoadsNumbersAndChecksOverlappingRanges()
        Clear("TA_CB943")
        Dim biz As New BizCB010E80()
        ' An empty table gives sequence 1; after one row is saved for U1 and work type 1, it gives
        ' 2.
        Assert.Equal(1, biz.GetMaxSeq("U1", "1"))
        Dim ds As DataSet = Retrieve(New BizCB010E80(), "P_USER_ID", "U1", "P_WORK_GB", "1")
        ' One row for each work type; the reload filtered by P_WORK_GB 1 must return only one of
        ' them.
        For Each workGb As String In {"1", "2"}
            AddRow(ds.Tables("TA_CB943"), "USER_ID", "U1", "WORK_GB", workGb, "SEQ", 1, "PART_DIV_FR", "A", "PART_NO_FR", "P1",
                   "PART_DIV_TO", "A", "PART_NO_TO", "P9", "FDATE", "20260101", "TDATE", "20260131")
        Next
        Call New BizCB010E80().DataUpdate(ds)

        Assert.Single(Retrieve(New BizCB010E80(), "P_USER_ID", "U1", "P_WORK_GB", "1").Tables("TA_CB943").Rows)
        Assert.Equal(2, biz.GetMaxSeq("U1", "1"))
        ' The stored range is 20260101 to 20260131. A range starting 20260120 overlaps it and
        ' gives 1, one starting 20260201 gives 0, and with last argument "1" even the overlapping
        ' range gives 0.
        Assert.Equal(1, biz.ChkFromToDate("U1", "1", "A", "P1", "A", "P9", "20260120", "20260210", "2"))
        Assert.Equal(0, biz.ChkFromToDate("U1", "1", "A", "P1", "A", "P9", "20260201", "20260210", "2"))
        Assert.Equal(0, biz.ChkFromToDate("U1", "1", "A", "P1", "A", "P9", "20260120", "20260210", "1"))
    End Sub

    <Fact>
    Public Sub E80GetEmpNoFindsOneActiveUserByIdOrName()
        AddUsers()
        Dim biz As New BizCB010E80()
        Assert.Equal("Hong", CStr(biz.GetEmpNo("E01")("USER_NAME").Value))
        Assert.Equal("E01", CStr(biz.GetEmpNo("Hong")("USER_ID").Value))
        ' Kang matches two active users, so USER_ID comes back as "DUAL"; an unknown ID and the
        ' inactive E04 both give "NO".
        Assert.Equal("DUAL", CStr(biz.GetEmpNo("Kang")("USER_ID").Value))
        Assert.Equal("NO", CStr(biz.GetEmpNo("E99")("USER_ID").Value))
        Assert.Equal("NO", CStr(biz.GetEmpNo("E04")("USER_NAME").Value))
    End Sub

    <Fact>
    Public Sub E81SavesLoadsNumbersChecksRangesAndFindsUsers()
        Clear("TA_CB945")
        Dim biz As New BizCB010E81()
        Assert.Equal(1, biz.GetMaxSeq("U1", "S1"))
        Dim ds As DataSet = Retrieve(New BizCB010E81(), "P_USER_ID", "U1")
        AddRow(ds.Tables("TA_CB945"), "USER_ID", "U1", "STYLE_NO", "S1", "SEQ", 1, "FDATE", "20260101", "TDATE", "20260131")
        ' The U2 row is saved but must not appear in the U1 reload.
        AddRow(ds.Tables("TA_CB945"), "USER_ID", "U2", "STYLE_NO", "S1", "SEQ", 1, "FDATE", "20260101", "TDATE", "20260131")
        Call New BizCB010E81().DataUpdate(ds)

        Assert.Single(Retrieve(New BizCB010E81(), "P_USER_ID", "U1").Tables("TA_CB945").Rows)
        Assert.Equal(2, biz.GetMaxSeq("U1", "S1"))
        ' A range ending 20260101 touches the stored FDATE of 20260101 and counts as overlapping,
        ' so the boundary is inclusive; a range ending 20251231 gives 0.
        Assert.Equal(1, biz.ChkFromToDate("U1", "S1", "20251201", "20260101", "2"))
        Assert.Equal(0, biz.ChkFromToDate("U1", "S1", "20251201", "20251231", "2"))
        Assert.Equal(0, biz.ChkFromToDate("U1", "S1", "20251201", "20260101", "1"))

        AddUsers()
        ' E81's GetEmpNo returns the name as a String, unlike E80's, whose result is read by
        ' column name.
        Assert.Equal("Hong", biz.GetEmpNo("E01"))
        Assert.Equal("NO", biz.GetEmpNo("E04"))
    End Sub

    <Fact>
    Public Sub E82SavesLoadsNumbersChecksRangesAndChanges()
        Clear("TA_CB946")
        Dim biz As New BizCB010E82()
        Assert.Equal(1, biz.GetMaxSeq("B1", "A", "P1", "2026", "S"))
        Dim ds As DataSet = Retrieve(New BizCB010E82(), "P_BRAND", "B1", "P_SEASON_YEAR", "2026", "P_SEASON", "S")
        For Each season As String In {"S", "F"}
            AddRow(ds.Tables("TA_CB946"), "BRAND", "B1", "SEASON", season, "SEASON_YEAR", "2026", "PART_DIV", "A", "PART_NO", "P1", "SEQ", 1,
                   "FDATE", "20260101", "TDATE", "20260131", "NOTE", "note")
        Next
        Call New BizCB010E82().DataUpdate(ds)

        Assert.Single(Retrieve(New BizCB010E82(), "P_BRAND", "B1", "P_SEASON_YEAR", "2026", "P_SEASON", "S").Tables("TA_CB946").Rows)
        Assert.Equal(2, biz.GetMaxSeq("B1", "A", "P1", "2026", "S"))
        ' A range starting 20260131, the stored TDATE, counts as overlapping; one starting
        ' 20260201 does not.
        Assert.Equal(1, biz.ChkFromToDate("B1", "20260131", "20260228", "2", "A", "P1", "2026", "S"))
        Assert.Equal(0, biz.ChkFromToDate("B1", "20260201", "20260228", "2", "A", "P1", "2026", "S"))
        Assert.Equal(0, biz.ChkFromToDate("B1", "20260131", "20260228", "1", "A", "P1", "2026", "S"))
        ' With one saved season-S row for P1, flag "1" gives 1 and flag "2" gives 0.
        Assert.Equal(1, biz.ChkChangeYn("B1", "A", "P1", "2026", "S", "1"))
        Assert.Equal(0, biz.ChkChangeYn("B1", "A", "P1", "2026", "S", "2"))
    End Sub

    <Fact>
    Public Sub E82GetPartNameNamesThePartOrAll()
        Clear("TA_CC030")
        Execute("INSERT INTO TA_CC030 (PART_DIV, PART_NO, PART_NAME) VALUES (:P_PART_DIV, :P_PART_NO, :P_PART_NAME)", "P_PART_DIV", "A", "P_PART_NO", "P1", "P_PART_NAME", "Seoul")
        Assert.Equal("Seoul", New BizCB010E82().GetPartName("A", "P1"))
        ' A part missing from TA_CC030 gives this fixed text instead of an empty name.
        Assert.Equal("전체", New BizCB010E82().GetPartName("A", "P2"))
    End Sub

End Class
