' Loads and saves TA_CB943 rows through the business base, and adds lookups used while editing
' them: a sequence value for a user and work type, a check over part and date bounds, and a user
' search. The search returns a parameter collection whose USER_NAME and USER_ID entries hold
' either the matched values or the markers DUAL or NO.
Imports VelteVik.Framework.Data
Imports VelteVik.Framework
Imports System.Data

Public Class BizCB010E80
    Inherits Dev.Base.BusinessBase

    Private _DefaultTableName As String = "TA_CB943"
    ''' <summary>
    ''' Column list for the base update, joined across lines. It covers the range bounds, status,
    ''' note, document and audit columns.
    ''' </summary>
    Private _SourceColumns As String = "USER_ID, WORK_GB, SEQ, BRAND, SEASON, SEASON_YEAR, PART_DIV_FR, PART_NO_FR," & _
                                    "PART_DIV_TO, PART_NO_TO, FDATE, TDATE, FINISH_YN, NOTE," & _
                                    "INPUT_DATE, INPUT_EMP_NO, UPDATE_DATE, UPDATE_EMP_NO, DOC_NO," & _
                                    "SALE_MONTH_FR,SALE_MONTH_TO,CREDIT_FLAG"


    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function DataRetrieve(ByVal ds As System.Data.DataSet, ByVal dbparms As VelteVik.Framework.Data.DBParameterCollection) As Integer

        Dim sSelectQuery As String = My.Resources.CB010E80_Select

        Return MyBase.dbAgent.FillDataSet(sSelectQuery, dbparms, ds, _DefaultTableName)

    End Function

    Protected Overrides Sub InitDataUpdate(ByRef dataTableName As String, ByRef sourceTableName As String, ByRef sourceColumns As String)
        dataTableName = _DefaultTableName
        sourceTableName = _DefaultTableName
        sourceColumns = _SourceColumns
    End Sub

    Private Sub Biz_BeforeUpdate(ByVal source As Object, ByVal e As BeforeUpdateEventArgs) Handles MyBase.BeforeUpdate
    End Sub

    Private Sub Biz_AfterUpdate(ByVal source As Object, ByVal e As AfterUpdateEventArgs) Handles MyBase.AfterUpdate
    End Sub

    Protected Overrides Sub BatchDataRowUpdating(ByVal e As System.Data.Common.RowUpdatingEventArgs)

    End Sub

    ''' <summary>
    ''' Returns the resource query's value for this user and work type, or 1 when the query yields
    ''' none. For example, a pair with no result gets 1.
    ''' </summary>
    Public Function GetMaxSeq(ByVal strUserId As String, ByVal strWorkGb As String) As Integer
        Dim sSql As String = My.Resources.CB010E80_GetMaxSeq
        Dim oparam As New DBParameterCollection

        oparam.Add("P_USER_ID", strUserId)
        oparam.Add("P_WORK_GB", strWorkGb)

        Return Func.NVL(dbAgent.GetValue(sSql, oparam), 1)

    End Function


    ''' <summary>
    ''' Sends both part bounds, both dates and the sequence, passed as text, to the resource query.
    ''' Returns its scalar, or 0 when the query yields none.
    ''' </summary>
    Public Function ChkFromToDate(ByVal strUserId As String, ByVal strWorkGb As String, ByVal strPartDivFr As String, ByVal strPartNofr As String, ByVal strPartDivTo As String, ByVal strPartNoTo As String, ByVal strFrDate As String, ByVal strToDate As String, ByVal strSeq As String) As Integer
        Dim sSql As String = My.Resources.CB010E80_ChkFromToDate
        Dim oparam As New DBParameterCollection

        oparam.Add("P_USER_ID", strUserId)
        oparam.Add("P_WORK_GB", strWorkGb)
        oparam.Add("P_PART_DIV_FR", strPartDivFr)
        oparam.Add("P_PART_NO_FR", strPartNofr)
        oparam.Add("P_PART_DIV_TO", strPartDivTo)
        oparam.Add("P_PART_NO_TO", strPartNoTo)
        oparam.Add("P_FR_DATE", strFrDate)
        oparam.Add("P_TO_DATE", strToDate)
        oparam.Add("P_SEQ", strSeq)

        Return Func.NVL(dbAgent.GetValue(sSql, oparam), 0)

    End Function

    Public Function GetEmpNo(ByVal strUserId As String) As VelteVik.Framework.Data.DBParameterCollection
        ' Both queries bind P_USER_ID twice, so the input matches either a user ID or a user name
        ' among rows with USE_YN 'Y'.
        Dim sSql As String = "SELECT USER_NAME,USER_ID FROM ST00400 WHERE ( USER_ID = :P_USER_ID OR USER_NAME = :P_USER_ID ) AND USE_YN = 'Y'"
        Dim sSqlCnt As String = "SELECT COUNT(*) FROM ST00400 WHERE (USER_ID = :P_USER_ID OR USER_NAME = :P_USER_ID) AND USE_YN = 'Y'"
        Dim oparam As New DBParameterCollection

        oparam.Add("P_USER_ID", strUserId)
        Dim oControlValues As System.Collections.Specialized.NameValueCollection
        Dim oResparam As New DBParameterCollection
        ' More than one match puts DUAL in both entries and returns without running the detail
        ' query. An empty count falls back to 2, which also takes this path.
        If Func.NVL(dbAgent.GetValue(sSqlCnt, oparam, CommandType.Text), 2) > 1 Then
            oResparam.Add("USER_NAME", "DUAL")
            oResparam.Add("USER_ID", "DUAL")
            Return oResparam
        End If

        Try
            oControlValues = dbAgent.GetValues(sSql, oparam)
            ' No match, or any exception from GetValues, puts NO in both entries. Otherwise every
            ' name/value pair that GetValues returns is copied into the result.
            If oControlValues.Count = 0 Then
                oResparam.Add("USER_NAME", "NO")
                oResparam.Add("USER_ID", "NO")
            Else
                For i As Integer = 0 To oControlValues.Count - 1
                    oResparam.Add(oControlValues.Keys(i), oControlValues(i))
                Next
            End If
            Return oResparam
        Catch ex As Exception
            oResparam.Add("USER_NAME", "NO")
            oResparam.Add("USER_ID", "NO")
            Return oResparam
        End Try
    End Function
End Class
