''' <summary>
''' Provides a catch-all sink for MSHTML document events by implementing every member of
''' HTMLDocumentEvents2 with an empty or fixed-result body. Every handler is Overridable, so a
''' subclass replaces only the events it cares about and inherits the rest. The Sub handlers cover
''' events that cannot be cancelled. The Boolean handlers answer cancellable events: in MSHTML's
''' event model a False result cancels the event's default action. Each Boolean handler here returns
''' True so the browser goes ahead, except oncontextmenu, which returns False and so suppresses the
''' document's context menu when an instance is attached as the event sink.
''' </summary>
Public Class HandleWebBrowserDHTMLEvents
    Implements MSHTML.HTMLDocumentEvents2
    Public a() As Object
   

    ''' <summary>
    ''' This data-binding event is handled with an empty body; it is the only handler whose
    ''' parameter is named pEvtObj, which has no effect on behaviour.
    ''' </summary>
    Public Overridable Overloads Sub onrowsinserted(ByVal pEvtObj As MSHTML.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onrowsinserted
    End Sub

    Overridable Overloads Sub onactivate(ByVal e As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onactivate
    End Sub

    Overridable Overloads Sub onafterupdate(ByVal e As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onafterupdate
    End Sub

    ''' <summary>
    ''' Returning True lets the element become active. An override that returns False keeps focus
    ''' activation from moving to it.
    ''' </summary>
    Overridable Overloads Function onbeforeactivate(ByVal e As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.onbeforeactivate
        Return True
    End Function

    Overridable Overloads Function onbeforedeactivate(ByVal e As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.onbeforedeactivate
        Return True
    End Function

    Overridable Overloads Sub onbeforeeditfocus(ByVal e As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onbeforeeditfocus
    End Sub

    ''' <summary>
    ''' True lets a data-bound element push its changed value to its data source; False in an
    ''' override would stop that update.
    ''' </summary>
    Overridable Overloads Function onbeforeupdate(ByVal e As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.onbeforeupdate
        Return True
    End Function

    Overridable Overloads Sub oncellchange(ByVal e As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.oncellchange
    End Sub

    ''' <summary>
    ''' True keeps the normal click behaviour, such as following a link or toggling a checkbox.
    ''' </summary>
    Overridable Overloads Function onclick(ByVal e As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.onclick
        Return True
    End Function


    ''' <summary>
    ''' This is the only handler that returns False, so the browser's own right-click menu is
    ''' cancelled. A subclass that wants the default menu back must override this and return True.
    ''' </summary>
    Overridable Overloads Function oncontextmenu(ByVal e As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.oncontextmenu
        Return False
    End Function

    ''' <summary>
    ''' True allows a control element in the page to be selected while it is being edited.
    ''' </summary>
    Overridable Overloads Function oncontrolselect(ByVal e As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.oncontrolselect
        Return True
    End Function

    Overridable Overloads Sub ondataavailable(ByVal e As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.ondataavailable
    End Sub

    Overridable Overloads Sub ondatasetchanged(ByVal e As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.ondatasetchanged
    End Sub

    Overridable Overloads Sub ondatasetcomplete(ByVal e As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.ondatasetcomplete
    End Sub

    Overridable Overloads Function ondblclick(ByVal e As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.ondblclick
        Return True
    End Function

    Overridable Overloads Sub ondeactivate(ByVal e As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.ondeactivate
    End Sub
   
    ''' <summary>
    ''' True permits drags of text, images and links to begin.
    ''' </summary>
    Overridable Overloads Function ondragstart(ByVal e As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.ondragstart
        Return True
    End Function

    Overridable Overloads Function onerrorupdate(ByVal e As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.onerrorupdate
        Return True
    End Function

    Overridable Overloads Sub onfocusin(ByVal e As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onfocusin
    End Sub

    Overridable Overloads Sub onfocusout(ByVal e As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onfocusout
    End Sub

    ''' <summary>
    ''' True lets the browser's own help action proceed when help is requested, usually with F1.
    ''' </summary>
    Overridable Overloads Function onhelp(ByVal e As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.onhelp
        Return True
    End Function

    Overridable Overloads Sub onkeydown(ByVal e As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onkeydown
    End Sub

    ''' <summary>
    ''' True lets the typed character reach the document. An override returning False would swallow
    ''' the keystroke, whereas onkeydown and onkeyup are Subs and cannot cancel anything.
    ''' </summary>
    Overridable Overloads Function onkeypress(ByVal e As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.onkeypress
        Return True
    End Function

    Overridable Overloads Sub onkeyup(ByVal e As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onkeyup
    End Sub

    Overridable Overloads Sub onmousedown(ByVal e As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onmousedown
    End Sub

    Overridable Overloads Sub onmousemove(ByVal e As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onmousemove
    End Sub

    Overridable Overloads Sub onmouseout(ByVal e As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onmouseout
    End Sub

    Overridable Overloads Sub onmouseover(ByVal e As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onmouseover
    End Sub

    Overridable Overloads Sub onmouseup(ByVal e As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onmouseup
    End Sub

    ''' <summary>
    ''' True lets the wheel scroll the page normally.
    ''' </summary>
    Overridable Overloads Function onmousewheel(ByVal e As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.onmousewheel
        Return True
    End Function


    Overridable Overloads Sub onpropertychange(ByVal e As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onpropertychange
    End Sub

    Overridable Overloads Sub onreadystatechange(ByVal e As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onreadystatechange
    End Sub

    Overridable Overloads Sub onrowenter(ByVal e As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onrowenter
    End Sub

    ''' <summary>
    ''' True lets the current data row be left, so the record change is not blocked.
    ''' </summary>
    Overridable Overloads Function onrowexit(ByVal e As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.onrowexit
        Return True
    End Function

    Overridable Overloads Sub onrowsdelete(ByVal e As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onrowsdelete
    End Sub

    Overridable Overloads Sub onselectionchange(ByVal e As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onselectionchange
    End Sub

    ''' <summary>
    ''' True lets a text selection start. Returning False in an override would prevent the user from
    ''' selecting text in the document.
    ''' </summary>
    Overridable Overloads Function onselectstart(ByVal e As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.onselectstart
        Return True
    End Function

    ''' <summary>
    ''' True lets the stop request, for example from the Esc key, proceed as usual.
    ''' </summary>
    Overridable Overloads Function onstop(ByVal e As mshtml.IHTMLEventObj) As Boolean Implements mshtml.HTMLDocumentEvents2.onstop
        Return True
    End Function

End Class
