''' <summary>
''' Puts the editor on a window: it loads the HTML file named as the first argument (about:blank
''' without one), and its tool strip edits the table at the caret and saves the page to the second
''' argument, else back to the file.
''' </summary>
Module Program
    Sub Main(ByVal args() As String)
        Dim page As String = If(args.Length > 0, IO.Path.GetFullPath(args(0)), "about:blank")
        Dim target As String = If(args.Length > 1, args(1), page)
        Dim window As New Form With {.Text = "htmleditocx example", .Size = New Drawing.Size(800, 600)}
        Dim editor As New htmleditocx.D4HtmlEditOcx With {.Dock = DockStyle.Fill}
        Dim tools As New ToolStrip
        tools.Items.Add("Insert row", Nothing, Sub() editor.tableInsertRow())
        tools.Items.Add("Insert column", Nothing, Sub() editor.tableInsertCol())
        tools.Items.Add("Merge right", Nothing, Sub() editor.tableMergeCellsRight())
        tools.Items.Add("Split cell", Nothing, Sub() editor.tableSplitCell2Cols())
        tools.Items.Add("Save", Nothing, Sub() editor.SaveDocument(target)).Enabled = args.Length > 0
        window.Controls.Add(editor)
        window.Controls.Add(tools)
        editor.LoadDocument(page)
        Application.Run(window)
    End Sub
End Module
