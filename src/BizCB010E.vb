' Three business classes each tie one table (TA_CB010, TA_CB020, TA_CB030) to the BusinessBase
' load-and-save cycle. DataRetrieve runs a query stored in the project resources and fills the
' caller's DataSet under the class's table name. InitDataUpdate later hands that same name and a
' column list back to the base class, which uses them to write changed rows. The first two classes
' also offer GetKeyCheck, which runs a resource query with key values and returns its single
' result as an integer.
Imports VelteVik.Framework
Imports VelteVik.Framework.Func
Imports VelteVik.Framework.Data
Imports VelteVik.Framework.Types

Imports VelteVik.Dev.Base

Public Class BizCB010E10
	Inherits BusinessBase

    ''' <summary>
    ''' Serves as both the DataSet table name in DataRetrieve and the update target in
    ''' InitDataUpdate, so the load and the save always use the same name.
    ''' </summary>
    Private _DefaultTableName As String = "TA_CB010"
    ''' <summary>
    ''' Passed as sourceColumns in InitDataUpdate. The names are plain text, so a renamed table
    ''' column must also be renamed here.
    ''' </summary>
    Private _SourceColumns As String = "BRAND,PART_DIV,APPLY_TDATE,APPLY_FDATE,STOCK_RETURN_DAY, CREDIT_ADJUST_DAY,LAST_RECEIPT_NOTICE_DAY,LAST_RECEIPT_PAY_DAY,LAST_CLOSE_CONSULT_DAY,INPUT_DATE,INPUT_EMP_NO,UPDATE_DATE,UPDATE_EMP_NO "
    
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Returns whatever dbAgent.FillDataSet returns. The caller's dbparms must carry every
    ''' parameter the CB010E10_Master resource query refers to.
    ''' </summary>
    Public Overrides Function DataRetrieve(ByVal ds As System.Data.DataSet, ByVal dbparms As VelteVik.Framework.Data.DBParameterCollection) As Integer
        Dim strQuery As String = My.Resources.Resources.CB010E10_Master
        Return dbAgent.FillDataSet(strQuery, dbparms, ds, _DefaultTableName)
    End Function

    ''' <summary>
    ''' The base class calls this to learn which DataSet table to read and which database table and
    ''' columns to write. All three values come from the fields above.
    ''' </summary>
    Protected Overrides Sub InitDataUpdate(ByRef dataTableName As String, ByRef sourceTableName As String, ByRef sourceColumns As String)
        dataTableName = _DefaultTableName
        sourceTableName = _DefaultTableName
        sourceColumns = _SourceColumns
    End Sub

    Private Sub Biz_BeforeUpdate(ByVal source As Object, ByVal e As VelteVik.Framework.Data.BeforeUpdateEventArgs) Handles MyBase.BeforeUpdate
    End Sub

    Private Sub Biz_AfterUpdate(ByVal source As Object, ByVal e As VelteVik.Framework.Data.AfterUpdateEventArgs) Handles MyBase.AfterUpdate
    End Sub

    Protected Overrides Sub BatchDataRowUpdating(ByVal e As System.Data.Common.RowUpdatingEventArgs)
        'if you want to custom with datrow when update data
    End Sub
    '체크키
    Public Function GetKeyCheck(ByVal strPartDiv As String, ByVal strBrand As String, ByVal strFDate As String, ByVal strTDate As String) As Integer
        Dim strQuery As String = My.Resources.Resources.CB010E10_GetKeyCheck
        Dim dbparams As DBParameterCollection = New DBParameterCollection

        dbparams.Add("P_PART_DIV", strPartDiv)
        dbparams.Add("P_BRAND", strBrand)
        dbparams.Add("P_FDATE", strFDate)
        dbparams.Add("P_TDATE", strTDate)

        Return CInt(NVL(dbAgent.GetValue(strQuery, dbparams), 0))
    End Function
End Class

