' Scratch routines call other helpers. One prints what clsSQL.GetMultiValCond returns for a
' one-row table, and another passes at-sign-delimited strings to clsString.ChangeDime2 and
' discards the result.
Imports System.Reflection
Imports System.Drawing.Printing
Module test

    Public Sub a()

        Dim ds As DataSet = New DataSet
        ds.Tables.Add(New DataTable)
        With ds.Tables(0)
            .Columns.Add("YWH")
            .Columns.Add("YWXH")
            .Rows.Add(.NewRow)
            .Rows(0).Item("YWH") = 1
            .Rows(0).Item("YWXH") = 0
            ' AcceptChanges marks the added row as unchanged before the dataset is passed on.
            .AcceptChanges()
        End With

        Debug.WriteLine(clsSQL.GetMultiValCond(ds, New String() {"YWH", "YWXH"}))

    End Sub

    Sub b()

        Dim c() As String = New String() {"1@11", "2@22", "3@33"}

        Dim sdd As String()() = clsString.ChangeDime2(c, "@")

    End Sub
    Sub c()
        Now.ToLongDateString()
    End Sub
End Module
