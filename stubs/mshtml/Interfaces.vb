' Stand-in for the MSHTML type library (Windows only): its interfaces hold just the members that
' htmleditocx calls, and the small types beside them carry what tells one from another.
Namespace mshtml
    ''' <summary>
    ''' The document's events. Visual Basic declares no event whose delegate returns a value, so a
    ''' handler's result reaches FireEvent only through the advised sinks and attachEvent.
    ''' </summary>
    Public Delegate Sub HTMLDocumentEvents2Handler(ByVal pEvtObj As IHTMLEventObj)

    <Guid("3050f613-98b5-11cf-bb82-00aa00bdce0b")>
    Public Interface HTMLDocumentEvents2
        Sub onrowsinserted(ByVal pEvtObj As IHTMLEventObj)
        Sub onactivate(ByVal pEvtObj As IHTMLEventObj)
        Sub onafterupdate(ByVal pEvtObj As IHTMLEventObj)
        Function onbeforeactivate(ByVal pEvtObj As IHTMLEventObj) As Boolean
        Function onbeforedeactivate(ByVal pEvtObj As IHTMLEventObj) As Boolean
        Sub onbeforeeditfocus(ByVal pEvtObj As IHTMLEventObj)
        Function onbeforeupdate(ByVal pEvtObj As IHTMLEventObj) As Boolean
        Sub oncellchange(ByVal pEvtObj As IHTMLEventObj)
        Function onclick(ByVal pEvtObj As IHTMLEventObj) As Boolean
        Function oncontextmenu(ByVal pEvtObj As IHTMLEventObj) As Boolean
        Function oncontrolselect(ByVal pEvtObj As IHTMLEventObj) As Boolean
        Sub ondataavailable(ByVal pEvtObj As IHTMLEventObj)
        Sub ondatasetchanged(ByVal pEvtObj As IHTMLEventObj)
        Sub ondatasetcomplete(ByVal pEvtObj As IHTMLEventObj)
        Function ondblclick(ByVal pEvtObj As IHTMLEventObj) As Boolean
        Sub ondeactivate(ByVal pEvtObj As IHTMLEventObj)
        Function ondragstart(ByVal pEvtObj As IHTMLEventObj) As Boolean
        Function onerrorupdate(ByVal pEvtObj As IHTMLEventObj) As Boolean
        Sub onfocusin(ByVal pEvtObj As IHTMLEventObj)
        Sub onfocusout(ByVal pEvtObj As IHTMLEventObj)
        Function onhelp(ByVal pEvtObj As IHTMLEventObj) As Boolean
        Sub onkeydown(ByVal pEvtObj As IHTMLEventObj)
        Function onkeypress(ByVal pEvtObj As IHTMLEventObj) As Boolean
        Sub onkeyup(ByVal pEvtObj As IHTMLEventObj)
        Sub onmousedown(ByVal pEvtObj As IHTMLEventObj)
        Sub onmousemove(ByVal pEvtObj As IHTMLEventObj)
        Sub onmouseout(ByVal pEvtObj As IHTMLEventObj)
        Sub onmouseover(ByVal pEvtObj As IHTMLEventObj)
        Sub onmouseup(ByVal pEvtObj As IHTMLEventObj)
        Function onmousewheel(ByVal pEvtObj As IHTMLEventObj) As Boolean
        Sub onpropertychange(ByVal pEvtObj As IHTMLEventObj)
        Sub onreadystatechange(ByVal pEvtObj As IHTMLEventObj)
        Sub onrowenter(ByVal pEvtObj As IHTMLEventObj)
        Function onrowexit(ByVal pEvtObj As IHTMLEventObj) As Boolean
        Sub onrowsdelete(ByVal pEvtObj As IHTMLEventObj)
        Sub onselectionchange(ByVal pEvtObj As IHTMLEventObj)
        Function onselectstart(ByVal pEvtObj As IHTMLEventObj) As Boolean
        Function onstop(ByVal pEvtObj As IHTMLEventObj) As Boolean
    End Interface

    Public Interface IHTMLDocument
    End Interface

    Public Interface IHTMLDocument2
        Inherits IHTMLDocument
        ReadOnly Property selection As IHTMLSelectionObject
        Function elementFromPoint(ByVal x As Integer, ByVal y As Integer) As IHTMLElement
    End Interface

    Public Interface IHTMLSelectionObject
        ReadOnly Property type As String
        Function createRange() As Object
    End Interface

    Public Interface IHTMLTxtRange
        Sub collapse(Optional ByVal start As Boolean = True)
        Function parentElement() As IHTMLElement
        Sub pasteHTML(ByVal html As String)
    End Interface

    Public Interface IHTMLControlRange
        Function commonParentElement() As IHTMLElement
    End Interface

    Public Interface IHTMLDOMNode
        ReadOnly Property nodeName As String
        ReadOnly Property nodeType As Integer
        ReadOnly Property nodeValue As Object
    End Interface

    Public Interface IHTMLElement
        ReadOnly Property tagName As String
        ReadOnly Property parentElement As IHTMLElement
        Property innerHTML As String
        Function getAttribute(ByVal strAttributeName As String, Optional ByVal lFlags As Integer = 0) As Object
        ReadOnly Property style As IHTMLStyle
    End Interface

    Public Interface IHTMLStyle
        Property position As String
        Property zIndex As Object
        Property border As String
        Property borderColor As String
        Property borderStyle As String
        Property borderCollapse As String
        Property backgroundImage As String
    End Interface

    Public Interface IHTMLElementCollection
        ReadOnly Property length As Integer
        Function item(Optional ByVal name As Object = Nothing, Optional ByVal index As Object = Nothing) As Object
    End Interface

    Public Interface IHTMLTable
        ReadOnly Property border As Object
        ReadOnly Property borderColor As Object
        ReadOnly Property cellSpacing As Object
        ReadOnly Property rows As IHTMLElementCollection
        ReadOnly Property cells As IHTMLElementCollection
        ReadOnly Property runtimeStyle As IHTMLStyle
        Function insertRow(Optional ByVal index As Integer = -1) As Object
        Sub deleteRow(Optional ByVal index As Integer = -1)
    End Interface

    Public Interface HTMLTable
        Inherits IHTMLTable
    End Interface

    Public Interface IHTMLTableRow
        ReadOnly Property rowIndex As Integer
        ReadOnly Property cells As IHTMLElementCollection
        Function insertCell(Optional ByVal index As Integer = -1) As Object
        Sub deleteCell(Optional ByVal index As Integer = -1)
    End Interface

    Public Interface IHTMLTableCell
        Property rowSpan As Integer
        Property colSpan As Integer
        ReadOnly Property cellIndex As Integer
    End Interface

    Public Interface HTMLTableCell
        Inherits IHTMLTableCell
        ReadOnly Property runtimeStyle As IHTMLStyle
    End Interface

    Public Interface HTMLBody
        ReadOnly Property runtimeStyle As IHTMLStyle
    End Interface

    Public Interface IHTMLEventObj
        ReadOnly Property type As String
    End Interface

    Public Interface IHTMLStyleSheet
        ReadOnly Property href As String
    End Interface

    Public Interface IHTMLDOMAttribute
        ReadOnly Property nodeName As String
        Property nodeValue As Object
    End Interface

    Public Interface IHTMLRenderStyle
    End Interface

    ''' <summary>The frames (FRAME and IFRAME elements) of a document.</summary>
    Public Class FramesCollection
        Inherits HTMLElementCollection
        ''' <summary>
        ''' The real document.frames collection yields the frames' window objects; this stub yields
        ''' the FRAME and IFRAME element nodes instead.
        ''' </summary>
        Friend Sub New(ByVal items As IEnumerable(Of HTMLDOMNode))
            MyBase.New(items)
        End Sub
    End Class

    Public Class HTMLLocation
        Public ReadOnly Property href As String
        Friend Sub New(ByVal href As String)
            Me.href = href
        End Sub
    End Class

    Public Class HTMLEventObj
        Implements IHTMLEventObj
        ''' <summary>
        ''' Only the event type is carried here; the real MSHTML event object also exposes
        ''' srcElement, keyCode, returnValue and many more members, none of which this stub
        ''' provides.
        ''' </summary>
        Public ReadOnly Property type As String Implements IHTMLEventObj.type
        Friend Sub New(ByVal type As String)
            Me.type = type
        End Sub
    End Class

    Public Class HTMLStyleSheet
        Implements IHTMLStyleSheet
        Public ReadOnly Property href As String Implements IHTMLStyleSheet.href
        Friend Sub New(ByVal href As String)
            Me.href = href
        End Sub
    End Class

    Public Class HTMLDOMAttribute
        Implements IHTMLDOMAttribute
        Public ReadOnly Property nodeName As String Implements IHTMLDOMAttribute.nodeName
        Public Property nodeValue As Object Implements IHTMLDOMAttribute.nodeValue
        Friend Sub New(ByVal nodeName As String)
            Me.nodeName = nodeName
        End Sub
    End Class

    Public Class HTMLRenderStyle
        Implements IHTMLRenderStyle
    End Class

    ''' <summary>A selection made of one element, such as a table cell selected whole.</summary>
    Public Class HTMLControlRange
        Implements IHTMLControlRange
        Private ReadOnly element As IHTMLElement
        Friend Sub New(ByVal element As IHTMLElement)
            Me.element = element
        End Sub
        Public Function commonParentElement() As IHTMLElement Implements IHTMLControlRange.commonParentElement
            Return element
        End Function
    End Class

    ''' <summary>A text range over the markup's characters from start to finish.</summary>
    Public Class HTMLTxtRange
        Implements IHTMLTxtRange
        Private ReadOnly doc As HTMLDocument
        Private start, finish As Integer
        Friend Sub New(ByVal doc As HTMLDocument, ByVal start As Integer, ByVal finish As Integer)
            Me.doc = doc
            Me.start = start
            Me.finish = finish
        End Sub
        Public Sub collapse(Optional ByVal toStart As Boolean = True) Implements IHTMLTxtRange.collapse
            If toStart Then finish = start Else start = finish
        End Sub
        Public Function parentElement() As IHTMLElement Implements IHTMLTxtRange.parentElement
            Return doc.Wrap(doc.ElementAt(start, finish))
        End Function
        Public Sub pasteHTML(ByVal html As String) Implements IHTMLTxtRange.pasteHTML
            doc.Paste(start, finish, html)
        End Sub
    End Class

    ''' <summary>The document's selection: the browser box's caret and selected text.</summary>
    Public Class HTMLSelectionObject
        Implements IHTMLSelectionObject
        Private ReadOnly doc As HTMLDocument
        Friend Sub New(ByVal doc As HTMLDocument)
            Me.doc = doc
        End Sub
        ''' <summary>"Control" when the selected text is one element's markup, "Text" for other
        ''' selected text, "None" when the caret is collapsed.</summary>
        Public ReadOnly Property type As String Implements IHTMLSelectionObject.type
            Get
                If doc.View Is Nothing OrElse doc.View.SelectionLength = 0 Then Return "None"
                ' Real MSHTML reports "Control" only for a control selection, such as an image or
                ' table picked with sizing handles, and never for a text selection. This stub
                ' instead reports "Control" whenever Selected finds an element for the selected
                ' text.
                Return If(doc.Selected() Is Nothing, "Text", "Control")
            End Get
        End Property
        Public Function createRange() As Object Implements IHTMLSelectionObject.createRange
            If doc.View Is Nothing Then Return New HTMLTxtRange(doc, -1, -1)
            Dim element As HtmlNode = doc.Selected()
            ' Because of that, a text selection that Selected matches to an element yields a
            ' control range here, whereas real MSHTML would return a text range for it.
            If element IsNot Nothing Then Return New HTMLControlRange(doc.Wrap(element))
            Return New HTMLTxtRange(doc, doc.View.SelectionStart, doc.View.SelectionStart + doc.View.SelectionLength)
        End Function
    End Class
End Namespace
