<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaSelectVariables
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
        Me.gbxVariableSelect = New System.Windows.Forms.GroupBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.chkPractice_BestLap = New System.Windows.Forms.CheckBox()
        Me.chkClassNumber = New System.Windows.Forms.CheckBox()
        Me.chkVehicleRegNumber = New System.Windows.Forms.CheckBox()
        Me.chkVehicleNumber = New System.Windows.Forms.CheckBox()
        Me.chkDriverAdditional = New System.Windows.Forms.CheckBox()
        Me.chkDriverNationality = New System.Windows.Forms.CheckBox()
        Me.chkDriverLastName = New System.Windows.Forms.CheckBox()
        Me.chkDriverNickName = New System.Windows.Forms.CheckBox()
        Me.chkFlag = New System.Windows.Forms.CheckBox()
        Me.chkRaceTime = New System.Windows.Forms.CheckBox()
        Me.chkTimeOfDay = New System.Windows.Forms.CheckBox()
        Me.chkTimeToGo = New System.Windows.Forms.CheckBox()
        Me.chkLapsToGo = New System.Windows.Forms.CheckBox()
        Me.chkTrackName = New System.Windows.Forms.CheckBox()
        Me.chkTrackLength = New System.Windows.Forms.CheckBox()
        Me.chkRunClassDesc = New System.Windows.Forms.CheckBox()
        Me.chkRunClassID = New System.Windows.Forms.CheckBox()
        Me.chRunDesc = New System.Windows.Forms.CheckBox()
        Me.chkRunID = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.gbxVariableSelect.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(297, 379)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'gbxVariableSelect
        '
        Me.gbxVariableSelect.Controls.Add(Me.CheckBox1)
        Me.gbxVariableSelect.Controls.Add(Me.chkPractice_BestLap)
        Me.gbxVariableSelect.Controls.Add(Me.chkClassNumber)
        Me.gbxVariableSelect.Controls.Add(Me.chkVehicleRegNumber)
        Me.gbxVariableSelect.Controls.Add(Me.chkVehicleNumber)
        Me.gbxVariableSelect.Controls.Add(Me.chkDriverAdditional)
        Me.gbxVariableSelect.Controls.Add(Me.chkDriverNationality)
        Me.gbxVariableSelect.Controls.Add(Me.chkDriverLastName)
        Me.gbxVariableSelect.Controls.Add(Me.chkDriverNickName)
        Me.gbxVariableSelect.Controls.Add(Me.chkFlag)
        Me.gbxVariableSelect.Controls.Add(Me.chkRaceTime)
        Me.gbxVariableSelect.Controls.Add(Me.chkTimeOfDay)
        Me.gbxVariableSelect.Controls.Add(Me.chkTimeToGo)
        Me.gbxVariableSelect.Controls.Add(Me.chkLapsToGo)
        Me.gbxVariableSelect.Controls.Add(Me.chkTrackName)
        Me.gbxVariableSelect.Controls.Add(Me.chkTrackLength)
        Me.gbxVariableSelect.Controls.Add(Me.chkRunClassDesc)
        Me.gbxVariableSelect.Controls.Add(Me.chkRunClassID)
        Me.gbxVariableSelect.Controls.Add(Me.chRunDesc)
        Me.gbxVariableSelect.Controls.Add(Me.chkRunID)
        Me.gbxVariableSelect.ForeColor = System.Drawing.Color.White
        Me.gbxVariableSelect.Location = New System.Drawing.Point(70, 20)
        Me.gbxVariableSelect.Name = "gbxVariableSelect"
        Me.gbxVariableSelect.Size = New System.Drawing.Size(294, 275)
        Me.gbxVariableSelect.TabIndex = 10
        Me.gbxVariableSelect.TabStop = False
        Me.gbxVariableSelect.Text = "Available Variables"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(132, 233)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(110, 17)
        Me.CheckBox1.TabIndex = 22
        Me.CheckBox1.Text = "Practice_BestLap"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'chkPractice_BestLap
        '
        Me.chkPractice_BestLap.AutoSize = True
        Me.chkPractice_BestLap.Location = New System.Drawing.Point(135, 209)
        Me.chkPractice_BestLap.Name = "chkPractice_BestLap"
        Me.chkPractice_BestLap.Size = New System.Drawing.Size(110, 17)
        Me.chkPractice_BestLap.TabIndex = 21
        Me.chkPractice_BestLap.Text = "Practice_BestLap"
        Me.chkPractice_BestLap.UseVisualStyleBackColor = True
        '
        'chkClassNumber
        '
        Me.chkClassNumber.AutoSize = True
        Me.chkClassNumber.Location = New System.Drawing.Point(135, 185)
        Me.chkClassNumber.Name = "chkClassNumber"
        Me.chkClassNumber.Size = New System.Drawing.Size(88, 17)
        Me.chkClassNumber.TabIndex = 20
        Me.chkClassNumber.Text = "ClassNumber"
        Me.chkClassNumber.UseVisualStyleBackColor = True
        '
        'chkVehicleRegNumber
        '
        Me.chkVehicleRegNumber.AutoSize = True
        Me.chkVehicleRegNumber.Location = New System.Drawing.Point(135, 161)
        Me.chkVehicleRegNumber.Name = "chkVehicleRegNumber"
        Me.chkVehicleRegNumber.Size = New System.Drawing.Size(118, 17)
        Me.chkVehicleRegNumber.TabIndex = 19
        Me.chkVehicleRegNumber.Text = "VehicleRegNumber"
        Me.chkVehicleRegNumber.UseVisualStyleBackColor = True
        '
        'chkVehicleNumber
        '
        Me.chkVehicleNumber.AutoSize = True
        Me.chkVehicleNumber.Location = New System.Drawing.Point(135, 139)
        Me.chkVehicleNumber.Name = "chkVehicleNumber"
        Me.chkVehicleNumber.Size = New System.Drawing.Size(98, 17)
        Me.chkVehicleNumber.TabIndex = 18
        Me.chkVehicleNumber.Text = "VehicleNumber"
        Me.chkVehicleNumber.UseVisualStyleBackColor = True
        '
        'chkDriverAdditional
        '
        Me.chkDriverAdditional.AutoSize = True
        Me.chkDriverAdditional.Location = New System.Drawing.Point(135, 115)
        Me.chkDriverAdditional.Name = "chkDriverAdditional"
        Me.chkDriverAdditional.Size = New System.Drawing.Size(100, 17)
        Me.chkDriverAdditional.TabIndex = 17
        Me.chkDriverAdditional.Text = "DriverAdditional"
        Me.chkDriverAdditional.UseVisualStyleBackColor = True
        '
        'chkDriverNationality
        '
        Me.chkDriverNationality.AutoSize = True
        Me.chkDriverNationality.Location = New System.Drawing.Point(136, 89)
        Me.chkDriverNationality.Name = "chkDriverNationality"
        Me.chkDriverNationality.Size = New System.Drawing.Size(103, 17)
        Me.chkDriverNationality.TabIndex = 16
        Me.chkDriverNationality.Text = "DriverNationality"
        Me.chkDriverNationality.UseVisualStyleBackColor = True
        '
        'chkDriverLastName
        '
        Me.chkDriverLastName.AutoSize = True
        Me.chkDriverLastName.Location = New System.Drawing.Point(136, 67)
        Me.chkDriverLastName.Name = "chkDriverLastName"
        Me.chkDriverLastName.Size = New System.Drawing.Size(102, 17)
        Me.chkDriverLastName.TabIndex = 15
        Me.chkDriverLastName.Text = "DriverLastName"
        Me.chkDriverLastName.UseVisualStyleBackColor = True
        '
        'chkDriverNickName
        '
        Me.chkDriverNickName.AutoSize = True
        Me.chkDriverNickName.Location = New System.Drawing.Point(136, 43)
        Me.chkDriverNickName.Name = "chkDriverNickName"
        Me.chkDriverNickName.Size = New System.Drawing.Size(104, 17)
        Me.chkDriverNickName.TabIndex = 14
        Me.chkDriverNickName.Text = "DriverNickName"
        Me.chkDriverNickName.UseVisualStyleBackColor = True
        '
        'chkFlag
        '
        Me.chkFlag.AutoSize = True
        Me.chkFlag.Location = New System.Drawing.Point(136, 19)
        Me.chkFlag.Name = "chkFlag"
        Me.chkFlag.Size = New System.Drawing.Size(46, 17)
        Me.chkFlag.TabIndex = 13
        Me.chkFlag.Text = "Flag"
        Me.chkFlag.UseVisualStyleBackColor = True
        '
        'chkRaceTime
        '
        Me.chkRaceTime.AutoSize = True
        Me.chkRaceTime.Location = New System.Drawing.Point(9, 233)
        Me.chkRaceTime.Name = "chkRaceTime"
        Me.chkRaceTime.Size = New System.Drawing.Size(75, 17)
        Me.chkRaceTime.TabIndex = 12
        Me.chkRaceTime.Text = "RaceTime"
        Me.chkRaceTime.UseVisualStyleBackColor = True
        '
        'chkTimeOfDay
        '
        Me.chkTimeOfDay.AutoSize = True
        Me.chkTimeOfDay.Location = New System.Drawing.Point(9, 209)
        Me.chkTimeOfDay.Name = "chkTimeOfDay"
        Me.chkTimeOfDay.Size = New System.Drawing.Size(79, 17)
        Me.chkTimeOfDay.TabIndex = 11
        Me.chkTimeOfDay.Text = "TimeOfDay"
        Me.chkTimeOfDay.UseVisualStyleBackColor = True
        '
        'chkTimeToGo
        '
        Me.chkTimeToGo.AutoSize = True
        Me.chkTimeToGo.Location = New System.Drawing.Point(9, 185)
        Me.chkTimeToGo.Name = "chkTimeToGo"
        Me.chkTimeToGo.Size = New System.Drawing.Size(76, 17)
        Me.chkTimeToGo.TabIndex = 10
        Me.chkTimeToGo.Text = "TimeToGo"
        Me.chkTimeToGo.UseVisualStyleBackColor = True
        '
        'chkLapsToGo
        '
        Me.chkLapsToGo.AutoSize = True
        Me.chkLapsToGo.Location = New System.Drawing.Point(9, 161)
        Me.chkLapsToGo.Name = "chkLapsToGo"
        Me.chkLapsToGo.Size = New System.Drawing.Size(76, 17)
        Me.chkLapsToGo.TabIndex = 9
        Me.chkLapsToGo.Text = "LapsToGo"
        Me.chkLapsToGo.UseVisualStyleBackColor = True
        '
        'chkTrackName
        '
        Me.chkTrackName.AutoSize = True
        Me.chkTrackName.Location = New System.Drawing.Point(9, 139)
        Me.chkTrackName.Name = "chkTrackName"
        Me.chkTrackName.Size = New System.Drawing.Size(82, 17)
        Me.chkTrackName.TabIndex = 8
        Me.chkTrackName.Text = "TrackName"
        Me.chkTrackName.UseVisualStyleBackColor = True
        '
        'chkTrackLength
        '
        Me.chkTrackLength.AutoSize = True
        Me.chkTrackLength.Location = New System.Drawing.Point(9, 115)
        Me.chkTrackLength.Name = "chkTrackLength"
        Me.chkTrackLength.Size = New System.Drawing.Size(87, 17)
        Me.chkTrackLength.TabIndex = 7
        Me.chkTrackLength.Text = "TrackLength"
        Me.chkTrackLength.UseVisualStyleBackColor = True
        '
        'chkRunClassDesc
        '
        Me.chkRunClassDesc.AutoSize = True
        Me.chkRunClassDesc.Location = New System.Drawing.Point(9, 91)
        Me.chkRunClassDesc.Name = "chkRunClassDesc"
        Me.chkRunClassDesc.Size = New System.Drawing.Size(96, 17)
        Me.chkRunClassDesc.TabIndex = 6
        Me.chkRunClassDesc.Text = "RunClassDesc"
        Me.chkRunClassDesc.UseVisualStyleBackColor = True
        '
        'chkRunClassID
        '
        Me.chkRunClassID.AutoSize = True
        Me.chkRunClassID.Location = New System.Drawing.Point(9, 67)
        Me.chkRunClassID.Name = "chkRunClassID"
        Me.chkRunClassID.Size = New System.Drawing.Size(82, 17)
        Me.chkRunClassID.TabIndex = 5
        Me.chkRunClassID.Text = "RunClassID"
        Me.chkRunClassID.UseVisualStyleBackColor = True
        '
        'chRunDesc
        '
        Me.chRunDesc.AutoSize = True
        Me.chRunDesc.Location = New System.Drawing.Point(9, 43)
        Me.chRunDesc.Name = "chRunDesc"
        Me.chRunDesc.Size = New System.Drawing.Size(71, 17)
        Me.chRunDesc.TabIndex = 4
        Me.chRunDesc.Text = "RunDesc"
        Me.chRunDesc.UseVisualStyleBackColor = True
        '
        'chkRunID
        '
        Me.chkRunID.AutoSize = True
        Me.chkRunID.Location = New System.Drawing.Point(9, 19)
        Me.chkRunID.Name = "chkRunID"
        Me.chkRunID.Size = New System.Drawing.Size(57, 17)
        Me.chkRunID.TabIndex = 3
        Me.chkRunID.Text = "RunID"
        Me.chkRunID.UseVisualStyleBackColor = True
        '
        'diaSelectVariables
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(455, 420)
        Me.Controls.Add(Me.gbxVariableSelect)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaSelectVariables"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SelectVariables"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.gbxVariableSelect.ResumeLayout(False)
        Me.gbxVariableSelect.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents gbxVariableSelect As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkPractice_BestLap As System.Windows.Forms.CheckBox
    Friend WithEvents chkClassNumber As System.Windows.Forms.CheckBox
    Friend WithEvents chkVehicleRegNumber As System.Windows.Forms.CheckBox
    Friend WithEvents chkVehicleNumber As System.Windows.Forms.CheckBox
    Friend WithEvents chkDriverAdditional As System.Windows.Forms.CheckBox
    Friend WithEvents chkDriverNationality As System.Windows.Forms.CheckBox
    Friend WithEvents chkDriverLastName As System.Windows.Forms.CheckBox
    Friend WithEvents chkDriverNickName As System.Windows.Forms.CheckBox
    Friend WithEvents chkFlag As System.Windows.Forms.CheckBox
    Friend WithEvents chkRaceTime As System.Windows.Forms.CheckBox
    Friend WithEvents chkTimeOfDay As System.Windows.Forms.CheckBox
    Friend WithEvents chkTimeToGo As System.Windows.Forms.CheckBox
    Friend WithEvents chkLapsToGo As System.Windows.Forms.CheckBox
    Friend WithEvents chkTrackName As System.Windows.Forms.CheckBox
    Friend WithEvents chkTrackLength As System.Windows.Forms.CheckBox
    Friend WithEvents chkRunClassDesc As System.Windows.Forms.CheckBox
    Friend WithEvents chkRunClassID As System.Windows.Forms.CheckBox
    Friend WithEvents chRunDesc As System.Windows.Forms.CheckBox
    Friend WithEvents chkRunID As System.Windows.Forms.CheckBox

End Class
