''' <summary>Editing commands, the editing aids and reloading.</summary>
Public Class CommandTests
    ''' <summary>
    ''' Looks up the element with id "t" from the opened page on every call; the tests use it as the
    ''' table, reading cells and runtimeStyle through late binding.
    ''' </summary>
    Private Shared Function Table(ByVal editor As D4HtmlEditOcx) As mshtml.HTMLDOMNode
        Return editor.getElementById("t")
    End Function

    ''' <summary>
    ''' Bold is a toggle: the first execCommand sets its state and the second clears it. FontName
    ''' takes showUI False and a value, which queryCMDValue reads back. The value cast as unknown
    ''' must be rejected quietly, with both execCommand and queryCMDSupported giving False rather
    ''' than throwing.
    ''' </summary>
    <Fact>
    Public Sub ExecCommandAndTheQueriesGoThroughTheCommandNames()
        Dim editor As D4HtmlEditOcx = Open()
        Assert.True(editor.execCommand(D4ENUM.D4HTMLCMDSTR.HTMLCMD_Bold))
        Assert.True(editor.queryCMDState(D4ENUM.D4HTMLCMDSTR.HTMLCMD_Bold))
        editor.execCommand(D4ENUM.D4HTMLCMDSTR.HTMLCMD_Bold)
        Assert.False(editor.queryCMDState(D4ENUM.D4HTMLCMDSTR.HTMLCMD_Bold))
        editor.execCommand(D4ENUM.D4HTMLCMDSTR.HTMLCMD_FontName, False, "Arial")
        Assert.Equal("Arial", editor.queryCMDValue(D4ENUM.D4HTMLCMDSTR.HTMLCMD_FontName))
        Assert.True(editor.queryCMDSupported(D4ENUM.D4HTMLCMDSTR.HTMLCMD_Bold))
        Assert.True(editor.queryCMDEnabled(D4ENUM.D4HTMLCMDSTR.HTMLCMD_Bold))
        Assert.False(editor.queryCMDIndeterm(D4ENUM.D4HTMLCMDSTR.HTMLCMD_Bold))
        Assert.Equal("Bold", editor.queryCMDText(D4ENUM.D4HTMLCMDSTR.HTMLCMD_Bold))
        Dim unknown As D4ENUM.D4HTMLCMDSTR = CType(80, D4ENUM.D4HTMLCMDSTR)
        Assert.False(editor.execCommand(unknown))
        Assert.False(editor.queryCMDSupported(unknown))
    End Sub

    ''' <summary>
    ''' The mode commands and the isDesignMode property must agree in both directions: each one's
    ''' change must be visible through the other.
    ''' </summary>
    <Fact>
    Public Sub BrowseModeEditModeAndIsDesignModeSwitchTheMode()
        Dim editor As D4HtmlEditOcx = Open()
        editor.execCommand(D4ENUM.D4HTMLCMDSTR.HTMLCMD_BrowseMode)
        Assert.False(editor.isDesignMode)
        editor.execCommand(D4ENUM.D4HTMLCMDSTR.HTMLCMD_EditMode)
        Assert.True(editor.isDesignMode)
        editor.isDesignMode = False
        Assert.False(editor.isDesignMode)
        editor.isDesignMode = True
        Assert.True(editor.isDesignMode)
    End Sub

    ''' <summary>
    ''' The markup is captured first so that the test can show the dotted aid lives only in
    ''' runtimeStyle: the table gets border 1 in #BCBCBC and cell 4 is dotted, while the box text
    ''' stays unchanged. Turning showTableBorders off sets the border back to "0" and empties the
    ''' colour and the cell style.
    ''' </summary>
    <Fact>
    Public Sub BorderlessTablesGetDottedRuntimeBordersOnlyWhileShown()
        Dim editor As D4HtmlEditOcx = Open()
        Dim markup As String = Box(editor).Text
        editor.ShowTableZeroBorders(False)
        Assert.False(editor.isShowTableZeroBorders)
        Assert.Equal(False, Doc(editor).ZeroBorders)
        editor.RefreshEditState4Border()
        Dim cell As mshtml.HTMLTableCell = Table(editor).cells.item(4)
        Assert.Equal({"1", "#BCBCBC", "dotted"}, {Table(editor).runtimeStyle.border, Table(editor).runtimeStyle.borderColor, cell.runtimeStyle.borderStyle})
        Assert.Equal(markup, Box(editor).Text)
        editor.showTableBorders = False
        editor.RefreshEditState4Border()
        Assert.Equal({"0", "", ""}, {Table(editor).runtimeStyle.border, Table(editor).runtimeStyle.borderColor, cell.runtimeStyle.borderStyle})
    End Sub

    ''' <summary>
    ''' With cellspacing 0, updateCurTable adds nothing before the zero-border call. Afterwards it
    ''' gives the table a dotted, collapsed border, and collapses cell 0 as well.
    ''' </summary>
    <Fact>
    Public Sub UpdateCurTableCollapsesBordersWithoutCellSpacing()
        Dim editor As D4HtmlEditOcx = Open(Grid.Replace("border=""0""", "border=""0"" cellspacing=""0"""))
        editor.updateCurTable(Table(editor))
        Assert.Equal("", Table(editor).runtimeStyle.border)
        editor.ShowTableZeroBorders(False)
        editor.updateCurTable(Table(editor))
        Assert.Equal({"dotted", "collapse"}, {Table(editor).runtimeStyle.borderStyle, Table(editor).runtimeStyle.borderCollapse})
        Dim cell As mshtml.HTMLTableCell = Table(editor).cells.item(0)
        Assert.Equal("collapse", cell.runtimeStyle.borderCollapse)
    End Sub

    ''' <summary>
    ''' A table with a border of its own gets no dotted aid, so refreshing leaves
    ''' runtimeStyle.border empty. Passing True to updateCurTable copies the table's width, colour
    ''' and style (2, red, solid) onto cell 8.
    ''' </summary>
    <Fact>
    Public Sub TablesWithABorderKeepItOrHaveItCopiedBack()
        Dim editor As D4HtmlEditOcx = Open(Grid.Replace("border=""0""", "border=""2"" bordercolor=""red"" style=""border-style: solid"""))
        editor.ShowTableZeroBorders(False)
        editor.RefreshEditState4Border()
        Assert.Equal("", Table(editor).runtimeStyle.border)
        editor.updateCurTable(Table(editor), True)
        Dim cell As mshtml.HTMLTableCell = Table(editor).cells.item(8)
        Assert.Equal({"2", "red", "solid"}, {cell.runtimeStyle.border, cell.runtimeStyle.borderColor, cell.runtimeStyle.borderStyle})
    End Sub

    <Fact>
    Public Sub BodyNetCellsShowTheNetImageBehindTheBody()
        Dim editor As D4HtmlEditOcx = Open()
        Dim body As mshtml.HTMLBody = editor.body
        editor.showBodyNetCells = True
        editor.RefreshEditState4NetCells()
        ' The net image path is built from Application.StartupPath, so this expected value depends
        ' on where the test binaries run.
        Assert.Equal("url(" & Application.StartupPath & "/glyphs/netcell.jpg)", body.runtimeStyle.backgroundImage)
        editor.showBodyNetCells = False
        editor.RefreshEditState4NetCells()
        Assert.Equal("", body.runtimeStyle.backgroundImage)
    End Sub

    <Fact>
    Public Sub GlyphsFillTheGlyphTableAndAreEmptiedAgain()
        Dim editor As D4HtmlEditOcx = Open()
        editor.showGlyphs = True
        editor.RefreshEditState4Glyphs()
        Dim glyphs As List(Of Object) = Doc(editor).GlyphTable
        Assert.Equal(17, glyphs.Count)
        ' Each of the 17 entries must match the %%name^^path^^ form, with the path pointing into
        ' the glyphs folder under the startup path.
        Assert.All(glyphs, Sub(g) Assert.Matches("^%%\w+\^\^%%" & Application.StartupPath & "/glyphs/\w+\.gif\^\^", g))
        Assert.Contains(glyphs, Function(g) CStr(g).Contains("/glyphs/trans.gif"))
        editor.layerSendForword()
        ' glyphs still holds the list read earlier, so this check and the last one show that the
        ' same list was emptied in place.
        Assert.Empty(glyphs)
        editor.RefreshEditState4Glyphs()
        editor.showGlyphs = False
        editor.RefreshEditState4Glyphs()
        Assert.Empty(glyphs)
    End Sub

    ''' <summary>
    ''' The second refresh must not switch live resize back off, so the refresh has to set the state
    ''' rather than toggle it.
    ''' </summary>
    <Fact>
    Public Sub LiveResizeIsTurnedOnOnce()
        Dim editor As D4HtmlEditOcx = Open()
        editor.showLiveResizes = True
        editor.RefreshEditState4LiveResize()
        Assert.True(editor.queryCMDState(D4ENUM.D4HTMLCMDSTR.HTMLCMD_LiveResize))
        editor.RefreshEditState4LiveResize()
        Assert.True(editor.queryCMDState(D4ENUM.D4HTMLCMDSTR.HTMLCMD_LiveResize))
    End Sub

    ''' <summary>
    ''' Both refresh variants must leave the table with 3 rows after a row insert. RefreshDocument
    ''' must also reapply the dotted zero-border aid and keep design mode on.
    ''' </summary>
    <Fact>
    Public Sub RefreshingReadsThePageAgainAndAppliesTheAids()
        Dim editor As D4HtmlEditOcx = Open()
        editor.ShowTableZeroBorders(False)
        Caret(editor, "B2")
        editor.tableInsertRow()
        editor.RefreshDocument()
        Assert.Equal(3, RowCount(editor))
        Assert.Equal("dotted", Table(editor).runtimeStyle.borderStyle)
        Assert.True(editor.isDesignMode)
        editor.tableInsertRow()
        editor.RefreshDocument2()
        Assert.Equal(3, RowCount(editor))
    End Sub

    ''' <summary>
    ''' A page loaded through LoadDocumentAsIE ignores every aid request: isShowTableZeroBorders
    ''' stays True, ZeroBorders is never set, the glyph table stays empty and the body gets no
    ''' background image.
    ''' </summary>
    <Fact>
    Public Sub AViewedPageGetsNoAids()
        Dim editor As D4HtmlEditOcx = NewEditor()
        editor.LoadDocumentAsIE(WritePage(Grid))
        editor.ShowTableZeroBorders(False)
        editor.showGlyphs = True
        editor.RefreshEditState4Glyphs()
        editor.showBodyNetCells = True
        editor.RefreshEditState4NetCells()
        Assert.True(editor.isShowTableZeroBorders)
        Assert.Null(Doc(editor).ZeroBorders)
        Assert.Empty(Doc(editor).GlyphTable)
        Assert.Equal("", CType(editor.body, mshtml.HTMLBody).runtimeStyle.backgroundImage)
    End Sub
End Class
