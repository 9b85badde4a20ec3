'The jobs of dCommon, called as a caller calls them, against the database of example/App.config
Public Class dCommonTests
    Private ReadOnly Db As New dClass.dCommon

    'Makes the table anew, with a row for each name (Id 1, 2, ...)
    Private Sub MakeTable(ByVal TableName As String, ByVal ParamArray Names() As String)
        ' Dropping first makes each test start from only the rows named here, whatever an earlier
        ' run left; t_auto is made twice in one test for this reason.
        Db.ExecuteQuery("Drop Table If Exists " & TableName)
        Db.ExecuteQuery("Create Table " & TableName & " (Id Integer Primary Key, Name Varchar(20))")
        ' The empty table has the columns Id and Name in that order, so names "a", "b" become rows
        ' (1, "a") and (2, "b"); with no names the loop does not run and the table stays empty.
        Dim dTbl As DataTable = Db.GetEmptyTable(TableName)
        For i = 0 To Names.Length - 1
            dTbl.Rows.Add(i + 1, Names(i))
        Next
        ' GetEmptyTable names the DataTable after the database table, so UpdateDataTable needs no
        ' query to know where the rows go.
        Db.UpdateDataTable(dTbl)
    End Sub

    Private Function NamesIn(ByVal TableName As String) As String
        Dim dTbl As DataTable = Db.OpenDataSet("Select Name From " & TableName & " Order By Id").Tables(0)
        ' Joining names in Id order lets a test compare a whole table as one string, such as
        ' "a,B,C".
        Return String.Join(",", dTbl.Rows.Cast(Of DataRow).Select(Function(dRow) dRow("Name")))
    End Function

    <Fact>
    Sub OpenDataSetReadsRows()
        MakeTable("t_open", "a", "b")
        ' The DataSet's table takes the given name Parts although the rows come from t_open;
        ' Rows(1) is the second by Id, "b".
        Assert.Equal("b", CStr(Db.OpenDataSet("Parts", "Select * From t_open Order By Id").Tables("Parts").Rows(1)("Name")))
        Assert.Equal(2, Db.OpenDataSet("Select * From t_open").Tables(0).Rows.Count)
    End Sub

    <Fact>
    Sub OpenDataSetReplacesTableOfSameNameInGivenDataSet()
        MakeTable("t_replace", "a")
        Dim dSet As New DataSet
        dSet.Tables.Add("Parts").Columns.Add("Old")
        ' A DataSet passed in comes back as the same object, with its Parts table replaced, so the
        ' Old column is gone and one row is read.
        Assert.Same(dSet, Db.OpenDataSet("Parts", "Select * From t_replace", dSet))
        Assert.False(dSet.Tables("Parts").Columns.Contains("Old"))
        Assert.Equal(1, dSet.Tables("Parts").Rows.Count)
    End Sub

    <Fact>
    Sub UpdateDataSetSavesAddedChangedAndDeletedRowsPerTableName()
        MakeTable("t_save", "a", "b")
        Dim dSet As DataSet = Db.OpenDataSet("t_save", "Select * From t_save Order By Id")
        dSet.Tables(0).Rows(0)("Name") = "changed"
        dSet.Tables(0).Rows(1).Delete()
        dSet.Tables(0).Rows.Add(3, "added")
        ' The deleted row "b" is gone from the database and the other two rows keep Id order.
        Db.UpdateDataSet(dSet)
        Assert.Equal("changed,added", NamesIn("t_save"))
    End Sub

    <Fact>
    Sub UpdateSavesThroughGivenQuery()
        MakeTable("t_query", "a", "b")
        'Read without a table name, so the DataSet's table is not named after t_query
        Dim dSet As DataSet = Db.OpenDataSet("Select * From t_query Order By Id")
        dSet.Tables(0).Rows(0)("Name") = "c"
        ' The table was read without a name, so the query says which table the change goes to.
        Db.UpdateDataSet(dSet, "Select * From t_query")
        Dim dTbl As DataTable = Db.OpenDataSet("Select * From t_query Order By Id").Tables(0)
        dTbl.Rows(1)("Name") = "d"
        Db.UpdateDataTable(dTbl, "Select * From t_query")
        Assert.Equal("c,d", NamesIn("t_query"))
    End Sub

    <Fact>
    Sub ExecuteScalarReturnsFirstColumnOfFirstRowAsStringOrNothingForNull()
        MakeTable("t_scalar", "a", "b")
        ' Only the first column of the first row counts: Id 2 in descending order, returned as the
        ' string "2".
        Assert.Equal("2", Db.ExecuteScalar("Select Id, Name From t_scalar Order By Id Desc"))
        ' Max over no rows gives SQL null, which ExecuteScalar turns into Nothing.
        Assert.Null(Db.ExecuteScalar("Select Max(Id) From t_scalar Where Id > 9"))
    End Sub

    <Fact>
    Sub ExecuteQueryReturnsRowsAffected()
        MakeTable("t_exec", "a", "b", "c")
        ' Ids 2 and 3 match, so two rows are affected and row 1 keeps "a".
        Assert.Equal(2, Db.ExecuteQuery("Update t_exec Set Name = Upper(Name) Where Id > 1"))
        Assert.Equal("a,B,C", NamesIn("t_exec"))
    End Sub

    <Fact>
    Sub DeleteRecordAndDeleteRecordsRemoveRows()
        MakeTable("t_delete", "a", "b", "c")
        Assert.True(Db.DeleteRecord("Select * From t_delete Where Id = 1"))
        Assert.True(Db.DeleteRecords("Delete From t_delete Where Id = 2"))
        Assert.Equal("c", NamesIn("t_delete"))
    End Sub

    <Fact>
    Sub GetNextAutoNoIsHighestPlusOneOrOneOnEmptyTable()
        ' An empty table gives 1; after two rows the highest Id, 2, gives 3.
        MakeTable("t_auto")
        Assert.Equal(1, Db.GetNextAutoNo("t_auto", "Id"))
        MakeTable("t_auto", "a", "b")
        Assert.Equal(3, Db.GetNextAutoNo("t_auto", "Id"))
    End Sub

    <Fact>
    Sub GetRecordCountCountsAllRowsOrThoseTheConditionKeeps()
        MakeTable("t_count", "a", "b", "c")
        Assert.Equal(3, Db.GetRecordCount("t_count", "Id"))
        ' The third argument acts as a where clause; only Id 2 has the name 'b'.
        Assert.Equal(1, Db.GetRecordCount("t_count", "Id", "Name = 'b'"))
    End Sub

    <Fact>
    Sub GetEmptyTableHasColumnsAndNoRows()
        MakeTable("t_empty", "a")
        Dim dTbl As DataTable = Db.GetEmptyTable("t_empty")
        Assert.Equal("t_empty", dTbl.TableName)
        Assert.Equal(2, dTbl.Columns.Count)
        Assert.Equal(0, dTbl.Rows.Count)
    End Sub

    <Fact>
    Sub DatabaseErrorReachesCaller()
        ' This text is not valid SQL, so the provider's DbException or a type derived from it must
        ' pass through ExecuteQuery uncaught.
        Assert.ThrowsAny(Of Common.DbException)(Function() Db.ExecuteQuery("Select From Where"))
    End Sub
End Class
