''' <summary>Changing and reading the loaded document through the DOM calls.</summary>
Public Class DomTests
    ''' <summary>
    ''' Page holds one element for each collection the first test counts: one link with href, one
    ''' anchor with name, one form with an input, one iframe, a paragraph with id p, and a table of
    ''' two cells.
    ''' </summary>
    Private Const Page As String = "<html><head><title>dom</title></head><body><a href=""x.html"">link</a><a name=""top"">anchor</a>" &
        "<form><input name=""q""></form><iframe src=""about:blank""></iframe><p id=""p"">para</p><table><tr><td>1</td><td>2</td></tr></table></body></html>"

    <Fact>
    Public Sub TheDocumentIsReadThroughTheControl()
        ' The page is loaded from a temp file, so url, LocationURL and location2.href all read
        ' back that path. Domain is empty for a local file, and compatMode reads BackCompat
        ' because there is no doctype.
        Dim path As String = WritePage(Page)
        Dim editor As D4HtmlEditOcx = NewEditor()
        editor.LoadDocument(path)
        ' The dates below format this write time with the invariant culture, so the expected text
        ' does not depend on the machine's date order.
        Dim stamp As Date = IO.File.GetLastWriteTime(path)
        Assert.Equal({"dom", "complete", path, path, "", "BackCompat", "#document", "[object]", path},
                     {editor.title, editor.readyState, editor.url, editor.LocationURL, editor.domain, editor.compatMode, editor.nodeName, editor.toString2, editor.location2.href})
        ' fileSize is compared as text with the written file's length in bytes.
        Assert.Equal(New IO.FileInfo(path).Length.ToString, editor.fileSize)
        Assert.Equal(stamp.ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture), editor.fileModifiedDate)
        Assert.Equal(stamp.ToString("MM/dd/yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture), editor.lastModified)
        ' The concatenation passes when at least one of the two dates is non-empty.
        Assert.NotEqual("", editor.fileCreatedDate & editor.fileUpdatedDate)
        ' 9 is the DOM node type of a document, which has neither a node value nor attributes.
        Assert.Equal(9, editor.nodeType)
        Assert.Null(editor.nodeValue)
        Assert.Null(editor.attributes)
        Assert.False(editor.Busy)
        Assert.Equal("para", editor.getElementById("p").innerHTML)
        Assert.Equal("INPUT", editor.getElementsByName("q").item(0).tagName)
        ' all.length is 14, one for each tag written in Page: html, head, title, body, a, a, form,
        ' input, iframe, p, table, tr, td and td.
        Assert.Equal({2, 1, 1, 1, 1, 0, 14}, {editor.getElementsByTagName("TD").length, editor.links.length, editor.anchors.length,
                     editor.forms.length, editor.frames.length, editor.applets.length, editor.all.length})
        ' activeElement is body here, since no other element has taken focus.
        Assert.Equal({"BODY", "HTML", "BODY"}, {editor.body.tagName, editor.documentElement.tagName, editor.activeElement.tagName})
        ' html is the document's only child, so firstChild and lastChild are the same node and
        ' childNodes counts 1.
        Assert.Same(editor.documentElement, editor.firstChild)
        Assert.Same(editor.documentElement, editor.lastChild)
        Assert.Equal(1, editor.childNodes.length)
        Assert.True(editor.hasChildNodes())
    End Sub

    <Fact>
    Public Sub ColoursCookiesAndTheUrlAreSet()
        Dim editor As D4HtmlEditOcx = Open(Page)
        ' The three colours are written as body attributes in the order bgcolor, link, alink,
        ' which the Contains check depends on.
        editor.bgColor = "white"
        editor.linkColor = "blue"
        editor.alinkColor = "red"
        Assert.Equal({"white", "blue", "red"}, {editor.bgColor, editor.linkColor, editor.alinkColor})
        Assert.Contains("<body bgcolor=""white"" link=""blue"" alink=""red"">", Box(editor).Text)
        ' Cookies are kept by name, so the second "a" replaces the first. The path attribute is
        ' not read back, so the three writes read as "a=3; b=2".
        editor.cookie = "a=1"
        editor.cookie = "b=2; path=/"
        editor.cookie = "a=3"
        Assert.Equal("a=3; b=2", editor.cookie)
        ' Assigning url loads another page, so the title and markup now come from Grid.
        editor.url = WritePage(Grid)
        Assert.Equal("t", editor.title)
        Assert.Contains("<td>B2</td>", Box(editor).Text)
    End Sub

    <Fact>
    Public Sub PagesWithADoctypeOrFromTheWebReadOtherwise()
        Dim editor As D4HtmlEditOcx = Open("<!DOCTYPE html>" & Page)
        Assert.Equal("CSS1Compat", editor.compatMode)
        ' For an http address, domain is the host, fileSize reads "-1", fileModifiedDate is empty
        ' and LocationName is the whole URL.
        editor.LoadDocument("http://example.invalid/page.html")
        Assert.Equal({"example.invalid", "-1", "", "http://example.invalid/page.html"}, {editor.domain, editor.fileSize, editor.fileModifiedDate, editor.LocationName})
    End Sub

    <Fact>
    Public Sub TheTreeIsChangedThroughTheControl()
        Dim editor As D4HtmlEditOcx = Open(Page)
        Dim root As mshtml.IHTMLElement = editor.documentElement
        ' These are three detached P elements: p is appended at the end, while q and then r take
        ' the first place.
        Dim p As mshtml.IHTMLElement = editor.createElement("P"), q As mshtml.IHTMLElement = editor.createElement("P"), r As mshtml.IHTMLElement = editor.createElement("P")
        p.innerHTML = "added"
        editor.appendChild(p)
        Assert.Same(p, editor.lastChild)
        ' appendChild on the document places p after </html>, as a sibling of the root.
        Assert.EndsWith("</html><P>added</P>", Box(editor).Text)
        editor.insertBefore(q, root)
        Assert.Same(q, editor.firstChild)
        ' r takes q's place as first child; removing r and p leaves root as the only child again.
        editor.replaceChild(r, q)
        Assert.Same(r, editor.firstChild)
        editor.removeChild(r)
        editor.removeChild(p)
        Assert.Same(root, editor.firstChild)
        ' 3 and 8 are the DOM node types for text and for comments.
        Assert.Equal({3, 8}, {editor.createTextNode("t").nodeType, editor.createComment("c").nodeType})
        Assert.Equal("a", editor.createAttribute("a").nodeName)
        Assert.Equal(editor.body.innerHTML, CType(editor.cloneNode(True), mshtml.HTMLDocument).body.innerHTML)
        Assert.False(CType(editor.createDocumentFragment(), mshtml.HTMLDocument).hasChildNodes())
        Assert.Equal("t", CType(editor.createDocumentFromUrl(WritePage(Grid), "null"), mshtml.HTMLDocument).title)
        Assert.Equal("a.css", editor.createStyleSheet("a.css").href)
        ' An empty href with index 0 inserts a style element ahead of the link made by the first
        ' call, giving "<style></style><link ...>".
        editor.createStyleSheet("", 0)
        Assert.Contains("<style></style><link rel=""stylesheet"" href=""a.css""></head>", Box(editor).Text)
        Assert.NotNull(editor.createRenderStyle(""))
        Assert.Equal("", editor.CreateEventObject().type)
        editor.docClear()
        Assert.Equal("", editor.body.innerHTML)
        editor.docClose()
        Assert.Equal("complete", editor.readyState)
        editor.focus2()
        Assert.True(editor.hasFocus())
        ' replaceNode returns the old root and makes html the documentElement. removeNode(False)
        ' then drops the html element but keeps its children, so body becomes first child.
        Dim html As mshtml.IHTMLElement = editor.createElement("html")
        html.innerHTML = "<body>new</body>"
        Assert.Same(root, editor.replaceNode(html))
        Assert.Same(html, editor.documentElement)
        editor.removeNode(False)
        Assert.Equal("BODY", CType(editor.firstChild, mshtml.IHTMLElement).tagName)
    End Sub
End Class
