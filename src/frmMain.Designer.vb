Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.tmrRMonitorClientCheck = New System.Windows.Forms.Timer(Me.components)
        Me.dgvDriverInfo = New System.Windows.Forms.DataGridView()
        Me.VehicleNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VehicleRegistrationNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ClassNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DriverFirstName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DriverLastName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DriverNickName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DriverImageName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DriverNationality = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DriverAdditional = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Feature = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.gbxTrackInfo = New System.Windows.Forms.GroupBox()
        Me.lblTrackNameVal = New System.Windows.Forms.Label()
        Me.lblTrackLengthVal = New System.Windows.Forms.Label()
        Me.lblTimeToGoVal = New System.Windows.Forms.Label()
        Me.lblTimeOfDayVal = New System.Windows.Forms.Label()
        Me.lblRunIDVal = New System.Windows.Forms.Label()
        Me.lblRunDescVal = New System.Windows.Forms.Label()
        Me.lblRunClassVal = New System.Windows.Forms.Label()
        Me.lblTrackName = New System.Windows.Forms.Label()
        Me.lblTrackLength = New System.Windows.Forms.Label()
        Me.lblTimeToGo = New System.Windows.Forms.Label()
        Me.lblTimeOfDay = New System.Windows.Forms.Label()
        Me.lblRunID = New System.Windows.Forms.Label()
        Me.lblRunDesc = New System.Windows.Forms.Label()
        Me.lblRunClass = New System.Windows.Forms.Label()
        Me.lblRaceTime = New System.Windows.Forms.Label()
        Me.lblLapsToGo = New System.Windows.Forms.Label()
        Me.lblRaceTimeVal = New System.Windows.Forms.Label()
        Me.lblLapsToGoVal = New System.Windows.Forms.Label()
        Me.lblFlagVal = New System.Windows.Forms.Label()
        Me.lblFlag = New System.Windows.Forms.Label()
        Me.dgvRaceField = New System.Windows.Forms.DataGridView()
        Me.RacePosition = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PracticePosition = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LastLapMPH = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TimeBehindLeader = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DeltaDriver = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Practice_BestLap = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Practice_BestLapTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Prac_BestLapMPH = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.gbxSideBar = New System.Windows.Forms.GroupBox()
        Me.btnForceUpdate_TrackInfo = New System.Windows.Forms.Button()
        Me.btnForceUpdate = New System.Windows.Forms.Button()
        Me.gbxFilterBy = New System.Windows.Forms.GroupBox()
        Me.btnClearFilter = New System.Windows.Forms.Button()
        Me.lstAvailableFilters = New System.Windows.Forms.ListBox()
        Me.gbxTelemetryOptions = New System.Windows.Forms.GroupBox()
        Me.chkTelem_IncludeSteering = New System.Windows.Forms.CheckBox()
        Me.chkTelem_IncludeSpeed = New System.Windows.Forms.CheckBox()
        Me.chkTelem_IncludeThrottle = New System.Windows.Forms.CheckBox()
        Me.chkTelem_IncludeBreak = New System.Windows.Forms.CheckBox()
        Me.chkTelem_IncludeRPM = New System.Windows.Forms.CheckBox()
        Me.bgxLogs = New System.Windows.Forms.GroupBox()
        Me.lblVizRT_BU_StatusDESC = New System.Windows.Forms.Label()
        Me.lblVizRT_Pri_StatusDESC = New System.Windows.Forms.Label()
        Me.lblTelemetryStatusDESC = New System.Windows.Forms.Label()
        Me.lblRMonitorStatusDESC = New System.Windows.Forms.Label()
        Me.lstLogs = New System.Windows.Forms.ListBox()
        Me.cmsClearLog = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.gbxGeneral = New System.Windows.Forms.GroupBox()
        Me.btnAddDriver = New System.Windows.Forms.Button()
        Me.chkForceUppercase = New System.Windows.Forms.CheckBox()
        Me.btnClearTrackInfo = New System.Windows.Forms.Button()
        Me.btnClearDrivers = New System.Windows.Forms.Button()
        Me.btnClearField = New System.Windows.Forms.Button()
        Me.tmrRMonitorFeeder = New System.Windows.Forms.Timer(Me.components)
        Me.tmrTelemFeeder = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenDriverListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveDriverListAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveDriverListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadDriverPointsJSONFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DriverPointsSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenProgramSettingsFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmrTelemetryClientCheck = New System.Windows.Forms.Timer(Me.components)
        Me.ofdOpenDriverlist = New System.Windows.Forms.OpenFileDialog()
        Me.sfdSaveDriverList = New System.Windows.Forms.SaveFileDialog()
        Me.tmrReadDriverPoints = New System.Windows.Forms.Timer(Me.components)
        CType(Me.dgvDriverInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxTrackInfo.SuspendLayout()
        CType(Me.dgvRaceField, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxSideBar.SuspendLayout()
        Me.gbxFilterBy.SuspendLayout()
        Me.gbxTelemetryOptions.SuspendLayout()
        Me.bgxLogs.SuspendLayout()
        Me.cmsClearLog.SuspendLayout()
        Me.gbxGeneral.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmrRMonitorClientCheck
        '
        Me.tmrRMonitorClientCheck.Interval = 3000
        '
        'dgvDriverInfo
        '
        Me.dgvDriverInfo.AllowUserToAddRows = False
        Me.dgvDriverInfo.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dgvDriverInfo.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvDriverInfo.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvDriverInfo.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvDriverInfo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDriverInfo.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.VehicleNumber, Me.VehicleRegistrationNumber, Me.ClassNumber, Me.DriverFirstName, Me.DriverLastName, Me.DriverNickName, Me.DriverImageName, Me.DriverNationality, Me.DriverAdditional, Me.Feature})
        Me.dgvDriverInfo.Location = New System.Drawing.Point(3, 92)
        Me.dgvDriverInfo.Name = "dgvDriverInfo"
        Me.dgvDriverInfo.Size = New System.Drawing.Size(1345, 268)
        Me.dgvDriverInfo.TabIndex = 1
        '
        'VehicleNumber
        '
        Me.VehicleNumber.HeaderText = "VehicleNumber"
        Me.VehicleNumber.Name = "VehicleNumber"
        '
        'VehicleRegistrationNumber
        '
        Me.VehicleRegistrationNumber.HeaderText = "VehicleRegistrationNumber"
        Me.VehicleRegistrationNumber.Name = "VehicleRegistrationNumber"
        '
        'ClassNumber
        '
        Me.ClassNumber.HeaderText = "ClassNumber"
        Me.ClassNumber.Name = "ClassNumber"
        '
        'DriverFirstName
        '
        Me.DriverFirstName.HeaderText = "DriverFirstName"
        Me.DriverFirstName.Name = "DriverFirstName"
        '
        'DriverLastName
        '
        Me.DriverLastName.HeaderText = "DriverLastName"
        Me.DriverLastName.Name = "DriverLastName"
        '
        'DriverNickName
        '
        Me.DriverNickName.HeaderText = "DriverNickName"
        Me.DriverNickName.Name = "DriverNickName"
        '
        'DriverImageName
        '
        Me.DriverImageName.HeaderText = "DriverImageName"
        Me.DriverImageName.Name = "DriverImageName"
        '
        'DriverNationality
        '
        Me.DriverNationality.HeaderText = "DriverNationality"
        Me.DriverNationality.Name = "DriverNationality"
        '
        'DriverAdditional
        '
        Me.DriverAdditional.HeaderText = "DriverAdditional"
        Me.DriverAdditional.Name = "DriverAdditional"
        '
        'Feature
        '
        Me.Feature.HeaderText = "FeatureDriver"
        Me.Feature.Name = "Feature"
        '
        'gbxTrackInfo
        '
        Me.gbxTrackInfo.Controls.Add(Me.lblTrackNameVal)
        Me.gbxTrackInfo.Controls.Add(Me.lblTrackLengthVal)
        Me.gbxTrackInfo.Controls.Add(Me.lblTimeToGoVal)
        Me.gbxTrackInfo.Controls.Add(Me.lblTimeOfDayVal)
        Me.gbxTrackInfo.Controls.Add(Me.lblRunIDVal)
        Me.gbxTrackInfo.Controls.Add(Me.lblRunDescVal)
        Me.gbxTrackInfo.Controls.Add(Me.lblRunClassVal)
        Me.gbxTrackInfo.Controls.Add(Me.lblTrackName)
        Me.gbxTrackInfo.Controls.Add(Me.lblTrackLength)
        Me.gbxTrackInfo.Controls.Add(Me.lblTimeToGo)
        Me.gbxTrackInfo.Controls.Add(Me.lblTimeOfDay)
        Me.gbxTrackInfo.Controls.Add(Me.lblRunID)
        Me.gbxTrackInfo.Controls.Add(Me.lblRunDesc)
        Me.gbxTrackInfo.Controls.Add(Me.lblRunClass)
        Me.gbxTrackInfo.Controls.Add(Me.lblRaceTime)
        Me.gbxTrackInfo.Controls.Add(Me.lblLapsToGo)
        Me.gbxTrackInfo.Controls.Add(Me.lblRaceTimeVal)
        Me.gbxTrackInfo.Controls.Add(Me.lblLapsToGoVal)
        Me.gbxTrackInfo.Controls.Add(Me.lblFlagVal)
        Me.gbxTrackInfo.Controls.Add(Me.lblFlag)
        Me.gbxTrackInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbxTrackInfo.ForeColor = System.Drawing.Color.White
        Me.gbxTrackInfo.Location = New System.Drawing.Point(0, 24)
        Me.gbxTrackInfo.Name = "gbxTrackInfo"
        Me.gbxTrackInfo.Size = New System.Drawing.Size(1354, 65)
        Me.gbxTrackInfo.TabIndex = 3
        Me.gbxTrackInfo.TabStop = False
        Me.gbxTrackInfo.Text = "TrackInfo"
        '
        'lblTrackNameVal
        '
        Me.lblTrackNameVal.AutoSize = True
        Me.lblTrackNameVal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTrackNameVal.Location = New System.Drawing.Point(1123, 35)
        Me.lblTrackNameVal.Name = "lblTrackNameVal"
        Me.lblTrackNameVal.Size = New System.Drawing.Size(16, 14)
        Me.lblTrackNameVal.TabIndex = 21
        Me.lblTrackNameVal.Text = "..."
        '
        'lblTrackLengthVal
        '
        Me.lblTrackLengthVal.AutoSize = True
        Me.lblTrackLengthVal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTrackLengthVal.Location = New System.Drawing.Point(1032, 35)
        Me.lblTrackLengthVal.Name = "lblTrackLengthVal"
        Me.lblTrackLengthVal.Size = New System.Drawing.Size(34, 14)
        Me.lblTrackLengthVal.TabIndex = 20
        Me.lblTrackLengthVal.Text = "#.###"
        '
        'lblTimeToGoVal
        '
        Me.lblTimeToGoVal.AutoSize = True
        Me.lblTimeToGoVal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimeToGoVal.Location = New System.Drawing.Point(957, 35)
        Me.lblTimeToGoVal.Name = "lblTimeToGoVal"
        Me.lblTimeToGoVal.Size = New System.Drawing.Size(49, 14)
        Me.lblTimeToGoVal.TabIndex = 19
        Me.lblTimeToGoVal.Text = "##:##:##"
        '
        'lblTimeOfDayVal
        '
        Me.lblTimeOfDayVal.AutoSize = True
        Me.lblTimeOfDayVal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimeOfDayVal.Location = New System.Drawing.Point(873, 35)
        Me.lblTimeOfDayVal.Name = "lblTimeOfDayVal"
        Me.lblTimeOfDayVal.Size = New System.Drawing.Size(34, 14)
        Me.lblTimeOfDayVal.TabIndex = 18
        Me.lblTimeOfDayVal.Text = "##:##"
        '
        'lblRunIDVal
        '
        Me.lblRunIDVal.AutoSize = True
        Me.lblRunIDVal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRunIDVal.Location = New System.Drawing.Point(688, 35)
        Me.lblRunIDVal.Name = "lblRunIDVal"
        Me.lblRunIDVal.Size = New System.Drawing.Size(16, 14)
        Me.lblRunIDVal.TabIndex = 16
        Me.lblRunIDVal.Text = "..."
        '
        'lblRunDescVal
        '
        Me.lblRunDescVal.AutoSize = True
        Me.lblRunDescVal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRunDescVal.Location = New System.Drawing.Point(399, 35)
        Me.lblRunDescVal.Name = "lblRunDescVal"
        Me.lblRunDescVal.Size = New System.Drawing.Size(16, 14)
        Me.lblRunDescVal.TabIndex = 15
        Me.lblRunDescVal.Text = "..."
        '
        'lblRunClassVal
        '
        Me.lblRunClassVal.AutoSize = True
        Me.lblRunClassVal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRunClassVal.Location = New System.Drawing.Point(223, 35)
        Me.lblRunClassVal.Name = "lblRunClassVal"
        Me.lblRunClassVal.Size = New System.Drawing.Size(16, 14)
        Me.lblRunClassVal.TabIndex = 14
        Me.lblRunClassVal.Text = "..."
        '
        'lblTrackName
        '
        Me.lblTrackName.AutoSize = True
        Me.lblTrackName.Location = New System.Drawing.Point(1123, 15)
        Me.lblTrackName.Name = "lblTrackName"
        Me.lblTrackName.Size = New System.Drawing.Size(61, 14)
        Me.lblTrackName.TabIndex = 13
        Me.lblTrackName.Text = "TrackName"
        '
        'lblTrackLength
        '
        Me.lblTrackLength.AutoSize = True
        Me.lblTrackLength.Location = New System.Drawing.Point(1032, 15)
        Me.lblTrackLength.Name = "lblTrackLength"
        Me.lblTrackLength.Size = New System.Drawing.Size(67, 14)
        Me.lblTrackLength.TabIndex = 12
        Me.lblTrackLength.Text = "TrackLength"
        '
        'lblTimeToGo
        '
        Me.lblTimeToGo.AutoSize = True
        Me.lblTimeToGo.Location = New System.Drawing.Point(957, 15)
        Me.lblTimeToGo.Name = "lblTimeToGo"
        Me.lblTimeToGo.Size = New System.Drawing.Size(54, 14)
        Me.lblTimeToGo.TabIndex = 11
        Me.lblTimeToGo.Text = "TimeToGo"
        '
        'lblTimeOfDay
        '
        Me.lblTimeOfDay.AutoSize = True
        Me.lblTimeOfDay.Location = New System.Drawing.Point(873, 15)
        Me.lblTimeOfDay.Name = "lblTimeOfDay"
        Me.lblTimeOfDay.Size = New System.Drawing.Size(60, 14)
        Me.lblTimeOfDay.TabIndex = 10
        Me.lblTimeOfDay.Text = "TimeOfDay"
        '
        'lblRunID
        '
        Me.lblRunID.AutoSize = True
        Me.lblRunID.Location = New System.Drawing.Point(688, 15)
        Me.lblRunID.Name = "lblRunID"
        Me.lblRunID.Size = New System.Drawing.Size(35, 14)
        Me.lblRunID.TabIndex = 8
        Me.lblRunID.Text = "RunID"
        '
        'lblRunDesc
        '
        Me.lblRunDesc.AutoSize = True
        Me.lblRunDesc.Location = New System.Drawing.Point(399, 15)
        Me.lblRunDesc.Name = "lblRunDesc"
        Me.lblRunDesc.Size = New System.Drawing.Size(51, 14)
        Me.lblRunDesc.TabIndex = 7
        Me.lblRunDesc.Text = "RunDesc"
        '
        'lblRunClass
        '
        Me.lblRunClass.AutoSize = True
        Me.lblRunClass.Location = New System.Drawing.Point(223, 15)
        Me.lblRunClass.Name = "lblRunClass"
        Me.lblRunClass.Size = New System.Drawing.Size(53, 14)
        Me.lblRunClass.TabIndex = 6
        Me.lblRunClass.Text = "RunClass"
        '
        'lblRaceTime
        '
        Me.lblRaceTime.AutoSize = True
        Me.lblRaceTime.Location = New System.Drawing.Point(156, 15)
        Me.lblRaceTime.Name = "lblRaceTime"
        Me.lblRaceTime.Size = New System.Drawing.Size(54, 14)
        Me.lblRaceTime.TabIndex = 5
        Me.lblRaceTime.Text = "RaceTime"
        '
        'lblLapsToGo
        '
        Me.lblLapsToGo.AutoSize = True
        Me.lblLapsToGo.Location = New System.Drawing.Point(81, 15)
        Me.lblLapsToGo.Name = "lblLapsToGo"
        Me.lblLapsToGo.Size = New System.Drawing.Size(62, 14)
        Me.lblLapsToGo.TabIndex = 4
        Me.lblLapsToGo.Text = "Laps To Go"
        '
        'lblRaceTimeVal
        '
        Me.lblRaceTimeVal.AutoSize = True
        Me.lblRaceTimeVal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRaceTimeVal.Location = New System.Drawing.Point(156, 35)
        Me.lblRaceTimeVal.Name = "lblRaceTimeVal"
        Me.lblRaceTimeVal.Size = New System.Drawing.Size(49, 14)
        Me.lblRaceTimeVal.TabIndex = 3
        Me.lblRaceTimeVal.Text = "##:##:##"
        '
        'lblLapsToGoVal
        '
        Me.lblLapsToGoVal.AutoSize = True
        Me.lblLapsToGoVal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLapsToGoVal.Location = New System.Drawing.Point(81, 35)
        Me.lblLapsToGoVal.Name = "lblLapsToGoVal"
        Me.lblLapsToGoVal.Size = New System.Drawing.Size(31, 14)
        Me.lblLapsToGoVal.TabIndex = 2
        Me.lblLapsToGoVal.Text = "####"
        '
        'lblFlagVal
        '
        Me.lblFlagVal.AutoSize = True
        Me.lblFlagVal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFlagVal.Location = New System.Drawing.Point(17, 35)
        Me.lblFlagVal.Name = "lblFlagVal"
        Me.lblFlagVal.Size = New System.Drawing.Size(37, 14)
        Me.lblFlagVal.TabIndex = 1
        Me.lblFlagVal.Text = "#####"
        '
        'lblFlag
        '
        Me.lblFlag.AutoSize = True
        Me.lblFlag.Location = New System.Drawing.Point(17, 15)
        Me.lblFlag.Name = "lblFlag"
        Me.lblFlag.Size = New System.Drawing.Size(27, 14)
        Me.lblFlag.TabIndex = 0
        Me.lblFlag.Text = "Flag"
        '
        'dgvRaceField
        '
        Me.dgvRaceField.AllowUserToAddRows = False
        Me.dgvRaceField.AllowUserToDeleteRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dgvRaceField.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvRaceField.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvRaceField.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvRaceField.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRaceField.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.RacePosition, Me.PracticePosition, Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn15, Me.LastLapMPH, Me.TimeBehindLeader, Me.DeltaDriver, Me.Practice_BestLap, Me.Practice_BestLapTime, Me.Prac_BestLapMPH})
        Me.dgvRaceField.Location = New System.Drawing.Point(3, 366)
        Me.dgvRaceField.Name = "dgvRaceField"
        Me.dgvRaceField.ReadOnly = True
        Me.dgvRaceField.Size = New System.Drawing.Size(1345, 402)
        Me.dgvRaceField.TabIndex = 4
        '
        'RacePosition
        '
        Me.RacePosition.HeaderText = "RacePosition"
        Me.RacePosition.Name = "RacePosition"
        Me.RacePosition.ReadOnly = True
        Me.RacePosition.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.RacePosition.Width = 80
        '
        'PracticePosition
        '
        Me.PracticePosition.HeaderText = "PracticePosition"
        Me.PracticePosition.Name = "PracticePosition"
        Me.PracticePosition.ReadOnly = True
        Me.PracticePosition.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PracticePosition.Width = 90
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "VehicleNumber"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn1.Width = 85
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "VehicleRegistrationNumber"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "DriverFirstName"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn4.Width = 90
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "DriverLastName"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn5.Width = 90
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "DriverNickName"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "DriverNationality"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn7.Width = 90
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "DriverAdditional"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn8.Width = 85
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Race_NumberOfLaps"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn12.Width = 120
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Race_TotalTime"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn13.Width = 90
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "Pass_LastLapTime"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        Me.DataGridViewTextBoxColumn15.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'LastLapMPH
        '
        Me.LastLapMPH.HeaderText = "LastLapMPH"
        Me.LastLapMPH.Name = "LastLapMPH"
        Me.LastLapMPH.ReadOnly = True
        Me.LastLapMPH.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'TimeBehindLeader
        '
        Me.TimeBehindLeader.HeaderText = "TimeBehindLeader"
        Me.TimeBehindLeader.Name = "TimeBehindLeader"
        Me.TimeBehindLeader.ReadOnly = True
        Me.TimeBehindLeader.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DeltaDriver
        '
        Me.DeltaDriver.HeaderText = "DeltaDriver"
        Me.DeltaDriver.Name = "DeltaDriver"
        Me.DeltaDriver.ReadOnly = True
        '
        'Practice_BestLap
        '
        Me.Practice_BestLap.HeaderText = "Practice_BestLap"
        Me.Practice_BestLap.Name = "Practice_BestLap"
        Me.Practice_BestLap.ReadOnly = True
        '
        'Practice_BestLapTime
        '
        Me.Practice_BestLapTime.HeaderText = "Practice_BestLapTime"
        Me.Practice_BestLapTime.Name = "Practice_BestLapTime"
        Me.Practice_BestLapTime.ReadOnly = True
        '
        'Prac_BestLapMPH
        '
        Me.Prac_BestLapMPH.HeaderText = "Prac_BestLapMPH"
        Me.Prac_BestLapMPH.Name = "Prac_BestLapMPH"
        Me.Prac_BestLapMPH.ReadOnly = True
        '
        'gbxSideBar
        '
        Me.gbxSideBar.Controls.Add(Me.btnForceUpdate_TrackInfo)
        Me.gbxSideBar.Controls.Add(Me.btnForceUpdate)
        Me.gbxSideBar.Controls.Add(Me.gbxFilterBy)
        Me.gbxSideBar.Controls.Add(Me.gbxTelemetryOptions)
        Me.gbxSideBar.Controls.Add(Me.bgxLogs)
        Me.gbxSideBar.Controls.Add(Me.gbxGeneral)
        Me.gbxSideBar.Dock = System.Windows.Forms.DockStyle.Right
        Me.gbxSideBar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.gbxSideBar.ForeColor = System.Drawing.Color.White
        Me.gbxSideBar.Location = New System.Drawing.Point(1354, 24)
        Me.gbxSideBar.Name = "gbxSideBar"
        Me.gbxSideBar.Size = New System.Drawing.Size(300, 759)
        Me.gbxSideBar.TabIndex = 5
        Me.gbxSideBar.TabStop = False
        Me.gbxSideBar.Text = "Options"
        '
        'btnForceUpdate_TrackInfo
        '
        Me.btnForceUpdate_TrackInfo.Location = New System.Drawing.Point(60, 45)
        Me.btnForceUpdate_TrackInfo.Name = "btnForceUpdate_TrackInfo"
        Me.btnForceUpdate_TrackInfo.Size = New System.Drawing.Size(180, 25)
        Me.btnForceUpdate_TrackInfo.TabIndex = 10
        Me.btnForceUpdate_TrackInfo.Text = "Force TrackInfo Update"
        Me.btnForceUpdate_TrackInfo.UseVisualStyleBackColor = True
        '
        'btnForceUpdate
        '
        Me.btnForceUpdate.Location = New System.Drawing.Point(60, 14)
        Me.btnForceUpdate.Name = "btnForceUpdate"
        Me.btnForceUpdate.Size = New System.Drawing.Size(180, 25)
        Me.btnForceUpdate.TabIndex = 9
        Me.btnForceUpdate.Text = "Force Update To Entire Field"
        Me.btnForceUpdate.UseVisualStyleBackColor = True
        '
        'gbxFilterBy
        '
        Me.gbxFilterBy.Controls.Add(Me.btnClearFilter)
        Me.gbxFilterBy.Controls.Add(Me.lstAvailableFilters)
        Me.gbxFilterBy.Location = New System.Drawing.Point(3, 177)
        Me.gbxFilterBy.Name = "gbxFilterBy"
        Me.gbxFilterBy.Size = New System.Drawing.Size(294, 100)
        Me.gbxFilterBy.TabIndex = 8
        Me.gbxFilterBy.TabStop = False
        Me.gbxFilterBy.Text = "Filter by"
        '
        'btnClearFilter
        '
        Me.btnClearFilter.Location = New System.Drawing.Point(203, 19)
        Me.btnClearFilter.Name = "btnClearFilter"
        Me.btnClearFilter.Size = New System.Drawing.Size(75, 60)
        Me.btnClearFilter.TabIndex = 2
        Me.btnClearFilter.Text = "Clear"
        Me.btnClearFilter.UseVisualStyleBackColor = True
        '
        'lstAvailableFilters
        '
        Me.lstAvailableFilters.FormattingEnabled = True
        Me.lstAvailableFilters.ItemHeight = 14
        Me.lstAvailableFilters.Location = New System.Drawing.Point(7, 19)
        Me.lstAvailableFilters.Name = "lstAvailableFilters"
        Me.lstAvailableFilters.Size = New System.Drawing.Size(175, 60)
        Me.lstAvailableFilters.Sorted = True
        Me.lstAvailableFilters.TabIndex = 0
        '
        'gbxTelemetryOptions
        '
        Me.gbxTelemetryOptions.Controls.Add(Me.chkTelem_IncludeSteering)
        Me.gbxTelemetryOptions.Controls.Add(Me.chkTelem_IncludeSpeed)
        Me.gbxTelemetryOptions.Controls.Add(Me.chkTelem_IncludeThrottle)
        Me.gbxTelemetryOptions.Controls.Add(Me.chkTelem_IncludeBreak)
        Me.gbxTelemetryOptions.Controls.Add(Me.chkTelem_IncludeRPM)
        Me.gbxTelemetryOptions.Location = New System.Drawing.Point(3, 279)
        Me.gbxTelemetryOptions.Name = "gbxTelemetryOptions"
        Me.gbxTelemetryOptions.Size = New System.Drawing.Size(294, 71)
        Me.gbxTelemetryOptions.TabIndex = 7
        Me.gbxTelemetryOptions.TabStop = False
        Me.gbxTelemetryOptions.Text = "Telemetry Options"
        '
        'chkTelem_IncludeSteering
        '
        Me.chkTelem_IncludeSteering.AutoSize = True
        Me.chkTelem_IncludeSteering.Location = New System.Drawing.Point(203, 18)
        Me.chkTelem_IncludeSteering.Name = "chkTelem_IncludeSteering"
        Me.chkTelem_IncludeSteering.Size = New System.Drawing.Size(66, 18)
        Me.chkTelem_IncludeSteering.TabIndex = 6
        Me.chkTelem_IncludeSteering.Text = "Steering"
        Me.chkTelem_IncludeSteering.UseVisualStyleBackColor = True
        '
        'chkTelem_IncludeSpeed
        '
        Me.chkTelem_IncludeSpeed.AutoSize = True
        Me.chkTelem_IncludeSpeed.Location = New System.Drawing.Point(7, 37)
        Me.chkTelem_IncludeSpeed.Name = "chkTelem_IncludeSpeed"
        Me.chkTelem_IncludeSpeed.Size = New System.Drawing.Size(57, 18)
        Me.chkTelem_IncludeSpeed.TabIndex = 5
        Me.chkTelem_IncludeSpeed.Text = "Speed"
        Me.chkTelem_IncludeSpeed.UseVisualStyleBackColor = True
        '
        'chkTelem_IncludeThrottle
        '
        Me.chkTelem_IncludeThrottle.AutoSize = True
        Me.chkTelem_IncludeThrottle.Location = New System.Drawing.Point(112, 18)
        Me.chkTelem_IncludeThrottle.Name = "chkTelem_IncludeThrottle"
        Me.chkTelem_IncludeThrottle.Size = New System.Drawing.Size(62, 18)
        Me.chkTelem_IncludeThrottle.TabIndex = 4
        Me.chkTelem_IncludeThrottle.Text = "Throttle"
        Me.chkTelem_IncludeThrottle.UseVisualStyleBackColor = True
        '
        'chkTelem_IncludeBreak
        '
        Me.chkTelem_IncludeBreak.AutoSize = True
        Me.chkTelem_IncludeBreak.Location = New System.Drawing.Point(112, 37)
        Me.chkTelem_IncludeBreak.Name = "chkTelem_IncludeBreak"
        Me.chkTelem_IncludeBreak.Size = New System.Drawing.Size(54, 18)
        Me.chkTelem_IncludeBreak.TabIndex = 3
        Me.chkTelem_IncludeBreak.Text = "Break"
        Me.chkTelem_IncludeBreak.UseVisualStyleBackColor = True
        '
        'chkTelem_IncludeRPM
        '
        Me.chkTelem_IncludeRPM.AutoSize = True
        Me.chkTelem_IncludeRPM.Location = New System.Drawing.Point(7, 18)
        Me.chkTelem_IncludeRPM.Name = "chkTelem_IncludeRPM"
        Me.chkTelem_IncludeRPM.Size = New System.Drawing.Size(47, 18)
        Me.chkTelem_IncludeRPM.TabIndex = 2
        Me.chkTelem_IncludeRPM.Text = "RPM"
        Me.chkTelem_IncludeRPM.UseVisualStyleBackColor = True
        '
        'bgxLogs
        '
        Me.bgxLogs.Controls.Add(Me.lblVizRT_BU_StatusDESC)
        Me.bgxLogs.Controls.Add(Me.lblVizRT_Pri_StatusDESC)
        Me.bgxLogs.Controls.Add(Me.lblTelemetryStatusDESC)
        Me.bgxLogs.Controls.Add(Me.lblRMonitorStatusDESC)
        Me.bgxLogs.Controls.Add(Me.lstLogs)
        Me.bgxLogs.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.bgxLogs.Location = New System.Drawing.Point(3, 356)
        Me.bgxLogs.Name = "bgxLogs"
        Me.bgxLogs.Size = New System.Drawing.Size(294, 400)
        Me.bgxLogs.TabIndex = 6
        Me.bgxLogs.TabStop = False
        Me.bgxLogs.Text = "Status"
        '
        'lblVizRT_BU_StatusDESC
        '
        Me.lblVizRT_BU_StatusDESC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblVizRT_BU_StatusDESC.Location = New System.Drawing.Point(223, 374)
        Me.lblVizRT_BU_StatusDESC.Name = "lblVizRT_BU_StatusDESC"
        Me.lblVizRT_BU_StatusDESC.Size = New System.Drawing.Size(70, 20)
        Me.lblVizRT_BU_StatusDESC.TabIndex = 10
        Me.lblVizRT_BU_StatusDESC.Text = "VizRT #2"
        Me.lblVizRT_BU_StatusDESC.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblVizRT_Pri_StatusDESC
        '
        Me.lblVizRT_Pri_StatusDESC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblVizRT_Pri_StatusDESC.Location = New System.Drawing.Point(150, 374)
        Me.lblVizRT_Pri_StatusDESC.Name = "lblVizRT_Pri_StatusDESC"
        Me.lblVizRT_Pri_StatusDESC.Size = New System.Drawing.Size(70, 20)
        Me.lblVizRT_Pri_StatusDESC.TabIndex = 9
        Me.lblVizRT_Pri_StatusDESC.Text = "VizRT #1"
        Me.lblVizRT_Pri_StatusDESC.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTelemetryStatusDESC
        '
        Me.lblTelemetryStatusDESC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTelemetryStatusDESC.Location = New System.Drawing.Point(77, 374)
        Me.lblTelemetryStatusDESC.Name = "lblTelemetryStatusDESC"
        Me.lblTelemetryStatusDESC.Size = New System.Drawing.Size(70, 20)
        Me.lblTelemetryStatusDESC.TabIndex = 8
        Me.lblTelemetryStatusDESC.Text = "Telemetry"
        Me.lblTelemetryStatusDESC.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblRMonitorStatusDESC
        '
        Me.lblRMonitorStatusDESC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRMonitorStatusDESC.Location = New System.Drawing.Point(4, 374)
        Me.lblRMonitorStatusDESC.Name = "lblRMonitorStatusDESC"
        Me.lblRMonitorStatusDESC.Size = New System.Drawing.Size(70, 20)
        Me.lblRMonitorStatusDESC.TabIndex = 7
        Me.lblRMonitorStatusDESC.Text = "RMonitor"
        Me.lblRMonitorStatusDESC.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lstLogs
        '
        Me.lstLogs.ContextMenuStrip = Me.cmsClearLog
        Me.lstLogs.FormattingEnabled = True
        Me.lstLogs.ItemHeight = 14
        Me.lstLogs.Location = New System.Drawing.Point(4, 16)
        Me.lstLogs.Name = "lstLogs"
        Me.lstLogs.Size = New System.Drawing.Size(284, 340)
        Me.lstLogs.TabIndex = 6
        '
        'cmsClearLog
        '
        Me.cmsClearLog.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1})
        Me.cmsClearLog.Name = "cmsClearLog"
        Me.cmsClearLog.Size = New System.Drawing.Size(118, 26)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(117, 22)
        Me.ToolStripMenuItem1.Text = "ClearLog"
        '
        'gbxGeneral
        '
        Me.gbxGeneral.Controls.Add(Me.btnAddDriver)
        Me.gbxGeneral.Controls.Add(Me.chkForceUppercase)
        Me.gbxGeneral.Controls.Add(Me.btnClearTrackInfo)
        Me.gbxGeneral.Controls.Add(Me.btnClearDrivers)
        Me.gbxGeneral.Controls.Add(Me.btnClearField)
        Me.gbxGeneral.Location = New System.Drawing.Point(3, 67)
        Me.gbxGeneral.Name = "gbxGeneral"
        Me.gbxGeneral.Size = New System.Drawing.Size(294, 108)
        Me.gbxGeneral.TabIndex = 5
        Me.gbxGeneral.TabStop = False
        Me.gbxGeneral.Text = "General"
        '
        'btnAddDriver
        '
        Me.btnAddDriver.Location = New System.Drawing.Point(5, 45)
        Me.btnAddDriver.Name = "btnAddDriver"
        Me.btnAddDriver.Size = New System.Drawing.Size(86, 25)
        Me.btnAddDriver.TabIndex = 3
        Me.btnAddDriver.Text = "Add Driver..."
        Me.btnAddDriver.UseVisualStyleBackColor = True
        '
        'chkForceUppercase
        '
        Me.chkForceUppercase.AutoSize = True
        Me.chkForceUppercase.Location = New System.Drawing.Point(23, 21)
        Me.chkForceUppercase.Name = "chkForceUppercase"
        Me.chkForceUppercase.Size = New System.Drawing.Size(114, 18)
        Me.chkForceUppercase.TabIndex = 0
        Me.chkForceUppercase.Text = "Force Upper Case"
        Me.chkForceUppercase.UseVisualStyleBackColor = True
        '
        'btnClearTrackInfo
        '
        Me.btnClearTrackInfo.Location = New System.Drawing.Point(198, 75)
        Me.btnClearTrackInfo.Name = "btnClearTrackInfo"
        Me.btnClearTrackInfo.Size = New System.Drawing.Size(86, 25)
        Me.btnClearTrackInfo.TabIndex = 2
        Me.btnClearTrackInfo.Text = "Clear Track"
        Me.btnClearTrackInfo.UseVisualStyleBackColor = True
        '
        'btnClearDrivers
        '
        Me.btnClearDrivers.Location = New System.Drawing.Point(101, 75)
        Me.btnClearDrivers.Name = "btnClearDrivers"
        Me.btnClearDrivers.Size = New System.Drawing.Size(86, 25)
        Me.btnClearDrivers.TabIndex = 0
        Me.btnClearDrivers.Text = "Clear Drivers"
        Me.btnClearDrivers.UseVisualStyleBackColor = True
        '
        'btnClearField
        '
        Me.btnClearField.Location = New System.Drawing.Point(6, 75)
        Me.btnClearField.Name = "btnClearField"
        Me.btnClearField.Size = New System.Drawing.Size(86, 25)
        Me.btnClearField.TabIndex = 1
        Me.btnClearField.Text = "Clear Field"
        Me.btnClearField.UseVisualStyleBackColor = True
        '
        'tmrRMonitorFeeder
        '
        Me.tmrRMonitorFeeder.Interval = 10
        '
        'tmrTelemFeeder
        '
        Me.tmrTelemFeeder.Interval = 10
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.SettingsToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1654, 24)
        Me.MenuStrip1.TabIndex = 7
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenDriverListToolStripMenuItem, Me.SaveDriverListAsToolStripMenuItem, Me.SaveDriverListToolStripMenuItem, Me.LoadDriverPointsJSONFileToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(43, 20)
        Me.FileToolStripMenuItem.Text = "File.."
        '
        'OpenDriverListToolStripMenuItem
        '
        Me.OpenDriverListToolStripMenuItem.Name = "OpenDriverListToolStripMenuItem"
        Me.OpenDriverListToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.OpenDriverListToolStripMenuItem.Text = "Open Driver List..."
        '
        'SaveDriverListAsToolStripMenuItem
        '
        Me.SaveDriverListAsToolStripMenuItem.Name = "SaveDriverListAsToolStripMenuItem"
        Me.SaveDriverListAsToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.SaveDriverListAsToolStripMenuItem.Text = "Save Driver List As.."
        '
        'SaveDriverListToolStripMenuItem
        '
        Me.SaveDriverListToolStripMenuItem.Name = "SaveDriverListToolStripMenuItem"
        Me.SaveDriverListToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.SaveDriverListToolStripMenuItem.Text = "Save Driver List"
        '
        'LoadDriverPointsJSONFileToolStripMenuItem
        '
        Me.LoadDriverPointsJSONFileToolStripMenuItem.Name = "LoadDriverPointsJSONFileToolStripMenuItem"
        Me.LoadDriverPointsJSONFileToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.LoadDriverPointsJSONFileToolStripMenuItem.Text = "Load Driver Points JSON File..."
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DriverPointsSettingsToolStripMenuItem, Me.OpenProgramSettingsFolderToolStripMenuItem})
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.Size = New System.Drawing.Size(66, 20)
        Me.SettingsToolStripMenuItem.Text = "Settings.."
        '
        'DriverPointsSettingsToolStripMenuItem
        '
        Me.DriverPointsSettingsToolStripMenuItem.Name = "DriverPointsSettingsToolStripMenuItem"
        Me.DriverPointsSettingsToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.DriverPointsSettingsToolStripMenuItem.Text = "Driver Points Settings"
        '
        'OpenProgramSettingsFolderToolStripMenuItem
        '
        Me.OpenProgramSettingsFolderToolStripMenuItem.Name = "OpenProgramSettingsFolderToolStripMenuItem"
        Me.OpenProgramSettingsFolderToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.OpenProgramSettingsFolderToolStripMenuItem.Text = "Open Program Settings Folder"
        '
        'tmrTelemetryClientCheck
        '
        Me.tmrTelemetryClientCheck.Interval = 3500
        '
        'ofdOpenDriverlist
        '
        Me.ofdOpenDriverlist.Filter = "XML Files (*.xml)|*.xml"
        '
        'sfdSaveDriverList
        '
        Me.sfdSaveDriverList.Filter = "XML Files (*.xml)|*.xml"
        '
        'tmrReadDriverPoints
        '
        Me.tmrReadDriverPoints.Interval = 10000
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1654, 783)
        Me.Controls.Add(Me.gbxTrackInfo)
        Me.Controls.Add(Me.gbxSideBar)
        Me.Controls.Add(Me.dgvRaceField)
        Me.Controls.Add(Me.dgvDriverInfo)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.Text = "Race Data View"
        CType(Me.dgvDriverInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxTrackInfo.ResumeLayout(False)
        Me.gbxTrackInfo.PerformLayout()
        CType(Me.dgvRaceField, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxSideBar.ResumeLayout(False)
        Me.gbxFilterBy.ResumeLayout(False)
        Me.gbxTelemetryOptions.ResumeLayout(False)
        Me.gbxTelemetryOptions.PerformLayout()
        Me.bgxLogs.ResumeLayout(False)
        Me.cmsClearLog.ResumeLayout(False)
        Me.gbxGeneral.ResumeLayout(False)
        Me.gbxGeneral.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
