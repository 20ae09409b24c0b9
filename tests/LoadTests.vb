Imports Microsoft.Win32

''' <summary>Creating the editor, loading a page for editing or viewing, and saving it.</summary>
Public Class LoadTests
    <Fact>
    Public Sub CreatingStoresTheTrialDateAndLoadsABlankPageThatFillsTheControl()
        Dim editor As D4HtmlEditOcx = NewEditor()
        ' After an editor is created, the VersionID value must exist under this LocalMachine key.
        Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\WindowsUpdate")
        Assert.NotNull(key.GetValue("VersionID"))
        Assert.Equal("about:blank", editor.LocationURL)
        ' Docked with Fill, the inner box has the same size as the editor's client area.
        Assert.Equal(editor.ClientSize, Box(editor).Size)
    End Sub

    <Fact>
    Public Sub LoadDocumentOpensThePageInDesignMode()
        Dim editor As D4HtmlEditOcx = NewEditor()
        Dim completed As Integer = 0
        ' The counter checks that one load raises DocumentComplete exactly once.
        AddHandler editor.DocumentComplete, Sub() completed += 1
        editor.LoadDocument(WritePage(Grid))
        Assert.True(editor.isDesignMode)
        Assert.Equal(1, completed)
        Assert.Equal("t", editor.LocationName)
        ' After LoadDocument, the 2D positioning command reports as on.
        Assert.True(editor.queryCMDState(D4ENUM.D4HTMLCMDSTR.HTMLCMD_2DPosition))
        Assert.Contains("<td>B2</td>", Box(editor).Text)
    End Sub

    <Fact>
    Public Sub LoadDocumentAsIEOpensThePageForViewing()
        Dim editor As D4HtmlEditOcx = NewEditor()
        editor.LoadDocumentAsIE(WritePage(Grid))
        Assert.False(editor.isDesignMode)
        Assert.Equal("t", editor.title)
    End Sub

    <Fact>
    Public Sub SaveDocumentWritesAPageThatLoadsBackWithTheSameTable()
        Dim editor As D4HtmlEditOcx = Open()
        Dim copy As String = WritePage(""), remembered As String = WritePage("")
        ' Without the second argument SaveDocument writes a copy and leaves url unchanged. With
        ' True, url moves to the saved path.
        editor.SaveDocument(copy)
        Assert.NotEqual(copy, editor.url)
        editor.SaveDocument(remembered, True)
        Assert.Equal(remembered, editor.url)
        Dim reloaded As D4HtmlEditOcx = NewEditor()
        ' A fresh editor reloads the copy to show that all three rows and the middle row's cells
        ' were saved.
        reloaded.LoadDocument(copy)
        Assert.Equal(3, RowCount(reloaded))
        Assert.Equal("A2|B2|C2", Row(reloaded, 1))
    End Sub
End Class
