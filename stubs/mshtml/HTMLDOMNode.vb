' Stand-in for MSHTML's elements (Windows only): one wrapper for each HtmlAgilityPack node of a
' document, kept by the document, so that its runtimeStyle lasts.
Namespace mshtml
    Public Class HTMLDOMNode
        Implements IHTMLDOMNode, IHTMLElement, HTMLTable, IHTMLTableRow, HTMLTableCell, HTMLBody
        Friend ReadOnly Node As HtmlNode
        Private ReadOnly doc As HTMLDocument
        Private ReadOnly runtime As New HTMLStyle(Nothing, Nothing)

        Friend Sub New(ByVal doc As HTMLDocument, ByVal node As HtmlNode)
            Me.doc = doc
            Me.Node = node
        End Sub

        Public ReadOnly Property nodeName As String Implements IHTMLDOMNode.nodeName
            Get
                Return If(Node.NodeType = HtmlNodeType.Element, tagName, Node.Name)
            End Get
        End Property
        ''' <summary>The DOM's numbers: 1 element, 3 text, 8 comment, 9 document.</summary>
        Public ReadOnly Property nodeType As Integer Implements IHTMLDOMNode.nodeType
            Get
                Return {9, 1, 8, 3}(Node.NodeType)
            End Get
        End Property
        Public ReadOnly Property nodeValue As Object Implements IHTMLDOMNode.nodeValue
            Get
                Return If(Node.NodeType = HtmlNodeType.Text, Node.InnerText, Nothing)
            End Get
        End Property

        Public ReadOnly Property tagName As String Implements IHTMLElement.tagName
            Get
                Return Node.Name.ToUpper
            End Get
        End Property
        ''' <summary>Nothing above HTML.</summary>
        Public ReadOnly Property parentElement As IHTMLElement Implements IHTMLElement.parentElement
            Get
                If Node.ParentNode Is Nothing OrElse Node.ParentNode.NodeType = HtmlNodeType.Document Then Return Nothing
                Return doc.Wrap(Node.ParentNode)
            End Get
        End Property
        Public Property innerHTML As String Implements IHTMLElement.innerHTML
            Get
                Return doc.Markup(Node.ChildNodes)
            End Get
            Set(ByVal value As String)
                ' Any element's markup can be replaced here, whereas MSHTML throws when innerHTML
                ' is set on TABLE, TBODY, THEAD, TFOOT, TR and some other elements, so table edits
                ' there must go through insertRow, insertCell and their kin.
                Node.InnerHtml = value
                doc.Changed()
            End Set
        End Property
        Public Function getAttribute(ByVal strAttributeName As String, Optional ByVal lFlags As Integer = 0) As Object Implements IHTMLElement.getAttribute
            ' lFlags is ignored in this stub; in MSHTML it chooses case-sensitive matching and
            ' whether the value comes back converted to a string.
            Return Node.GetAttributeValue(strAttributeName, CStr(Nothing))
        End Function
        Public ReadOnly Property style As IHTMLStyle Implements IHTMLElement.style
            Get
                Return New HTMLStyle(doc, Node)
            End Get
        End Property
        Public ReadOnly Property runtimeStyle As IHTMLStyle Implements IHTMLTable.runtimeStyle, HTMLTableCell.runtimeStyle, HTMLBody.runtimeStyle
            Get
                ' This style is only held as text and is never applied to what the box shows,
                ' whereas MSHTML's runtimeStyle overrides the element's other styles when it
                ' renders, without entering the markup.
                Return runtime
            End Get
        End Property

        Public ReadOnly Property border As Object Implements IHTMLTable.border
            Get
                ' border, borderColor and cellSpacing are read-only here and only echo the
                ' attributes, while MSHTML's IHTMLTable lets them be set as well.
                Return getAttribute("border")
            End Get
        End Property
        Public ReadOnly Property borderColor As Object Implements IHTMLTable.borderColor
            Get
                Return getAttribute("bordercolor")
            End Get
        End Property
        Public ReadOnly Property cellSpacing As Object Implements IHTMLTable.cellSpacing
            Get
                Return getAttribute("cellspacing")
            End Get
        End Property

        ''' <summary>The TRs whose nearest TABLE is this node's table, in order.</summary>
        Private Function RowNodes() As List(Of HtmlNode)
            Dim table As HtmlNode = If(Node.Name = "table", Node, Node.Ancestors("table").First())
            Return table.Descendants("tr").Where(Function(r) r.Ancestors("table").First() Is table).ToList()
        End Function
        Private Shared Function CellNodes(ByVal row As HtmlNode) As List(Of HtmlNode)
            Return row.ChildNodes.Where(Function(c) c.Name = "td" OrElse c.Name = "th").ToList()
        End Function
        Private Function Collect(ByVal nodes As IEnumerable(Of HtmlNode)) As IHTMLElementCollection
            Return New HTMLElementCollection(nodes.Select(AddressOf doc.Wrap))
        End Function

        Public ReadOnly Property rows As IHTMLElementCollection Implements IHTMLTable.rows
            Get
                Return Collect(RowNodes())
            End Get
        End Property
        ''' <summary>A table's cells are those of all its rows; a row's are its own.</summary>
        Public ReadOnly Property cells As IHTMLElementCollection Implements IHTMLTable.cells, IHTMLTableRow.cells
            Get
                If Node.Name = "table" Then Return Collect(RowNodes().SelectMany(AddressOf CellNodes))
                Return Collect(CellNodes(Node))
            End Get
        End Property
        ''' <summary>-1, or the count of rows, appends to the last row's section.</summary>
        Public Function insertRow(Optional ByVal index As Integer = -1) As Object Implements IHTMLTable.insertRow
            Return Insert(RowNodes(), index, "tr")
        End Function
        Public Function insertCell(Optional ByVal index As Integer = -1) As Object Implements IHTMLTableRow.insertCell
            Return Insert(CellNodes(Node), index, "td")
        End Function
        Private Function Insert(ByVal siblings As List(Of HtmlNode), ByVal index As Integer, ByVal tag As String) As Object
            Dim added As HtmlNode = Node.OwnerDocument.CreateElement(tag)
            If index = -1 OrElse index = siblings.Count Then
                If siblings.Count = 0 Then Node.AppendChild(added) Else siblings.Last().ParentNode.InsertAfter(added, siblings.Last())
            Else
                siblings(index).ParentNode.InsertBefore(added, siblings(index))
            End If
            doc.Changed()
            Return doc.Wrap(added)
        End Function
        Public Sub deleteRow(Optional ByVal index As Integer = -1) Implements IHTMLTable.deleteRow
            Remove(RowNodes(), index)
        End Sub
        Public Sub deleteCell(Optional ByVal index As Integer = -1) Implements IHTMLTableRow.deleteCell
            Remove(CellNodes(Node), index)
        End Sub
        Private Sub Remove(ByVal siblings As List(Of HtmlNode), ByVal index As Integer)
            siblings(If(index = -1, siblings.Count - 1, index)).Remove()
            doc.Changed()
        End Sub
        Public ReadOnly Property rowIndex As Integer Implements IHTMLTableRow.rowIndex
            Get
                Return RowNodes().IndexOf(Node)
            End Get
        End Property

        Public Property rowSpan As Integer Implements IHTMLTableCell.rowSpan
            Get
                Return Node.GetAttributeValue("rowspan", 1)
            End Get
            Set(ByVal value As Integer)
                Node.SetAttributeValue("rowspan", value.ToString)
                doc.Changed()
            End Set
        End Property
        Public Property colSpan As Integer Implements IHTMLTableCell.colSpan
            Get
                Return Node.GetAttributeValue("colspan", 1)
            End Get
            Set(ByVal value As Integer)
                Node.SetAttributeValue("colspan", value.ToString)
                doc.Changed()
            End Set
        End Property
        Public ReadOnly Property cellIndex As Integer Implements IHTMLTableCell.cellIndex
            Get
                Return CellNodes(Node.ParentNode).IndexOf(Node)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' An element's style. Given a node it reads and writes that node's style attribute; without
    ''' one it is a runtimeStyle, kept beside the element and never written into the markup.
    ''' </summary>
    Public Class HTMLStyle
        Implements IHTMLStyle
        Private ReadOnly doc As HTMLDocument
        Private ReadOnly node As HtmlNode
        Private text As String = ""

        Friend Sub New(ByVal doc As HTMLDocument, ByVal node As HtmlNode)
            Me.doc = doc
            Me.node = node
        End Sub

        Private ReadOnly Property cssText As String
            Get
                Return If(node Is Nothing, text, node.GetAttributeValue("style", ""))
            End Get
        End Property
        ''' <summary>One CSS property by its name, "" when it is not set; setting "" or Nothing
        ''' removes it.</summary>
        Private Property Css(ByVal name As String) As String
            Get
                For Each declaration As String In cssText.Split(";"c)
                    Dim pair() As String = declaration.Split({":"c}, 2)
                    If pair.Length = 2 AndAlso pair(0).Trim.ToLower = name Then Return pair(1).Trim
                Next
                Return ""
            End Get
            Set(ByVal value As String)
                Dim kept As List(Of String) = cssText.Split(";"c).Select(Function(d) d.Trim).Where(Function(d) d <> "" AndAlso d.Split(":"c)(0).Trim.ToLower <> name).ToList()
                If value <> "" Then kept.Add(name & ": " & value)
                If node Is Nothing Then
                    text = String.Join("; ", kept)
                Else
                    node.SetAttributeValue("style", String.Join("; ", kept))
                    doc.Changed()
                End If
            End Set
        End Property

        Public Property position As String Implements IHTMLStyle.position
            Get
                Return Css("position")
            End Get
            Set(ByVal value As String)
                Css("position") = value
            End Set
        End Property
        ''' <summary>Nothing when z-index is not set.</summary>
        Public Property zIndex As Object Implements IHTMLStyle.zIndex
            Get
                Return If(Css("z-index") = "", Nothing, Css("z-index"))
            End Get
            Set(ByVal value As Object)
                Css("z-index") = CStr(value)
            End Set
        End Property
        Public Property border As String Implements IHTMLStyle.border
            Get
                Return Css("border")
            End Get
            Set(ByVal value As String)
                Css("border") = value
            End Set
        End Property
        Public Property borderColor As String Implements IHTMLStyle.borderColor
            Get
                Return Css("border-color")
            End Get
            Set(ByVal value As String)
                Css("border-color") = value
            End Set
        End Property
        Public Property borderStyle As String Implements IHTMLStyle.borderStyle
            Get
                Return Css("border-style")
            End Get
            Set(ByVal value As String)
                Css("border-style") = value
            End Set
        End Property
        Public Property borderCollapse As String Implements IHTMLStyle.borderCollapse
            Get
                Return Css("border-collapse")
            End Get
            Set(ByVal value As String)
                Css("border-collapse") = value
            End Set
        End Property
        Public Property backgroundImage As String Implements IHTMLStyle.backgroundImage
            Get
                Return Css("background-image")
            End Get
            Set(ByVal value As String)
                Css("background-image") = value
            End Set
        End Property
    End Class

    ''' <summary>The elements that a query found, in document order.</summary>
    Public Class HTMLElementCollection
        Implements IHTMLElementCollection
        Private ReadOnly items As List(Of HTMLDOMNode)

        Friend Sub New(ByVal items As IEnumerable(Of HTMLDOMNode))
            Me.items = items.ToList()
        End Sub
        Public ReadOnly Property length As Integer Implements IHTMLElementCollection.length
            Get
                Return items.Count
            End Get
        End Property
        ''' <summary>A number gives that position (Nothing past the end); a string the first
        ''' element with that id or name.</summary>
        Public Function item(Optional ByVal name As Object = Nothing, Optional ByVal index As Object = Nothing) As Object Implements IHTMLElementCollection.item
            ' The index argument is ignored and the first match is returned; MSHTML instead gives
            ' a collection when several elements share the id or name, and index then chooses one
            ' of them.
            If TypeOf name Is String Then Return items.FirstOrDefault(Function(e) e.getAttribute("id") = name OrElse e.getAttribute("name") = name)
            Dim position As Integer = CInt(name)
            Return If(position >= 0 AndAlso position < items.Count, items(position), Nothing)
        End Function
    End Class
End Namespace
