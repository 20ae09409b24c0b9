''' <summary>
''' Shown when the evaluation period has run out: a caption and an OK button that closes it.
''' </summary>
Public Class htmldig

    Private Sub ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ok.Click
        Me.Close()
    End Sub
End Class
