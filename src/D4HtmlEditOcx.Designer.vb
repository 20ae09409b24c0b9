<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class D4HtmlEditOcx
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(D4HtmlEditOcx))
        Me.wb = New AxSHDocVw.AxWebBrowser
        CType(Me.wb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'wb
        '
        Me.wb.AllowDrop = True
        Me.wb.Enabled = True
        Me.wb.Location = New System.Drawing.Point(8, 8)
        Me.wb.OcxState = CType(resources.GetObject("wb.OcxState"), System.Windows.Forms.AxHost.State)
        Me.wb.Size = New System.Drawing.Size(200, 128)
        Me.wb.TabIndex = 0
        '
        'D4HtmlEditOcx
        '
        Me.Controls.Add(Me.wb)
        Me.Name = "D4HtmlEditOcx"
        Me.Size = New System.Drawing.Size(248, 168)
        CType(Me.wb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents wb As AxSHDocVw.AxWebBrowser

End Class
