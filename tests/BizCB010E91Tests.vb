''' <summary>
''' Tests BizCB010E91, whose DataRetrieve fills several tables from one parameter set and whose
''' DataUpdate saves the TA_CB947 details. AddCodes seeds brand B1, styles ST100 and ST200, two
''' code-type 0120 codes and one 0009 code, and empties TA_CB947. The tests check each loaded table,
''' the counts of rows written and the answers of the two GetValue tags.
''' </summary>
Public Class BizCB010E91Tests

    Private Shared Function Load(styleNo As String) As DataSet
        Dim ds As New DataSet()
        Call New BizCB010E91().DataRetrieve(ds, Parms("P_BRAND", "B1", "P_SEASON_YEAR", "2026", "P_SEASON", "S", "P_STYLE_NO", styleNo))
        Return ds
    End Function

    Private Shared Sub AddCodes()
        Clear("TA_CC020", "TA_CC040", "TA_CC011", "TA_CB947")
        Execute("INSERT INTO TA_CC020 (BRAND, BRAND_NAME) VALUES (:P_BRAND, :P_BRAND_NAME)", "P_BRAND", "B1", "P_BRAND_NAME", "Brand 1")
        For Each styleNo As String In {"ST100", "ST200"}
            Execute("INSERT INTO TA_CC040 (BRAND, STYLE_NO) VALUES (:P_BRAND, :P_STYLE_NO)", "P_BRAND", "B1", "P_STYLE_NO", styleNo)
        Next
        For Each code As String() In {({"0120", "1"}), ({"0120", "2"}), ({"0009", "3"})}
            Execute("INSERT INTO TA_CC011 (CODE_TYPE, CODE, NAME) VALUES (:P_CODE_TYPE, :P_CODE, :P_CODE)", "P_CODE_TYPE", code(0), "P_CODE", code(1))
        Next
    End Sub

    <Fact>
    Public Sub DataRetrieveFillsEveryNodeAndDataUpdateSavesTheDetails()
        AddCodes()
        Dim ds As DataSet = Load("ST1")
        Assert.Equal("Brand 1", CStr(Assert.Single(ds.Tables("TA_CC020").Rows.Cast(Of DataRow)())("BRAND_NAME")))
        ' Only the two code-type 0120 codes are expected; the 0009 code is left out.
        Assert.Equal(2, ds.Tables("LOSS_GB").Rows.Count)
        ' With P_STYLE_NO "ST1" only ST100 is expected, while the later load with "" returns both
        ' styles.
        Assert.Equal("ST100", CStr(Assert.Single(ds.Tables("StyleTemp").Rows.Cast(Of DataRow)())("STYLE_NO")))
        Dim details As DataTable = ds.Tables("TA_CB947")
        For Each styleNo As String In {"ST100", "ST200"}
            AddRow(details, "BRAND", "B1", "SEASON", "S", "SEASON_YEAR", "2026", "STYLE_NO", styleNo, "LOSS_GB", "1", "DC_RATE", 1.5D, "FDATE", "20260101")
        Next
        Assert.Equal(2, New BizCB010E91().DataUpdate(ds))

        ds = Load("")
        Assert.Equal(2, ds.Tables("StyleTemp").Rows.Count)
        details = ds.Tables("TA_CB947")
        details.Rows(0)("DC_RATE") = 2.5D
        details.Rows(1).Delete()
        AddRow(details, "BRAND", "B1", "SEASON", "S", "SEASON_YEAR", "2026", "STYLE_NO", "ST100", "LOSS_GB", "2", "FDATE", "20260101")
        ' Three writes: the DC_RATE update, the delete of the second detail and the new LOSS_GB 2
        ' row.
        Assert.Equal(3, New BizCB010E91().DataUpdate(ds))

        ' Sorted by LOSS_GB, so saved(0) is the edited LOSS_GB 1 row and saved(1) is the added
        ' one; both being ST100 shows the deleted row was the ST200 one.
        Dim saved As DataRow() = Load("").Tables("TA_CB947").Select("", "LOSS_GB")
        Assert.Equal({"ST100", "ST100"}, saved.Select(Function(r) CStr(r("STYLE_NO"))))
        Assert.Equal(2.5D, CDec(saved(0)("DC_RATE")))
    End Sub

    <Fact>
    Public Sub GetValueChecksAStyleAndALossType()
        AddCodes()
        Dim biz As New BizCB010E91()
        ' 품번유무 gives "1" only for an existing style: "ST1" gives "0" here, although it matched
        ' ST100 in DataRetrieve.
        Assert.Equal("1", biz.GetValue("품번유무", Parms("P_BRAND", "B1", "P_STYLE_NO", "ST100")))
        Assert.Equal("0", biz.GetValue("품번유무", Parms("P_BRAND", "B1", "P_STYLE_NO", "ST1")))
        ' 구분체크 gives "1" for a code-type 0120 code; "3" exists only as a 0009 code and gives "0".
        Assert.Equal("1", biz.GetValue("구분체크", Parms("P_LOSS_GB", "2")))
        Assert.Equal("0", biz.GetValue("구분체크", Parms("P_LOSS_GB", "3")))
    End Sub

End Class
