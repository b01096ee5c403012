Imports System.IO

''' <summary>
''' The library's data tree and the SQL builder against a SQLite file.
''' </summary>
Public Class LibraryDataTests

    ''' <summary>
    ''' Each call makes a new GUID-named folder, so the database file never exists before the test
    ''' opens it.
    ''' </summary>
    Private Function TempPath(vName As String) As String
        Dim xFolder As String = Path.Combine(Path.GetTempPath(), "mt-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(xFolder)
        Return Path.Combine(xFolder, vName)
    End Function

    <Fact>
    Public Sub DataClassKeepsOrderThroughInsertSwapAndSort()
        Dim xData As New DataClass
        xData.CreateThread("a")
        xData.CreateThread("c")
        ' Inserting "b" at 2 puts it between "a" and "c", so DataNo("b") is 2, with numbering from
        ' 1.
        xData.InsertThread(2, "b")
        Assert.Equal(2, xData.DataNo("b"))
        ' Swapping "a" and "c" gives the key order c,b,a, so the path "\a" now resolves to
        ' position 3.
        xData.SwapData("a", "c")
        Assert.Equal("c,b,a", String.Join(",", CType(xData.Key.ToArray(GetType(String)), String())))
        Assert.Equal(3, xData.DataNoOfPath("\a"))
        Assert.Equal(2, xData.Thread("b").LevelNo)

        Dim xRows As New DataClass
        For Each xKey As String In {"10", "9", "1"}
            xRows.AddData("r" & xKey, xKey)
        Next
        ' A numeric key sort gives 1, 9, 10, where a text sort would give 1, 10, 9; the values are
        ' joined with "/".
        xRows.Sort(DataClass.eSortOrder.Ascending, DataClass.eItemType.Key, DataClass.eValueType.Numeric)
        Assert.Equal("r1/r9/r10", xRows.GetAllDataValue("/"))

        ' Data added under the copy's "b" must not show up in the original, so Clone also copies
        ' the child threads.
        Dim xCopy As DataClass = xData.Clone()
        xCopy.Thread("b").AddData("x", "y")
        Assert.False(xData.Thread("b").Exists("y"))
    End Sub

    <Fact>
    Public Sub SqlCreateClassStatementsRunAgainstSQLiteFile()
        Dim xDb As New SQLiteClass(TempPath("work.db"))
        Try
            xDb.ExecuteNonQuery("create table FileHistory (Path text, primary key (Path))")
            Assert.True(xDb.ExistsTable("FileHistory"))
            ' A name containing an apostrophe must be answered False.
            Assert.False(xDb.ExistsTable("Nothing'There"))

            Dim xSql As New SqlCreateClass(New SqlModuleSQLite())
            xSql.TableName = "FileHistory"
            xSql.PushItemAndValue("Path", "C:\it's.html")
            Dim xInsert As String = xSql.CreateInsert()
            ' The apostrophe in the value is doubled inside the SQL string literal.
            Assert.Equal("insert into FileHistory (Path) values ('C:\it''s.html')", xInsert)
            xDb.ExecuteNonQuery(xInsert)

            xSql.AllClear()
            xSql.TableName = "FileHistory"
            xSql.PushItem("count(*)")
            ' The block is created under the name "c" and fetched by that name to build the Where
            ' clause.
            xSql.Block("or", "c").AddOperator("Path", "=", "C:\it's.html")
            xSql.Where = xSql.Block("c").CreateWhere()
            Assert.Equal(1, xDb.GetRecordCount(xSql.CreateSelect()))

            xSql.AllClear()
            xSql.TableName = "FileHistory"
            ' The format "%{0}%" wraps the value, so like matches "it's" anywhere in the path and
            ' the delete removes the inserted row.
            xSql.Block("and", "c").AddOperator("Path", "like", "it's", SqlCreateClass.enumDataType.T_STRING, "%{0}%")
            xSql.Where = xSql.Block("c").CreateWhere()
            xDb.ExecuteNonQuery(xSql.CreateDelete())
            Assert.Equal(0, xDb.GetRecordCount("select count(*) from FileHistory"))
        Finally
            ' Disconnect sits in Finally, so the database file is closed even when an assertion
            ' fails.
            xDb.Disconnect()
        End Try
    End Sub

End Class
