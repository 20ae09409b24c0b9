''' <summary>Finding elements at the caret, pasting HTML there, and moving layers.</summary>
Public Class SelectionTests
    <Fact>
    Public Sub TheCaretBeforeB2FindsItsCellRowAndTable()
        Dim editor As D4HtmlEditOcx = Open()
        ' With a bare caret the selection type is None, and getCurElement gives the enclosing
        ' cell.
        Caret(editor, "B2")
        Assert.Equal("None", editor.getSelectionType())
        Dim cell As mshtml.IHTMLElement = editor.getCurElement()
        Assert.Equal("B2", cell.innerHTML)
        ' getCellElement returns a cell unchanged, getRowElement gives its parent row, and
        ' getTableElement walks up to table t.
        Assert.Same(cell, editor.getCellElement(cell))
        Assert.Same(cell.parentElement, editor.getRowElement(cell))
        Assert.Same(editor.getElementById("t"), editor.getTableElement(cell))
        ' Selecting all 11 characters of "<td>B2</td>" makes a control selection, and
        ' getCurElement still returns the same cell.
        Caret(editor, "<td>B2</td>", 11)
        Assert.Equal("Control", editor.getSelectionType())
        Assert.Same(cell, editor.getCurElement())
    End Sub

    <Fact>
    Public Sub OutsideATableOrCellTheFindersGiveNothing()
        Dim editor As D4HtmlEditOcx = Open()
        Caret(editor, "layer")
        Dim layer As mshtml.IHTMLElement = editor.getCurElement()
        Assert.Equal("DIV", layer.tagName)
        ' Each finder returns Nothing for an element with no enclosing cell, for Nothing itself,
        ' and for the head's title element.
        Assert.Null(editor.getCellElement(layer))
        Assert.Null(editor.getRowElement(layer))
        Assert.Null(editor.getTableElement(layer))
        Assert.Null(editor.getCellElement(Nothing))
        Dim title As mshtml.IHTMLElement = editor.getElementsByTagName("title").item(0)
        Assert.Null(editor.getRowElement(title))
        Assert.Null(editor.getTableElement(title))
        Caret(editor, "A1", 1)
        Assert.Equal("Text", editor.getSelectionType())
        Assert.Equal("A1", editor.getCurElement().innerHTML)
    End Sub

    <Fact>
    Public Sub ElementFromPointGivesTheCellUnderThatPoint()
        Dim editor As D4HtmlEditOcx = Open()
        ' The point is taken at the character after "B", moved 1 pixel in each direction so that
        ' it lies inside B2's cell.
        Dim point As Drawing.Point = Box(editor).GetPositionFromCharIndex(Box(editor).Text.IndexOf("B2") + 1)
        Assert.Equal("B2", editor.elementFromPoint(point.X + 1, point.Y + 1).innerHTML)
    End Sub

    <Fact>
    Public Sub PasteHtmlPutsTheMarkupAtTheCaretButNotOverAControlSelection()
        Dim editor As D4HtmlEditOcx = Open()
        Caret(editor, "B2")
        ' With a caret, pasteHtml inserts the markup before B2 and returns True. Over a control
        ' selection it returns False and leaves the markup unchanged.
        Assert.True(editor.pasteHtml("<b>new</b>"))
        Assert.Contains("<td><b>new</b>B2</td>", Box(editor).Text)
        Dim before As String = Box(editor).Text
        Caret(editor, "<td>C2</td>", 11)
        Assert.False(editor.pasteHtml("<i>no</i>"))
        Assert.Equal(before, Box(editor).Text)
    End Sub

    <Fact>
    Public Sub SetFrontAndSetBackMoveOnlyAnAbsoluteLayer()
        Dim editor As D4HtmlEditOcx = Open()
        Caret(editor, "layer")
        ' Layer d starts at z-index 5: setFront gives 6, then two setBack calls give 4, and the
        ' new value is also written into the style markup.
        editor.setFront()
        Assert.Equal("6", editor.getElementById("d").style.zIndex)
        editor.setBack()
        editor.setBack()
        Assert.Equal("4", editor.getElementById("d").style.zIndex)
        Assert.Contains("z-index: 4", Box(editor).Text)
        editor = Open(Grid.Replace("z-index:5", "z-index:1"))
        Caret(editor, "layer")
        ' From z-index 1, two setBack calls reach -1, so setBack does not stop at zero.
        editor.setBack()
        editor.setBack()
        Assert.Equal("-1", editor.getElementById("d").style.zIndex)
        Dim before As String = Box(editor).Text
        ' Inside a table cell there is no absolute layer, so setFront and setBack change nothing.
        Caret(editor, "B2")
        editor.setFront()
        editor.setBack()
        Assert.Equal(before, Box(editor).Text)
    End Sub

    <Fact>
    Public Sub ALayerWithoutZIndexGoesTo100()
        ' With z-index replaced by top:0 the layer has no z-index, and setBack sets it to 100
        ' instead of lowering it.
        Dim editor As D4HtmlEditOcx = Open(Grid.Replace("z-index:5", "top:0"))
        Caret(editor, "layer")
        editor.setBack()
        Assert.Equal("100", editor.getElementById("d").style.zIndex)
    End Sub

    <Fact>
    Public Sub GetD4ComDivElementFindsOnlyTheNamedDiv()
        Dim editor As D4HtmlEditOcx = Open()
        Caret(editor, "com")
        Assert.Equal("com", editor.getD4ComDivElement().innerHTML)
        Caret(editor, "layer")
        ' With the caret in layer d no match is found. When an element is passed, only the div
        ' named d4systemcom yields a result.
        Assert.Null(editor.getD4ComDivElement())
        Assert.Null(editor.getD4ComDivElement(editor.getElementById("d")))
        Assert.Equal("com", editor.getD4ComDivElement(editor.getElementsByName("d4systemcom").item(0)).innerHTML)
    End Sub
End Class
