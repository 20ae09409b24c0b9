''' <summary>The document's events reaching the control's listeners.</summary>
Public Class EventTests
    ''' <summary>
    ''' Calls a non-public instance handler of AxWebBrowser, such as OnClick, on the editor's box by
    ''' reflection, as if the user had given that input.
    ''' </summary>
    Private Shared Sub Input(ByVal editor As D4HtmlEditOcx, ByVal method As String, ByVal e As EventArgs)
        GetType(AxSHDocVw.AxWebBrowser).GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Box(editor), {e})
    End Sub

    <Fact>
    Public Sub FireEventRaisesTheControlsEventAndTheSinkCanCancel()
        Dim editor As D4HtmlEditOcx = Open()
        editor.LoadDocument(WritePage(Grid))
        Dim raised As New List(Of String)
        AddHandler editor.onDocumentclick, Sub() raised.Add("click")
        AddHandler editor.oncontextmenu, Sub() raised.Add("contextmenu")
        AddHandler editor.onDocumentkeypress, Sub() raised.Add("keypress")
        ' FireEvent returns False only when the event is cancelled. Here oncontextmenu is
        ' cancelled while click and keypress pass, yet all three still raise the control's event.
        Assert.True(editor.FireEvent("onclick"))
        Assert.False(editor.FireEvent("oncontextmenu"))
        editor.FireEvent("onkeypress")
        Assert.Equal({"click", "contextmenu", "keypress"}, raised)
    End Sub

    <Fact>
    Public Sub EveryDocumentEventTheControlHandlesIsRaisedByFireEvent()
        Dim editor As D4HtmlEditOcx = Open()
        ' These are the names of the HTMLDocumentEvents2 methods, such as onclick. They filter the
        ' control's own events down to those that map to a document event.
        Dim documentEvents As List(Of String) = GetType(mshtml.HTMLDocumentEvents2).GetMethods().Select(Function(m) m.Name).ToList()
        Dim raised As New List(Of String)
        For Each ev As Reflection.EventInfo In GetType(D4HtmlEditOcx).GetEvents().Where(Function(e) e.DeclaringType Is GetType(D4HtmlEditOcx))
            ' A control event carries the document name either as it stands, as in oncontextmenu,
            ' or with an onDocument prefix, as in onDocumentclick → onclick.
            Dim name As String = ev.Name, documentEvent As String = ev.Name.Replace("onDocument", "on")
            If documentEvents.Contains(documentEvent) Then
                ev.AddEventHandler(editor, [Delegate].CreateDelegate(ev.EventHandlerType, New Action(Sub() raised.Add(name)), "Invoke"))
                editor.FireEvent(documentEvent)
                ' Each FireEvent must reach the handler just added, so the last name recorded is
                ' this event's.
                Assert.Equal(name, raised.Last())
            End If
        Next
        ' 38 of the control's own events match a document event name.
        Assert.Equal(38, raised.Count)
    End Sub

    <Fact>
    Public Sub InputInTheBoxBecomesDocumentEvents()
        Dim editor As D4HtmlEditOcx = Open()
        Dim raised As New List(Of String)
        AddHandler editor.onDocumentclick, Sub() raised.Add("click")
        AddHandler editor.onDocumentdblclick, Sub() raised.Add("dblclick")
        AddHandler editor.onDocumentkeydown, Sub() raised.Add("keydown")
        AddHandler editor.onDocumentkeypress, Sub() raised.Add("keypress")
        AddHandler editor.onDocumentkeyup, Sub() raised.Add("keyup")
        AddHandler editor.onselectionchange, Sub() raised.Add("selectionchange")
        Input(editor, "OnClick", EventArgs.Empty)
        Input(editor, "OnDoubleClick", EventArgs.Empty)
        ' Each key input becomes the matching document event: KeyDown gives keydown, KeyPress
        ' gives keypress and KeyUp gives keyup.
        Input(editor, "OnKeyDown", New KeyEventArgs(Keys.Right))
        Input(editor, "OnKeyPress", New KeyPressEventArgs("a"c))
        Input(editor, "OnKeyUp", New KeyEventArgs(Keys.Right))
        ' The first KeyUp raises only keyup. After the caret moves before B2, the next KeyUp also
        ' raises selectionchange after keyup, which is why the list ends "keyup", "keyup",
        ' "selectionchange".
        Caret(editor, "B2")
        Input(editor, "OnKeyUp", New KeyEventArgs(Keys.Right))
        Assert.Equal({"click", "dblclick", "keydown", "keypress", "keyup", "keyup", "selectionchange"}, raised)
    End Sub

    <Fact>
    Public Sub AttachEventHandlersAreCalledAndCanCancel()
        Dim editor As D4HtmlEditOcx = Open()
        Dim seen As New List(Of String)
        ' The handler receives the event object, whose type has no "on" prefix, so it records
        ' "click".
        editor.attachEvent("onclick", New Func(Of mshtml.IHTMLEventObj, Boolean)(Function(e)
                                                                                     seen.Add(e.type)
                                                                                     Return True
                                                                                 End Function))
        Assert.True(editor.FireEvent("onclick"))
        Assert.Equal({"click"}, seen)
        ' With no onkeypress handler attached the press stays unhandled. Once a handler returns
        ' False, FireEvent reports the cancel and the same KeyPressEventArgs comes back with
        ' Handled set.
        Dim press As New KeyPressEventArgs("a"c)
        Input(editor, "OnKeyPress", press)
        Assert.False(press.Handled)
        editor.attachEvent("onkeypress", New Func(Of Object, Boolean)(Function(e) False))
        Assert.False(editor.FireEvent("onkeypress"))
        Input(editor, "OnKeyPress", press)
        Assert.True(press.Handled)
    End Sub

    <Fact>
    Public Sub DisposingUnadvisesTheSinkAndShowsTheDaysLeftOnce()
        Dim editor As D4HtmlEditOcx = Open()
        Dim shown As Integer = 0
        ' Dispose shows a message box that waits for a person. Every 200 ms the timer closes and
        ' counts any open MessageBoxForm, so the test does not block.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    For Each message As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                        shown += 1
                                        message.Close()
                                    Next
                                End Sub
        closer.Start()
        ' Before Dispose the context menu is cancelled; afterwards FireEvent returns True, which
        ' shows the sink no longer answers.
        Assert.False(editor.FireEvent("oncontextmenu"))
        editor.Dispose()
        closer.Stop()
        Assert.Equal(1, shown)
        Assert.True(editor.FireEvent("oncontextmenu"))
    End Sub
End Class
