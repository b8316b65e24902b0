''' <summary>
''' Exercises BizCB010E40 against the TA_CB950 rows it loads and saves and the TA_CB951 rows that
''' its saves add or remove. NewDocs empties both tables and returns an empty TA_CB950 table to
''' fill. Doc adds a brand B1, part-div A row with the given type, due date and sign date. Approved
''' looks for a TA_CB951 row with close date 20260131, which is the due date every test uses. Load
''' passes P_PROC_RESULT: the tests expect "1" to return unsigned rows, "2" signed rows, and "3" and
''' "0" all rows.
''' </summary>
Public Class BizCB010E40Tests

    Private Shared Function Load(procResult As String) As DataSet
        Return Retrieve(New BizCB010E40(), "P_BRAND", "B1", "P_PART_DIV", "A", "P_PROC_RESULT", procResult)
    End Function

    Private Shared Function Doc(ds As DataSet, partNo As String, gbType As String, dueDate As Object, signDate As Object) As DataRow
        Return AddRow(ds.Tables("TA_CB950"), "PART_DIV", "A", "PART_NO", partNo, "BRAND", "B1", "DOC_NUM", "D1", "GB_TYPE", gbType,
                      "DUE_DATE", dueDate, "DOC_LAST_SIGN_DATE", signDate)
    End Function

    ''' <summary>
    ''' Takes the first TA_CB950 row with that PART_NO; with no match, Select returns an empty array
    ''' and the (0) index throws, which fails the test.
    ''' </summary>
    Private Shared Function Row(ds As DataSet, partNo As String) As DataRow
        Return ds.Tables("TA_CB950").Select("PART_NO = '" & partNo & "'")(0)
    End Function

    Private Shared Function Approved(partNo As String) As Boolean
        Return CInt(Scalar("SELECT COUNT(*) FROM TA_CB951 WHERE PART_NO = :P_PART_NO AND CLOSE_DATE = :P_CLOSE_DATE", "P_PART_NO", partNo, "P_CLOSE_DATE", "20260131")) = 1
    End Function

    Private Shared Function NewDocs() As DataSet
        Clear("TA_CB950", "TA_CB951")
        Return Load("0")
    End Function

    <Fact>
    Public Sub LoadsUnsignedSignedOrAllRows()
        Dim ds As DataSet = NewDocs()
        Doc(ds, "P1", "2", "20260131", "20260120")
        ' An empty-string sign date still counts as unsigned, so Load("1") below returns P2.
        Doc(ds, "P2", "2", "20260131", "")
        Call New BizCB010E40().DataUpdate(ds)

        Assert.Equal("P2", CStr(Assert.Single(Load("1").Tables("TA_CB950").Rows.Cast(Of DataRow)())("PART_NO")))
        Assert.Equal("P1", CStr(Assert.Single(Load("2").Tables("TA_CB950").Rows.Cast(Of DataRow)())("PART_NO")))
        Assert.Equal(2, Load("3").Tables("TA_CB950").Rows.Count)
    End Sub

    <Fact>
    Public Sub SavingAddedRowsApprovesOnlySignedRowsOfTypeOne()
        Dim ds As DataSet = NewDocs()
        Doc(ds, "P1", "1", "20260131", "20260120")
        ' Only P1 has both GB_TYPE 1 and a sign date, so only P1 should get an approval row; P3 is
        ' signed but of type 2.
        Doc(ds, "P2", "1", "20260131", DBNull.Value)
        Doc(ds, "P3", "2", "20260131", "20260120")
        Call New BizCB010E40().DataUpdate(ds)

        Assert.Equal(3, CInt(Scalar("SELECT COUNT(*) FROM TA_CB950")))
        Assert.True(Approved("P1"))
        Assert.False(Approved("P2"))
        Assert.False(Approved("P3"))
    End Sub

    <Fact>
    Public Sub SavingModifiedRowsApprovesANewSignDateAndUnapprovesAClearedOne()
        Dim ds As DataSet = NewDocs()
        Doc(ds, "P1", "1", "20260131", DBNull.Value)
        Doc(ds, "P2", "1", "20260131", "20260120")
        Doc(ds, "P3", "2", "20260131", "20260120")
        Call New BizCB010E40().DataUpdate(ds)
        ' Sets up the second save: P2 loses its approval, and P3, a type-2 row, gets one by hand,
        ' so the asserts show which rows the save touches.
        Execute("DELETE FROM TA_CB951 WHERE PART_NO = :P_PART_NO", "P_PART_NO", "P2")
        Execute("INSERT INTO TA_CB951 (BRAND, PART_DIV, PART_NO, CLOSE_DATE) VALUES (:P_BRAND, :P_PART_DIV, :P_PART_NO, :P_CLOSE_DATE)",
                "P_BRAND", "B1", "P_PART_DIV", "A", "P_PART_NO", "P3", "P_CLOSE_DATE", "20260131")

        ds = Load("0")
        Row(ds, "P1")("DOC_LAST_SIGN_DATE") = "20260125"
        ' Changing only MEMO leaves P2 unapproved, so approval follows a sign-date change and not
        ' every modification; P3 keeps its hand-made approval even though its sign date is
        ' cleared.
        Row(ds, "P2")("MEMO") = "memo only"
        Row(ds, "P3")("DOC_LAST_SIGN_DATE") = DBNull.Value
        Call New BizCB010E40().DataUpdate(ds)
        Assert.True(Approved("P1"))
        Assert.False(Approved("P2"))
        Assert.True(Approved("P3"))

        ds = Load("0")
        ' Clearing the sign date of an approved type-1 row must remove its approval and bring it
        ' back among the unsigned rows.
        Row(ds, "P1")("DOC_LAST_SIGN_DATE") = DBNull.Value
        Call New BizCB010E40().DataUpdate(ds)
        Assert.False(Approved("P1"))
        Assert.Equal(1, Load("1").Tables("TA_CB950").Select("PART_NO = 'P1'").Length)
    End Sub

    <Fact>
    Public Sub ANonzeroProcedureCodeFailsTheSaveWithItsTextAndRollsItBack()
        Dim ds As DataSet = NewDocs()
        ' A signed type-1 row with no due date: the save must throw with the procedure's message
        ' text and leave TA_CB950 empty, so the insert is rolled back along with the failed
        ' approval.
        Doc(ds, "P1", "1", DBNull.Value, "20260120")
        Assert.Equal("마감일자의 결재 문서가 없습니다.", Assert.ThrowsAny(Of Exception)(Sub() Call New BizCB010E40().DataUpdate(ds)).Message)
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM TA_CB950")))

        ' Signing a stored row without a due date: its approval fails inside the modified-rows Try.
        Execute("INSERT INTO TA_CB950 (PART_DIV, PART_NO, BRAND, DOC_NUM, GB_TYPE) VALUES ('A', 'P1', 'B1', 'D1', '1')")
        ds = Load("0")
        Row(ds, "P1")("DOC_LAST_SIGN_DATE") = "20260120"
        Assert.ThrowsAny(Of Exception)(Sub() Call New BizCB010E40().DataUpdate(ds))
        ' Load("2") returns only signed rows, so an empty result shows the new sign date was not
        ' kept after the failure.
        Assert.Empty(Load("2").Tables("TA_CB950").Rows)
    End Sub

    <Fact>
    Public Sub GetLookupDataReturnsCodeType0009AsTEMP()
        Clear("TA_CC011")
        ' Code type 0010 is inserted so the test can show it is filtered out; only the 0009 names
        ' A and B should come back.
        For Each code As String() In {({"0009", "1", "A"}), ({"0009", "2", "B"}), ({"0010", "1", "C"})}
            Execute("INSERT INTO TA_CC011 (CODE_TYPE, CODE, NAME) VALUES (:P_CODE_TYPE, :P_CODE, :P_NAME)", "P_CODE_TYPE", code(0), "P_CODE", code(1), "P_NAME", code(2))
        Next
        Dim table As DataTable = New BizCB010E40().GetLookupData()
        Assert.Equal("TEMP", table.TableName)
        ' The names are sorted before comparing because the row order of the lookup is not fixed.
        Assert.Equal({"A", "B"}, table.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("NAME"))).OrderBy(Function(n) n))
    End Sub

End Class
