Imports VelteVik.Framework.Data

''' <summary>Does what a screen does with BizCB010E90: saves two rows of a user, loads them back and prints them.</summary>
Module Program

    Sub Main()
        Dim biz As New BizCB010E90()
        Dim parms As New DBParameterCollection()
        parms.Add("P_USER_ID", "EXAMPLE")

        ' Start from an empty list: delete what an earlier run saved.
        Dim ds As New DataSet()
        biz.DataRetrieve(ds, parms)
        Dim table As DataTable = ds.Tables("TA_CB900")
        For Each row As DataRow In table.Rows
            row.Delete()
        Next
        table.Rows.Add("EXAMPLE", "20270101", "20270101", "20270131", Now, "EMP01")
        table.Rows.Add("EXAMPLE", "20270201", "20270201", "20270228", Now, "EMP01")
        biz.DataUpdate(ds)

        ds = New DataSet()
        Console.WriteLine("{0} rows of user EXAMPLE in TA_CB900:", biz.DataRetrieve(ds, parms))
        For Each row As DataRow In ds.Tables("TA_CB900").Rows
            Console.WriteLine("{0} {1}: {2} - {3}", row("USER_ID"), row("IO_DATE"), row("PERMISSION_DATE_FR"), row("PERMISSION_DATE_TO"))
        Next
    End Sub

End Module
