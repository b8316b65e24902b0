' Loads TA_CB060 rows with a query kept in resources and saves them back through the business base
' with a fixed column list. It also offers a separate scalar check of a date against one demand
' record's key.
Imports VelteVik.Framework.Data
Imports VelteVik.Framework
Imports System.Data

Public Class BizCB010E70
    Inherits Dev.Base.BusinessBase

    Private _DefaultTableName As String = "TA_CB060"
    ''' <summary>
    ''' Column list that InitDataUpdate gives to the base update, including the input and update
    ''' audit columns.
    ''' </summary>
    Private _SourceColumns As String = "BRAND ,PART_DIV ,PART_NO ,DEMAND_GB ,DEMAND_YYMM ,DEMAND_SEQ, FDATE ,TDATE ,INTEREST_CALC_BDATE ,LOAN_BDATE ,UNCOLLECT_AMT_APPLY_BDATE, INPUT_DATE ,INPUT_EMP_NO ,UPDATE_DATE ,UPDATE_EMP_NO"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function DataRetrieve(ByVal ds As System.Data.DataSet, ByVal dbparms As VelteVik.Framework.Data.DBParameterCollection) As Integer

        Dim sSelectQuery As String = My.Resources.CB010E70_Select

        Return MyBase.dbAgent.FillDataSet(sSelectQuery, dbparms, ds, _DefaultTableName)
    End Function

    ''' <summary>
    ''' Both the dataset table and the database table are TA_CB060.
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
    ''' Binds the full demand key (brand, part, demand type, month and sequence) plus one date.
    ''' Returns the resource query's scalar as an Integer, or 0 when the query yields no value. What
    ''' the number counts is set by that query.
    ''' </summary>
    Public Function ChkFromToDate(ByVal strBrand As String, ByVal strPartDiv As String, ByVal strPartNo As String, ByVal strDemandGb As String, ByVal strDemandYymm As String, ByVal intDemandSeq As Integer, ByVal strFtDate As String) As Integer
        Dim sSelectQuery As String = My.Resources.CB010E70_ChkFromToDate
        Dim oParam As DBParameterCollection = New DBParameterCollection

        oParam.Add("P_BRAND", strBrand)
        oParam.Add("P_PART_DIV", strPartDiv)
        oParam.Add("P_PART_NO", strPartNo)
        oParam.Add("P_DEMAND_GB", strDemandGb)
        oParam.Add("P_DEMAND_YYMM", strDemandYymm)
        oParam.Add("P_DEMAND_SEQ", intDemandSeq)
        oParam.Add("P_FT_DATE", strFtDate)

        Return Func.NVL(dbAgent.GetValue(sSelectQuery, oParam), 0)
    End Function
End Class
