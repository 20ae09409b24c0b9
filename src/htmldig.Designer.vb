<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class htmldig
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ok = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ok
        '
        Me.ok.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ok.Location = New System.Drawing.Point(104, 56)
        Me.ok.Name = "ok"
        Me.ok.Size = New System.Drawing.Size(80, 24)
        Me.ok.TabIndex = 0
        Me.ok.Text = "OK"
        '
        'htmldig
        '
        Me.AcceptButton = Me.ok
        Me.ClientSize = New System.Drawing.Size(288, 96)
        Me.Controls.Add(Me.ok)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "htmldig"
        Me.Text = "HtmlEdit evaluation"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ok As System.Windows.Forms.Button

End Class
