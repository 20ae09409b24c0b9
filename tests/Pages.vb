' WinForms under Mono keeps to one thread.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Puts the control on a shown window, as a program does, and loads pages written to files. The
''' windows are never closed: disposing the control shows a message that waits for a person.
''' </summary>
Public Module Pages
    Public Const Grid As String = "<html><head><title>t</title></head><body>" & vbLf &
        "<table border=""0"" id=""t""><tr><td>A1</td><td>B1</td><td>C1</td></tr><tr><td>A2</td><td>B2</td><td>C2</td></tr><tr><td>A3</td><td>B3</td><td>C3</td></tr></table>" & vbLf &
        "<div id=""d"" style=""position:absolute; z-index:5"">layer</div><div name=""d4systemcom"">com</div>" & vbLf &
        "</body></html>"

    Public Function NewEditor() As D4HtmlEditOcx
        Dim window As New Form
        Dim editor As New D4HtmlEditOcx With {.Dock = DockStyle.Fill}
        window.Controls.Add(editor)
        window.Show()
        Return editor
    End Function
    Public Function WritePage(ByVal html As String) As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".html")
        IO.File.WriteAllText(path, html)
        Return path
    End Function
    Public Function Open(Optional ByVal html As String = Grid) As D4HtmlEditOcx
        Dim editor As D4HtmlEditOcx = NewEditor()
        editor.LoadDocument(WritePage(html))
        Return editor
    End Function
    Public Function Box(ByVal editor As D4HtmlEditOcx) As AxSHDocVw.AxWebBrowser
        Return editor.Controls(0)
    End Function
    ''' <summary>Puts the box's caret just before text, selecting length characters.</summary>
    Public Sub Caret(ByVal editor As D4HtmlEditOcx, ByVal text As String, Optional ByVal length As Integer = 0)
        Box(editor).Select(Box(editor).Text.IndexOf(text), length)
    End Sub
    Public Function Doc(ByVal editor As D4HtmlEditOcx) As mshtml.HTMLDocument
        Return editor.DOM
    End Function
    ''' <summary>A row of table t as "A2|B2C2:c2": each cell's HTML and its spans above 1.</summary>
    Public Function Row(ByVal editor As D4HtmlEditOcx, ByVal index As Integer) As String
        Dim table As mshtml.IHTMLTable = editor.getElementById("t")
        Dim cells As mshtml.IHTMLElementCollection = CType(table.rows.item(index), mshtml.IHTMLTableRow).cells
        Return String.Join("|", Enumerable.Range(0, cells.length).Select(Function(i) Cell(cells.item(i))))
    End Function
    Private Function Cell(ByVal c As mshtml.HTMLDOMNode) As String
        Return c.innerHTML & If(c.rowSpan > 1, ":r" & c.rowSpan, "") & If(c.colSpan > 1, ":c" & c.colSpan, "")
    End Function
    Public Function RowCount(ByVal editor As D4HtmlEditOcx) As Integer
        Return CType(editor.getElementById("t"), mshtml.IHTMLTable).rows.length
    End Function
End Module
