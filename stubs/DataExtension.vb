' Stand-in for the VelteVik framework: a Biz class made of a tree of nodes, each with its own SQL and table.
Imports System.IO
Imports VelteVik.Framework.Data

Namespace VelteVik.Framework.DataExtension

    Public Class BusinessNode

        Public ReadOnly Property Name As String
        Public Property DataTableName As String
        Public Property SourceColumnNames As String
        Public Property SqlCommandText As String
        Friend ReadOnly Property Children As New List(Of BusinessNode)()

        Public Sub New(name As String)
            Me.Name = name
        End Sub

    End Class

    Public MustInherit Class DefaultBusinessProcess

        Protected ReadOnly DBAgent As New VelteVik.Framework.Data.DBAgent()
        Private ReadOnly _rootNodes As New List(Of BusinessNode)()

        Public Event BeforeUpdate(source As Object, e As BeforeUpdateEventArgs)
        Public Event AfterUpdate(source As Object, e As AfterUpdateEventArgs)

        Protected Sub New()
            InitLogicInfo()
        End Sub

        ''' <summary>Builds the node tree.</summary>
        Protected MustOverride Sub InitLogicInfo()

        Protected Sub AddNode(node As BusinessNode)
            _rootNodes.Add(node)
        End Sub

        Protected Sub AddNode(parent As BusinessNode, child As BusinessNode)
            parent.Children.Add(child)
        End Sub

        ''' <summary>The node of that name anywhere in the tree, or Nothing.</summary>
        Protected Function FindNode(name As String) As BusinessNode
            Return AllNodes(_rootNodes).FirstOrDefault(Function(n) n.Name = name)
        End Function

        ''' <summary>Every node, each parent before its children.</summary>
        Private Shared Iterator Function AllNodes(nodes As IEnumerable(Of BusinessNode)) As IEnumerable(Of BusinessNode)
            For Each node As BusinessNode In nodes
                Yield node
                For Each child As BusinessNode In AllNodes(node.Children)
                    Yield child
                Next
            Next
        End Function

        ''' <summary>Fills a table for each node that has a DataTableName; returns the rows filled.</summary>
        Public Overridable Function DataRetrieve(ds As DataSet, parms As DBParameterCollection) As Integer
            Dim count As Integer = 0
            For Each node As BusinessNode In AllNodes(_rootNodes).Where(Function(n) Not String.IsNullOrEmpty(n.DataTableName))
                count += DBAgent.FillDataSet(node.SqlCommandText, parms, ds, node.DataTableName)
            Next
            Return count
        End Function

        ''' <summary>Saves the table of each node that has SourceColumnNames; returns the rows written.</summary>
        Public Overridable Function DataUpdate(ds As DataSet) As Integer
            Dim count As Integer = 0
            For Each node As BusinessNode In AllNodes(_rootNodes).Where(Function(n) Not String.IsNullOrEmpty(n.SourceColumnNames))
                count += DBAgent.SaveTable(ds.Tables(node.DataTableName), node.DataTableName, node.SourceColumnNames, Nothing,
                                           Sub(e) RaiseEvent BeforeUpdate(Me, e), Sub(e) RaiseEvent AfterUpdate(Me, e))
            Next
            Return count
        End Function

        ''' <summary>The scalar of the node named tagName, as a String.</summary>
        Public Overridable Function GetValue(tagName As String, parms As DBParameterCollection) As String
            Return Convert.ToString(DBAgent.GetValue(FindNode(tagName).SqlCommandText, parms))
        End Function

    End Class

    ''' <summary>
    ''' Reads SQL from an XML resource of this form: &lt;sqls&gt;&lt;sql name="NAME"&gt;SQL text&lt;/sql&gt;...&lt;/sqls&gt;.
    ''' </summary>
    Public NotInheritable Class SqlResourceManager

        Public Shared Function GetSqlResource(resource As Byte(), name As String) As String
            Using stream As New MemoryStream(resource)
                Return XDocument.Load(stream).Root.Elements("sql").First(Function(e) e.Attribute("name").Value = name).Value
            End Using
        End Function

    End Class

End Namespace
