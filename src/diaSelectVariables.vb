''' <summary>
''' Closes the dialog from either button, setting DialogResult first so the caller's ShowDialog
''' returns OK or Cancel.
''' </summary>
Public Class diaSelectVariables

    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        ' Cancel is set explicitly, so closing this way never reports OK.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
