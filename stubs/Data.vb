' Stand-in for the VelteVik framework: parameters, update events and the DBAgent, which runs SQL on
' MariaDB through MySqlConnector. Oracle-style binds (:P_NAME) are passed as named parameters.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports MySqlConnector

Namespace VelteVik.Framework.Data

    Public Class DBParameter

        Public ReadOnly Property Name As String
        Public Property Value As Object

        Public Sub New(name As String, value As Object)
            Me.Name = name
            Me.Value = value
        End Sub

    End Class

    ''' <summary>An output parameter: Value holds what the procedure returned once ExecuteSQL has run.</summary>
    Public Class DataOutParameter
        Inherits DBParameter

        Public ReadOnly Property DbType As DbType
        Public ReadOnly Property Size As Integer

        Public Sub New(name As String, dbType As DbType, size As Integer)
            MyBase.New(name, Nothing)
            Me.DbType = dbType
            Me.Size = size
        End Sub

    End Class

    Public Class DBParameterCollection
        Inherits KeyedCollection(Of String, DBParameter)

        Public Sub New()
            MyBase.New(StringComparer.OrdinalIgnoreCase)
        End Sub

        Public Overloads Sub Add(name As String, value As Object)
            Add(New DBParameter(name, value))
        End Sub

        Protected Overrides Function GetKeyForItem(item As DBParameter) As String
            Return item.Name
        End Function

    End Class

    Public MustInherit Class UpdateEventArgs
        Inherits EventArgs

        Public ReadOnly Property DataTableName As String
        Public ReadOnly Property AddedRows As DataRow()
        Public ReadOnly Property ModifiedRows As DataRow()

        Protected Sub New(dataTableName As String, addedRows As DataRow(), modifiedRows As DataRow())
            Me.DataTableName = dataTableName
            Me.AddedRows = addedRows
            Me.ModifiedRows = modifiedRows
        End Sub

    End Class

    Public Class BeforeUpdateEventArgs
        Inherits UpdateEventArgs

        Public Sub New(dataTableName As String, addedRows As DataRow(), modifiedRows As DataRow())
            MyBase.New(dataTableName, addedRows, modifiedRows)
        End Sub

    End Class

    Public Class AfterUpdateEventArgs
        Inherits UpdateEventArgs

        Public Sub New(dataTableName As String, addedRows As DataRow(), modifiedRows As DataRow())
            MyBase.New(dataTableName, addedRows, modifiedRows)
        End Sub

    End Class

    Public Class DBAgent

        Private _transaction As MySqlTransaction

        Private Shared ReadOnly Property ConnectionString As String
            Get
                Return If(Environment.GetEnvironmentVariable("VELTEVIK_CONNECTION"), "Server=localhost;Database=CBBZ;User ID=cbbz;Password=cbbz")
            End Get
        End Property

        ''' <summary>Fills the table tableName of ds; returns the row count.</summary>
        Public Function FillDataSet(sql As String, parms As DBParameterCollection, ds As DataSet, tableName As String) As Integer
            Return Run(sql, parms, CommandType.Text, Function(command) New MySqlDataAdapter(command).Fill(ds, tableName))
        End Function

        ''' <summary>The first column of the first row, or Nothing when there is none.</summary>
        Public Function GetValue(sql As String, parms As DBParameterCollection, Optional commandType As CommandType = CommandType.Text) As Object
            Return Run(sql, parms, commandType, Function(command) command.ExecuteScalar())
        End Function

        ''' <summary>The first row by column name; empty when there is none.</summary>
        Public Function GetValues(sql As String, parms As DBParameterCollection) As NameValueCollection
            Return Run(sql, parms, CommandType.Text,
                Function(command)
                    Dim values As New NameValueCollection()
                    Using reader As MySqlDataReader = command.ExecuteReader()
                        If reader.Read() Then
                            For i As Integer = 0 To reader.FieldCount - 1
                                values.Add(reader.GetName(i), reader(i).ToString())
                            Next
                        End If
                    End Using
                    Return values
                End Function)
        End Function

        Public Function GetDataTable(sql As String) As DataTable
            Dim table As New DataTable()
            Run(sql, Nothing, CommandType.Text, Function(command) New MySqlDataAdapter(command).Fill(table))
            Return table
        End Function

        ''' <summary>Runs a statement or a stored procedure (PKG.PROC is procedure PROC of database PKG).</summary>
        Public Function ExecuteSQL(sql As String, parms As DBParameterCollection, commandType As CommandType) As Integer
            Return Run(sql, parms, commandType, Function(command) command.ExecuteNonQuery())
        End Function

        ''' <summary>Commits the open transaction; without one, statements have already committed.</summary>
        Public Sub Commit()
            EndTransaction(Sub(transaction) transaction.Commit())
        End Sub

        Public Sub Rollback()
            EndTransaction(Sub(transaction) transaction.Rollback())
        End Sub

        Private Sub EndTransaction(finish As Action(Of MySqlTransaction))
            If _transaction Is Nothing Then Return
            Dim connection As MySqlConnection = _transaction.Connection
            Try
                finish(_transaction)
            Finally
                _transaction = Nothing
                connection.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Writes the added, modified and deleted rows of table to sourceTableName in one transaction,
        ''' only sourceColumns, matched on the table's primary key. AfterUpdate runs before the rows'
        ''' changes are accepted; a Commit or Rollback there ends the transaction.
        ''' </summary>
        Friend Function SaveTable(table As DataTable, sourceTableName As String, sourceColumns As String,
                                  rowUpdating As Action(Of RowUpdatingEventArgs),
                                  beforeUpdate As Action(Of BeforeUpdateEventArgs),
                                  afterUpdate As Action(Of AfterUpdateEventArgs)) As Integer
            Dim columns As String() = sourceColumns.Split(","c).Select(Function(c) c.Trim()).Where(Function(c) c <> "").ToArray()
            Dim keys As String() = Run("SELECT * FROM " & sourceTableName & " WHERE 1 = 0", Nothing, CommandType.Text,
                Function(command) New MySqlDataAdapter(command).FillSchema(New DataTable(), SchemaType.Source)).PrimaryKey.Select(Function(k) k.ColumnName).ToArray()
            Dim keyCondition As String = String.Join(" AND ", keys.Select(Function(k) k & " = :KEY_" & k))
            Dim added As DataRow() = table.Select("", "", DataViewRowState.Added)
            Dim modified As DataRow() = table.Select("", "", DataViewRowState.ModifiedCurrent)
            Dim count As Integer = 0

            Dim connection As New MySqlConnection(ConnectionString)
            connection.Open()
            _transaction = connection.BeginTransaction()
            Try
                beforeUpdate(New BeforeUpdateEventArgs(table.TableName, added, modified))
                For Each statement As (State As DataViewRowState, Sql As String, Type As StatementType) In {
                        (DataViewRowState.Deleted, "DELETE FROM " & sourceTableName & " WHERE " & keyCondition, StatementType.Delete),
                        (DataViewRowState.ModifiedCurrent, "UPDATE " & sourceTableName & " SET " & String.Join(", ", columns.Select(Function(c) c & " = :" & c)) & " WHERE " & keyCondition, StatementType.Update),
                        (DataViewRowState.Added, "INSERT INTO " & sourceTableName & " (" & String.Join(", ", columns) & ") VALUES (:" & String.Join(", :", columns) & ")", StatementType.Insert)}
                    For Each row As DataRow In table.Select("", "", statement.State)
                        Dim parms As New DBParameterCollection()
                        If statement.State <> DataViewRowState.Added Then
                            For Each key As String In keys
                                parms.Add("KEY_" & key, row(key, DataRowVersion.Original))
                            Next
                        End If
                        If statement.State <> DataViewRowState.Deleted Then
                            For Each column As String In columns
                                parms.Add(column, row(column))
                            Next
                        End If
                        count += Run(statement.Sql, parms, CommandType.Text,
                            Function(command)
                                rowUpdating?.Invoke(New RowUpdatingEventArgs(row, command, statement.Type, New DataTableMapping(sourceTableName, table.TableName)))
                                Return command.ExecuteNonQuery()
                            End Function)
                    Next
                Next
                afterUpdate(New AfterUpdateEventArgs(table.TableName, added, modified))
                Commit()
            Catch
                Rollback()
                Throw
            End Try
            table.AcceptChanges()
            Return count
        End Function

        ''' <summary>Runs work on a command for sql; outside a transaction its connection is closed afterwards.</summary>
        Private Function Run(Of T)(sql As String, parms As DBParameterCollection, commandType As CommandType, work As System.Func(Of MySqlCommand, T)) As T
            parms = If(parms, New DBParameterCollection())
            Dim connection As MySqlConnection = If(_transaction?.Connection, New MySqlConnection(ConnectionString))
            Try
                If connection.State <> ConnectionState.Open Then connection.Open()
                Using command As New MySqlCommand(If(commandType = CommandType.Text, Regex.Replace(sql, "(?<![:\w]):(\w+)", "@$1"), sql), connection, _transaction)
                    command.CommandType = commandType
                    For Each parm As DBParameter In parms
                        Dim parameter As New MySqlParameter("@" & parm.Name, If(parm.Value, DBNull.Value))
                        Dim outParameter As DataOutParameter = TryCast(parm, DataOutParameter)
                        If outParameter IsNot Nothing Then
                            parameter.Direction = ParameterDirection.Output
                            parameter.DbType = outParameter.DbType
                            parameter.Size = outParameter.Size
                        End If
                        command.Parameters.Add(parameter)
                    Next
                    Dim result As T = work(command)
                    For Each outParameter As DataOutParameter In parms.OfType(Of DataOutParameter)()
                        outParameter.Value = command.Parameters("@" & outParameter.Name).Value
                    Next
                    Return result
                End Using
            Finally
                If _transaction Is Nothing OrElse connection IsNot _transaction.Connection Then connection.Dispose()
            End Try
        End Function

    End Class

End Namespace
