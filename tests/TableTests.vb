''' <summary>Rows and columns, merging and splitting cells, with the caret before B2.</summary>
Public Class TableTests
    ''' <summary>
    ''' Each step opens a fresh copy of Grid, because every edit below changes the table.
    ''' </summary>
    Private Shared Function AtB2() As D4HtmlEditOcx
        Dim editor As D4HtmlEditOcx = Open()
        Caret(editor, "B2")
        Return editor
    End Function

    <Fact>
    Public Sub InsertAndDeleteRowsAndColumns()
        Dim editor As D4HtmlEditOcx = AtB2()
        ' The new row goes after B2's row, at index 2, and is filled with &nbsp; cells;
        ' tableInsertCol likewise adds a column right after column B.
        editor.tableInsertRow()
        Assert.Equal(4, RowCount(editor))
        Assert.Equal("&nbsp;|&nbsp;|&nbsp;", Row(editor, 2))
        editor = AtB2()
        editor.tableInsertCol()
        Assert.Equal({"A1|B1|&nbsp;|C1", "A2|B2|&nbsp;|C2", "A3|B3|&nbsp;|C3"}, {Row(editor, 0), Row(editor, 1), Row(editor, 2)})
        editor = AtB2()
        editor.tableDeleteRow()
        Assert.Equal({"A1|B1|C1", "A3|B3|C3"}, {Row(editor, 0), Row(editor, 1)})
        editor = AtB2()
        editor.tableDeleteCol()
        Assert.Equal({"A1|C1", "A2|C2", "A3|C3"}, {Row(editor, 0), Row(editor, 1), Row(editor, 2)})
    End Sub

    <Fact>
    Public Sub MergeCellsRightLeftDownAndUp()
        Dim editor As D4HtmlEditOcx = AtB2()
        ' Merging right appends C2's content to B2 with colspan 2. Merging left keeps one cell
        ' holding "B2A2" with colspan 2. Merging down and up join B3 or B1 with rowspan 2, taking
        ' that cell out of the other row.
        editor.tableMergeCellsRight()
        Assert.Equal("A2|B2C2:c2", Row(editor, 1))
        editor = AtB2()
        editor.tableMergeCellsLeft()
        Assert.Equal("B2A2:c2|C2", Row(editor, 1))
        editor = AtB2()
        editor.tableMergeCellsDown()
        Assert.Equal({"A2|B2B3:r2|C2", "A3|C3"}, {Row(editor, 1), Row(editor, 2)})
        editor = AtB2()
        editor.tableMergeCellsUp()
        Assert.Equal({"A1|B2B1:r2|C1", "A2|C2"}, {Row(editor, 0), Row(editor, 1)})
    End Sub

    <Fact>
    Public Sub SplitCellsIntoColumnsAndRows()
        Dim editor As D4HtmlEditOcx = AtB2()
        ' Splitting B2 into columns adds an &nbsp; cell after it and widens B1 and B3 to colspan 2
        ' so the columns stay aligned.
        editor.tableSplitCell2Cols()
        Assert.Equal({"A1|B1:c2|C1", "A2|B2|&nbsp;|C2", "A3|B3:c2|C3"}, {Row(editor, 0), Row(editor, 1), Row(editor, 2)})
        editor = AtB2()
        ' Splitting into rows adds a row holding one &nbsp; cell, gives A2 and C2 rowspan 2, and
        ' brings the row count to 4.
        editor.tableSplitCell2Rows()
        Assert.Equal({"A2:r2|B2|C2:r2", "&nbsp;"}, {Row(editor, 1), Row(editor, 2)})
        Assert.Equal(4, RowCount(editor))
    End Sub

    <Fact>
    Public Sub SpansReachingFromRowsAboveGrowAndShrink()
        ' In this page A1 spans rows 0 and 1 and A2 is removed. Inserting a row under B2 grows A1
        ' to rowspan 3, and deleting B2's row shrinks it back to 1.
        Dim page As String = Grid.Replace("<td>A1</td>", "<td rowspan=""2"">A1</td>").Replace("<td>A2</td>", "")
        Dim editor As D4HtmlEditOcx = Open(page)
        Caret(editor, "B2")
        editor.tableInsertRow()
        Assert.Equal("A1:r3|B1|C1", Row(editor, 0))
        editor = Open(page)
        Caret(editor, "B2")
        editor.tableDeleteRow()
        Assert.Equal({"A1|B1|C1", "A3|B3|C3"}, {Row(editor, 0), Row(editor, 1)})
        editor = Open(page)
        Caret(editor, "A1")
        ' Deleting from A1 removes both rows its span covers, leaving only A3|B3|C3.
        editor.tableDeleteRow()
        Assert.Equal({"A3|B3|C3"}, {Row(editor, 0)})
        ' Here A1 spans all three rows and B2 spans rows 1 and 2. Deleting B2's row removes rows 1
        ' and 2, leaving one row.
        editor = Open(Grid.Replace("<td>A1</td>", "<td rowspan=""3"">A1</td>").Replace("<td>A2</td>", "").Replace("<td>A3</td>", "").Replace("<td>B2</td>", "<td rowspan=""2"">B2</td>").Replace("<td>B3</td>", ""))
        Caret(editor, "B2")
        editor.tableDeleteRow()
        Assert.Equal({"A1|B1|C1"}, {Row(editor, 0)})
        Assert.Equal(1, RowCount(editor))
        editor = Open(page)
        Caret(editor, "A1")
        ' Splitting A1's rowspan of 2 restores a single-row A1 and puts an &nbsp; cell before B2
        ' in row 1.
        editor.tableSplitCell2Rows()
        Assert.Equal({"A1|B1|C1", "&nbsp;|B2|C2"}, {Row(editor, 0), Row(editor, 1)})
    End Sub

    <Fact>
    Public Sub TheLastCellOfARowAndTheEndOfTheTableLeaveTheTableAsItIs()
        Dim editor As D4HtmlEditOcx = Open()
        Dim before As String = Box(editor).Text
        ' Merges that would reach past the table's edge leave the markup unchanged, while
        ' inserting at the last column or row appends at the end. By then the last row has four
        ' cells, since a column was added.
        Caret(editor, "C2")
        editor.tableMergeCellsRight()
        Caret(editor, "A2")
        editor.tableMergeCellsLeft()
        Caret(editor, "B3")
        editor.tableMergeCellsDown()
        Caret(editor, "B1")
        editor.tableMergeCellsUp()
        Assert.Equal(before, Box(editor).Text)
        Caret(editor, "C3")
        editor.tableInsertCol()
        Assert.Equal("A3|B3|C3|&nbsp;", Row(editor, 2))
        Caret(editor, "B3")
        editor.tableInsertRow()
        Assert.Equal("&nbsp;|&nbsp;|&nbsp;|&nbsp;", Row(editor, 3))
    End Sub

    <Fact>
    Public Sub SpanningCellsSplitAndDeleteOneColumnOrRowOfTheirSpan()
        Dim editor As D4HtmlEditOcx = AtB2()
        ' Splitting the rowspan-2 cell keeps B2B3 in place and puts an &nbsp; cell below it.
        ' Splitting the colspan-2 cell puts the &nbsp; cell before B2C2.
        editor.tableMergeCellsDown()
        editor.tableSplitCell2Rows()
        Assert.Equal({"A2|B2B3|C2", "A3|&nbsp;|C3"}, {Row(editor, 1), Row(editor, 2)})
        editor = AtB2()
        editor.tableMergeCellsRight()
        editor.tableSplitCell2Cols()
        Assert.Equal("A2|&nbsp;|B2C2", Row(editor, 1))
        editor = AtB2()
        editor.tableMergeCellsRight()
        ' Deleting a column from a merged cell removes column B in the other rows, while B2C2
        ' stays with its span back to 1.
        editor.tableDeleteCol()
        Assert.Equal({"A1|C1", "A2|B2C2", "A3|C3"}, {Row(editor, 0), Row(editor, 1), Row(editor, 2)})
    End Sub
End Class
