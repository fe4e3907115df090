<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaPointsSettings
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtAPILogin_Password = New System.Windows.Forms.TextBox()
        Me.lblAPI_Password = New System.Windows.Forms.Label()
        Me.txtAPILogin_Username = New System.Windows.Forms.TextBox()
        Me.lblAPI_Username = New System.Windows.Forms.Label()
        Me.gbxRaceClass = New System.Windows.Forms.GroupBox()
        Me.rb1Cup = New System.Windows.Forms.RadioButton()
        Me.rb2XFINITY = New System.Windows.Forms.RadioButton()
        Me.rb3Trucks = New System.Windows.Forms.RadioButton()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.gbxRaceClass.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(229, 172)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 31)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.ForeColor = System.Drawing.Color.White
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
        Me.Cancel_Button.ForeColor = System.Drawing.Color.White
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 25)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtAPILogin_Password)
        Me.GroupBox1.Controls.Add(Me.lblAPI_Password)
        Me.GroupBox1.Controls.Add(Me.txtAPILogin_Username)
        Me.GroupBox1.Controls.Add(Me.lblAPI_Username)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(364, 88)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "NASCAR API Settings"
        '
        'txtAPILogin_Password
        '
        Me.txtAPILogin_Password.Location = New System.Drawing.Point(6, 51)
        Me.txtAPILogin_Password.Name = "txtAPILogin_Password"
        Me.txtAPILogin_Password.Size = New System.Drawing.Size(143, 20)
        Me.txtAPILogin_Password.TabIndex = 3
        Me.txtAPILogin_Password.UseSystemPasswordChar = True
        '
        'lblAPI_Password
        '
        Me.lblAPI_Password.AutoSize = True
        Me.lblAPI_Password.Location = New System.Drawing.Point(165, 58)
        Me.lblAPI_Password.Name = "lblAPI_Password"
        Me.lblAPI_Password.Size = New System.Drawing.Size(105, 14)
        Me.lblAPI_Password.TabIndex = 2
        Me.lblAPI_Password.Text = "API Login Password"
        '
        'txtAPILogin_Username
        '
        Me.txtAPILogin_Username.Location = New System.Drawing.Point(6, 20)
        Me.txtAPILogin_Username.Name = "txtAPILogin_Username"
        Me.txtAPILogin_Username.Size = New System.Drawing.Size(143, 20)
        Me.txtAPILogin_Username.TabIndex = 1
        '
        'lblAPI_Username
        '
        Me.lblAPI_Username.AutoSize = True
        Me.lblAPI_Username.Location = New System.Drawing.Point(165, 28)
        Me.lblAPI_Username.Name = "lblAPI_Username"
        Me.lblAPI_Username.Size = New System.Drawing.Size(104, 14)
        Me.lblAPI_Username.TabIndex = 0
        Me.lblAPI_Username.Text = "API Login Username"
        '
        'gbxRaceClass
        '
        Me.gbxRaceClass.Controls.Add(Me.rb3Trucks)
        Me.gbxRaceClass.Controls.Add(Me.rb2XFINITY)
        Me.gbxRaceClass.Controls.Add(Me.rb1Cup)
        Me.gbxRaceClass.ForeColor = System.Drawing.Color.White
        Me.gbxRaceClass.Location = New System.Drawing.Point(12, 106)
        Me.gbxRaceClass.Name = "gbxRaceClass"
        Me.gbxRaceClass.Size = New System.Drawing.Size(364, 51)
        Me.gbxRaceClass.TabIndex = 2
        Me.gbxRaceClass.TabStop = False
        Me.gbxRaceClass.Text = "Race Series"
        '
        'rb1Cup
        '
        Me.rb1Cup.AutoSize = True
        Me.rb1Cup.Location = New System.Drawing.Point(36, 19)
        Me.rb1Cup.Name = "rb1Cup"
        Me.rb1Cup.Size = New System.Drawing.Size(44, 18)
        Me.rb1Cup.TabIndex = 3
        Me.rb1Cup.TabStop = True
        Me.rb1Cup.Text = "Cup"
        Me.rb1Cup.UseVisualStyleBackColor = True
        '
        'rb2XFINITY
        '
        Me.rb2XFINITY.AutoSize = True
        Me.rb2XFINITY.Location = New System.Drawing.Point(142, 19)
        Me.rb2XFINITY.Name = "rb2XFINITY"
        Me.rb2XFINITY.Size = New System.Drawing.Size(63, 18)
        Me.rb2XFINITY.TabIndex = 4
        Me.rb2XFINITY.TabStop = True
        Me.rb2XFINITY.Text = "XFINITY"
        Me.rb2XFINITY.UseVisualStyleBackColor = True
        '
        'rb3Trucks
        '
        Me.rb3Trucks.AutoSize = True
        Me.rb3Trucks.Location = New System.Drawing.Point(267, 19)
        Me.rb3Trucks.Name = "rb3Trucks"
        Me.rb3Trucks.Size = New System.Drawing.Size(58, 18)
        Me.rb3Trucks.TabIndex = 5
        Me.rb3Trucks.TabStop = True
        Me.rb3Trucks.Text = "Trucks"
        Me.rb3Trucks.UseVisualStyleBackColor = True
        '
        'diaPointsSettings
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(387, 216)
        Me.Controls.Add(Me.gbxRaceClass)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaPointsSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Driver Points Settings"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.gbxRaceClass.ResumeLayout(False)
        Me.gbxRaceClass.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtAPILogin_Password As System.Windows.Forms.TextBox
    Friend WithEvents lblAPI_Password As System.Windows.Forms.Label
    Friend WithEvents txtAPILogin_Username As System.Windows.Forms.TextBox
    Friend WithEvents lblAPI_Username As System.Windows.Forms.Label
    Friend WithEvents gbxRaceClass As System.Windows.Forms.GroupBox
    Friend WithEvents rb3Trucks As System.Windows.Forms.RadioButton
    Friend WithEvents rb2XFINITY As System.Windows.Forms.RadioButton
    Friend WithEvents rb1Cup As System.Windows.Forms.RadioButton

End Class
