' Loads and saves TA_CB945 rows through the business base, keyed by user and style number. It adds
' helpers for a sequence value, a user-name lookup and a date-range check.
Imports VelteVik.Framework.Data
Imports VelteVik.Framework
Imports System.Data

Public Class BizCB010E81
    Inherits Dev.Base.BusinessBase

    Private _DefaultTableName As String = "TA_CB945"
    ''' <summary>
    ''' Column list for the base update, joined across two lines. It carries the style, sequence,
    ''' date and note fields plus the audit columns.
    ''' </summary>
    Private _SourceColumns As String = "USER_ID, STYLE_NO, SEQ, FDATE, TDATE, NOTE," & _
                                    "INPUT_DATE, INPUT_EMP_NO, UPDATE_DATE, UPDATE_EMP_NO, DOC_NO"


    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function DataRetrieve(ByVal ds As System.Data.DataSet, ByVal dbparms As VelteVik.Framework.Data.DBParameterCollection) As Integer

        Dim sSelectQuery As String = My.Resources.CB010E81_Select

        Return MyBase.dbAgent.FillDataSet(sSelectQuery, dbparms, ds, _DefaultTableName)

    End Function

    ''' <summary>
    ''' Both the dataset table and the database table are TA_CB945.
    ''' </summary>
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
    ''' Returns the resource query's value for the user and style, or 1 when the query yields none.
    ''' </summary>
    Public Function GetMaxSeq(ByVal strUserId As String, ByVal strStyleNo As String) As Integer
        Dim sSql As String = My.Resources.CB010E81_GetMaxSeq
        Dim oparam As New DBParameterCollection

        oparam.Add("P_USER_ID", strUserId)
        oparam.Add("P_STYLE_NO", strStyleNo)

        Return Func.NVL(dbAgent.GetValue(sSql, oparam), 1)

    End Function

    ''' <summary>
    ''' Unlike the BizCB010E80 lookup, this matches only on USER_ID, not on name, and makes no
    ''' duplicate check. Returns the user name, or NO when the query yields nothing or throws.
    ''' </summary>
    Public Function GetEmpNo(ByVal strUserId As String) As String
        Dim sSql As String = "SELECT USER_NAME FROM ST00400 WHERE USER_ID = :P_USER_ID AND USE_YN = 'Y'"
        Dim oparam As New DBParameterCollection

        oparam.Add("P_USER_ID", strUserId)

        Try
            Return Func.NVL(dbAgent.GetValue(sSql, oparam, CommandType.Text), "NO")
        Catch ex As Exception
            Return "NO"
        End Try


    End Function

    ''' <summary>
    ''' Passes the user, style, both dates and the sequence as text to the resource query. Returns
    ''' its scalar, or 0 when the query yields none.
    ''' </summary>
    Public Function ChkFromToDate(ByVal strUserId As String, ByVal strStyleNo As String, ByVal strFrDate As String, ByVal strToDate As String, ByVal strSeq As String) As Integer
        Dim sSql As String = My.Resources.CB010E81_ChkFromToDate
        Dim oparam As New DBParameterCollection

        oparam.Add("P_USER_ID", strUserId)
        oparam.Add("P_STYLE_NO", strStyleNo)
        oparam.Add("P_FR_DATE", strFrDate)
        oparam.Add("P_TO_DATE", strToDate)
        oparam.Add("P_SEQ", strSeq)

        Return Func.NVL(dbAgent.GetValue(sSql, oparam), 0)

    End Function

End Class