Public Class BizCB010E20
    Inherits BusinessBase

    Private _DefaultTableName As String = "TA_CB020"
	Private _SourceColumns As String = "PART_DIV,BRAND,INTEREST_GB,APPLY_FDATE,APPLY_TDATE,INTEREST_APPLY_GB,INTEREST_RATE,INPUT_DATE,INPUT_EMP_NO,UPDATE_DATE,UPDATE_EMP_NO"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function DataRetrieve(ByVal ds As System.Data.DataSet, ByVal dbparms As VelteVik.Framework.Data.DBParameterCollection) As Integer
        Dim strQuery As String = My.Resources.Resources.CB010E20_Master
        Return dbAgent.FillDataSet(strQuery, dbparms, ds, _DefaultTableName)
    End Function

    Protected Overrides Sub InitDataUpdate(ByRef dataTableName As String, ByRef sourceTableName As String, ByRef sourceColumns As String)
        dataTableName = _DefaultTableName
        sourceTableName = _DefaultTableName
        sourceColumns = _SourceColumns
    End Sub

    Private Sub Biz_BeforeUpdate(ByVal source As Object, ByVal e As VelteVik.Framework.Data.BeforeUpdateEventArgs) Handles MyBase.BeforeUpdate
    End Sub

    Private Sub Biz_AfterUpdate(ByVal source As Object, ByVal e As VelteVik.Framework.Data.AfterUpdateEventArgs) Handles MyBase.AfterUpdate
    End Sub

    Protected Overrides Sub BatchDataRowUpdating(ByVal e As System.Data.Common.RowUpdatingEventArgs)
        'if you want to custom with datrow when update data
    End Sub
    '체크키
    Public Function GetKeyCheck(ByVal strPartDiv As String, ByVal strBrand As String, ByVal strInterstGb As String, ByVal strFDate As String) As Integer
        Dim strQuery As String = My.Resources.Resources.CB010E20_GetkeyCheck
        Dim dbparams As DBParameterCollection = New DBParameterCollection

        dbparams.Add("P_BRAND", strBrand)
        dbparams.Add("P_PART_DIV", strPartDiv)
        dbparams.Add("P_INTEREST_GB", strInterstGb)
        dbparams.Add("P_APPLY_FDATE", strFDate)

        Return CInt(NVL(dbAgent.GetValue(strQuery, dbparams), 0))
    End Function
End Class

Public Class BizCB010E30
    Inherits BusinessBase

    Private _DefaultTableName As String = "TA_CB030"
	''' <summary>
	''' Names the columns written to TA_CB030 through InitDataUpdate. Unlike the other two classes,
	''' this one offers no GetKeyCheck.
	''' </summary>
	Private _SourceColumns As String = " BRAND,PART_DIV,DEMAND_YYMM,DEMAND_GB,DEMAND_SEQ,INTEREST_CALC_BDATE,LOAN_BDATE,INPUT_DATE,INPUT_EMP_NO,UPDATE_DATE,UPDATE_EMP_NO,UNCOLLECT_AMT_APPLY_BDATE"

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Loads the CB010E30_Master query into ds under TA_CB030, the same name InitDataUpdate returns
    ''' below.
    ''' </summary>
    Public Overrides Function DataRetrieve(ByVal ds As System.Data.DataSet, ByVal dbparms As VelteVik.Framework.Data.DBParameterCollection) As Integer
        Dim strQuery As String = My.Resources.Resources.CB010E30_Master
        Return dbAgent.FillDataSet(strQuery, dbparms, ds, _DefaultTableName)
    End Function

    Protected Overrides Sub InitDataUpdate(ByRef dataTableName As String, ByRef sourceTableName As String, ByRef sourceColumns As String)
        dataTableName = _DefaultTableName
        sourceTableName = _DefaultTableName
        sourceColumns = _SourceColumns
    End Sub

    Private Sub Biz_BeforeUpdate(ByVal source As Object, ByVal e As VelteVik.Framework.Data.BeforeUpdateEventArgs) Handles MyBase.BeforeUpdate
    End Sub

    Private Sub Biz_AfterUpdate(ByVal source As Object, ByVal e As VelteVik.Framework.Data.AfterUpdateEventArgs) Handles MyBase.AfterUpdate
    End Sub

    Protected Overrides Sub BatchDataRowUpdating(ByVal e As System.Data.Common.RowUpdatingEventArgs)
        'if you want to custom with datrow when update data
    End Sub
End Class
