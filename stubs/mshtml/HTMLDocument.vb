' Stand-in for MSHTML's document (Windows only), over an HtmlAgilityPack document. The browser
' box that shows it (View) gives its selection; every change made here shows there again.
Namespace mshtml
    Public Class HTMLDocument
        Implements IHTMLDocument2, IHTMLDOMNode, UCOMIConnectionPointContainer, UCOMIConnectionPoint,
            d4htmlinterface.htmlinterface.IOleCommandTarget, IShellLinkVB.IPersistFileVB

        Public Event onrowsinserted As HTMLDocumentEvents2Handler
        Public Event onactivate As HTMLDocumentEvents2Handler
        Public Event onafterupdate As HTMLDocumentEvents2Handler
        Public Event onbeforeactivate As HTMLDocumentEvents2Handler
        Public Event onbeforedeactivate As HTMLDocumentEvents2Handler
        Public Event onbeforeeditfocus As HTMLDocumentEvents2Handler
        Public Event onbeforeupdate As HTMLDocumentEvents2Handler
        Public Event oncellchange As HTMLDocumentEvents2Handler
        Public Event onclick As HTMLDocumentEvents2Handler
        Public Event oncontextmenu As HTMLDocumentEvents2Handler
        Public Event oncontrolselect As HTMLDocumentEvents2Handler
        Public Event ondataavailable As HTMLDocumentEvents2Handler
        Public Event ondatasetchanged As HTMLDocumentEvents2Handler
        Public Event ondatasetcomplete As HTMLDocumentEvents2Handler
        Public Event ondblclick As HTMLDocumentEvents2Handler
        Public Event ondeactivate As HTMLDocumentEvents2Handler
        Public Event ondragstart As HTMLDocumentEvents2Handler
        Public Event onerrorupdate As HTMLDocumentEvents2Handler
        Public Event onfocusin As HTMLDocumentEvents2Handler
        Public Event onfocusout As HTMLDocumentEvents2Handler
        Public Event onhelp As HTMLDocumentEvents2Handler
        Public Event onkeydown As HTMLDocumentEvents2Handler
        Public Event onkeypress As HTMLDocumentEvents2Handler
        Public Event onkeyup As HTMLDocumentEvents2Handler
        Public Event onmousedown As HTMLDocumentEvents2Handler
        Public Event onmousemove As HTMLDocumentEvents2Handler
        Public Event onmouseout As HTMLDocumentEvents2Handler
        Public Event onmouseover As HTMLDocumentEvents2Handler
        Public Event onmouseup As HTMLDocumentEvents2Handler
        Public Event onmousewheel As HTMLDocumentEvents2Handler
        Public Event onpropertychange As HTMLDocumentEvents2Handler
        Public Event onreadystatechange As HTMLDocumentEvents2Handler
        Public Event onrowenter As HTMLDocumentEvents2Handler
        Public Event onrowexit As HTMLDocumentEvents2Handler
        Public Event onrowsdelete As HTMLDocumentEvents2Handler
        Public Event onselectionchange As HTMLDocumentEvents2Handler
        Public Event onselectstart As HTMLDocumentEvents2Handler
        Public Event onstop As HTMLDocumentEvents2Handler

        Private Shared ReadOnly EditGroup As New Guid("DE4BA900-59CA-11CF-9592-444553540000")
        Friend View As TextBox
        Private dom As New HtmlAgilityPack.HtmlDocument
        Private location_ As String = ""
        Private ReadOnly wrappers As New Dictionary(Of HtmlNode, HTMLDOMNode)
        Private ReadOnly sinks As New Dictionary(Of Integer, Object)
        Private ReadOnly attached As New List(Of KeyValuePair(Of String, [Delegate]))
        Private ReadOnly cookies As New Dictionary(Of String, String)
        Private ReadOnly states As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private nextCookie As Integer = 1

        ''' <summary>
        ''' designMode starts as Off here, and setting it changes nothing in the box, which stays
        ''' read-only; in MSHTML it starts as Inherit, and On makes the page editable.
        ''' </summary>
        Public Property designMode As String = "Off"
        Public Property readyState As String = "uninitialized"
        ''' <summary>The zero-border setting that command 2328 last sent.</summary>
        Public ReadOnly Property ZeroBorders As Object
        ''' <summary>The glyph entries that command &amp;H921 added since &amp;H920 emptied them.</summary>
        Public ReadOnly Property GlyphTable As New List(Of Object)

        ''' <summary>Reads the page at url: a local path or file: URL that file, anything else an
        ''' empty page that keeps the URL.</summary>
        Friend Sub Load(ByVal url As String)
            location_ = url
            dom = New HtmlAgilityPack.HtmlDocument
            Dim file As String = FilePath()
            ' A URL that is not an existing file gives an empty page here, where MSHTML would
            ' download it.
            If file Is Nothing Then dom.LoadHtml("<html><head></head><body></body></html>") Else dom.Load(file)
            wrappers.Clear()
            ' readyState jumps straight to complete with one onreadystatechange, and Load returns
            ' only after that; MSHTML loads asynchronously and passes through loading and
            ' interactive first, firing the event at each step.
            readyState = "complete"
            FireEvent("onreadystatechange")
            Changed()
        End Sub
        Private Function FilePath() As String
            Dim u As Uri = Nothing
            Dim path As String = If(Uri.TryCreate(location_, UriKind.Absolute, u) AndAlso u.IsFile, u.LocalPath, location_)
            Return If(IO.File.Exists(path), path, Nothing)
        End Function

        '---- markup, and where each node stands in it ----
        Friend Function Wrap(ByVal node As HtmlNode) As HTMLDOMNode
            If node Is Nothing Then Return Nothing
            If Not wrappers.ContainsKey(node) Then wrappers(node) = New HTMLDOMNode(Me, node)
            Return wrappers(node)
        End Function
        Friend Function Markup(Optional ByVal nodes As IEnumerable(Of HtmlNode) = Nothing, Optional ByVal spans As List(Of Tuple(Of HtmlNode, Integer, Integer)) = Nothing) As String
            Dim sb As New Text.StringBuilder
            For Each n As HtmlNode In If(nodes, dom.DocumentNode.ChildNodes)
                Write(n, sb, spans)
            Next
            Return sb.ToString
        End Function
        Private Sub Write(ByVal n As HtmlNode, ByVal sb As Text.StringBuilder, ByVal spans As List(Of Tuple(Of HtmlNode, Integer, Integer)))
            Dim start As Integer = sb.Length
            If n.NodeType = HtmlNodeType.Element Then
                sb.Append("<" & n.OriginalName)
                For Each a As HtmlAttribute In n.Attributes
                    sb.Append(" " & a.OriginalName & "=""" & a.Value.Replace("""", "&quot;") & """")
                Next
                sb.Append(">")
                If n.HasChildNodes OrElse Not HtmlNode.IsEmptyElement(n.Name) Then
                    For Each c As HtmlNode In n.ChildNodes
                        Write(c, sb, spans)
                    Next
                    sb.Append("</" & n.OriginalName & ">")
                End If
            Else
                sb.Append(n.OuterHtml)
            End If
            spans?.Add(Tuple.Create(n, start, sb.Length))
        End Sub
        Private Function Spans() As List(Of Tuple(Of HtmlNode, Integer, Integer))
            Dim found As New List(Of Tuple(Of HtmlNode, Integer, Integer))
            Markup(Nothing, found)
            Return found
        End Function
        ''' <summary>Shows the document again in its box, keeping the caret where it was.</summary>
        Friend Sub Changed()
            If View Is Nothing Then Return
            Dim caret As Integer = View.SelectionStart
            View.Text = Markup()
            View.SelectionStart = Math.Min(caret, View.TextLength)
        End Sub
        ''' <summary>The innermost element holding the markup from start to finish, never above
        ''' BODY, as in MSHTML.</summary>
        Friend Function ElementAt(ByVal start As Integer, ByVal finish As Integer) As HtmlNode
            Dim holder As HtmlNode = Spans().Where(Function(s) s.Item1.NodeType = HtmlNodeType.Element AndAlso s.Item2 < start AndAlso finish < s.Item3).
                OrderBy(Function(s) s.Item3 - s.Item2).Select(Function(s) s.Item1).FirstOrDefault()
            If holder Is Nothing OrElse Not holder.AncestorsAndSelf("body").Any() Then Return BodyNode
            Return holder
        End Function
        ''' <summary>The element whose markup is exactly the box's selected text; Nothing for a
        ''' collapsed caret.</summary>
        Friend Function Selected() As HtmlNode
            If View.SelectionLength = 0 Then Return Nothing
            Dim start As Integer = View.SelectionStart, finish As Integer = View.SelectionStart + View.SelectionLength
            Return Spans().Where(Function(s) s.Item1.NodeType = HtmlNodeType.Element AndAlso s.Item2 = start AndAlso s.Item3 = finish).
                Select(Function(s) s.Item1).FirstOrDefault()
        End Function
        ''' <summary>Puts the parsed html in place of the markup from start to finish: a text node
        ''' holding both is split there; elsewhere it goes at the end of the parent element.</summary>
        Friend Sub Paste(ByVal start As Integer, ByVal finish As Integer, ByVal html As String)
            Dim holder As HtmlNode = dom.CreateElement("div")
            holder.InnerHtml = html
            Dim text = Spans().FirstOrDefault(Function(s) s.Item1.NodeType = HtmlNodeType.Text AndAlso s.Item2 <= start AndAlso finish <= s.Item3)
            If text Is Nothing Then
                Dim parent As HtmlNode = ElementAt(start, finish)
                For Each n As HtmlNode In holder.ChildNodes.ToList()
                    parent.AppendChild(n)
                Next
            Else
                Dim node As HtmlTextNode = text.Item1
                Dim raw As String = node.Text
                node.ParentNode.InsertBefore(dom.CreateTextNode(raw.Substring(0, start - text.Item2)), node)
                For Each n As HtmlNode In holder.ChildNodes.ToList()
                    node.ParentNode.InsertBefore(n, node)
                Next
                node.Text = raw.Substring(finish - text.Item2)
            End If
            Changed()
        End Sub

        '---- selection ----
        Public ReadOnly Property selection As IHTMLSelectionObject Implements IHTMLDocument2.selection
            Get
                Return New HTMLSelectionObject(Me)
            End Get
        End Property
        ''' <summary>The element at the box's character under the point.</summary>
        Public Function elementFromPoint(ByVal x As Integer, ByVal y As Integer) As IHTMLElement Implements IHTMLDocument2.elementFromPoint
            Dim at As Integer = If(View Is Nothing, -1, View.GetCharIndexFromPosition(New Drawing.Point(x, y)))
            Return Wrap(ElementAt(at, at))
        End Function

        '---- events ----
        ''' <summary>Raises the event of that name, then calls the method of that name on every
        ''' advised sink and every handler given to attachEvent; False where any returned False.</summary>
        Public Function FireEvent(ByVal bstrEventName As String, Optional ByVal pvarEventObject As Object = Nothing) As Boolean
            Dim e As IHTMLEventObj = If(TryCast(pvarEventObject, IHTMLEventObj), New HTMLEventObj(bstrEventName.Substring(2)))
            Dim results As New List(Of Object)
            Dim raised As [Delegate] = GetType(HTMLDocument).GetField(bstrEventName & "Event", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(Me)
            If raised IsNot Nothing Then results.Add(raised.DynamicInvoke(e))
            For Each sink As Object In sinks.Values.ToList()
                results.Add(CallByName(sink, bstrEventName, CallType.Method, e))
            Next
            For Each handler In attached.Where(Function(a) a.Key = bstrEventName).ToList()
                results.Add(handler.Value.DynamicInvoke(e))
            Next
            Return Not results.Contains(False)
        End Function
        Public Function attachEvent(ByVal ev As String, ByVal pdisp As Object) As Boolean
            attached.Add(New KeyValuePair(Of String, [Delegate])(ev, pdisp))
            Return True
        End Function
        Public Function CreateEventObject(Optional ByVal pvarEventObject As Object = Nothing) As IHTMLEventObj
            Return New HTMLEventObj(If(TryCast(pvarEventObject, IHTMLEventObj)?.type, ""))
        End Function

        '---- the connection point for HTMLDocumentEvents2 sinks ----
        Public Sub FindConnectionPoint(ByRef riid As Guid, ByRef ppCP As UCOMIConnectionPoint) Implements UCOMIConnectionPointContainer.FindConnectionPoint
            ' Only HTMLDocumentEvents2 is offered here; MSHTML's document also has connection
            ' points for HTMLDocumentEvents and IPropertyNotifySink, which give Nothing in this
            ' stub.
            ppCP = If(riid = GetType(HTMLDocumentEvents2).GUID, Me, Nothing)
        End Sub
        Public Sub Advise(ByVal pUnkSink As Object, ByRef pdwCookie As Integer) Implements UCOMIConnectionPoint.Advise
            pdwCookie = nextCookie
            sinks(pdwCookie) = pUnkSink
            nextCookie += 1
        End Sub
        Public Sub Unadvise(ByVal dwCookie As Integer) Implements UCOMIConnectionPoint.Unadvise
            sinks.Remove(dwCookie)
        End Sub
        Public Sub GetConnectionInterface(ByRef pIID As Guid) Implements UCOMIConnectionPoint.GetConnectionInterface
            pIID = GetType(HTMLDocumentEvents2).GUID
        End Sub
        Public Sub GetConnectionPointContainer(ByRef ppCPC As UCOMIConnectionPointContainer) Implements UCOMIConnectionPoint.GetConnectionPointContainer
            ppCPC = Me
        End Sub
        ''' <summary>Enumerating is not offered, as MSHTML's E_NOTIMPL.</summary>
        Public Sub EnumConnections(ByRef ppEnum As UCOMIEnumConnections) Implements UCOMIConnectionPoint.EnumConnections
            Throw New NotImplementedException()
        End Sub
        Public Sub EnumConnectionPoints(ByRef ppEnum As UCOMIEnumConnectionPoints) Implements UCOMIConnectionPointContainer.EnumConnectionPoints
            Throw New NotImplementedException()
        End Sub

        '---- commands ----
        ''' <summary>Reports the edit group's three commands supported and enabled.</summary>
        Public Sub QueryStatus(ByRef pguidCmdGroup As Guid, ByVal cCmds As UInteger, ByVal prgCmds As IntPtr, ByVal pCmdText As IntPtr) Implements d4htmlinterface.htmlinterface.IOleCommandTarget.QueryStatus
            For i As Integer = 0 To CInt(cCmds) - 1
                Dim id As Integer = Marshal.ReadInt32(prgCmds, i * 8)
                ' Any command but these three is reported as neither supported nor enabled, and
                ' pCmdText is never filled, unlike MSHTML, whose command group covers many more.
                Marshal.WriteInt32(prgCmds, i * 8 + 4, If(pguidCmdGroup = EditGroup AndAlso (id = 2328 OrElse id = &H920 OrElse id = &H921), 3, 0))
            Next
        End Sub
        ''' <summary>2328 keeps the zero-border setting, &amp;H921 adds to the glyph table and
        ''' &amp;H920 empties it.</summary>
        Public Sub Exec(ByRef pguidCmdGroup As Guid, ByVal nCmdID As UInteger, ByVal nCmdexecopt As UInteger, ByRef pvaIn As Object, ByRef pvaOut As Object) Implements d4htmlinterface.htmlinterface.IOleCommandTarget.Exec
            ' Commands of another group, and every other command of this group, are ignored
            ' silently here; MSHTML carries out the many commands of its group and returns an
            ' OLECMDERR code for a group or command it does not know.
            If pguidCmdGroup <> EditGroup Then Return
            Select Case nCmdID
                Case 2328
                    _ZeroBorders = pvaIn
                Case &H921
                    GlyphTable.Add(pvaIn)
                Case &H920
                    GlyphTable.Clear()
            End Select
        End Sub
        ''' <summary>With no value a command's state flips; with one it is stored and the state
        ''' set. EditMode and BrowseMode turn designMode on and off; Refresh reloads; SaveAs saves.</summary>
        Public Function execCommand(ByVal cmdID As String, Optional ByVal showUI As Boolean = False, Optional ByVal value As Object = Nothing) As Boolean
            If cmdID = "" Then Return False
            ' Apart from the cases below, a command only flips or stores a state and never changes
            ' the markup, and the result is always True; in MSHTML, commands such as Bold format
            ' the selection.
            If value Is Nothing OrElse "".Equals(value) Then
                states(cmdID) = Not queryCommandState(cmdID)
            Else
                values(cmdID) = value
                states(cmdID) = True
                If cmdID.ToLower = "saveas" Then Save(value, False)
            End If
            Select Case cmdID.ToLower
                Case "editmode"
                    designMode = "On"
                Case "browsemode"
                    designMode = "Off"
                Case "refresh"
                    Load(location_)
            End Select
            Return True
        End Function
        Public Function queryCommandState(ByVal cmdID As String) As Boolean
            Dim state As Boolean
            states.TryGetValue(cmdID, state)
            Return state
        End Function
        Public Function queryCommandValue(ByVal cmdID As String) As Object
            If cmdID.ToLower = "browsemode" Then Return designMode <> "On"
            Return If(values.ContainsKey(cmdID), values(cmdID), queryCommandState(cmdID))
        End Function
        Public Function queryCommandSupported(ByVal cmdID As String) As Boolean
            ' Every non-empty name counts as supported and enabled here, while MSHTML knows only
            ' its own command names and reports a command as enabled according to the current
            ' selection.
            Return cmdID <> ""
        End Function
        Public Function queryCommandEnabled(ByVal cmdID As String) As Boolean
            Return cmdID <> ""
        End Function
        Public Function queryCommandIndeterm(ByVal cmdID As String) As Boolean
            ' Always False here, where MSHTML reports True when the selection mixes states, as
            ' with partly bold text.
            Return False
        End Function
        Public Function queryCommandText(ByVal cmdID As String) As String
            Return cmdID
        End Function

        Public Sub Save(ByVal pszFileName As String, ByVal fRemember As Boolean) Implements IShellLinkVB.IPersistFileVB.Save
            IO.File.WriteAllText(pszFileName, Markup())
            If fRemember Then location_ = pszFileName
        End Sub

        '---- the tree ----
        Private Shared Function Node(ByVal n As IHTMLDOMNode) As HtmlNode
            Return DirectCast(n, HTMLDOMNode).Node
        End Function
        Private Function Elements(ByVal test As Func(Of HtmlNode, Boolean)) As IEnumerable(Of HTMLDOMNode)
            Return dom.DocumentNode.Descendants().Where(Function(n) n.NodeType = HtmlNodeType.Element AndAlso test(n)).Select(AddressOf Wrap)
        End Function
        Private Function Collect(ByVal test As Func(Of HtmlNode, Boolean)) As IHTMLElementCollection
            Return New HTMLElementCollection(Elements(test))
        End Function
        Private ReadOnly Property BodyNode As HtmlNode
            Get
                Return dom.DocumentNode.Descendants("body").FirstOrDefault()
            End Get
        End Property
        Private ReadOnly Property RootNode As HtmlNode
            Get
                Return dom.DocumentNode.Descendants("html").FirstOrDefault()
            End Get
        End Property

        Public Function createElement(ByVal eTag As String) As IHTMLElement
            Return Wrap(dom.CreateElement(eTag))
        End Function
        Public Function createTextNode(ByVal text As String) As IHTMLDOMNode
            Return Wrap(dom.CreateTextNode(text))
        End Function
        Public Function createComment(ByVal bstrdata As String) As IHTMLDOMNode
            Return Wrap(dom.CreateComment("<!--" & bstrdata & "-->"))
        End Function
        Public Function createAttribute(ByVal bstrattrName As String) As IHTMLDOMAttribute
            Return New HTMLDOMAttribute(bstrattrName)
        End Function
        Public Function createDocumentFragment() As IHTMLDocument2
            Return New HTMLDocument
        End Function
        Public Function createDocumentFromUrl(ByVal bstrUrl As String, ByVal bstrOptions As String) As IHTMLDocument2
            Dim loaded As New HTMLDocument
            loaded.Load(bstrUrl)
            Return loaded
        End Function
        ''' <summary>A LINK to bstrHref, or an empty STYLE, in HEAD: before style sheet lIndex, or last.</summary>
        Public Function createStyleSheet(Optional ByVal bstrHref As String = "", Optional ByVal lIndex As Integer = -1) As IHTMLStyleSheet
            Dim sheet As HtmlNode = dom.CreateElement(If(bstrHref = "", "style", "link"))
            If bstrHref <> "" Then
                sheet.SetAttributeValue("rel", "stylesheet")
                sheet.SetAttributeValue("href", bstrHref)
            End If
            Dim head As HtmlNode = dom.DocumentNode.Descendants("head").First()
            Dim sheets As List(Of HtmlNode) = head.ChildNodes.Where(Function(n) n.Name = "link" OrElse n.Name = "style").ToList()
            If lIndex >= 0 AndAlso lIndex < sheets.Count Then head.InsertBefore(sheet, sheets(lIndex)) Else head.AppendChild(sheet)
            Changed()
            Return New HTMLStyleSheet(bstrHref)
        End Function
        Public Function createRenderStyle(ByVal v As String) As IHTMLRenderStyle
            Return New HTMLRenderStyle
        End Function

        Public Function appendChild(ByVal newChild As IHTMLDOMNode) As IHTMLDOMNode
            dom.DocumentNode.AppendChild(Node(newChild))
            Changed()
            Return newChild
        End Function
        Public Function insertBefore(ByVal newChild As IHTMLDOMNode, Optional ByVal refChild As Object = Nothing) As IHTMLDOMNode
            If TypeOf refChild Is HTMLDOMNode Then dom.DocumentNode.InsertBefore(Node(newChild), Node(refChild)) Else dom.DocumentNode.AppendChild(Node(newChild))
            Changed()
            Return newChild
        End Function
        Public Function removeChild(ByVal oldChild As IHTMLDOMNode) As IHTMLDOMNode
            dom.DocumentNode.RemoveChild(Node(oldChild))
            Changed()
            Return oldChild
        End Function
        Public Function replaceChild(ByVal newChild As IHTMLDOMNode, ByVal oldChild As IHTMLDOMNode) As IHTMLDOMNode
            dom.DocumentNode.ReplaceChild(Node(newChild), Node(oldChild))
            Changed()
            Return oldChild
        End Function
        ''' <summary>Puts replacement where the root HTML element stands.</summary>
        Public Function replaceNode(ByVal replacement As IHTMLDOMNode) As IHTMLDOMNode
            Dim root As HtmlNode = RootNode
            root.ParentNode.ReplaceChild(Node(replacement), root)
            Changed()
            Return Wrap(root)
        End Function
        ''' <summary>Takes the root HTML element out; without fDeep its children stay in its place.</summary>
        Public Function removeNode(Optional ByVal fDeep As Boolean = False) As IHTMLDOMNode
            Dim root As HtmlNode = RootNode
            root.ParentNode.RemoveChild(root, Not fDeep)
            Changed()
            Return Wrap(root)
        End Function
        ''' <summary>A new document at the same URL: a copy of the tree when fDeep, else empty.</summary>
        Public Function cloneNode(ByVal fDeep As Boolean) As IHTMLDOMNode
            Dim copy As New HTMLDocument With {.location_ = location_}
            copy.dom.LoadHtml(If(fDeep, Markup(), ""))
            Return copy
        End Function
        Public Sub clear()
            ' Empties BODY here, although MSHTML's document clear does nothing.
            BodyNode.RemoveAllChildren()
            Changed()
        End Sub
        Public Sub close()
            readyState = "complete"
        End Sub
        Public Sub focus()
            View?.Focus()
        End Sub

        Public Function getElementById(ByVal v As String) As IHTMLElement
            Return Elements(Function(n) n.Id = v).FirstOrDefault()
        End Function
        Public Function getElementsByName(ByVal v As String) As IHTMLElementCollection
            Return Collect(Function(n) n.GetAttributeValue("name", "") = v)
        End Function
        ''' <summary>"*" gives every element.</summary>
        Public Function getElementsByTagName(ByVal v As String) As IHTMLElementCollection
            Return Collect(Function(n) v = "*" OrElse n.Name = v.ToLower)
        End Function
        Public ReadOnly Property all As IHTMLElementCollection
            Get
                Return getElementsByTagName("*")
            End Get
        End Property
        Public ReadOnly Property links As IHTMLElementCollection
            Get
                Return Collect(Function(n) (n.Name = "a" OrElse n.Name = "area") AndAlso n.Attributes.Contains("href"))
            End Get
        End Property
        Public ReadOnly Property anchors As IHTMLElementCollection
            Get
                Return Collect(Function(n) n.Name = "a" AndAlso n.Attributes.Contains("name"))
            End Get
        End Property
        Public ReadOnly Property forms As IHTMLElementCollection
            Get
                Return getElementsByTagName("form")
            End Get
        End Property
        Public ReadOnly Property applets As IHTMLElementCollection
            Get
                Return getElementsByTagName("applet")
            End Get
        End Property
        Public ReadOnly Property frames As FramesCollection
            Get
                Return New FramesCollection(Elements(Function(n) n.Name = "frame" OrElse n.Name = "iframe"))
            End Get
        End Property
        Public ReadOnly Property body As IHTMLElement
            Get
                Return Wrap(BodyNode)
            End Get
        End Property
        Public ReadOnly Property activeElement As IHTMLElement
            Get
                ' Always BODY here; MSHTML gives the element that currently has focus.
                Return body
            End Get
        End Property
        Public ReadOnly Property documentElement As IHTMLElement
            Get
                Return Wrap(RootNode)
            End Get
        End Property
        Public ReadOnly Property firstChild As IHTMLDOMNode
            Get
                Return Wrap(dom.DocumentNode.FirstChild)
            End Get
        End Property
        Public ReadOnly Property lastChild As IHTMLDOMNode
            Get
                Return Wrap(dom.DocumentNode.LastChild)
            End Get
        End Property
        Public ReadOnly Property childNodes As Object
            Get
                Return New HTMLElementCollection(dom.DocumentNode.ChildNodes.Select(AddressOf Wrap))
            End Get
        End Property
        Public Function hasChildNodes() As Boolean
            Return dom.DocumentNode.HasChildNodes
        End Function
        ''' <summary>A document has no attributes.</summary>
        Public ReadOnly Property attributes As Object
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property nodeName As String Implements IHTMLDOMNode.nodeName
            Get
                Return "#document"
            End Get
        End Property
        Public ReadOnly Property nodeType As Integer Implements IHTMLDOMNode.nodeType
            Get
                Return 9
            End Get
        End Property
        Public ReadOnly Property nodeValue As Object Implements IHTMLDOMNode.nodeValue
            Get
                Return Nothing
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return "[object]"
        End Function
        ''' <summary>CSS1Compat with a doctype, else BackCompat.</summary>
        Public ReadOnly Property compatMode As String
            Get
                ' Any doctype gives CSS1Compat here, whereas MSHTML chooses its mode from the
                ' doctype's identifiers, so some doctypes still leave it in BackCompat.
                Dim doctype As Boolean = dom.DocumentNode.ChildNodes.Any(Function(n) n.NodeType = HtmlNodeType.Comment AndAlso n.OuterHtml.StartsWith("<!DOCTYPE", StringComparison.OrdinalIgnoreCase))
                Return If(doctype, "CSS1Compat", "BackCompat")
            End Get
        End Property
        Public ReadOnly Property title As String
            Get
                Return If(dom.DocumentNode.Descendants("title").FirstOrDefault()?.InnerText, "")
            End Get
        End Property
        ''' <summary>Setting it loads that URL.</summary>
        Public Property url As String
            Get
                Return location_
            End Get
            Set(ByVal value As String)
                ' The new page is read at once, before the setter returns, while MSHTML navigates
                ' asynchronously.
                Load(value)
            End Set
        End Property
        Public ReadOnly Property location As HTMLLocation
            Get
                Return New HTMLLocation(location_)
            End Get
        End Property
        ''' <summary>The URL's host, "" for files.</summary>
        Public ReadOnly Property domain As String
            Get
                Dim u As Uri = Nothing
                Return If(Uri.TryCreate(location_, UriKind.Absolute, u) AndAlso Not u.IsFile, u.Host, "")
            End Get
        End Property
        ''' <summary>Setting adds or replaces one name=value pair; reading joins them with "; ".</summary>
        Public Property cookie As String
            Get
                Return String.Join("; ", cookies.Select(Function(c) c.Key & "=" & c.Value))
            End Get
            Set(ByVal value As String)
                Dim pair() As String = value.Split(";"c)(0).Split({"="c}, 2)
                ' Cookies live only in this document's memory. Attributes after the first ";",
                ' such as expires and path, are dropped, and nothing is stored or sent, unlike
                ' MSHTML, which passes them to the system's cookie store.
                cookies(pair(0).Trim) = If(pair.Length = 2, pair(1).Trim, "")
            End Set
        End Property
        Public ReadOnly Property hasFocus As Boolean
            Get
                Return View IsNot Nothing AndAlso View.Focused
            End Get
        End Property

        '---- the file behind the page ----
        Private Function FileDate(ByVal pick As Func(Of IO.FileInfo, Date)) As String
            Dim file As String = FilePath()
            If file Is Nothing Then Return ""
            Return pick(New IO.FileInfo(file)).ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture)
        End Function
        Public ReadOnly Property fileCreatedDate As String
            Get
                Return FileDate(Function(f) f.CreationTime)
            End Get
        End Property
        Public ReadOnly Property fileModifiedDate As String
            Get
                Return FileDate(Function(f) f.LastWriteTime)
            End Get
        End Property
        Public ReadOnly Property fileUpdatedDate As String
            Get
                Return FileDate(Function(f) f.LastWriteTime)
            End Get
        End Property
        ''' <summary>In bytes, "-1" when there is no file.</summary>
        Public ReadOnly Property fileSize As String
            Get
                Dim file As String = FilePath()
                Return If(file Is Nothing, "-1", New IO.FileInfo(file).Length.ToString)
            End Get
        End Property
        ''' <summary>The file's time, else now.</summary>
        Public ReadOnly Property lastModified As String
            Get
                Dim file As String = FilePath()
                Dim stamp As Date = If(file Is Nothing, Date.Now, IO.File.GetLastWriteTime(file))
                Return stamp.ToString("MM/dd/yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
            End Get
        End Property

        '---- BODY's colours ----
        Private Property BodyAttribute(ByVal name As String) As Object
            Get
                Return BodyNode.GetAttributeValue(name, CStr(Nothing))
            End Get
            Set(ByVal value As Object)
                BodyNode.SetAttributeValue(name, CStr(value))
                Changed()
            End Set
        End Property
        Public Property bgColor As Object
            Get
                Return BodyAttribute("bgcolor")
            End Get
            Set(ByVal value As Object)
                BodyAttribute("bgcolor") = value
            End Set
        End Property
        Public Property linkColor As Object
            Get
                Return BodyAttribute("link")
            End Get
            Set(ByVal value As Object)
                BodyAttribute("link") = value
            End Set
        End Property
        Public Property alinkColor As Object
            Get
                Return BodyAttribute("alink")
            End Get
            Set(ByVal value As Object)
                BodyAttribute("alink") = value
            End Set
        End Property
    End Class

    ''' <summary>The class that MSHTML creates documents as.</summary>
    Public Class HTMLDocumentClass
        Inherits HTMLDocument
    End Class
End Namespace
