Imports System
Imports System.Data
Imports VelteVik.Dev.Base
Imports VelteVik.Framework.Data
Imports VelteVik.Framework

' ######################################################################################################################
' '-- <summary>
' '-- Framework V5.0 기준으로 개발되었습니다.
' '-- </summary>
' ######################################################################################################################
Public Class BizCB010E90
    Inherits BusinessBase

    ''' <summary>
    ''' This holds per-user permission date ranges. The name is reused as the DataTable name filled
    ''' by DataRetrieve and as both save table names.
    ''' </summary>
    Private _DefaultTableName As String = "TA_CB900"
    ''' <summary>
    ''' Unlike TA_CB946, no IP address columns are listed, so inputs and updates carry only employee
    ''' number and date.
    ''' </summary>
    Private _SourceColumns As String = "USER_ID, IO_DATE, PERMISSION_DATE_FR, PERMISSION_DATE_TO, INPUT_DATE, INPUT_EMP_NO, UPDATE_DATE, UPDATE_EMP_NO"

    '-- <summary>
    '-- 데이터조회 메서드
    '-- </summary>
    '-- <param name="ds">DataSet</param>
    '-- <param name="dbparms">조회조건 DBParameterCollection</param>
    '-- <returns>DB로부터 반환된 Rows count</returns>
    '-- <remarks></remarks>
    Public Overrides Function DataRetrieve(ByVal ds As DataSet, ByVal dbparms As DBParameterCollection) As Integer
        '-- SQL문을 조회한다
        Dim sqlQuery As String = My.Resources.CB010E90_Select

        '-- Query를 실행하고 그 결과를 DataSet에 Filling한다
        Return Me.dbAgent.FillDataSet(sqlQuery, dbparms, ds, _DefaultTableName)
    End Function

    '-- <summary>
    '-- DB에 적용될 내용을 정의
    '-- </summary>
    '-- <param name="dataTableName">DB 테이블명</param>
    '-- <param name="sourceTableName">테이블 소스명</param>
    '-- <param name="sourceColumns">저장될 칼럼명</param>
    '-- <remarks></remarks>
    Protected Overrides Sub InitDataUpdate(ByRef dataTableName As String, ByRef sourceTableName As String, ByRef sourceColumns As String)
        ' Keep both names equal to the one used in DataRetrieve, so the save works on the table
        ' the fill created.
        dataTableName = _DefaultTableName
        sourceTableName = _DefaultTableName
        sourceColumns = _SourceColumns
    End Sub

#Region "-- 데이터변경 이벤트 처리 --"

    '-- <summary>
    '-- 데이터 변경 이벤트 발생 시, Validation Check 및 필수 부모데이터 추가 시 사용처리
    '-- </summary>
    '-- <param name="source"></param>
    '-- <param name="e"></param>
    '-- <remarks></remarks>
    Private Sub Biz_BeforeUpdate(ByVal source As Object, ByVal e As BeforeUpdateEventArgs) Handles MyBase.BeforeUpdate
    End Sub

    '-- <summary>
    '-- 데이터 변경 이벤트 발생 후, 메세지 변경 및 UI유지를 위한 추가 데이터 사용 처리
    '-- </summary>
    '-- <param name="source"></param>
    '-- <param name="e"></param>
    '-- <remarks></remarks>
    Private Sub Biz_AfterUpdate(ByVal source As Object, ByVal e As AfterUpdateEventArgs) Handles MyBase.AfterUpdate
    End Sub

#End Region

    '-- <summary>
    '-- 일괄적으로 데이터 공백을 트림처리할 경우 사용 (FW기본기능으로 대체됨)
    '-- </summary>
    '-- <param name="e"></param>
    '-- <remarks></remarks>
    Protected Overrides Sub BatchDataRowUpdating(ByVal e As System.Data.Common.RowUpdatingEventArgs)
    End Sub

End Class
