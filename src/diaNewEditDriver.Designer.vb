<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaNewEditDriver
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.lblVNum = New System.Windows.Forms.Label()
        Me.txtVNum = New System.Windows.Forms.TextBox()
        Me.txtVehicleRegistrationNumber = New System.Windows.Forms.TextBox()
        Me.lblVReg = New System.Windows.Forms.Label()
        Me.txtClassNumber = New System.Windows.Forms.TextBox()
        Me.lblClassNumer = New System.Windows.Forms.Label()
        Me.txtFirstName = New System.Windows.Forms.TextBox()
        Me.lblFirstName = New System.Windows.Forms.Label()
        Me.txtLastname = New System.Windows.Forms.TextBox()
        Me.lblLastName = New System.Windows.Forms.Label()
        Me.txtNickname = New System.Windows.Forms.TextBox()
        Me.lblNickName = New System.Windows.Forms.Label()
        Me.txtNationality = New System.Windows.Forms.TextBox()
        Me.lblNationality = New System.Windows.Forms.Label()
        Me.txtAdditional = New System.Windows.Forms.TextBox()
        Me.lblAdditional = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.ForeColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(90, 295)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 31)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 25)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 25)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'lblVNum
        '
        Me.lblVNum.AutoSize = True
        Me.lblVNum.ForeColor = System.Drawing.Color.White
        Me.lblVNum.Location = New System.Drawing.Point(42, 15)
        Me.lblVNum.Name = "lblVNum"
        Me.lblVNum.Size = New System.Drawing.Size(79, 14)
        Me.lblVNum.TabIndex = 1
        Me.lblVNum.Text = "VehicleNumber"
        '
        'txtVNum
        '
        Me.txtVNum.Location = New System.Drawing.Point(127, 12)
        Me.txtVNum.Name = "txtVNum"
        Me.txtVNum.Size = New System.Drawing.Size(100, 20)
        Me.txtVNum.TabIndex = 2
        '
        'txtVehicleRegistrationNumber
        '
        Me.txtVehicleRegistrationNumber.Location = New System.Drawing.Point(127, 38)
        Me.txtVehicleRegistrationNumber.Name = "txtVehicleRegistrationNumber"
        Me.txtVehicleRegistrationNumber.Size = New System.Drawing.Size(100, 20)
        Me.txtVehicleRegistrationNumber.TabIndex = 4
        '
        'lblVReg
        '
        Me.lblVReg.AutoSize = True
        Me.lblVReg.ForeColor = System.Drawing.Color.White
        Me.lblVReg.Location = New System.Drawing.Point(17, 41)
        Me.lblVReg.Name = "lblVReg"
        Me.lblVReg.Size = New System.Drawing.Size(104, 14)
        Me.lblVReg.TabIndex = 3
        Me.lblVReg.Text = "Vehicle Reg Number"
        '
        'txtClassNumber
        '
        Me.txtClassNumber.Location = New System.Drawing.Point(127, 64)
        Me.txtClassNumber.Name = "txtClassNumber"
        Me.txtClassNumber.Size = New System.Drawing.Size(100, 20)
        Me.txtClassNumber.TabIndex = 6
        '
        'lblClassNumer
        '
        Me.lblClassNumer.AutoSize = True
        Me.lblClassNumer.ForeColor = System.Drawing.Color.White
        Me.lblClassNumer.Location = New System.Drawing.Point(49, 67)
        Me.lblClassNumer.Name = "lblClassNumer"
        Me.lblClassNumer.Size = New System.Drawing.Size(71, 14)
        Me.lblClassNumer.TabIndex = 5
        Me.lblClassNumer.Text = "ClassNumber"
        '
        'txtFirstName
        '
        Me.txtFirstName.Location = New System.Drawing.Point(127, 90)
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(100, 20)
        Me.txtFirstName.TabIndex = 8
        '
        'lblFirstName
        '
        Me.lblFirstName.AutoSize = True
        Me.lblFirstName.ForeColor = System.Drawing.Color.White
        Me.lblFirstName.Location = New System.Drawing.Point(60, 93)
        Me.lblFirstName.Name = "lblFirstName"
        Me.lblFirstName.Size = New System.Drawing.Size(58, 14)
        Me.lblFirstName.TabIndex = 7
        Me.lblFirstName.Text = "First Name"
        '
        'txtLastname
        '
        Me.txtLastname.Location = New System.Drawing.Point(127, 116)
        Me.txtLastname.Name = "txtLastname"
        Me.txtLastname.Size = New System.Drawing.Size(100, 20)
        Me.txtLastname.TabIndex = 10
        '
        'lblLastName
        '
        Me.lblLastName.AutoSize = True
        Me.lblLastName.ForeColor = System.Drawing.Color.White
        Me.lblLastName.Location = New System.Drawing.Point(59, 119)
        Me.lblLastName.Name = "lblLastName"
        Me.lblLastName.Size = New System.Drawing.Size(58, 14)
        Me.lblLastName.TabIndex = 9
        Me.lblLastName.Text = "Last Name"
        '
        'txtNickname
        '
        Me.txtNickname.Location = New System.Drawing.Point(127, 142)
        Me.txtNickname.Name = "txtNickname"
        Me.txtNickname.Size = New System.Drawing.Size(100, 20)
        Me.txtNickname.TabIndex = 12
        '
        'lblNickName
        '
        Me.lblNickName.AutoSize = True
        Me.lblNickName.ForeColor = System.Drawing.Color.White
        Me.lblNickName.Location = New System.Drawing.Point(63, 145)
        Me.lblNickName.Name = "lblNickName"
        Me.lblNickName.Size = New System.Drawing.Size(54, 14)
        Me.lblNickName.TabIndex = 11
        Me.lblNickName.Text = "NickName"
        '
        'txtNationality
        '
        Me.txtNationality.Location = New System.Drawing.Point(127, 168)
        Me.txtNationality.Name = "txtNationality"
        Me.txtNationality.Size = New System.Drawing.Size(100, 20)
        Me.txtNationality.TabIndex = 14
        '
        'lblNationality
        '
        Me.lblNationality.AutoSize = True
        Me.lblNationality.ForeColor = System.Drawing.Color.White
        Me.lblNationality.Location = New System.Drawing.Point(60, 171)
        Me.lblNationality.Name = "lblNationality"
        Me.lblNationality.Size = New System.Drawing.Size(56, 14)
        Me.lblNationality.TabIndex = 13
        Me.lblNationality.Text = "Nationality"
        '
        'txtAdditional
        '
        Me.txtAdditional.Location = New System.Drawing.Point(127, 194)
        Me.txtAdditional.Name = "txtAdditional"
        Me.txtAdditional.Size = New System.Drawing.Size(100, 20)
        Me.txtAdditional.TabIndex = 16
        '
        'lblAdditional
        '
        Me.lblAdditional.AutoSize = True
        Me.lblAdditional.ForeColor = System.Drawing.Color.White
        Me.lblAdditional.Location = New System.Drawing.Point(60, 197)
        Me.lblAdditional.Name = "lblAdditional"
        Me.lblAdditional.Size = New System.Drawing.Size(54, 14)
        Me.lblAdditional.TabIndex = 15
        Me.lblAdditional.Text = "Additional"
        '
        'diaNewEditDriver
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(248, 339)
        Me.Controls.Add(Me.txtAdditional)
        Me.Controls.Add(Me.lblAdditional)
        Me.Controls.Add(Me.txtNationality)
        Me.Controls.Add(Me.lblNationality)
        Me.Controls.Add(Me.txtNickname)
        Me.Controls.Add(Me.lblNickName)
        Me.Controls.Add(Me.txtLastname)
        Me.Controls.Add(Me.lblLastName)
        Me.Controls.Add(Me.txtFirstName)
        Me.Controls.Add(Me.lblFirstName)
        Me.Controls.Add(Me.txtClassNumber)
        Me.Controls.Add(Me.lblClassNumer)
        Me.Controls.Add(Me.txtVehicleRegistrationNumber)
        Me.Controls.Add(Me.lblVReg)
        Me.Controls.Add(Me.txtVNum)
        Me.Controls.Add(Me.lblVNum)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaNewEditDriver"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add New Driver Info"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents lblVNum As System.Windows.Forms.Label
    Friend WithEvents txtVNum As System.Windows.Forms.TextBox
    Friend WithEvents txtVehicleRegistrationNumber As System.Windows.Forms.TextBox
    Friend WithEvents lblVReg As System.Windows.Forms.Label
    Friend WithEvents txtClassNumber As System.Windows.Forms.TextBox
    Friend WithEvents lblClassNumer As System.Windows.Forms.Label
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents lblFirstName As System.Windows.Forms.Label
    Friend WithEvents txtLastname As System.Windows.Forms.TextBox
    Friend WithEvents lblLastName As System.Windows.Forms.Label
    Friend WithEvents txtNickname As System.Windows.Forms.TextBox
    Friend WithEvents lblNickName As System.Windows.Forms.Label
    Friend WithEvents txtNationality As System.Windows.Forms.TextBox
    Friend WithEvents lblNationality As System.Windows.Forms.Label
    Friend WithEvents txtAdditional As System.Windows.Forms.TextBox
    Friend WithEvents lblAdditional As System.Windows.Forms.Label
End Class
