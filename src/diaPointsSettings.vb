''' <summary>
''' Modal dialog for editing an API username, a password and a series code, all held in public
''' string fields. The caller sets the fields before showing the dialog, and the Shown handler loads
''' them into the controls. OK copies the edits back and returns DialogResult.OK.
''' </summary>
Public Class diaPointsSettings
    Public sUsername As String = ""
    Public sPassword As String = ""
    Public sSeries As String = ""

    Private Sub diaPointsSettings_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown
        txtAPILogin_Username.Text = sUsername
        txtAPILogin_Password.Text = sPassword
        ' Any value other than "1", "2" or "3", including the empty default, selects the first
        ' radio button.
        Select Case sSeries
            Case "1"
                rb1Cup.Checked = True
            Case "2"
                rb2XFINITY.Checked = True
            Case "3"
                rb3Trucks.Checked = True
            Case Else
                rb1Cup.Checked = True
        End Select
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' Blank or whitespace-only input keeps the earlier value, so the dialog cannot clear a
        ' stored username. Entered values are stored trimmed.
        If txtAPILogin_Username.Text.Trim <> "" Then
            Me.sUsername = txtAPILogin_Username.Text.Trim
        End If

        If txtAPILogin_Password.Text.Trim <> "" Then
            Me.sPassword = txtAPILogin_Password.Text.Trim
        End If

        If rb1Cup.Checked = True Then
            sSeries = "1"
        ElseIf rb2XFINITY.Checked = True Then
            sSeries = "2"
        ElseIf rb3Trucks.Checked = True Then
            sSeries = "3"
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub


    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Cancel leaves every field as the caller set it.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
