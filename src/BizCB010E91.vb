' Builds the business-logic tree for this screen, where each node ties a data table name to a SQL
' section read from the SqlCB010E91 resource under that node's name. The "브랜드" node is the single
' root that carries three children: the TA_CB947 detail table, the LOSS_GB lookup and a style
' search. Two further top-level nodes hold only SQL and are reached through the GetValue override,
' which runs their text as a single-value query.
Imports VelteVik.Dev.Base
Imports VelteVik.Framework
Imports VelteVik.Framework.Data
Imports VelteVik.Framework.DataExtension
Public Class BizCB010E91
    Inherits DefaultBusinessProcess

    Protected Overrides Sub InitLogicInfo()
        '-- 최상위 노드는 AddNode를 통해 추가한다.
        '-- 코드조회
        Dim Brand As BusinessNode = New BusinessNode("브랜드")
        AddNode(Brand)
        With Brand
            .DataTableName = "TA_CC020"
            .SourceColumnNames = ""
            ' The section key is the node's Name, so renaming a node also means renaming its
            ' section in the resource.
            .SqlCommandText = SqlResourceManager.GetSqlResource(My.Resources.SqlCB010E91, Brand.Name)
        End With

        Dim Brand_Detail As BusinessNode = New BusinessNode("브랜드디테일")
        ' The two-argument AddNode places the detail node under Brand rather than at the top
        ' level.
        AddNode(Brand, Brand_Detail)
        With Brand_Detail
            .DataTableName = "TA_CB947"
            ' Of all the nodes, only this one names source columns. They are the TA_CB947 columns
            ' listed for this node.
            .SourceColumnNames = "BRAND,SEASON,SEASON_YEAR,STYLE_NO,ITEM_L,ITEM_S,LOSS_GB,DC_RATE,FDATE,TDATE,NOTE,INPUT_DATE,INPUT_EMP_NO,INPUT_IP_ADDRESS,UPDATE_DATE,UPDATE_EMP_NO,UPDATE_IP_ADDRESS,SALE_MONTH"
            .SqlCommandText = SqlResourceManager.GetSqlResource(My.Resources.SqlCB010E91, Brand_Detail.Name)
        End With

        Dim LossGb As BusinessNode = New BusinessNode("구분조회")
        AddNode(Brand, LossGb)
        With LossGb
            .DataTableName = "LOSS_GB"
            .SourceColumnNames = ""
            .SqlCommandText = SqlResourceManager.GetSqlResource(My.Resources.SqlCB010E91, LossGb.Name)
        End With

        Dim StyleTemp As BusinessNode = New BusinessNode("품번검색")
        AddNode(Brand, StyleTemp)
        With StyleTemp
            .DataTableName = "StyleTemp"
            .SourceColumnNames = ""
            .SqlCommandText = SqlResourceManager.GetSqlResource(My.Resources.SqlCB010E91, StyleTemp.Name)
        End With

        Dim StyleYn As BusinessNode = New BusinessNode("품번유무")
        ' This node has no DataTableName set. It holds only the SQL that GetValue looks up by the
        ' tag "품번유무".
        AddNode(StyleYn)
        With StyleYn
            .SqlCommandText = SqlResourceManager.GetSqlResource(My.Resources.SqlCB010E91, "품번유무")
        End With

        Dim ChkLossGb As BusinessNode = New BusinessNode("구분체크")
        AddNode(ChkLossGb)
        With ChkLossGb
            .SqlCommandText = SqlResourceManager.GetSqlResource(My.Resources.SqlCB010E91, "구분체크")
        End With
    End Sub

    Private Sub BizCB010E91_BeforeUpdate(source As Object, e As BeforeUpdateEventArgs) Handles MyBase.BeforeUpdate
        Select Case e.DataTableName.ToUpper()
            Case "테이블명"
                '-- 추가Row (Validation체크 및 마스터 추가내역 제어)
                If e.AddedRows.Length > 0 Then

                End If
        End Select
    End Sub

    '-- <summary>
    '-- 하나의 값만 조회하는 로직 추가 구현
    '-- 사용법) GetValue("구분", 파라미터콜렉션)
    '-- </summary>
    '-- <param name="tagName">구분값</param>
    '-- <param name="parms">SQL파라메타</param>
    '-- <returns></returns>
    '-- <remarks></remarks>
    Public Overrides Function GetValue(tagName As String, parms As DBParameterCollection) As String
        Dim returnValue As String = String.Empty
        Select Case tagName
            Case "품번유무"
                ' The tag, the node name and the resource section are the same literal, so all
                ' three must change together.
                Dim node As BusinessNode = FindNode("품번유무")
                returnValue = DBAgent.GetValue(node.SqlCommandText, parms, CommandType.Text)
            Case "구분체크"
                Dim node As BusinessNode = FindNode("구분체크")
                returnValue = DBAgent.GetValue(node.SqlCommandText, parms, CommandType.Text)
            Case Else
                ' Tags other than the two above keep the base class behaviour.
                returnValue = MyBase.GetValue(tagName, parms)
        End Select
        Return returnValue
    End Function
End Class
