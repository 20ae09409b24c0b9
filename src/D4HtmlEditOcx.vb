' Hosts a WebBrowser ActiveX control (wb) in a WinForms user control and turns its MSHTML document
' into a design-mode HTML editor. LoadDocument navigates and pumps messages until the browser is
' idle, then switches design mode on. On the first load it also advises an HTMLDocumentEvents2
' sink and applies the table-border, grid-background, glyph and live-resize aids;
' wb_DocumentComplete does the same for later navigations and raises DocumentComplete. Almost
' every member reads the shared field m_doc, so a document must be loaded first, and the Resize
' handler loads about:blank when none exists. Document events are re-raised as control events
' without arguments, editing commands go through execCommand with names from getCMDStr, and the
' table routines act on the table, row and cell around the caret that getCurElement finds.
Imports Microsoft.Win32
Imports d4htmlinterface
Public Class D4HtmlEditOcx
    Inherits System.Windows.Forms.UserControl

    '----EVENTS---------------------------------------
    '----
    Public Event onchange()
    ''' <summary>
    ''' DocumentComplete is raised once the new document's sink is advised and the edit aids are
    ''' reapplied. The m_doc handlers below re-raise document events with no arguments, so a
    ''' subscriber that needs the source element or key must query the document itself, for example
    ''' through getCurElement or activeElement.
    ''' </summary>
    Public Event DocumentComplete()
    Public Event onDocumentclick()
    Public Event onDocumentdblclick()
    Public Event onDocumentkeydown()
    Public Event onDocumentkeypress()
    Public Event onDocumentkeyup()
    Public Event onDocumentmousedown()
    Public Event onDocumentmousewheel()
    Public Event onDocumentmousemove()
    Public Event onDocumentmouseover()
    Public Event onDocumentmouseout()
    Public Event onDocumentmouseup()
    Public Event onreadystatechange()
    Public Event oncontextmenu()
    Public Event ondragstart()
    Public Event onBodyDragStart()
    Public Event onactivate()
    Public Event onBodyDrop()
    Public Event ondeactivate()
    Public Event onBodyDragOver()
    Public Event onBodyDragLeave()
    Public Event onselectionchange()
    Public Event onBodyDragEnd()
    Public Event onrowsinserted()
    Public Event onBodyDrag()
    Public Event onafterupdate()
    Public Event onBodyDragEnter()
    Public Event onbeforeactivate()
    Public Event onD4PartResizeEnd()
    Public Event onbeforedeactivate()
    Public Event onstop()
    Public Event onbeforeeditfocus()
    Public Event onselectstart()
    Public Event onbeforeupdate()
    Public Event onrowsdelete()
    Public Event oncellchange()
    Public Event onrowexit()
    Public Event oncontrolselect()
    Public Event onrowenter()
    Public Event ondataavailable()
    Public Event ondatasetchanged()
    Public Event onpropertychange()
    Public Event ondatasetcomplete()
    Public Event onhelp()
    Public Event onerrorupdate()
    Public Event onfocusout()
    Public Event onfocusin()
    '--------------------------------------

    '---------------------------------------------
    Private WithEvents m_doc As mshtml.HTMLDocument
    '------------------------------------------------------------------
    Private showTableBorder As Boolean = True
    ''' <summary>
    ''' These flags only record what the caller wants. The showTableBorders, showBodyNetCells,
    ''' showGlyphs and showLiveResizes setters store them without touching the document. They take
    ''' effect the next time a load, RefreshDocument or the matching RefreshEditState4 method runs.
    ''' </summary>
    Private showBodyNetCell As Boolean = False
    Private showGlyph As Boolean = False
    Private showLiveResize As Boolean = False
    '-------------------------------
    Private icp As System.Runtime.InteropServices.UCOMIConnectionPoint
    ''' <summary>
    ''' A value of -1 means no event sink is advised. wb_Disposed, and each load before it advises a
    ''' new sink, call Unadvise only when cook holds a real cookie.
    ''' </summary>
    Private cook As Integer = -1
    ''' <summary>
    ''' True until the first DocumentComplete is handled. LoadDocument does its own sink
    ''' registration and refresh only while this is True; after that it leaves that work to
    ''' wb_DocumentComplete.
    ''' </summary>
    Private firstLoad As Boolean = True
    ''' <summary>
    ''' When True, zero-border tables are left to the editor command sent by ShowTableZeroBorders,
    ''' and both updateCurTable and RefreshEditState4Border return at once. When False, those
    ''' methods paint dotted grey runtime borders instead. ShowTableZeroBorders overwrites this
    ''' field, but only in design mode.
    ''' </summary>
    Public isShowTableZeroBorders As Boolean = True
    '--------------------------------------------------------------------------
    Public Sub New()
        ' Runs an evaluation-period check against a value under HKEY_LOCAL_MACHINE before
        ' InitializeComponent. If the value is absent, a freshly built value is written and 30
        ' days are allowed. If it equals the fixed marker, the expiry message and dialog are
        ' shown, a web page is opened in the default browser and the constructor is left.
        ' Otherwise the stored start date is read back; more than 30 elapsed days, or a date in
        ' the future, writes the marker and takes the same expiry path.
        MyBase.New()

        Dim s As Object
        Dim regKey As RegistryKey
        regKey = Registry.LocalMachine
        ' CreateSubKey opens the key for writing and creates it when it does not exist, so this
        ' needs write access to HKEY_LOCAL_MACHINE. GetValue returns Nothing for a missing value,
        ' which selects the first branch.
        s = regKey.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\WindowsUpdate").GetValue("VersionID")
        If s = Nothing Then
            '安装后的第一次激活程序,更新注册表值。
            Dim strY As String = Date.Now.Year.ToString
            Dim strM As String = Date.Now.Month.ToString
            Dim strD As String = Date.Now.Day.ToString
            ' Keeps the last two digits of the year and replaces every 0 with "e". The month and
            ' day below get the same treatment after being padded to two digits, so a day of 7
            ' becomes "07" and then "e7".
            strY = strY.Substring(strY.Length - 2).Replace("0", "e")
            Dim Y3 As String = strY.Substring(0, 1)
            ' r and haveDay are declared after this constructor, but their initializers run right
            ' after MyBase.New, so r already holds a Random here. Random.Next(0, 9) excludes its
            ' upper bound and yields a digit from 0 to 8.
            strY = Y3 & r.Next(0, 9).ToString & strY.Substring(1, 1)
            If strM.Length < 2 Then strM = "0" & strM
            strM = strM.Substring(strM.Length - 2).Replace("0", "e")
            Dim M3 As String = strM.Substring(0, 1)
            strM = M3 & r.Next(0, 9).ToString & r.Next(0, 9).ToString & strM.Substring(1, 1)
            If strD.Length < 2 Then strD = "0" & strD
            strD = strD.Substring(strD.Length - 2).Replace("0", "e")
            ' The year gets one random digit between its two characters, the month two and the day
            ' three. rdm then adds further random characters between the parts and at the end, so
            ' the stored value has a fixed layout that the Else branch reads back by position.
            strD = strD.Substring(0, 1) & r.Next(0, 9).ToString & r.Next(0, 9).ToString & r.Next(0, 9).ToString & strD.Substring(1, 1)
            regKey.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\WindowsUpdate").SetValue("VersionID", strY & rdm() & strM & rdm() & strD & rdm() & rdm() & rdm() & rdm())
            haveDay = 30
        ElseIf CStr(s) = "e15ge349k143265tnk" Then
            MsgBox("This HtmlEdit control is evaluation version just for 30 days period!" & _
            vbCrLf & "You can get authorization version for low price,to buy it or learn more please visit:" & vbCrLf & _
            "http://www.fenleza.example" & vbCrLf & "http://www2.fenleza.example" & vbCrLf & "All Rights Reserved", MsgBoxStyle.Information)
            Dim tmp As String = "please don't crack this control,if you want authorization version please tell me!thanks"
            Dim dig As New htmldig
            dig.ShowDialog()
            Process.Start("http://www2.fenleza.example")
            Exit Sub
        Else
            '已经安装,不是第一次激活程序,返回版本时间值。
            Dim tmps As String = CType(s, String)
            Dim c() As Char = tmps.ToCharArray
            Dim dd As Long = DateTime.Now.Ticks
            ' Rebuilds a year-month-day string from fixed character positions of the stored value,
            ' prefixing "20" to the year and turning each "e" back into "0". DateTime.Parse throws
            ' if the stored value does not yield a parsable date.
            Dim dt As DateTime = DateTime.Parse(("20" & c(0) & c(2) & "-" & c(4) & c(7) & "-" & c(9) & c(13)).Replace("e", "0"))
            Dim ts As New TimeSpan(dd - dt.Ticks)
            Dim tss As TimeSpan = ts
            ' Convert.ToInt32 rounds TotalDays to the nearest whole number. So 30.4 elapsed days
            ' count as 30 and stay within the period, while 30.6 count as 31 and end it. A
            ' negative count, meaning a stored date after today, ends it too.
            If Convert.ToInt32(tss.TotalDays) > 30 Or Convert.ToInt32(tss.TotalDays) < 0 Then
                regKey.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\WindowsUpdate").SetValue("VersionID", "e15ge349k143265tnk")
                MsgBox("This HtmlEdit control is evaluation version just for 30 days period!" & _
            vbCrLf & "You can get authorization version for low price,to buy it or learn more please visit:" & vbCrLf & _
            "http://www.fenleza.example" & vbCrLf & "http://www2.fenleza.example" & vbCrLf & "All Rights Reserved", MsgBoxStyle.Information)
                Dim tmp As String = "please don't crack this control,if you want authorization version please tell me!thanks"
                Dim dig1 As New htmldig
                dig1.ShowDialog()
                Process.Start("http://www2.fenleza.example")
                Exit Sub
            End If
            ' Days left, shown by the message in wb_Disposed; for example, 12 elapsed days leave
            ' 18.
            haveDay = 30 - Convert.ToInt32(tss.TotalDays)
        End If
        s = "please don't crack this control,if you want authorization version please tell me!thanks"

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    Dim haveDay As Integer = 0
    Dim r As New Random
    ''' <summary>
    ''' Returns one random filler character. r.Next(1, 36) yields 1 to 35, so 25 of 35 outcomes give
    ''' a lowercase letter from r.Next(97, 122), which spans 'a' to 'y' because the upper bound is
    ''' excluded. The other 10 outcomes give a digit from 0 to 8. DoEvents pumps pending window
    ''' messages on every call.
    ''' </summary>
    Private Function rdm() As String
        Application.DoEvents()
        Dim tmp As String = "v"
        If r.Next(1, 36) > 10 Then
            tmp = Convert.ToChar(r.Next(97, 122)).ToString
        Else
            tmp = r.Next(0, 9).ToString
        End If
        Return tmp
    End Function

    ''' <summary>
    ''' Keeps the browser filling the whole control. When no document is loaded yet, a resize also
    ''' loads about:blank so that m_doc exists before callers use it. On Error Resume Next skips any
    ''' step that fails, for instance when the browser has not been created.
    ''' </summary>
    Private Sub D4HtmlEditOcx_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        WB.Left = 0
        WB.Top = 0
        WB.Height = Me.Height
        WB.Width = Me.Width
        If m_doc Is Nothing Then LoadDocument("about:blank")
    End Sub
    ''' <summary>
    ''' Subscribes the HTMLDocumentEvents2 sink to the new document in place of the previous one. It
    ''' then waits out the "loading" state and reapplies the four edit aids before raising
    ''' DocumentComplete.
    ''' </summary>
    Private Sub wb_DocumentComplete(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_DocumentCompleteEvent) Handles wb.DocumentComplete
        '-----------------注册事件---------------------------
        Dim i As System.Runtime.InteropServices.UCOMIConnectionPointContainer = wb.Document '这行不能修改,可以防止在IE里面出现保存信息的东西
        ' The interface GUID selects which of the document's connection points delivers events to
        ' the new sink.
        Dim g As Guid = GetType(MSHTML.HTMLDocumentEvents2).GUID
        If cook <> -1 Then icp.Unadvise(cook)
        'find the event ('connection') point for the specified interface
        i.FindConnectionPoint(g, icp) 'the cp for DWebBrowserEvents2 interface
        'subscribe to the events by passing our EventSink
        icp.Advise(New HandleWebBrowserDHTMLEvents(), cook)
        '----------------------------------------------------
        m_doc = wb.Document
        ' Pumps messages so the document can leave the "loading" state. The aids below read the
        ' body and table elements, which must exist first.
        While m_doc.readyState = "loading"
            Application.DoEvents()
        End While
        ' Same order as LoadDocument and RefreshDocument: borders, grid background, glyphs, then
        ' live resize. The last three return early outside design mode, and the border pass
        ' returns early while isShowTableZeroBorders is True.
        RefreshEditState4Border()
        RefreshEditState4NetCells()
        RefreshEditState4Glyphs()
        RefreshEditState4LiveResize()
        ' From here on, LoadDocument skips its own registration block and relies on this handler.
        firstLoad = False
        RaiseEvent DocumentComplete()
    End Sub
    ''' <summary>
    ''' Refreshes the runtime border display of one table after a table edit; it is the per-table
    ''' counterpart of RefreshEditState4Border. With isShowTableZeroBorders True nothing happens.
    ''' Otherwise the editor's own zero-border display is turned off, and with showTableBorders on,
    ''' a table whose border attribute is "0", empty or absent gets a dotted #BCBCBC runtime border
    ''' on itself and each cell. runtimeStyle overrides the element's style without altering its
    ''' attributes or inline style.
    ''' </summary>
    Public Sub updateCurTable(ByVal t As mshtml.IHTMLTable, Optional ByVal refreshHaveBorder As Boolean = False)
        If isShowTableZeroBorders Then Exit Sub
        '无论何时总都要设置所有cell
        '更新一个表的显示呼吸线
        ShowTableZeroBorders(False)
        ' Reached only when isShowTableZeroBorders is False. With showTableBorders off, runtime
        ' styles from an earlier pass are left as they are.
        If Not showTableBorder Then Exit Sub
        Dim tcell As MSHTML.HTMLTableCell
        Dim obcells As MSHTML.IHTMLElementCollection
        Dim k As Integer
        Dim st As mshtml.IHTMLElement = t
        ' Tables without cells are skipped entirely.
        If t.cells.length > 0 Then
            ' In Visual Basic, Nothing compares equal to "", so a table with no border attribute
            ' also takes this borderless branch.
            If t.border = "0" Or t.border = "" Then
                t.runtimeStyle.border = "1"
                t.runtimeStyle.borderColor = "#BCBCBC"
                t.runtimeStyle.borderStyle = "dotted"
                ' Borders collapse only when cellSpacing is "0" or "0px". For example,
                ' cellspacing="0px" gives collapse, while cellspacing="2" or an absent attribute
                ' clears the override.
                If t.cellSpacing Is Nothing Then
                    t.runtimeStyle.borderCollapse = ""
                Else
                    If t.cellSpacing = "0" Or CStr(t.cellSpacing).ToLower = "0px" Then
                        t.runtimeStyle.borderCollapse = "collapse"
                    Else
                        t.runtimeStyle.borderCollapse = ""
                    End If
                End If
                obcells = t.cells()
                For k = 0 To obcells.length - 1
                    tcell = obcells.item(k)
                    tcell.runtimeStyle.border = "1"
                    tcell.runtimeStyle.borderColor = "#BCBCBC"
                    tcell.runtimeStyle.borderStyle = "dotted"
                    If t.cellSpacing Is Nothing Then
                        tcell.runtimeStyle.borderCollapse = ""
                    Else
                        If t.cellSpacing = "0" Or CStr(t.cellSpacing).ToLower = "0px" Then
                            tcell.runtimeStyle.borderCollapse = "collapse"
                        Else
                            tcell.runtimeStyle.borderCollapse = ""
                        End If
                    End If
                Next
            Else
                ' refreshHaveBorder defaults to False, and tableInsertRow, tableInsertCol and both
                ' split routines call with the default, so bordered tables are left untouched
                ' after those edits.
                If refreshHaveBorder Then
                    '当只是用户编辑时刷新后,有边框的不用更改
                    If t.border Is Nothing Then
                        t.runtimeStyle.border = ""
                    Else
                        t.runtimeStyle.border = t.border
                    End If
                    If t.borderColor Is Nothing Then
                        t.runtimeStyle.borderColor = ""
                    Else
                        t.runtimeStyle.borderColor = t.borderColor
                    End If
                    ' borderStyle is read from the inline style because IHTMLTable has no
                    ' borderStyle attribute; st is the same table seen as an IHTMLElement.
                    If st.style.borderStyle Is Nothing Then
                        t.runtimeStyle.borderStyle = ""
                    Else
                        t.runtimeStyle.borderStyle = st.style.borderStyle
                    End If
                    obcells = t.cells()
                    For k = 0 To obcells.length - 1
                        tcell = obcells.item(k)
                        If t.border Is Nothing Then
                            tcell.runtimeStyle.border = ""
                        Else
                            tcell.runtimeStyle.border = t.border
                        End If
                        If t.borderColor Is Nothing Then
                            tcell.runtimeStyle.borderColor = ""
                        Else
                            tcell.runtimeStyle.borderColor = t.borderColor
                        End If
                        If st.style.borderStyle Is Nothing Then
                            tcell.runtimeStyle.borderStyle = ""
                        Else
                            tcell.runtimeStyle.borderStyle = st.style.borderStyle
                        End If
                    Next
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opens a URL or file path in the editor and blocks, pumping messages, until the browser is no
    ''' longer Busy. A wait cursor is shown meanwhile and restored at the end. Being a Function with
    ''' no Return, it gives back Nothing.
    ''' </summary>
    Public Function LoadDocument(ByVal strFilePath As String)
        Dim crso As Windows.Forms.Cursor
        crso = Windows.Forms.Cursor.Current
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        wb.Navigate(strFilePath)
        Do While wb.Busy
            Application.DoEvents()
        Loop
        ' Setting Off and then On leaves the newly loaded document in design mode, whatever its
        ' state was before.
        wb.Document.designMode = "Off"
        wb.Document.designMode = "On"
        ' Only the first load registers the event sink and applies the aids here. Afterwards
        ' wb_DocumentComplete does that work when the navigation completes.
        If firstLoad Then
            '-----------------注册事件---------------------------
            Dim i As System.Runtime.InteropServices.UCOMIConnectionPointContainer = wb.Document '这行不能修改,可以防止在IE里面出现保存信息的东西
            Dim g As Guid = GetType(MSHTML.HTMLDocumentEvents2).GUID
            If cook <> -1 Then icp.Unadvise(cook)
            'find the event ('connection') point for the specified interface
            i.FindConnectionPoint(g, icp) 'the cp for DWebBrowserEvents2 interface
            'subscribe to the events by passing our EventSink
            icp.Advise(New HandleWebBrowserDHTMLEvents(), cook)
            '----------------------------------------------------
            m_doc = wb.Document
            While m_doc.readyState = "loading"
                Application.DoEvents()
            End While
            RefreshEditState4Border()
            RefreshEditState4NetCells()
            RefreshEditState4Glyphs()
            RefreshEditState4LiveResize()
            ' Unlike wb_DocumentComplete, this block also re-sends the zero-border command to
            ' match isShowTableZeroBorders.
            If isShowTableZeroBorders = True Then
                ShowTableZeroBorders(True)
            Else
                ShowTableZeroBorders(False)
            End If
            RaiseEvent DocumentComplete()
        End If
        ' 2D-Position lets absolutely positioned elements be dragged in the editor. It is sent
        ' after every load, not only the first.
        execCommand(D4ENUM.D4HTMLCMDSTR.HTMLCMD_2DPosition)
        Windows.Forms.Cursor.Current = crso
    End Function
    ''' <summary>
    ''' Loads like LoadDocument but leaves design mode off, so the page is browsed rather than
    ''' edited. There is no wait cursor and no sink or aid setup in this method, and it returns
    ''' Nothing.
    ''' </summary>
    Public Function LoadDocumentAsIE(ByVal strFilePath As String)
        wb.Navigate(strFilePath)
        Do While wb.Busy
            Application.DoEvents()
        Loop
        wb.Document.designMode = "Off"
        Return Nothing
    End Function
    '------------------------------------
    'auto operate
    Public Sub layerSendForword()
        ' Sends command &H920 of the same command group, through the document's IOleCommandTarget;
        ' RefreshEditState4Glyphs sends this command when glyphs are off. Does nothing outside
        ' design mode.
        If Not isDesignMode Then Exit Sub
        Dim o As htmlinterface.IOleCommandTarget
        o = m_doc
        Dim CGID As New Guid("DE4BA900-59CA-11CF-9592-444553540000")
        o.Exec(CGID, &H920, 0, Nothing, Nothing)   'IDM_EMPTYGLYPHTABLE
    End Sub
    ''' <summary>
    ''' LiveResize behaves as a toggle, so it is executed only when the current state differs from
    ''' showLiveResizes. For example, with the flag False and the query reporting True, one call
    ''' switches live resizing off, while a matching state sends nothing.
    ''' </summary>
    Public Sub RefreshEditState4LiveResize()
        If Not isDesignMode Then Exit Sub
        If showLiveResize <> CBool(queryCMDValue(D4ENUM.D4HTMLCMDSTR.HTMLCMD_LiveResize)) Then
            execCommand(D4ENUM.D4HTMLCMDSTR.HTMLCMD_LiveResize)
        End If
    End Sub
    ''' <summary>
    ''' Raises the z-index of the element at the caret or control selection, but only for absolutely
    ''' positioned elements. A missing or "0" zIndex jumps straight to "100", and "7" becomes "8".
    ''' Under On Error Resume Next, a non-numeric zIndex such as "auto" makes Convert.ToInt32 throw,
    ''' and the assignment is skipped.
    ''' </summary>
    Public Sub setFront()
        '前移一个图层
        On Error Resume Next
        Dim mElement As mshtml.IHTMLElement = getCurElement()
        If mElement Is Nothing Then Exit Sub
        If mElement.style.position.Trim.ToLower = "absolute" Then
            If (mElement.style.zIndex Is Nothing) Or (mElement.style.zIndex = "0") Then
                mElement.style.zIndex = "100"
            Else
                mElement.style.zIndex = (Convert.ToInt32(mElement.style.zIndex) + 1).ToString
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only absolutely positioned elements move. A missing zIndex is set to 100, as in setFront;
    ''' otherwise it drops by one, so "5" becomes "4" and "0" becomes "-1".
    ''' </summary>
    Public Sub setBack()
        '后移一个图层
        On Error Resume Next
        Dim mElement As mshtml.IHTMLElement = getCurElement()
        If mElement Is Nothing Then Exit Sub
        If mElement.style.position.Trim.ToLower = "absolute" Then
            If mElement.style.zIndex Is Nothing Then
                mElement.style.zIndex = "100"
            Else
                mElement.style.zIndex = (Convert.ToInt32(mElement.style.zIndex) - 1).ToString
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores b in isShowTableZeroBorders and passes b as the input argument of command 2328 in the
    ''' same command group. Outside design mode it returns before storing anything, so the flag
    ''' keeps its old value.
    ''' </summary>
    Public Sub ShowTableZeroBorders(ByVal b As Boolean)
        If Not isDesignMode Then Exit Sub
        '----------------
        isShowTableZeroBorders = b
        '-----------------
        Dim o As htmlinterface.IOleCommandTarget
        o = m_doc

        Dim CGID As New Guid("DE4BA900-59CA-11CF-9592-444553540000")

        o.Exec(CGID, 2328, 0, b, Nothing)
    End Sub
    ''' <summary>
    ''' When showGlyphs is on, registers one glyph image per entry with command &amp;H921; otherwise
    ''' it clears the glyph table with &amp;H920. The images are .gif files in a glyphs folder
    ''' beside the application executable, and backslashes become forward slashes to form the path
    ''' inside each entry.
    ''' </summary>
    Public Sub RefreshEditState4Glyphs()
        'IE6.0SP0这个不好用,可能后面会优化?
        If Not isDesignMode Then Exit Sub
        Dim o As htmlinterface.IOleCommandTarget
        o = m_doc

        Dim CGID As New Guid("DE4BA900-59CA-11CF-9592-444553540000")
        If showGlyph Then
            ' args(c) has slots 0 through 17; the loop below sends the 17 filled entries, 0
            ' through c - 1.
            Dim c As Integer = 17
            Dim args(c) As Object
            Dim i As Integer = 0
            Dim tmp As String = Replace(Application.StartupPath, "\", "/") & "/glyphs/"
            ' Each entry is a list of fields, each prefixed with "%%" and ending in "^^", and the
            ' list ends in "**". The fields are a tag name, an image path, then numbers. The third
            ' field is 0 for the begin and single images and 1 for the ...end images; the
            ' remaining numbers are identical in every entry.
            args(0) = "%%p^^%%" & tmp & "pbgn.gif^^%%0^^%%3^^%%3^^%%4^^%%20^^%%15^^%%20^^%%15^^**"
            args(1) = "%%p^^%%" & tmp & "pend.gif^^%%1^^%%3^^%%3^^%%4^^%%20^^%%15^^%%20^^%%15^^**"
            args(2) = "%%anchor^^%%" & tmp & "anchor.gif^^%%0^^%%3^^%%3^^%%4^^%%20^^%%15^^%%20^^%%15^^**"
            args(3) = "%%br^^%%" & tmp & "br.gif^^%%0^^%%3^^%%3^^%%4^^%%20^^%%15^^%%20^^%%15^^**"
            args(4) = "%%comment^^%%" & tmp & "comment.gif^^%%0^^%%3^^%%3^^%%4^^%%20^^%%15^^%%20^^%%15^^**"
            args(5) = "%%div^^%%" & tmp & "divbgn.gif^^%%0^^%%3^^%%3^^%%4^^%%20^^%%15^^%%20^^%%15^^**"
            args(6) = "%%div^^%%" & tmp & "divend.gif^^%%1^^%%3^^%%3^^%%4^^%%20^^%%15^^%%20^^%%15^^**"
            args(7) = "%%form^^%%" & tmp & "formbgn.gif^^%%0^^%%3^^%%3^^%%4^^%%20^^%%15^^%%20^^%%15^^**"
            args(8) = "%%form^^%%" & tmp & "formend.gif^^%%1^^%%3^^%%3^^%%4^^%%20^^%%15^^%%20^^%%15^^**"
            args(9) = "%%h3^^%%" & tmp & "h3bgn.gif^^%%0^^%%3^^%%3^^%%4^^%%20^^%%15^^%%20^^%%15^^**"
            args(10) = "%%h3^^%%" & tmp & "h3end.gif^^%%1^^%%3^^%%3^^%%4^^%%20^^%%15^^%%20^^%%15^^**"
            args(11) = "%%script^^%%" & tmp & "script.gif^^%%0^^%%3^^%%3^^%%4^^%%20^^%%15^^%%20^^%%15^^**"
            args(12) = "%%span^^%%" & tmp & "spanbgn.gif^^%%0^^%%3^^%%3^^%%4^^%%20^^%%15^^%%20^^%%15^^**"
            args(13) = "%%span^^%%" & tmp & "spanend.gif^^%%1^^%%3^^%%3^^%%4^^%%20^^%%15^^%%20^^%%15^^**"
            args(14) = "%%style^^%%" & tmp & "style.gif^^%%0^^%%3^^%%3^^%%4^^%%20^^%%15^^%%20^^%%15^^**"
            args(15) = "%%table^^%%" & tmp & "table.gif^^%%0^^%%3^^%%3^^%%4^^%%20^^%%15^^%%20^^%%15^^**"
            args(16) = "%%trans^^%%" & tmp & "trans.gif^^%%0^^%%3^^%%3^^%%4^^%%20^^%%15^^%%20^^%%15^^**"
            For i = 0 To c - 1
                o.Exec(CGID, &H921, 0, args(i), Nothing)  'IDM_ADDTOGLYPHTABLE
            Next
        Else
            o.Exec(CGID, &H920, 0, Nothing, Nothing)   'IDM_EMPTYGLYPHTABLE
        End If
    End Sub
    ''' <summary>
    ''' Shows a grid background by setting the body's runtime background image to netcell.jpg from
    ''' the glyphs folder, or clears it. Only runtimeStyle changes, so the document's own background
    ''' attribute and style stay as they were. On Error Resume Next also covers a document that has
    ''' no body yet.
    ''' </summary>
    Public Sub RefreshEditState4NetCells()
        On Error Resume Next
        If Not isDesignMode Then Exit Sub
        Dim MyBody As MSHTML.HTMLBody = m_doc.body
        If showBodyNetCell = True Then 'Show body net
            MyBody.runtimeStyle.backgroundImage = "url(" & Replace(Application.StartupPath, "\", "/") & "/glyphs/netcell.jpg)"
        Else
            MyBody.runtimeStyle.backgroundImage = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Applies the runtime border display to every TABLE in the document; it is the whole-document
    ''' version of updateCurTable. It returns at once while isShowTableZeroBorders is True;
    ''' otherwise it turns the editor's zero-border display off. Then, in design mode, it either
    ''' draws dotted #BCBCBC borders on borderless tables and their cells (showTableBorders on), or
    ''' copies each borderless table's own border, borderColor and inline borderStyle back into its
    ''' runtime style (off), which undoes an earlier dotted pass.
    ''' </summary>
    Public Sub RefreshEditState4Border()
        If isShowTableZeroBorders Then Exit Sub
        '无论何时总都要设置所有table,cell
        ShowTableZeroBorders(False)

        Dim crs As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If isDesignMode Then
            '-------------------------------------
            Dim tcell As MSHTML.HTMLTableCell
            Dim obtables As MSHTML.IHTMLElementCollection = m_doc.getElementsByTagName("TABLE")
            Dim obcells As MSHTML.IHTMLElementCollection
            Dim i, k As Integer
            Dim table As mshtml.HTMLTable
            Dim st As mshtml.IHTMLElement
            While m_doc.readyState = "loading"
                Application.DoEvents()
            End While
            If showTableBorder Then
                For i = 0 To obtables.length - 1
                    table = obtables.item(i)
                    ' Same borderless test as updateCurTable, absent attributes included, but no
                    ' borderCollapse is set here.
                    If (table.border = "0" Or table.border = "") And table.cells.length > 0 Then
                        table.runtimeStyle.border = "1"
                        table.runtimeStyle.borderColor = "#BCBCBC"
                        table.runtimeStyle.borderStyle = "dotted"
                        obcells = table.cells()
                        For k = 0 To obcells.length - 1
                            tcell = obcells.item(k)
                            tcell.runtimeStyle.border = "1"
                            tcell.runtimeStyle.borderColor = "#BCBCBC"
                            tcell.runtimeStyle.borderStyle = "dotted"
                        Next
                    End If
                Next
            Else
                For i = 0 To obtables.length - 1
                    table = obtables.item(i)
                    st = table
                    ' Only borderless tables are restored, since bordered ones were never painted.
                    ' For border="0" the runtime border becomes "0" again, and an absent or empty
                    ' attribute gives "".
                    If (table.border = "0" Or table.border = "") And table.cells.length > 0 Then
                        '----------------------------------------------
                        If table.border Is Nothing Then
                            table.runtimeStyle.border = ""
                        Else
                            table.runtimeStyle.border = table.border
                        End If
                        If table.borderColor Is Nothing Then
                            table.runtimeStyle.borderColor = ""
                        Else
                            table.runtimeStyle.borderColor = table.borderColor
                        End If
                        If st.style.borderStyle Is Nothing Then
                            table.runtimeStyle.borderStyle = ""
                        Else
                            table.runtimeStyle.borderStyle = st.style.borderStyle
                        End If
                        obcells = table.cells()
                        For k = 0 To obcells.length - 1
                            tcell = obcells.item(k)
                            If table.border Is Nothing Then
                                tcell.runtimeStyle.border = ""
                            Else
                                tcell.runtimeStyle.border = table.border
                            End If
                            If table.borderColor Is Nothing Then
                                tcell.runtimeStyle.borderColor = ""
                            Else
                                tcell.runtimeStyle.borderColor = table.borderColor
                            End If
                            If st.style.borderStyle Is Nothing Then
                                tcell.runtimeStyle.borderStyle = ""
                            Else
                                tcell.runtimeStyle.borderStyle = st.style.borderStyle
                            End If
                        Next
                        '--------------------------------
                    End If
                Next
            End If
        End If
        Windows.Forms.Cursor.Current = crs
    End Sub
    ''' <summary>
    ''' Runs the Refresh command and pumps messages once. It then reapplies every aid in load order,
    ''' re-sends the zero-border command to match isShowTableZeroBorders and re-enables 2D-Position.
    ''' This is the call that makes changed show flags visible all at once. The cursor in effect
    ''' before the call is restored afterwards.
    ''' </summary>
    Public Sub RefreshDocument()
        Dim crs As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        execCommand(D4ENUM.D4HTMLCMDSTR.HTMLCMD_Refresh)
        Application.DoEvents()
        RefreshEditState4Border()
        RefreshEditState4NetCells()
        RefreshEditState4Glyphs()
        RefreshEditState4LiveResize()
        If isShowTableZeroBorders = True Then
            ShowTableZeroBorders(True)
        Else
            ShowTableZeroBorders(False)
        End If
        execCommand(D4ENUM.D4HTMLCMDSTR.HTMLCMD_2DPosition)
        System.Windows.Forms.Cursor.Current = crs
    End Sub
    ''' <summary>
    ''' Passes level straight to WebBrowser.Refresh2; unlike RefreshDocument, it reapplies no edit
    ''' aids.
    ''' </summary>
    Public Sub RefreshDocument2(Optional ByVal level = "")
        wb.Refresh2(level)
    End Sub
    '保存文档
    Public Sub SaveDocument(ByVal path As String, Optional ByVal apibool As Boolean = False)
        ' Saves the current document by querying it for IPersistFileVB and calling its Save with
        ' path and apibool. If the document does not expose that interface, the assignment throws
        ' InvalidCastException.
        Dim ipfv As IShellLinkVB.IPersistFileVB
        ipfv = wb.Document
        ipfv.Save(path, apibool)
    End Sub
    '----------------------------------------
    Private Sub m_doc_onactivate() Handles m_doc.onactivate
        ' Handlers declared with Handles m_doc follow whichever document is assigned to the
        ' WithEvents field, so every assignment of m_doc rebinds them without extra code.
        RaiseEvent onactivate()
    End Sub

    Private Sub m_doc_ondeactivate() Handles m_doc.ondeactivate
        RaiseEvent ondeactivate()
    End Sub

    ''' <summary>
    ''' Returning False cancels the document's own drag start; the host only receives the
    ''' ondragstart notification.
    ''' </summary>
    Private Function m_doc_ondragstart() As Boolean Handles m_doc.ondragstart
        RaiseEvent ondragstart()
        Return False
    End Function
    ''' <summary>
    ''' Returning False suppresses the browser's built-in context menu, leaving the host free to
    ''' show its own from oncontextmenu.
    ''' </summary>
    Private Function m_doc_oncontextmenu() As Boolean Handles m_doc.oncontextmenu
        RaiseEvent oncontextmenu()
        Return False
    End Function
    ''' <summary>
    ''' Returning True keeps the default click handling inside the editor, as does the double-click
    ''' handler below.
    ''' </summary>
    Private Function m_doc_onclick() As Boolean Handles m_doc.onclick
        RaiseEvent onDocumentclick()
        Return True
    End Function

    Private Function m_doc_ondblclick() As Boolean Handles m_doc.ondblclick
        RaiseEvent onDocumentdblclick()
        Return True
    End Function

    ''' <summary>
    ''' Translates cmdid to its command name with getCMDStr and runs it on the current document,
    ''' returning the document's result. value defaults to an empty string and showUI to False, so a
    ''' command that needs an argument, such as FontName, needs an explicit value. A member that
    ''' getCMDStr does not map reaches the document as "".
    ''' </summary>
    Public Function execCommand(ByVal cmdid As D4ENUM.D4HTMLCMDSTR, Optional ByVal showUI As Boolean = False, Optional ByVal value As Object = "") As Boolean
        Return m_doc.execCommand(getCMDStr(cmdid), showUI, value)
    End Function

    Private Sub m_doc_onkeydown() Handles m_doc.onkeydown
        RaiseEvent onDocumentkeydown()
    End Sub
    ''' <summary>
    ''' Returning True lets MSHTML type the character, as the selection, control selection and
    ''' activation handlers below let it go on. A Boolean handler with no Return gives False, which
    ''' cancels the event.
    ''' </summary>
    Private Function m_doc_onkeypress() As Boolean Handles m_doc.onkeypress
        RaiseEvent onDocumentkeypress()
        Return True
    End Function

    Private Sub m_doc_onkeyup() Handles m_doc.onkeyup
        RaiseEvent onDocumentkeyup()

    End Sub

    Private Sub m_doc_onmousedown() Handles m_doc.onmousedown
        RaiseEvent onDocumentmousedown()
    End Sub
    Private Sub m_doc_onmouseover() Handles m_doc.onmouseover
        RaiseEvent onDocumentmouseover()

    End Sub

    Private Sub m_doc_onmousemove() Handles m_doc.onmousemove
        RaiseEvent onDocumentmousemove()
    End Sub

    Private Sub m_doc_onmouseout() Handles m_doc.onmouseout
        RaiseEvent onDocumentmouseout()

    End Sub

    Private Sub m_doc_onmouseup() Handles m_doc.onmouseup
        RaiseEvent onDocumentmouseup()
    End Sub

    ''' <summary>
    ''' Returning True lets the wheel keep scrolling the document.
    ''' </summary>
    Private Function m_doc_onmousewheel() As Boolean Handles m_doc.onmousewheel
        RaiseEvent onDocumentmousewheel()
        Return True
    End Function

    Private Sub m_doc_onrowsinserted() Handles m_doc.onrowsinserted
        RaiseEvent onrowsinserted()
    End Sub

    Private Sub m_doc_onafterupdate() Handles m_doc.onafterupdate
        RaiseEvent onafterupdate()
    End Sub
    Private Sub m_doc_onbeforeeditfocus() Handles m_doc.onbeforeeditfocus
        RaiseEvent onbeforeeditfocus()
    End Sub

    Private Function m_doc_onbeforeactivate() As Boolean Handles m_doc.onbeforeactivate
        RaiseEvent onbeforeactivate()
        Return True
    End Function

    Private Function m_doc_onbeforedeactivate() As Boolean Handles m_doc.onbeforedeactivate
        RaiseEvent onbeforedeactivate()
        Return True
    End Function

    Private Function m_doc_onbeforeupdate() As Boolean Handles m_doc.onbeforeupdate
        RaiseEvent onbeforeupdate()
    End Function

    Private Function m_doc_oncontrolselect() As Boolean Handles m_doc.oncontrolselect
        RaiseEvent oncontrolselect()
        Return True
    End Function

    Private Function m_doc_onerrorupdate() As Boolean Handles m_doc.onerrorupdate
        RaiseEvent onerrorupdate()
    End Function

    Private Function m_doc_onhelp() As Boolean Handles m_doc.onhelp
        RaiseEvent onhelp()
    End Function

    Private Function m_doc_onrowexit() As Boolean Handles m_doc.onrowexit
        RaiseEvent onrowexit()
    End Function

    Private Function m_doc_onselectstart() As Boolean Handles m_doc.onselectstart
        RaiseEvent onselectstart()
        Return True
    End Function

    Private Function m_doc_onstop() As Boolean Handles m_doc.onstop
        RaiseEvent onstop()
    End Function

    Private Sub m_doc_oncellchange() Handles m_doc.oncellchange
        RaiseEvent oncellchange()
    End Sub

    Private Sub m_doc_ondataavailable() Handles m_doc.ondataavailable
        RaiseEvent ondataavailable()
    End Sub

    Private Sub m_doc_ondatasetchanged() Handles m_doc.ondatasetchanged
        RaiseEvent ondatasetchanged()
    End Sub

    Private Sub m_doc_ondatasetcomplete() Handles m_doc.ondatasetcomplete
        RaiseEvent ondatasetcomplete()
    End Sub

    Private Sub m_doc_onfocusin() Handles m_doc.onfocusin
        RaiseEvent onfocusin()
    End Sub

    Private Sub m_doc_onfocusout() Handles m_doc.onfocusout
        RaiseEvent onfocusout()
    End Sub

    Private Sub m_doc_onpropertychange() Handles m_doc.onpropertychange
        RaiseEvent onpropertychange()
    End Sub

    Private Sub m_doc_onreadystatechange() Handles m_doc.onreadystatechange
        RaiseEvent onreadystatechange()
    End Sub

    Private Sub m_doc_onrowsdelete() Handles m_doc.onrowsdelete
        RaiseEvent onrowsdelete()
    End Sub

    Private Sub m_doc_onrowenter() Handles m_doc.onrowenter
        RaiseEvent onrowenter()
    End Sub

    Private Sub m_doc_onselectionchange() Handles m_doc.onselectionchange
        RaiseEvent onselectionchange()
    End Sub

    ''' <summary>
    ''' The queryCMD functions use the same name mapping as execCommand. queryCMDValue returns the
    ''' raw value, which isDesignMode and RefreshEditState4LiveResize interpret.
    ''' </summary>
    Public Function queryCMDEnabled(ByVal cmdid As D4ENUM.D4HTMLCMDSTR) As Boolean
        Return m_doc.queryCommandEnabled(getCMDStr(cmdid))
    End Function
    Public Function queryCMDIndeterm(ByVal cmdid As D4ENUM.D4HTMLCMDSTR) As Boolean
        Return m_doc.queryCommandIndeterm(getCMDStr(cmdid))
    End Function
    Public Function queryCMDState(ByVal cmdid As D4ENUM.D4HTMLCMDSTR) As Boolean
        Return m_doc.queryCommandState(getCMDStr(cmdid))
    End Function
    Public Function queryCMDSupported(ByVal cmdid As D4ENUM.D4HTMLCMDSTR) As Boolean
        Return m_doc.queryCommandSupported(getCMDStr(cmdid))
    End Function
    Public Function queryCMDText(ByVal cmdid As D4ENUM.D4HTMLCMDSTR) As String
        Return m_doc.queryCommandText(getCMDStr(cmdid))
    End Function
    Public Function queryCMDValue(ByVal cmdid As D4ENUM.D4HTMLCMDSTR) As Object
        Return m_doc.queryCommandValue(getCMDStr(cmdid))
    End Function
    ''' <summary>
    ''' Maps each D4HTMLCMDSTR member to the MSHTML command identifier with the matching name. Any
    ''' member not listed yields "", and the last two listed cases show a message box first and then
    ''' also yield "".
    ''' </summary>
    Private Function getCMDStr(ByVal cmdid As D4ENUM.D4HTMLCMDSTR) As String
        Select Case cmdid
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_2DPosition
                Return "2D-Position"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_AbsolutePosition
                Return "AbsolutePosition"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_BackColor
                Return "BackColor"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_BlockDirLTR
                Return "BlockDirLTR"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_BlockDirRTL
                Return "BlockDirRTL"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_Bold
                Return "Bold"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_BrowseMode
                Return "BrowseMode"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_ClearAuthenticationCache
                Return "ClearAuthenticationCache"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_Copy
                Return "Copy"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_CreateBookmark
                Return "CreateBookmark"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_CreateLink
                Return "CreateLink"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_Cut
                Return "Cut"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_Delete
                Return "Delete"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_DirLTR
                Return "DirLTR"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_DirRTL
                Return "DirRTL"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_EditMode
                Return "EditMode"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_FontName
                Return "FontName"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_FontSize
                Return "FontSize"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_ForeColor
                Return "ForeColor"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_FormatBlock
                Return "FormatBlock"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_Indent
                Return "Indent"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InlineDirLTR
                Return "InlineDirLTR"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InlineDirRTL
                Return "InlineDirRTL"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InsertButton
                Return "InsertButton"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InsertFieldset
                Return "InsertFieldset"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InsertHorizontalRule
                Return "InsertHorizontalRule"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InsertIFrame
                Return "InsertIFrame"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InsertImage
                Return "InsertImage"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InsertInputButton
                Return "InsertInputButton"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InsertInputCheckbox
                Return "InsertInputCheckbox"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InsertInputFileUpload
                Return "InsertInputFileUpload"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InsertInputHidden
                Return "InsertInputHidden"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InsertInputImage
                Return "InsertInputImage"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InsertInputPassword
                Return "InsertInputPassword"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InsertInputRadio
                Return "InsertInputRadio"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InsertInputReset
                Return "InsertInputReset"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InsertInputSubmit
                Return "InsertInputSubmit"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InsertInputText
                Return "InsertInputText"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InsertMarquee
                Return "InsertMarquee"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InsertOrderedList
                Return "InsertOrderedList"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InsertParagraph
                Return "InsertParagraph"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InsertSelectDropdown
                Return "InsertSelectDropdown"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InsertSelectListbox
                Return "InsertSelectListbox"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InsertTextArea
                Return "InsertTextArea"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_InsertUnorderedList
                Return "InsertUnorderedList"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_Italic
                Return "Italic"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_JustifyCenter
                Return "JustifyCenter"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_JustifyFull
                Return "JustifyFull"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_JustifyLeft
                Return "JustifyLeft"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_JustifyNone
                Return "JustifyNone"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_JustifyRight
                Return "JustifyRight"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_LiveResize
                Return "LiveResize"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_MultipleSelection
                Return "MultipleSelection"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_Open
                Return "Open"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_Outdent
                Return "Outdent"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_OverWrite
                Return "OverWrite"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_Paste
                Return "Paste"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_PlayImage
                Return "PlayImage"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_Print
                Return "Print"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_Redo
                Return "Redo"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_Refresh
                Return "Refresh"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_RemoveFormat
                Return "RemoveFormat"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_RemoveParaFormat
                Return "RemoveParaFormat"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_SaveAs
                Return "SaveAs"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_SelectAll
                Return "SelectAll"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_SizeToControl
                Return "SizeToControl"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_SizeToControlHeight
                Return "SizeToControlHeight"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_SizeToControlWidth
                Return "SizeToControlWidth"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_Stop
                Return "Stop"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_StopImage
                Return "StopImage"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_StrikeThrough
                Return "StrikeThrough"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_Subscript
                Return "Subscript"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_Superscript
                Return "Superscript"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_UnBookmark
                Return "UnBookmark"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_Underline
                Return "Underline"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_Undo
                Return "Undo"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_Unlink
                Return "Unlink"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_Unselect
                Return "Unselect"
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_Gallanex
                MsgBox("Gallanex Created This ocx", MsgBoxStyle.OkOnly)
                Return ""
            Case D4ENUM.D4HTMLCMDSTR.HTMLCMD_Zallelin
                MsgBox("build by zallelin", MsgBoxStyle.OkOnly)
                Return ""
        End Select
        Return ""
    End Function
    '###########################################################################################
    Public Function getCurElement() As MSHTML.IHTMLElement
        ' Finds the element under the selection. A control selection gives the common parent
        ' element of the control range. A caret or text selection gives the parent of the text
        ' range collapsed to its start. Any other selection type gives Nothing. For example, with
        ' the caret inside a B element within a TD, the result is the B element, so getCellElement
        ' returns Nothing there.
        Dim curSelection As mshtml.IHTMLControlRange
        Dim doc As mshtml.IHTMLDocument2
        Dim eCurElement As mshtml.IHTMLElement
        doc = CType(Me.wb.Document, mshtml.IHTMLDocument2)
        doc.selection.createRange()
        If doc.selection.type = "Control" Then
            curSelection = CType(doc.selection.createRange(), mshtml.IHTMLControlRange)
            Application.DoEvents()
            eCurElement = curSelection.commonParentElement()
        ElseIf doc.selection.type = "None" Or doc.selection.type = "Text" Then
            Dim tr As mshtml.IHTMLTxtRange = doc.selection.createRange()
            ' Collapsing to the start makes a selection that spans several elements report the
            ' element where it begins.
            tr.collapse(True)
            Application.DoEvents()
            eCurElement = tr.parentElement()
        Else
            eCurElement = Nothing
        End If
        Return eCurElement
    End Function
    ''' <summary>
    ''' Returns selection.type, which MSHTML reports as "None", "Text" or "Control"; getCurElement
    ''' and pasteHtml branch on the same values.
    ''' </summary>
    Public Function getSelectionType() As String
        Dim doc As mshtml.IHTMLDocument2
        doc = CType(Me.wb.Document, mshtml.IHTMLDocument2)
        doc.selection.createRange()
        Return doc.selection.type
    End Function
    ''' <summary>
    ''' Replaces the current text selection, or inserts at the caret, with the HTML in s and returns
    ''' True. With a control selection it changes nothing and returns False, since a control range
    ''' offers no pasteHTML.
    ''' </summary>
    Public Function pasteHtml(ByVal s As String) As Boolean
        On Error Resume Next
        Dim doc As mshtml.IHTMLDocument2
        Dim b As Boolean = False
        doc = CType(Me.wb.Document, mshtml.IHTMLDocument2)
        If doc.selection.type = "Control" Then
            Return b
        End If
        Dim tr As mshtml.IHTMLTxtRange = doc.selection.createRange()
        tr.pasteHTML(s)
        b = True
        Return b
    End Function
    ''' <summary>
    ''' Coordinates are client pixels of the document window. Under On Error Resume Next, a failing
    ''' call makes the function return Nothing.
    ''' </summary>
    Public Function elementFromPoint(ByVal x As Integer, ByVal y As Integer) As mshtml.IHTMLElement
        On Error Resume Next
        Dim doc As mshtml.IHTMLDocument2
        doc = CType(Me.wb.Document, mshtml.IHTMLDocument2)
        Return doc.elementFromPoint(x, y)
    End Function
    '得到对象的Cell
    Public Function getCellElement(ByVal ce As mshtml.IHTMLElement) As mshtml.IHTMLElement
        ' Checks only ce itself: a TD is returned, and anything else, a TH or an element inside a
        ' cell included, gives Nothing. So the merge, delete-column and split routines act only
        ' when the caret's innermost element is the cell.
        If ce Is Nothing Then
            Return Nothing
        End If
        Dim s1 As String = ce.tagName
        If s1.ToLower.Equals("td") Then
            Return ce
        Else
            Return Nothing
        End If
    End Function
    '得到对象的Row
    Public Function getRowElement(ByVal ce As mshtml.IHTMLElement) As mshtml.IHTMLElement
        ' Walks parentElement upward from ce until it finds a TR, returning Nothing on reaching
        ' BODY or running out of parents. Starting at a SPAN inside a TD, the steps are SPAN, TD,
        ' TR. A row of a nested table is found before the outer table's row.
        If ce Is Nothing Then
            Return Nothing
        End If
        Dim s1 As String = ce.tagName
        If s1.ToLower.Equals("body") Then
            Return Nothing
        ElseIf s1.ToLower.Equals("tr") Then
            Return ce
        Else
            Do While Not s1.ToLower.Equals("tr")
                ce = ce.parentElement
                If ce IsNot Nothing Then s1 = ce.tagName
                If ce Is Nothing Then
                    Return Nothing
                ElseIf s1.ToLower.Equals("body") Then
                    Return Nothing
                End If
            Loop
            Return ce
        End If
    End Function
    '得到对象的Table
    Public Function getTableElement(ByVal ce As mshtml.IHTMLElement) As mshtml.IHTMLElement
        ' Same upward walk as getRowElement, looking for TABLE, so starting from a cell or a TBODY
        ' yields the nearest enclosing table.
        If ce Is Nothing Then
            Return Nothing
        End If
        Dim s1 As String = ce.tagName
        If s1.ToLower.Equals("body") Then
            Return Nothing
        ElseIf s1.ToLower.Equals("table") Then
            Return ce
        Else
            Do While Not s1.ToLower.Equals("table")
                ce = ce.parentElement
                If ce IsNot Nothing Then s1 = ce.tagName
                If ce Is Nothing Then
                    Return Nothing
                ElseIf s1.ToLower.Equals("body") Then
                    Return Nothing
                End If
            Loop
            Return ce
        End If
    End Function
    ''' <summary>
    ''' Returns ce only when it is itself a DIV whose name attribute equals "d4systemcom"; flag 0
    ''' makes getAttribute match the attribute name case-insensitively. There is no upward walk, so
    ''' an element inside such a DIV gives Nothing.
    ''' </summary>
    Public Function getD4ComDivElement(ByVal ce As mshtml.IHTMLElement) As mshtml.IHTMLElement
        If ce Is Nothing Then
            Return Nothing
        End If
        Dim s1 As String = ce.tagName
        If s1.ToLower.Equals("body") Then
            Return Nothing
        ElseIf s1.ToLower.Equals("div") Then
            If ce.getAttribute("name", 0) = "d4systemcom" Then
                Return ce
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Applies the same test to the element from getCurElement.
    ''' </summary>
    Public Function getD4ComDivElement() As mshtml.IHTMLElement
        Dim ce As mshtml.IHTMLElement = getCurElement()
        If ce Is Nothing Then
            Return Nothing
        End If
        Dim s1 As String = ce.tagName
        If s1.ToLower.Equals("body") Then
            Return Nothing
        ElseIf s1.ToLower.Equals("div") Then
            If ce.getAttribute("name", 0) = "d4systemcom" Then
                Return ce
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function
    'This is For Alpha
    Public Sub tableInsertRow()
        ' Inserts a row below the caret's row, with one &nbsp; cell for each cell of that row,
        ' copying rowSpan and colSpan. It then widens cells in earlier rows whose span reaches the
        ' caret's row, and finally refreshes the table's border display. It acts only when the
        ' caret is inside a table row.
        Dim t As mshtml.IHTMLTable = getTableElement(getCurElement())
        Dim r As mshtml.IHTMLTableRow = getRowElement(getCurElement())
        If (t IsNot Nothing) And (r IsNot Nothing) Then
            Dim i As Integer
            ' rowIndex counts rows across the whole table, so rowIndex + 1 places the new row
            ' directly under the current one.
            Dim ins As mshtml.IHTMLTableRow = t.insertRow(r.rowIndex + 1)
            Dim ce As mshtml.IHTMLElement
            For i = 0 To r.cells.length - 1
                ce = ins.insertCell(i)
                ce.innerHTML = "&nbsp;"
                Dim tc1, tc2 As mshtml.IHTMLTableCell
                tc1 = r.cells.item(i, i)
                tc2 = ins.cells.item(i, i)
                ' A spanning cell hands its span to the new cell and shrinks to 1: a cell with
                ' rowSpan 3 drops to 1, and the new cell below it gets 3.
                tc2.rowSpan = tc1.rowSpan
                If tc1.rowSpan > 1 Then
                    tc1.rowSpan = 1
                End If
                tc2.colSpan = tc1.colSpan
            Next
            Dim k As Integer = 0
            For i = 0 To r.rowIndex - 1
                Dim row As mshtml.IHTMLTableRow = t.rows.item(i, i)
                For k = 0 To row.cells.length - 1
                    Dim tc2 As mshtml.IHTMLTableCell = row.cells.item(k, k)
                    ' A cell in row i covers rows i to i + rowSpan - 1, so rowSpan > rowIndex - i
                    ' means it covers the current row and must grow to cover the inserted one.
                    ' With the current row at 2, a row-0 cell with rowSpan 3 becomes 4, while one
                    ' with rowSpan 2 is unchanged.
                    If tc2.rowSpan > (r.rowIndex - i) Then
                        tc2.rowSpan = tc2.rowSpan + 1
                    End If
                Next
            Next
            updateCurTable(t)
        End If
    End Sub
    ''' <summary>
    ''' Adds an &amp;nbsp; cell to every row of the caret's table. The cell goes right after
    ''' position cellIndex of the current cell, or at the end of rows with fewer cells, and at the
    ''' end of all rows when the caret is not directly in a cell. Positions are cell indexes within
    ''' each row, so spanning cells in a row change where the new cell lands visually.
    ''' </summary>
    Public Sub tableInsertCol()
        Dim t As mshtml.IHTMLTable = getTableElement(getCurElement())
        Dim c As mshtml.IHTMLTableCell = getCellElement(getCurElement())
        If t IsNot Nothing Then
            Dim i As Integer = 0
            Dim r As mshtml.IHTMLTableRow
            Dim ce As mshtml.IHTMLElement
            For i = 0 To t.rows.length - 1
                r = t.rows.item(i, i)
                If c IsNot Nothing Then
                    If r.cells.length < (c.cellIndex + 1) Then
                        ce = r.insertCell(r.cells.length)
                    Else
                        ce = r.insertCell(c.cellIndex + 1)
                    End If
                    ce.innerHTML = "&nbsp;"
                Else
                    ce = r.insertCell(r.cells.length)
                    ce.innerHTML = "&nbsp;"
                End If
            Next
            updateCurTable(t)
        End If
    End Sub
    ''' <summary>
    ''' Deletes the caret's row together with every row that one of its cells spans into. It then
    ''' shrinks the spans of cells above that reached into the deleted block. It acts only inside a
    ''' table row.
    ''' </summary>
    Public Sub tableDeleteRow()
        Dim t As mshtml.IHTMLTable = getTableElement(getCurElement())
        Dim r As mshtml.IHTMLTableRow = getRowElement(getCurElement())
        If (t IsNot Nothing) And (r IsNot Nothing) Then
            Dim i As Integer
            Dim endRow As Integer = r.rowIndex
            Dim z As Integer = endRow
            For i = 0 To r.cells.length - 1
                Dim tc As mshtml.IHTMLTableCell = r.cells.item(i, i)
                ' z becomes the last row covered by the tallest span in the current row; at row 2
                ' with a cell of rowSpan 3, z is 4.
                If (endRow + tc.rowSpan - 1) > z Then
                    z = endRow + tc.rowSpan - 1
                End If
            Next
            ' Runs z - endRow + 1 times, each time deleting index endRow because later rows move
            ' up; in the example, rows 2, 3 and 4 are deleted.
            For i = z To endRow Step -1
                t.deleteRow(endRow)
            Next
            Dim k As Integer = 0
            ' Cells above whose span reaches into the deleted rows lose one for each deleted row
            ' they cover, never going below 1.
            For i = 0 To endRow - 1
                Dim row As mshtml.IHTMLTableRow = t.rows.item(i, i)
                For k = 0 To row.cells.length - 1
                    Dim tc2 As mshtml.IHTMLTableCell = row.cells.item(k, k)
                    If (tc2.rowSpan > (endRow - i)) AndAlso (tc2.rowSpan > 1) Then
                        ' Subtracts the number of deleted rows the cell covered. A row-0 cell with
                        ' rowSpan 4, with endRow 2 and z 4, covers rows 0 to 3, so Min(3, 4) - 2 +
                        ' 1 = 2 and its span drops to 2.
                        tc2.rowSpan = tc2.rowSpan - (Math.Min(i + tc2.rowSpan - 1, z) - endRow + 1)
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Removes the caret cell's index from every row. Where the cell at that index spans several
    ''' columns, its colSpan drops by one instead, and rows with fewer cells are skipped. A colSpan
    ''' of 3 at that index becomes 2; a colSpan of 1 is deleted.
    ''' </summary>
    Public Sub tableDeleteCol()
        Dim t As mshtml.IHTMLTable = getTableElement(getCurElement())
        Dim c As mshtml.IHTMLTableCell = getCellElement(getCurElement())
        If (t IsNot Nothing) And (c IsNot Nothing) Then
            Dim i As Integer = c.cellIndex
            Dim r As Integer = 0
            For r = 0 To t.rows.length - 1
                Dim row As mshtml.IHTMLTableRow = t.rows.item(r, r)
                If i < row.cells.length Then
                    Dim ce As mshtml.IHTMLTableCell = row.cells.item(i, i)
                    If ce.colSpan > 1 Then
                        ce.colSpan = ce.colSpan - 1
                    Else
                        row.deleteCell(i)
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Joins the caret's cell with the next cell in the same row. The colSpans add, so 1 + 2 gives
    ''' 3; the right cell's HTML is appended to the current cell's, and the right cell is deleted.
    ''' Nothing happens in the last cell of a row.
    ''' </summary>
    Public Sub tableMergeCellsRight()
        '执行合并行为
        Dim cll As mshtml.IHTMLTableCell = getCellElement(getCurElement())
        Dim row As mshtml.IHTMLTableRow = getRowElement(getCurElement())
        Dim cell2 As mshtml.IHTMLTableCell
        If Not cll Is Nothing Then
            If row.cells.length > (cll.cellIndex + 1) Then
                cell2 = row.cells.item(cll.cellIndex + 1, cll.cellIndex + 1)
                cll.colSpan = cll.colSpan + cell2.colSpan
                Dim a As mshtml.IHTMLElement
                Dim b As mshtml.IHTMLElement
                a = cll
                b = cell2
                a.innerHTML = a.innerHTML + b.innerHTML
                ' cellIndex is read again but is unchanged, because the cell being removed lies to
                ' the right.
                row.deleteCell(cll.cellIndex + 1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Joins the caret's cell with the previous cell. The current cell's content comes first,
    ''' followed by the left cell's HTML. The left cell is then removed, which lowers the current
    ''' cell's cellIndex by one. Nothing happens in the first cell of a row.
    ''' </summary>
    Public Sub tableMergeCellsLeft()
        '执行合并行为
        Dim cll As mshtml.IHTMLTableCell = getCellElement(getCurElement())
        Dim row As mshtml.IHTMLTableRow = getRowElement(getCurElement())
        Dim cell2 As mshtml.IHTMLTableCell
        If Not cll Is Nothing Then
            If cll.cellIndex > 0 Then
                cell2 = row.cells.item(cll.cellIndex - 1, cll.cellIndex - 1)
                cll.colSpan = cll.colSpan + cell2.colSpan

                Dim a As mshtml.IHTMLElement
                Dim b As mshtml.IHTMLElement
                a = cll
                b = cell2

                a.innerHTML = a.innerHTML + b.innerHTML
                row.deleteCell(cll.cellIndex - 1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Looks for the cell at the same cellIndex in the rows above that reaches down to the row
    ''' directly above the caret's cell. That cell's rowSpan grows by the current cell's rowSpan,
    ''' the current content is put before its own, and the current cell is deleted.
    ''' </summary>
    Public Sub tableMergeCellsUp()
        '执行合并行为
        Dim cll As mshtml.IHTMLTableCell = getCellElement(getCurElement())
        Dim row As mshtml.IHTMLTableRow = getRowElement(getCurElement())
        Dim cell2 As mshtml.IHTMLTableCell
        Dim j As Integer
        Dim t As mshtml.IHTMLTable = getTableElement(getCurElement())
        If Not cll Is Nothing Then
            For j = (row.rowIndex - 1) To 0 Step -1
                If row.rowIndex > j Then
                    ' As j runs from rowIndex - 1 down to 0, this visits rows 0, 1 and so on up to
                    ' rowIndex - 1 in order, and row2 lies j + 1 rows above the current row.
                    Dim row2 As mshtml.IHTMLTableRow = t.rows.item(row.rowIndex - 1 - j)
                    If row2.cells.length > cll.cellIndex Then
                        cell2 = row2.cells.item(cll.cellIndex, cll.cellIndex)
                        ' rowSpan > j means the cell reaches the row just above the current one.
                        ' With the current row at 2, a row-0 cell of rowSpan 1 (j = 1) fails; then
                        ' the row-1 cell (j = 0) matches and becomes rowSpan 2.
                        If cell2.rowSpan > j Then
                            cell2.rowSpan = cell2.rowSpan + cll.rowSpan
                            Dim a As mshtml.IHTMLElement
                            Dim b As mshtml.IHTMLElement
                            a = cll
                            b = cell2
                            b.innerHTML = a.innerHTML + b.innerHTML
                            row.deleteCell(cll.cellIndex)
                            Exit For
                        End If
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Merges the caret's cell with the cell at the same cellIndex in the first row below its span.
    ''' The spans add, the lower cell's content is appended, and the lower cell is deleted.
    ''' </summary>
    Public Sub tableMergeCellsDown()
        Dim cll As mshtml.IHTMLTableCell = getCellElement(getCurElement())
        Dim row As mshtml.IHTMLTableRow = getRowElement(getCurElement())
        Dim cell2 As mshtml.IHTMLTableCell
        Dim j As Integer
        Dim t As mshtml.IHTMLTable = getTableElement(getCurElement())
        If Not cll Is Nothing Then
            j = cll.rowSpan
            ' The row at rowIndex + rowSpan must exist. A cell in row 1 with rowSpan 2 in a 5-row
            ' table passes 1 < 3 and merges with the cell in row 3.
            If row.rowIndex < (t.rows.length - j) Then
                Dim row2 As mshtml.IHTMLTableRow = t.rows.item(row.rowIndex + j, row.rowIndex + j)
                If row2.cells.length > cll.cellIndex Then
                    cell2 = row2.cells.item(cll.cellIndex, cll.cellIndex)
                    cll.rowSpan = cell2.rowSpan + cll.rowSpan
                    Dim a As mshtml.IHTMLElement
                    Dim b As mshtml.IHTMLElement
                    a = cll
                    b = cell2
                    a.innerHTML = a.innerHTML + b.innerHTML
                    row2.deleteCell(cell2.cellIndex)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Splits the caret's cell vertically in two. A spanning cell gives up its last row to a new
    ''' &amp;nbsp; cell. A single-row cell gets a new row inserted below it holding one new cell,
    ''' and cells covering the current row, other than the split cell, are stretched over the new
    ''' row.
    ''' </summary>
    Public Sub tableSplitCell2Rows()
        If getCellElement(getCurElement()) Is Nothing Then Exit Sub
        Dim cll As mshtml.IHTMLTableCell = getCellElement(getCurElement())
        Dim row As mshtml.IHTMLTableRow = getRowElement(getCurElement())
        Dim j, k As Integer
        Dim t As mshtml.IHTMLTable = getTableElement(getCurElement())
        If cll.rowSpan > 1 Then
            cll.rowSpan = cll.rowSpan - 1
            Dim cl As mshtml.IHTMLTableCell
            ' After shrinking, rowIndex + rowSpan is the row the cell just released: rowSpan 3 on
            ' row 1 becomes 2, and the new cell goes into row 3.
            Dim row2 As mshtml.IHTMLTableRow = t.rows.item(row.rowIndex + cll.rowSpan, row.rowIndex + cll.rowSpan)
            ' When that row has fewer than cellIndex + 1 cells, the new cell goes first in the row
            ' instead.
            If cll.cellIndex > (row2.cells.length - 1) Then
                cl = row2.insertCell(0)
            Else
                cl = row2.insertCell(cll.cellIndex)
            End If
            Dim ce As mshtml.IHTMLElement = cl
            ce.innerHTML = "&nbsp;"
        Else
            Dim row2 As mshtml.IHTMLTableRow = t.insertRow(row.rowIndex + 1)
            Dim cl As mshtml.IHTMLTableCell
            ' The row inserted just above has no cells yet, so cells.length - 1 is -1 and the new
            ' cell is always inserted at index 0.
            If cll.cellIndex > (row2.cells.length - 1) Then
                cl = row2.insertCell(0)
            Else
                cl = row2.insertCell(cll.cellIndex)
            End If
            Dim cGen As mshtml.IHTMLElement = cl
            cGen.innerHTML = "&nbsp;"
            Dim cGen2 As mshtml.IHTMLTableCell
            cGen2 = cGen
            cGen2.colSpan = cll.colSpan

            j = 0
            k = 0
            ' For each row j from the top down to the current row, thecell becomes the index in
            ' row j taken to match the split cell. Every other cell of row j whose span reaches
            ' the current row gains one row. In the current row itself the inner loop does not run
            ' and thecell keeps the cell's own index; since every rowSpan there is above 0, all
            ' sibling cells grow by one.
            For j = 0 To row.rowIndex
                Dim row1 As mshtml.IHTMLTableRow = t.rows.item(j, j)
                Dim rowIndexer As Integer = 0
                Dim thecell As Integer = cll.cellIndex
                If row.rowIndex > 0 Then
                    For rowIndexer = row.rowIndex - 1 To j Step -1
                        Dim row3 As mshtml.IHTMLTableRow = t.rows.item(rowIndexer, rowIndexer)
                        Dim aCol As Integer = 0
                        For aCol = 0 To thecell
                            If row3.cells.length > thecell Then
                                Dim aCell As mshtml.IHTMLTableCell = row3.cells.item(aCol, aCol)
                                ' Each cell at or before thecell in a row above that still spans
                                ' down into the current row moves the matching index one place to
                                ' the right.
                                If aCell.rowSpan > (row.rowIndex - rowIndexer) Then
                                    thecell = thecell + 1
                                End If
                            End If
                        Next
                    Next
                End If
                For k = 0 To row1.cells.length - 1
                    If k <> thecell Then
                        Dim cl1 As mshtml.IHTMLTableCell = row1.cells.item(k, k)
                        If (cl1.rowSpan > (row.rowIndex - j)) Then
                            cl1.rowSpan = cl1.rowSpan + 1
                        End If
                    End If
                Next
            Next
        End If
        updateCurTable(t)
    End Sub
    ''' <summary>
    ''' Splits the caret's cell horizontally. A multi-column cell gets a new &amp;nbsp; cell
    ''' inserted before it and loses one column. A single-column cell gets a new cell after it with
    ''' the same rowSpan, and in each other row the cell covering the same visual column widens by
    ''' one, so rows keep equal width.
    ''' </summary>
    Public Sub tableSplitCell2Cols()
        If getCellElement(getCurElement()) Is Nothing Then Exit Sub
        Dim cll As mshtml.IHTMLTableCell = getCellElement(getCurElement())
        Dim row As mshtml.IHTMLTableRow = getRowElement(getCurElement())
        Dim j, k As Integer
        Dim t As mshtml.IHTMLTable = getTableElement(getCurElement())
        If cll.colSpan > 1 Then
            Dim ce As mshtml.IHTMLElement = row.insertCell(cll.cellIndex)
            ce.innerHTML = "&nbsp;"
            ' For example, colSpan 3 becomes a new one-column cell plus the original at colSpan 2,
            ' keeping the same total width.
            cll.colSpan = cll.colSpan - 1
        Else
            j = 0
            Dim ce As mshtml.IHTMLElement = row.insertCell(cll.cellIndex + 1)
            ce.innerHTML = "&nbsp;"
            Dim cll2 As mshtml.IHTMLTableCell = ce
            cll2.rowSpan = cll.rowSpan
            Dim total As Integer = 0
            ' total sums the colSpans up to and including the current cell, leaving out the new
            ' cell after it. So head = total - 1 is the zero-based visual column of the current
            ' cell's right edge.
            For j = 0 To cll.cellIndex
                Dim cl As mshtml.IHTMLTableCell = row.cells.item(j, j)
                total = total + cl.colSpan
            Next
            Dim head As Integer = total - 1
            For j = 0 To t.rows.length - 1
                If j <> row.rowIndex Then
                    Dim row1 As mshtml.IHTMLTableRow = t.rows.item(j, j)
                    Dim addColSpan As Integer = 0
                    Dim col As Integer = 0
                    Dim exitOk As Boolean = False
                    ' Accumulates colSpans until they pass head, keeps that cell's index, and ends
                    ' the loop by setting k to the length. With current-row colSpans 1, 1 and the
                    ' caret in index 1, head is 1; another row with colSpans 2, 1 passes head at k
                    ' = 0, so its first cell grows to 3.
                    For k = 0 To row1.cells.length - 1
                        Dim cl As mshtml.IHTMLTableCell = row1.cells.item(k, k)
                        col = col + cl.colSpan
                        addColSpan = col
                        If addColSpan > head Then
                            addColSpan = k
                            k = row1.cells.length
                            exitOk = True
                        End If
                    Next
                    ' Rows whose cells never get past head are left unchanged.
                    If (row1.cells.length > addColSpan) And exitOk Then
                        Dim cll3 As mshtml.IHTMLTableCell = row1.cells.item(addColSpan, addColSpan)
                        cll3.colSpan = cll3.colSpan + 1
                    End If
                End If
            Next
        End If
        updateCurTable(t)
    End Sub

    ''' <summary>
    ''' This and the following members forward to m_doc directly, so they throw
    ''' NullReferenceException before any document is loaded. Only isDesignMode, domain, the color,
    ''' url and cookie properties and the file-information properties check m_doc for Nothing.
    ''' </summary>
    Public Function replaceNode(ByVal replacement As MSHTML.IHTMLDOMNode) As MSHTML.IHTMLDOMNode
        Return m_doc.replaceNode(replacement)
    End Function
    Public Function replaceChild(ByVal newChild As MSHTML.IHTMLDOMNode, ByVal oldChild As MSHTML.IHTMLDOMNode) As MSHTML.IHTMLDOMNode
        Return m_doc.replaceChild(newChild, oldChild)
    End Function
    Public Function removeNode(Optional ByVal fDeep As Boolean = False) As MSHTML.IHTMLDOMNode
        Return m_doc.removeNode(fDeep)
    End Function
    Public Function removeChild(ByVal oldChild As MSHTML.IHTMLDOMNode) As MSHTML.IHTMLDOMNode
        Return m_doc.removeChild(oldChild)
    End Function
    Public Function readyState() As String
        Return m_doc.readyState
    End Function
    Public Function title() As String
        Return m_doc.title
    End Function
    Public Function toString2() As String
        Return m_doc.toString
    End Function
    Public ReadOnly Property nodeValue() As Object
        Get
            Return m_doc.nodeValue
        End Get
    End Property
    Public ReadOnly Property nodeType() As Long
        Get
            Return m_doc.nodeType
        End Get
    End Property
    Public ReadOnly Property nodeName() As String
        Get
            Return m_doc.nodeName
        End Get
    End Property
    Public ReadOnly Property location2() As MSHTML.HTMLLocation
        Get
            Return m_doc.location
        End Get
    End Property
    Public ReadOnly Property links() As MSHTML.IHTMLElementCollection
        Get
            Return m_doc.links
        End Get
    End Property
    Public ReadOnly Property lastModified() As String
        Get
            Return m_doc.lastModified
        End Get
    End Property
    Public ReadOnly Property lastChild() As MSHTML.IHTMLDOMNode
        Get
            Return m_doc.lastChild
        End Get
    End Property
    ''' <summary>
    ''' refChild defaults to "", which is passed through unchanged as the reference node.
    ''' </summary>
    Public Function insertBefore(ByVal newChild As MSHTML.IHTMLDOMNode, Optional ByVal refChild As Object = "") As MSHTML.IHTMLDOMNode
        Return m_doc.insertBefore(newChild, refChild)
    End Function
    Public Function hasFocus() As Boolean
        Return m_doc.hasFocus
    End Function
    Public Function hasChildNodes() As Boolean
        Return m_doc.hasChildNodes
    End Function
    Public Function getElementsByTagName(ByVal v As String) As MSHTML.IHTMLElementCollection
        Return m_doc.getElementsByTagName(v)
    End Function
    Public Function getElementsByName(ByVal v As String) As MSHTML.IHTMLElementCollection
        Return m_doc.getElementsByName(v)
    End Function
    Public Function getElementById(ByVal v As String) As MSHTML.IHTMLElement
        Return m_doc.getElementById(v)
    End Function
    Public Function FireEvent(ByVal bstrEventName As String, Optional ByVal pvarEventObject As Object = "") As Boolean
        Return m_doc.FireEvent(bstrEventName, pvarEventObject)
    End Function
    Public Function createTextNode(ByVal text As String) As MSHTML.IHTMLDOMNode
        Return m_doc.createTextNode(text)
    End Function
    ''' <summary>
    ''' Unless the caller gives them, bstrHref is passed as "" and lIndex as -1.
    ''' </summary>
    Public Function createStyleSheet(Optional ByVal bstrHref As String = "", Optional ByVal lIndex As Long = -1) As MSHTML.IHTMLStyleSheet
        Return m_doc.createStyleSheet(bstrHref, lIndex)
    End Function
    Public Function createRenderStyle(ByVal v As String) As MSHTML.IHTMLRenderStyle
        Return m_doc.createRenderStyle(v)
    End Function
    Public Function CreateEventObject(Optional ByVal pvarEventObject As Object = "") As MSHTML.IHTMLEventObj
        Return m_doc.CreateEventObject(pvarEventObject)
    End Function
    Public Function createElement(ByVal eTag As String) As MSHTML.IHTMLElement
        Return m_doc.createElement(eTag)
    End Function
    Public Function createDocumentFromUrl(ByVal bstrUrl As String, ByVal bstrOptions As String) As MSHTML.IHTMLDocument2
        Return m_doc.createDocumentFromUrl(bstrUrl, bstrOptions)
    End Function
    Public Function createDocumentFragment() As MSHTML.IHTMLDocument2
        Return m_doc.createDocumentFragment
    End Function
    Public Function createComment(ByVal bstrdata As String) As MSHTML.IHTMLDOMNode
        Return m_doc.createComment(bstrdata)
    End Function
    Public Function createAttribute(ByVal bstrattrName As String) As MSHTML.IHTMLDOMAttribute
        Return m_doc.createAttribute(bstrattrName)
    End Function
    Public ReadOnly Property compatMode() As String
        Get
            Return m_doc.compatMode
        End Get
    End Property
    Public Sub docClose()
        m_doc.close()
    End Sub
    Public Function cloneNode(ByVal fDeep As Boolean) As MSHTML.IHTMLDOMNode
        Return m_doc.cloneNode(fDeep)
    End Function
    Public Sub docClear()
        m_doc.clear()
    End Sub
    Public Sub focus2()
        m_doc.focus()
    End Sub
    Public ReadOnly Property firstChild() As MSHTML.IHTMLDOMNode
        Get
            Return m_doc.firstChild
        End Get
    End Property
    Public ReadOnly Property forms() As MSHTML.IHTMLElementCollection
        Get
            Return m_doc.forms
        End Get
    End Property
    Public ReadOnly Property frames() As MSHTML.FramesCollection
        Get
            Return m_doc.frames
        End Get
    End Property
    Public ReadOnly Property documentElement() As MSHTML.IHTMLElement
        Get
            Return m_doc.documentElement
        End Get
    End Property
    Public ReadOnly Property childNodes() As Object
        Get
            Return m_doc.childNodes
        End Get
    End Property
    Public ReadOnly Property body() As MSHTML.IHTMLElement
        Get
            Return m_doc.body
        End Get
    End Property
    Public ReadOnly Property attributes() As Object
        Get
            Return m_doc.attributes
        End Get
    End Property
    Public Function attachEvent(ByVal ev As String, ByVal pdisp As Object) As Boolean
        Return m_doc.attachEvent(ev, pdisp)
    End Function
    Public Function appendChild(ByVal newChild As MSHTML.IHTMLDOMNode) As MSHTML.IHTMLDOMNode
        Return m_doc.appendChild(newChild)
    End Function
    Public ReadOnly Property anchors() As MSHTML.IHTMLElementCollection
        Get
            Return m_doc.anchors
        End Get
    End Property
    Public ReadOnly Property applets() As MSHTML.IHTMLElementCollection
        Get
            Return m_doc.applets
        End Get
    End Property
    Public ReadOnly Property all() As MSHTML.IHTMLElementCollection
        Get
            Return m_doc.all
        End Get
    End Property
    ''' <summary>
    ''' With no document loaded, the getter falls through and returns Nothing, and the setter does
    ''' nothing. The other guarded properties below behave the same way.
    ''' </summary>
    Public Property linkColor() As Object
        Get
            If Not m_doc Is Nothing Then
                Return m_doc.linkColor
            End If
        End Get
        Set(ByVal Value As Object)
            If Not m_doc Is Nothing Then
                m_doc.linkColor = Value
            End If
        End Set
    End Property
    Public ReadOnly Property domain() As String
        Get
            ' Any exception raised by the document is swallowed and the getter returns Nothing, as
            ' in the four file-information properties below.
            Try
                If Not m_doc Is Nothing Then
                    Return m_doc.domain
                End If
            Catch
            End Try
        End Get
    End Property
    Public ReadOnly Property fileCreatedDate() As String
        Get
            Try
                If Not m_doc Is Nothing Then
                    Return m_doc.fileCreatedDate
                End If
            Catch
            End Try
        End Get
    End Property
    Public ReadOnly Property fileModifiedDate() As String
        Get
            Try
                If Not m_doc Is Nothing Then
                    Return m_doc.fileModifiedDate
                End If
            Catch
            End Try
        End Get
    End Property
    Public ReadOnly Property fileSize() As String
        Get
            Try
                If Not m_doc Is Nothing Then
                    Return m_doc.fileSize
                End If
            Catch
            End Try
        End Get
    End Property
    Public ReadOnly Property fileUpdatedDate() As String
        Get
            Try
                If Not m_doc Is Nothing Then
                    Return m_doc.fileUpdatedDate
                End If
            Catch
            End Try
        End Get
    End Property
    Public Property alinkColor() As Object
        Get
            If Not m_doc Is Nothing Then
                Return m_doc.alinkColor
            End If
        End Get
        Set(ByVal Value As Object)
            If Not m_doc Is Nothing Then
                m_doc.alinkColor = Value
            End If

        End Set
    End Property
    ''' <summary>
    ''' Derives design mode from the BrowseMode command value: True only when that value compares
    ''' equal to "False", and False while no document is loaded. The setter writes designMode on
    ''' wb.Document directly. ShowTableZeroBorders, layerSendForword and the refresh methods other
    ''' than the border pass check this getter and do nothing while it is False.
    ''' </summary>
    Public Property isDesignMode() As Boolean
        Get
            If Not m_doc Is Nothing Then
                If queryCMDValue(D4ENUM.D4HTMLCMDSTR.HTMLCMD_BrowseMode) = "False" Then
                    Return True
                Else
                    Return False
                End If
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Not m_doc Is Nothing Then
                If Value = True Then
                    wb.Document.designMode = "On"
                Else
                    wb.Document.designMode = "Off"
                End If
            End If
        End Set
    End Property
    Public Property bgColor() As Object
        Get
            If Not m_doc Is Nothing Then
                Return m_doc.bgColor
            End If
        End Get
        Set(ByVal Value As Object)
            If Not m_doc Is Nothing Then
                m_doc.bgColor = Value
            End If
        End Set
    End Property
    Public ReadOnly Property activeElement() As MSHTML.IHTMLElement
        Get
            Return m_doc.activeElement
        End Get
    End Property
    ''' <summary>
    ''' Returns wb.Document straight from the browser instead of m_doc.
    ''' </summary>
    ReadOnly Property DOM() As MSHTML.IHTMLDocument
        Get
            Return wb.Document
        End Get
    End Property
    Property url() As String
        Get
            If Not m_doc Is Nothing Then
                Return m_doc.url
            End If
        End Get
        Set(ByVal Value As String)
            If Not m_doc Is Nothing Then
                m_doc.url = Value
            End If
        End Set
    End Property
    Property cookie() As String
        Get
            If Not m_doc Is Nothing Then
                Return m_doc.cookie
            End If
        End Get
        Set(ByVal Value As String)
            If Not m_doc Is Nothing Then
                m_doc.cookie = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Setting this changes nothing on screen until RefreshDocument or RefreshEditState4Border
    ''' runs. The three flag properties below likewise need RefreshDocument or their own
    ''' RefreshEditState4 method.
    ''' </summary>
    Property showTableBorders() As Boolean
        Get
            Return showTableBorder
        End Get
        Set(ByVal SetValue As Boolean)
            showTableBorder = Setvalue
        End Set
    End Property
    Property showBodyNetCells() As Boolean
        Get
            Return showBodyNetCell
        End Get
        Set(ByVal Setvalue As Boolean)
            showBodyNetCell = Setvalue
        End Set
    End Property
    Property showGlyphs() As Boolean
        Get
            Return showGlyph
        End Get
        Set(ByVal Setvalue As Boolean)
            showGlyph = Setvalue
        End Set
    End Property
    Property showLiveResizes() As Boolean
        Get
            Return showLiveResize
        End Get
        Set(ByVal Setvalue As Boolean)
            showLiveResize = Setvalue
        End Set
    End Property
    Public ReadOnly Property Busy() As Boolean
        Get
            Return wb.Busy
        End Get
    End Property
    Public ReadOnly Property LocationName() As String
        Get
            Return wb.LocationName
        End Get
    End Property
    Public ReadOnly Property LocationURL() As String
        Get
            Return wb.LocationURL
        End Get
    End Property
    ''' <summary>
    ''' Withdraws the event sink if one is advised and resets cook, so the connection point stops
    ''' calling the handler object. It then shows the evaluation message with the haveDay count
    ''' computed in the constructor.
    ''' </summary>
    Private Sub wb_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles wb.Disposed
        If cook <> -1 Then
            icp.Unadvise(cook)
        End If
        cook = -1
        MsgBox("This HtmlEdit control is evaluation version just for 30 days period!" & _
             vbCrLf & "Has just left " & " " & haveDay.ToString & " days to free use!" & _
             vbCrLf & "You can get authorization version for low price,to buy it or learn more please visit:" & vbCrLf & _
             "http://www.fenleza.example" & vbCrLf & "http://www2.fenleza.example" & vbCrLf & "All Rights Reserved", MsgBoxStyle.Information)
    End Sub
End Class
