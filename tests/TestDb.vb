Imports VelteVik.Dev.Base
Imports VelteVik.Framework.Data

' The tests share one database, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Helpers that set up and read the database that db/start.sh prepares.</summary>
Friend Module TestDb

    Public Sub Clear(ParamArray tables As String())
        For Each table As String In tables
            Execute("DELETE FROM " & table)
        Next
    End Sub

    Public Sub Execute(sql As String, ParamArray nameValues As Object())
        Call New DBAgent().ExecuteSQL(sql, Parms(nameValues), CommandType.Text)
    End Sub

    Public Function Scalar(sql As String, ParamArray nameValues As Object()) As Object
        Return New DBAgent().GetValue(sql, Parms(nameValues))
    End Function

    ''' <summary>What the screen shows: a new DataSet filled by biz with the parameters name, value, ...</summary>
    Public Function Retrieve(biz As BusinessBase, ParamArray nameValues As Object()) As DataSet
        Dim ds As New DataSet()
        biz.DataRetrieve(ds, Parms(nameValues))
        Return ds
    End Function

    ''' <summary>A parameter collection from name, value, name, value, ...</summary>
    Public Function Parms(ParamArray nameValues As Object()) As DBParameterCollection
        Dim collection As New DBParameterCollection()
        For i As Integer = 0 To nameValues.Length - 1 Step 2
            collection.Add(CStr(nameValues(i)), nameValues(i + 1))
        Next
        Return collection
    End Function

    ''' <summary>Adds a row to table, setting the columns given as name, value, name, value, ...</summary>
    Public Function AddRow(table As DataTable, ParamArray nameValues As Object()) As DataRow
        Dim row As DataRow = table.NewRow()
        For i As Integer = 0 To nameValues.Length - 1 Step 2
            row(CStr(nameValues(i))) = nameValues(i + 1)
        Next
        table.Rows.Add(row)
        Return row
    End Function

End Module
