' Stand-in for the WebBrowser ActiveX (Windows only): a read-only multiline TextBox that shows the
' current document's markup. Its caret and selected text are the document's selection, and its
' input becomes the document's events.
Namespace AxSHDocVw
    Public Delegate Sub DWebBrowserEvents2_DocumentCompleteEventHandler(ByVal sender As Object, ByVal e As DWebBrowserEvents2_DocumentCompleteEvent)

    Public Class DWebBrowserEvents2_DocumentCompleteEvent
        Public pDisp As Object
        Public uRL As Object
        Public Sub New(ByVal pDisp As Object, ByVal uRL As Object)
            Me.pDisp = pDisp
            Me.uRL = uRL
        End Sub
    End Class

    Public Class AxWebBrowser
        Inherits TextBox
        Implements ComponentModel.ISupportInitialize

        Public Event DocumentComplete As DWebBrowserEvents2_DocumentCompleteEventHandler
        Private doc As mshtml.HTMLDocument
        Private caret As Integer, selected As Integer

        ''' <summary>The designer's saved state, kept as it was given.</summary>
        Public Property OcxState As AxHost.State
        Public ReadOnly Property Busy As Boolean
        Public ReadOnly Property Document As Object
            Get
                Return doc
            End Get
        End Property
        Public ReadOnly Property LocationURL As String
            Get
                Return doc?.url
            End Get
        End Property
        ''' <summary>The page's title, else its URL.</summary>
        Public ReadOnly Property LocationName As String
            Get
                Return If(doc?.title <> "", doc.title, LocationURL)
            End Get
        End Property

        Public Sub New()
            Multiline = True
            [ReadOnly] = True
            ScrollBars = ScrollBars.Vertical
        End Sub
        ''' <summary>Nothing waits for the end of initialisation: the box is made in New.</summary>
        Public Sub BeginInit() Implements ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ComponentModel.ISupportInitialize.EndInit
        End Sub

        ''' <summary>Loads url at once into a new document, shows it and raises DocumentComplete
        ''' before returning.</summary>
        Public Sub Navigate(ByVal url As String)
            _Busy = True
            If doc IsNot Nothing Then doc.View = Nothing
            doc = New mshtml.HTMLDocumentClass With {.View = Me}
            doc.Load(url)
            _Busy = False
            RaiseEvent DocumentComplete(Me, New DWebBrowserEvents2_DocumentCompleteEvent(doc, url))
        End Sub
        ''' <summary>Reads the same document again from its URL.</summary>
        Public Sub Refresh2(Optional ByVal level As Object = Nothing)
            doc.Load(doc.url)
        End Sub

        Private Function Fire(ByVal name As String) As Boolean
            Return doc Is Nothing OrElse doc.FireEvent(name)
        End Function
        ''' <summary>A moved caret or a new selection raises onselectionchange.</summary>
        Private Sub FireSelectionChange()
            If caret = SelectionStart AndAlso selected = SelectionLength Then Return
            caret = SelectionStart
            selected = SelectionLength
            Fire("onselectionchange")
        End Sub
        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            Fire("onclick")
            MyBase.OnClick(e)
        End Sub
        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            Fire("ondblclick")
            MyBase.OnDoubleClick(e)
        End Sub
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Fire("onmousedown")
            MyBase.OnMouseDown(e)
        End Sub
        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            Fire("onmousemove")
            MyBase.OnMouseMove(e)
        End Sub
        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            Fire("onmouseup")
            MyBase.OnMouseUp(e)
            FireSelectionChange()
        End Sub
        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            Fire("onmousewheel")
            MyBase.OnMouseWheel(e)
        End Sub
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            Fire("onkeydown")
            MyBase.OnKeyDown(e)
        End Sub
        ''' <summary>A key press whose event returns False goes no further.</summary>
        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            e.Handled = Not Fire("onkeypress")
            If Not e.Handled Then MyBase.OnKeyPress(e)
        End Sub
        Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
            Fire("onkeyup")
            MyBase.OnKeyUp(e)
            FireSelectionChange()
        End Sub
        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            Fire("onfocusin")
            MyBase.OnGotFocus(e)
        End Sub
        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            Fire("onfocusout")
            MyBase.OnLostFocus(e)
        End Sub
    End Class
End Namespace
