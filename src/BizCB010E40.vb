' Loads and saves TA_CB950 rows through the business base, and runs an approval or unapproval
' stored procedure for each saved row whose GB_TYPE is "1". DataRetrieve takes the master query
' from resources, narrows it by the P_PROC_RESULT value and fills the dataset. InitDataUpdate
' gives the base update its table name and column list. After the base class saves the rows, the
' AfterUpdate handler walks the modified rows and then the added rows, and picks a procedure by
' whether DOC_LAST_SIGN_DATE holds a value. GetLookupData is a separate read of lookup codes.
Imports VelteVik.Framework.Data
Imports VelteVik.Framework.Core
Imports VelteVik.Framework
Imports System.Data

Public Class BizCB010E40
    Inherits Dev.Base.BusinessBase

    ''' <summary>
    ''' Used as the dataset table name for fills and as both the data and source table for saves. It
    ''' must match the literal "TA_CB950" that Biz_AfterUpdate selects on, or saves go through with
    ''' no procedure calls.
    ''' </summary>
    Private _DefaultTableName As String = "TA_CB950"
    ''' <summary>
    ''' Column list that InitDataUpdate gives to the base update. It covers the document fields plus
    ''' the input and update audit columns.
    ''' </summary>
    Private _SourceColumns As String = "PART_DIV, PART_NO, BRAND, DOC_NUM, GB_TYPE, DUE_DATE, DOC_FIRST_SIGN_DATE, DOC_STOP_DATE, DOC_STOP_MEMO, DOC_PAPER, DOC_LAST_SIGN_DATE, DOC_EMP_ID, MEMO," & _
                "INPUT_DATE, INPUT_EMP_NO, INPUT_IP_ADDRESS, UPDATE_DATE, UPDATE_EMP_NO, UPDATE_IP_ADDRESS "



    Public Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Filters the resource query by P_PROC_RESULT: "2" keeps rows that have a last sign date, "1"
    ''' keeps rows without one, and any other value adds no clause. The added text starts with AND,
    ''' so the resource query has to end inside a WHERE clause. Returns whatever FillDataSet
    ''' returns.
    ''' </summary>
    Public Overrides Function DataRetrieve(ByVal ds As System.Data.DataSet, ByVal dbparms As VelteVik.Framework.Data.DBParameterCollection) As Integer

        Dim sSelectQuery As String = My.Resources.CB010E40_Master

        If dbparms("P_PROC_RESULT").Value.ToString() = "2" Then
            sSelectQuery += " AND DOC_LAST_SIGN_DATE IS NOT NULL"
        ElseIf dbparms("P_PROC_RESULT").Value.ToString() = "1" Then
            sSelectQuery += " AND DOC_LAST_SIGN_DATE IS NULL"
        End If


        ' The filter value is already in the SQL text, so it is taken out of the bind list before
        ' the fill. This changes the caller's collection, which no longer holds P_PROC_RESULT
        ' after the call.
        dbparms.Remove("P_PROC_RESULT")
        Return MyBase.dbAgent.FillDataSet(sSelectQuery, dbparms, ds, _DefaultTableName)

    End Function


    ''' <summary>
    ''' Points both the dataset table and the database table at TA_CB950 with the fixed column list,
    ''' so reads and saves use one table.
    ''' </summary>
    Protected Overrides Sub InitDataUpdate(ByRef dataTableName As String, ByRef sourceTableName As String, ByRef sourceColumns As String)
        dataTableName = _DefaultTableName
        sourceTableName = _DefaultTableName
        sourceColumns = _SourceColumns
    End Sub


    Private Sub Biz_BeforeUpdate(ByVal source As Object, ByVal e As BeforeUpdateEventArgs) Handles MyBase.BeforeUpdate

    End Sub

    ''' <summary>
    ''' Each procedure call is committed on its own. A nonzero P_ERROR_CODE rolls back and
    ''' throws P_ERROR_TEXT, so later rows are skipped and rows already committed stay committed.
    ''' </summary>
    Private Sub Biz_AfterUpdate(ByVal source As Object, ByVal e As AfterUpdateEventArgs) Handles MyBase.AfterUpdate
        ' Shared by every procedure call in the handler and overwritten by each one. They only
        ' decide whether to roll back and throw.
        Dim errcode As Integer = 0
        Dim errtext As String = "성공"

        ' Upper-casing makes the match case-insensitive. Any other table name passes through with
        ' no procedure calls.
        Select Case e.DataTableName.ToUpper()

            Case "TA_CB950"

                '승인로직 추가
                For Each row As DataRow In e.ModifiedRows

                    ' Only rows with GB_TYPE "1" reach the procedures. Rows of other types are
                    ' saved by the base update alone.
                    If row("GB_TYPE") = "1" Then
                        If Func.NVL(row("DOC_LAST_SIGN_DATE").ToString(), "NO") <> "NO" Then

                            ' Any exception from the approval call is passed on to the caller.
                            Try
                                ' Approval runs only when the current date differs from the row's
                                ' original version. Saving an already approved row again with the
                                ' same date calls nothing.
                                If Func.NVL(row("DOC_LAST_SIGN_DATE", DataRowVersion.Current).ToString(), "NO") <> Func.NVL(row("DOC_LAST_SIGN_DATE", DataRowVersion.Original).ToString(), "NO1") Then
                                    Dim oParam0 As DBParameterCollection = New DBParameterCollection

                                    Dim strPkgName0 As String = "PA_CB010E40.SP_APPROVAL_ROW"

                                    ' The same five inputs, with DUE_DATE sent as P_CLOSE_DATE,
                                    ' are built in all four procedure branches. A change to either
                                    ' procedure's signature has to be made in each one.
                                    oParam0.Add("P_PART_DIV", row("PART_DIV"))
                                    oParam0.Add("P_PART_NO", row("PART_NO"))
                                    oParam0.Add("P_BRAND", row("BRAND"))
                                    oParam0.Add("P_CLOSE_DATE", row("DUE_DATE"))
                                    ' When the row has no updating employee, the fallback
                                    ' "CB010E40" is sent in its place.
                                    oParam0.Add("P_UPDATE_EMP_NO", Func.NVL(row("UPDATE_EMP_NO"), "CB010E40"))

                                    ' Output parameters the procedure fills: an Int32 status and
                                    ' up to 500 characters of message text.
                                    Dim outError_Code0 As New DataOutParameter("P_ERROR_CODE", DbType.Int32, 4)
                                    Dim outError_Text0 As New DataOutParameter("P_ERROR_TEXT", DbType.String, 500)
                                    oParam0.Add(outError_Code0)
                                    oParam0.Add(outError_Text0)

                                    MyBase.dbAgent.ExecuteSQL(strPkgName0, oParam0, CommandType.StoredProcedure)

                                    ' A null code falls back to 0 and is read as success, so the
                                    ' row is committed.
                                    errcode = Func.NVL(oParam0("P_ERROR_CODE").Value, 0)
                                    errtext = Func.NVL(oParam0("P_ERROR_TEXT").Value, "")

                                    ' A nonzero code means the procedure failed, so this row's
                                    ' work is undone and the save stops here with its error text.
                                    If errcode <> 0 Then
                                        MyBase.dbAgent.Rollback()
                                        Throw New Exception(errtext)
                                    End If

                                    'SQL Query 실행 후 커밋
                                    MyBase.dbAgent.Commit()
                                End If
                            Catch ex As Exception
                                Throw
                            End Try

                        Else                                            '승인 취소 로직 추가
                            ' Runs for every modified GB_TYPE "1" row without a last sign date,
                            ' whether or not the date was already empty before the edit.
                            Dim oParam0 As DBParameterCollection = New DBParameterCollection
                            Dim strPkgName0 As String = "PA_CB010E40.SP_UNAPPROVAL_ROW"

                            oParam0.Add("P_PART_DIV", row("PART_DIV"))
                            oParam0.Add("P_PART_NO", row("PART_NO"))
                            oParam0.Add("P_BRAND", row("BRAND"))
                            oParam0.Add("P_CLOSE_DATE", row("DUE_DATE"))
                            oParam0.Add("P_UPDATE_EMP_NO", Func.NVL(row("UPDATE_EMP_NO"), "CB010E40"))

                            Dim outError_Code0 As New DataOutParameter("P_ERROR_CODE", DbType.Int32, 4)
                            Dim outError_Text0 As New DataOutParameter("P_ERROR_TEXT", DbType.String, 500)

                            oParam0.Add(outError_Code0)
                            oParam0.Add(outError_Text0)


                            MyBase.dbAgent.ExecuteSQL(strPkgName0, oParam0, CommandType.StoredProcedure)

                            ' Same check as the approval branch: a nonzero code rolls back and
                            ' throws the procedure's text, which ends the loop.
                            errcode = Func.NVL(oParam0("P_ERROR_CODE").Value, 0)
                            errtext = Func.NVL(oParam0("P_ERROR_TEXT").Value, "")

                            If errcode <> 0 Then
                                MyBase.dbAgent.Rollback()
                                Throw New Exception(errtext)
                            End If

                            'SQL Query 실행 후 커밋
                            MyBase.dbAgent.Commit()
                        End If
                    End If
                Next

                ' Added rows are handled only after every modified row succeeds. An error in the
                ' first loop leaves all added rows without procedure calls.
                For Each row As DataRow In e.AddedRows
                    If row("GB_TYPE") = "1" Then

                        ' An added row, which has no original, is approved when its last sign
                        ' date is set. Every other added row goes to the unapproval call.
                        If Func.NVL(row("DOC_LAST_SIGN_DATE").ToString(), "NO") <> "NO" Then

                            '승인로직 추가
                            Dim oParam0 As DBParameterCollection = New DBParameterCollection

                            ' Unlike the modified-row branch, this call does not depend on the
                            ' date having changed.
                            Dim strPkgName0 As String = "PA_CB010E40.SP_APPROVAL_ROW"

                            oParam0.Add("P_PART_DIV", row("PART_DIV"))
                            oParam0.Add("P_PART_NO", row("PART_NO"))
                            oParam0.Add("P_BRAND", row("BRAND"))
                            oParam0.Add("P_CLOSE_DATE", row("DUE_DATE"))
                            oParam0.Add("P_UPDATE_EMP_NO", Func.NVL(row("UPDATE_EMP_NO"), "CB010E40"))

                            Dim outError_Code0 As New DataOutParameter("P_ERROR_CODE", DbType.Int32, 4)
                            Dim outError_Text0 As New DataOutParameter("P_ERROR_TEXT", DbType.String, 500)
                            oParam0.Add(outError_Code0)
                            oParam0.Add(outError_Text0)

                            MyBase.dbAgent.ExecuteSQL(strPkgName0, oParam0, CommandType.StoredProcedure)

                            errcode = Func.NVL(oParam0("P_ERROR_CODE").Value, 0)
                            errtext = Func.NVL(oParam0("P_ERROR_TEXT").Value, "")

                            If errcode <> 0 Then
                                MyBase.dbAgent.Rollback()
                                Throw New Exception(errtext)
                            End If

                            'SQL Query 실행 후 커밋
                            MyBase.dbAgent.Commit()

                        Else                                            '승인 취소 로직 추가

                            ' Uses separate oParam1 variables, but the inputs and error handling
                            ' match the other three branches.
                            Dim oParam1 As DBParameterCollection = New DBParameterCollection
                            Dim strPkgName1 As String = "PA_CB010E40.SP_UNAPPROVAL_ROW"
                            oParam1.Add("P_PART_DIV", row("PART_DIV"))
                            oParam1.Add("P_PART_NO", row("PART_NO"))
                            oParam1.Add("P_BRAND", row("BRAND"))
                            oParam1.Add("P_CLOSE_DATE", row("DUE_DATE"))
                            oParam1.Add("P_UPDATE_EMP_NO", Func.NVL(row("UPDATE_EMP_NO"), "CB010E40"))

                            Dim outError_Code1 As New DataOutParameter("P_ERROR_CODE", DbType.Int32, 4)
                            Dim outError_Text1 As New DataOutParameter("P_ERROR_TEXT", DbType.String, 500)
                            oParam1.Add(outError_Code1)
                            oParam1.Add(outError_Text1)

                            MyBase.dbAgent.ExecuteSQL(strPkgName1, oParam1, CommandType.StoredProcedure)

                            errcode = Func.NVL(oParam1("P_ERROR_CODE").Value, 0)
                            errtext = Func.NVL(oParam1("P_ERROR_TEXT").Value, "")

                            If errcode <> 0 Then
                                MyBase.dbAgent.Rollback()
                                Throw New Exception(errtext)
                            End If
                            'SQL Query 실행 후 커밋
                            MyBase.dbAgent.Commit()
                        End If

                    End If

                Next

        End Select

    End Sub

    Protected Overrides Sub BatchDataRowUpdating(ByVal e As System.Data.Common.RowUpdatingEventArgs)

    End Sub

    ''' <summary>
    ''' Returns code and name pairs of code type '0009' from TA_CC011. The table is renamed to TEMP,
    ''' so callers find it under that name and not the one GetDataTable gives it.
    ''' </summary>
    Public Function GetLookupData() As DataTable

        Dim sSql As String

        sSql = "SELECT CODE, NAME  FROM TA_CC011 WHERE CODE_TYPE = '0009'"

        Dim dt As DataTable = MyBase.dbAgent.GetDataTable(sSql)

        dt.TableName = "TEMP"


        Return dt
    End Function
End Class
