Imports System
Imports System.Data
Imports VelteVik.Dev.Base
Imports VelteVik.Framework.Data
Imports VelteVik.Framework

' ######################################################################################################################
'-- <summary>
'-- 비고관리 Biz
'-- Framework V5.0 기준으로 개발되었습니다.
'-- </summary>
' ######################################################################################################################
Public Class BizCB010E82
    Inherits BusinessBase

    ''' <summary>
    ''' This name is also the DataTable name that DataRetrieve fills and both save table names, so
    ''' the table that is filled is the table that is saved.
    ''' </summary>
    Private _DefaultTableName As String = "TA_CB946"
    ''' <summary>
    ''' Only these columns are handed to the base class as the columns to save. Any other column in
    ''' the filled table is left out of the save.
    ''' </summary>
    Private _SourceColumns As String = "BRAND, SEASON,SEASON_YEAR, PART_DIV, PART_NO, SEQ, FDATE, TDATE, NOTE,INPUT_DATE, INPUT_EMP_NO, INPUT_IP_ADDRESS, UPDATE_DATE, UPDATE_EMP_NO, UPDATE_IP_ADDRESS, EXCEPTION_YN"

    '-- <summary>
    '-- 데이터조회 메서드
    '-- </summary>
    '-- <param name="ds">DataSet</param>
    '-- <param name="dbparms">조회조건 DBParameterCollection</param>
    '-- <returns>DB로부터 반환된 Rows count</returns>
    '-- <remarks></remarks>
    Public Overrides Function DataRetrieve(ByVal ds As DataSet, ByVal dbparms As DBParameterCollection) As Integer
        '-- SQL문을 조회한다
        Dim sqlQuery As String = My.Resources.CB010E82_Select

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

    ''' <summary>
    ''' Returns the value CB010E82_GetMaxSeq computes for one brand, season year, season, part
    ''' division and part number. 1 is the NVL fallback, so a key with no value returned starts at
    ''' 1.
    ''' </summary>
    Public Function GetMaxSeq(strBrand As String, strPartDiv As String, strPartNo As String, strSeasonYear As String, strSeason As String) As Integer
        Dim strSql As String = My.Resources.CB010E82_GetMaxSeq
        Dim parms As DBParameterCollection = New DBParameterCollection
        ' Bind names must match those in the resource SQL. They are added in a different order
        ' from the method arguments, and callers must still pass part division before part number.
        parms.Add("P_BRAND", strBrand)
        parms.Add("P_PART_NO", strPartNo)
        parms.Add("P_PART_DIV", strPartDiv)
        parms.Add("P_SEASON_YEAR", strSeasonYear)
        parms.Add("P_SEASON", strSeason)
        Return NVL(Me.dbAgent.GetValue(strSql, parms), 1)
    End Function

    ''' <summary>
    ''' Any exception, including a database error, returns the literal "전체". Callers cannot tell a
    ''' failed lookup from a part with no name.
    ''' </summary>
    Public Function GetPartName(strPartDiv As String, strPartNo As String) As String
        ' This uses Oracle bind syntax against DUAL and runs as inline text, unlike the
        ' resource-based queries in this class.
        Dim strSql As String = "SELECT SF_PART_NAME(:P_PART_DIV,:P_PART_NO) FROM DUAL"
        Dim parms As DBParameterCollection = New DBParameterCollection
        parms.Add("P_PART_DIV", strPartDiv)
        parms.Add("P_PART_NO", strPartNo)
        Try
            Return NVL(Me.dbAgent.GetValue(strSql, parms, CommandType.Text), "전체")
        Catch ex As Exception
            Return "전체"
        End Try
    End Function

    ''' <summary>
    ''' Dates are passed as strings, so their format must match what CB010E82_ChkFromToDate compares
    ''' against. No returned value is read as 0.
    ''' </summary>
    Public Function ChkFromToDate(strBrand As String, strFrDate As String, strToDate As String, strSeq As String, strPartDiv As String, strPartNo As String, strSeasonYear As String, strSeason As String) As Integer
        Dim strSql As String = My.Resources.CB010E82_ChkFromToDate
        Dim parms As DBParameterCollection = New DBParameterCollection
        parms.Add("P_BRAND", strBrand)
        parms.Add("P_FDATE", strFrDate)
        parms.Add("P_TDATE", strToDate)
        parms.Add("P_SEQ", strSeq)
        parms.Add("P_PART_NO", strPartNo)
        parms.Add("P_PART_DIV", strPartDiv)
        parms.Add("P_SEASON_YEAR", strSeasonYear)
        parms.Add("P_SEASON", strSeason)
        Return NVL(Me.dbAgent.GetValue(strSql, parms), 0)
    End Function

    ''' <summary>
    ''' Takes the same key as ChkFromToDate plus SEQ. CB010E82_ChkChangeYn defines what the returned
    ''' number means, and no returned value is read as 0.
    ''' </summary>
    Public Function ChkChangeYn(strBrand As String, strPartDiv As String, strPartNo As String, strSeasonYear As String, strSeason As String, strSeq As String) As Integer
        Dim strSql As String = My.Resources.CB010E82_ChkChangeYn
        Dim parms As DBParameterCollection = New DBParameterCollection
        parms.Add("P_BRAND", strBrand)
        parms.Add("P_PART_NO", strPartNo)
        parms.Add("P_PART_DIV", strPartDiv)
        parms.Add("P_SEASON_YEAR", strSeasonYear)
        parms.Add("P_SEASON", strSeason)
        parms.Add("P_SEQ", strSeq)
        Return NVL(Me.dbAgent.GetValue(strSql, parms), 0)
    End Function

End Class
