''' <summary>
''' Closes with an OK result only after ValidateForm finds both the vehicle and registration numbers
''' filled in; Cancel closes with a Cancel result without validating.
''' </summary>
Public Class diaNewEditDriver
    Private Function ValidateForm() As Boolean
        '
        '   Check for required values
        '
        If txtVNum.Text.Trim = "" Or txtVehicleRegistrationNumber.Text.Trim = "" Then
            MsgBox("Vehicle Number and Registration Number are required", MsgBoxStyle.Exclamation, "Missing Values")
            Return False
        Else
            Return True
        End If

    End Function
    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click

        ' If validation fails, the dialog stays open so the entries can be corrected; values
        ' containing only spaces count as missing because they are trimmed.
        If ValidateForm() Then
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub
End Class
