'A caller of dClass: goes once through each job on a table of its own (settings in App.config)
Module Program

    Sub Main()
        Dim Db As New dClass.dCommon
        Dim dSet As DataSet
        Dim dTbl As DataTable

        ' Dropping first lets the demo run again; without it Create Table fails on a Parts table
        ' left by an earlier run, and database errors reach the caller.
        Db.ExecuteQuery("Drop Table If Exists Parts")
        Console.WriteLine("ExecuteQuery (create table): " & Db.ExecuteQuery("Create Table Parts (PartNo Integer Primary Key, Name Varchar(40))"))

        ' Selecting from the empty table gives the DataSet a table named Parts with the columns
        ' PartNo and Name, so Rows.Add takes values in that order.
        dSet = Db.OpenDataSet("Parts", "Select * From Parts")
        dSet.Tables("Parts").Rows.Add(1, "Bolt")
        dSet.Tables("Parts").Rows.Add(2, "Nut")
        dSet.Tables("Parts").Rows.Add(3, "Washer")
        ' The DataSet's table carries the database table's name, so the three added rows are
        ' written to Parts without a query.
        Db.UpdateDataSet(dSet)
        Console.WriteLine("OpenDataSet + UpdateDataSet, rows read back: " & Db.OpenDataSet("Select * From Parts").Tables(0).Rows.Count)

        ' With PartNo 1 to 3 stored, this prints 4, then 3, then 2 for PartNo > 1, then Bolt.
        Console.WriteLine("GetNextAutoNo: " & Db.GetNextAutoNo("Parts", "PartNo"))
        Console.WriteLine("GetRecordCount: " & Db.GetRecordCount("Parts", "PartNo"))
        Console.WriteLine("GetRecordCount (PartNo > 1): " & Db.GetRecordCount("Parts", "PartNo", "PartNo > 1"))
        Console.WriteLine("ExecuteScalar (first name): " & Db.ExecuteScalar("Select Name From Parts Order By PartNo"))

        dTbl = Db.OpenDataSet("Parts", "Select * From Parts Order By PartNo").Tables("Parts")
        ' Row 0 is PartNo 1 because of the Order By, so the next line prints Hex Bolt.
        dTbl.Rows(0)("Name") = "Hex Bolt"
        Db.UpdateDataTable(dTbl)
        Console.WriteLine("UpdateDataTable, first name now: " & Db.ExecuteScalar("Select Name From Parts Order By PartNo"))

        dTbl = Db.GetEmptyTable("Parts")
        Console.WriteLine("GetEmptyTable: " & dTbl.TableName & ", " & dTbl.Columns.Count & " columns, " & dTbl.Rows.Count & " rows")

        ' DeleteRecord takes a select of the rows to remove and DeleteRecords a delete statement;
        ' after both, only PartNo 3 is left, so the count is 1.
        Console.WriteLine("DeleteRecord (PartNo 1): " & Db.DeleteRecord("Select * From Parts Where PartNo = 1"))
        Console.WriteLine("DeleteRecords (PartNo 2): " & Db.DeleteRecords("Delete From Parts Where PartNo = 2"))
        Console.WriteLine("GetRecordCount after deletes: " & Db.GetRecordCount("Parts", "PartNo"))
    End Sub

End Module
