' Stand-in for the VelteVik framework: the base class of a Biz class that loads and saves one table.
Imports VelteVik.Framework.Data

Namespace VelteVik.Dev.Base

    Public MustInherit Class BusinessBase

        Protected ReadOnly dbAgent As New VelteVik.Framework.Data.DBAgent()

        Public Event BeforeUpdate(source As Object, e As BeforeUpdateEventArgs)
        Public Event AfterUpdate(source As Object, e As AfterUpdateEventArgs)

        ''' <summary>Fills ds from the database with the caller's parameters; returns the row count.</summary>
        Public MustOverride Function DataRetrieve(ds As DataSet, dbparms As DBParameterCollection) As Integer

        ''' <summary>Names the DataSet table to save, its source table and the source columns.</summary>
        Protected MustOverride Sub InitDataUpdate(ByRef dataTableName As String, ByRef sourceTableName As String, ByRef sourceColumns As String)

        ''' <summary>Called for each row just before it is written.</summary>
        Protected Overridable Sub BatchDataRowUpdating(e As System.Data.Common.RowUpdatingEventArgs)
        End Sub

        ''' <summary>Saves the added, modified and deleted rows of the table that InitDataUpdate names.</summary>
        Public Function DataUpdate(ds As DataSet) As Integer
            Dim dataTableName As String = Nothing, sourceTableName As String = Nothing, sourceColumns As String = Nothing
            InitDataUpdate(dataTableName, sourceTableName, sourceColumns)
            Return dbAgent.SaveTable(ds.Tables(dataTableName), sourceTableName, sourceColumns, AddressOf BatchDataRowUpdating,
                                     Sub(e) RaiseEvent BeforeUpdate(Me, e), Sub(e) RaiseEvent AfterUpdate(Me, e))
        End Function

    End Class

End Namespace
