<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		AddHandler Me.Load, AddressOf frmMain_Load
		AddHandler TimerUpdate.Tick, AddressOf TimerUpdate_Tick
		AddHandler cmdCustomSeconds.Click, AddressOf cmdCustomSeconds_Click
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim ListViewGroup1 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Active", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup2 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Inactive", System.Windows.Forms.HorizontalAlignment.Left)
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtAtSec = New System.Windows.Forms.TextBox
        Me.txtAtMin = New System.Windows.Forms.TextBox
        Me.txtAtHour = New System.Windows.Forms.TextBox
        Me.txtMinutes = New System.Windows.Forms.TextBox
        Me.txtSeconds = New System.Windows.Forms.TextBox
        Me.txtHours = New System.Windows.Forms.TextBox
        Me.txtDays = New System.Windows.Forms.TextBox
        Me.cmdCustomSeconds = New System.Windows.Forms.Button
        Me.txtInstantSeconds = New System.Windows.Forms.TextBox
        Me.cmd5m = New System.Windows.Forms.Button
        Me.cmd1m = New System.Windows.Forms.Button
        Me.cmd30s = New System.Windows.Forms.Button
        Me.cmdPause = New System.Windows.Forms.Button
        Me.chkRun = New System.Windows.Forms.CheckBox
        Me.chkAlarm = New System.Windows.Forms.CheckBox
        Me.txtDesc = New System.Windows.Forms.TextBox
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdDuplicate = New System.Windows.Forms.Button
        Me.chkShowOnTop = New System.Windows.Forms.CheckBox
        Me.chkRepeat = New System.Windows.Forms.CheckBox
        Me.cmdNew = New System.Windows.Forms.Button
        Me.chkOtherTimer = New System.Windows.Forms.CheckBox
        Me.frameSpecificTime = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me._lblAtMin_0 = New System.Windows.Forms.Label
        Me._lblAtHour_0 = New System.Windows.Forms.Label
        Me.frameCountdown = New System.Windows.Forms.Panel
        Me._lblCountM_0 = New System.Windows.Forms.Label
        Me._lblCountS_0 = New System.Windows.Forms.Label
        Me._lblCountH_0 = New System.Windows.Forms.Label
        Me._lblCountD_0 = New System.Windows.Forms.Label
        Me.TimerSave = New System.Windows.Forms.Timer(Me.components)
        Me.TimerUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.TimerClock = New System.Windows.Forms.Timer(Me.components)
        Me._Frame1_0 = New System.Windows.Forms.GroupBox
        Me.cmbAllTimers = New System.Windows.Forms.ComboBox
        Me.cmdChooseFile = New System.Windows.Forms.Button
        Me.txtFileToRun = New System.Windows.Forms.TextBox
        Me.optSpecificTime = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.optCountdown = New System.Windows.Forms.RadioButton
        Me.cmdCustomMinutes = New System.Windows.Forms.Button
        Me.txtInstantMinutes = New System.Windows.Forms.TextBox
        Me.cmd10s = New System.Windows.Forms.Button
        Me.ListAlarms = New System.Windows.Forms.ListView
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.QuitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TestAlarmVolumeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CheckForUpdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DebugToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CheckForBetaUpdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.HomepageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RegisterYTimer2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.cmdStop = New System.Windows.Forms.Button
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ctxTray = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.YTimer2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.QuitToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.tssStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.tssFreeware = New System.Windows.Forms.ToolStripStatusLabel
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.frameSpecificTime.SuspendLayout()
        Me.frameCountdown.SuspendLayout()
        Me._Frame1_0.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ctxTray.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtAtSec
        '
        Me.txtAtSec.AcceptsReturn = True
        Me.txtAtSec.BackColor = System.Drawing.SystemColors.Window
        Me.txtAtSec.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAtSec.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAtSec.Location = New System.Drawing.Point(165, 8)
        Me.txtAtSec.MaxLength = 0
        Me.txtAtSec.Name = "txtAtSec"
        Me.txtAtSec.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAtSec.Size = New System.Drawing.Size(30, 23)
        Me.txtAtSec.TabIndex = 7
        Me.txtAtSec.Text = "00"
        Me.txtAtSec.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtAtSec, "Second")
        '
        'txtAtMin
        '
        Me.txtAtMin.AcceptsReturn = True
        Me.txtAtMin.BackColor = System.Drawing.SystemColors.Window
        Me.txtAtMin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAtMin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAtMin.Location = New System.Drawing.Point(104, 9)
        Me.txtAtMin.MaxLength = 0
        Me.txtAtMin.Name = "txtAtMin"
        Me.txtAtMin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAtMin.Size = New System.Drawing.Size(29, 23)
        Me.txtAtMin.TabIndex = 6
        Me.txtAtMin.Text = "00"
        Me.txtAtMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtAtMin, "Minute")
        '
        'txtAtHour
        '
        Me.txtAtHour.AcceptsReturn = True
        Me.txtAtHour.BackColor = System.Drawing.SystemColors.Window
        Me.txtAtHour.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAtHour.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAtHour.Location = New System.Drawing.Point(37, 8)
        Me.txtAtHour.MaxLength = 2
        Me.txtAtHour.Name = "txtAtHour"
        Me.txtAtHour.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAtHour.Size = New System.Drawing.Size(33, 23)
        Me.txtAtHour.TabIndex = 5
        Me.txtAtHour.Text = "0"
        Me.txtAtHour.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtAtHour, "24-hour clock. E.g. 1pm is 13.")
        '
        'txtMinutes
        '
        Me.txtMinutes.AcceptsReturn = True
        Me.txtMinutes.BackColor = System.Drawing.SystemColors.Window
        Me.txtMinutes.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMinutes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMinutes.Location = New System.Drawing.Point(124, 8)
        Me.txtMinutes.MaxLength = 0
        Me.txtMinutes.Name = "txtMinutes"
        Me.txtMinutes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMinutes.Size = New System.Drawing.Size(27, 23)
        Me.txtMinutes.TabIndex = 3
        Me.txtMinutes.Text = "0"
        Me.txtMinutes.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtMinutes, "Enter the Minutes value")
        '
        'txtSeconds
        '
        Me.txtSeconds.AcceptsReturn = True
        Me.txtSeconds.BackColor = System.Drawing.SystemColors.Window
        Me.txtSeconds.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSeconds.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSeconds.Location = New System.Drawing.Point(179, 8)
        Me.txtSeconds.MaxLength = 0
        Me.txtSeconds.Name = "txtSeconds"
        Me.txtSeconds.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSeconds.Size = New System.Drawing.Size(30, 23)
        Me.txtSeconds.TabIndex = 4
        Me.txtSeconds.Text = "00"
        Me.txtSeconds.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtSeconds, "Enter the Seconds value")
        '
        'txtHours
        '
        Me.txtHours.AcceptsReturn = True
        Me.txtHours.BackColor = System.Drawing.SystemColors.Window
        Me.txtHours.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtHours.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtHours.Location = New System.Drawing.Point(69, 8)
        Me.txtHours.MaxLength = 0
        Me.txtHours.Name = "txtHours"
        Me.txtHours.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtHours.Size = New System.Drawing.Size(27, 23)
        Me.txtHours.TabIndex = 2
        Me.txtHours.Text = "0"
        Me.txtHours.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtHours, "Enter the hours value")
        '
        'txtDays
        '
        Me.txtDays.AcceptsReturn = True
        Me.txtDays.BackColor = System.Drawing.SystemColors.Window
        Me.txtDays.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDays.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDays.Location = New System.Drawing.Point(15, 8)
        Me.txtDays.MaxLength = 0
        Me.txtDays.Name = "txtDays"
        Me.txtDays.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDays.Size = New System.Drawing.Size(27, 23)
        Me.txtDays.TabIndex = 1
        Me.txtDays.Text = "0"
        Me.txtDays.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtDays, "Enter the Days value")
        '
        'cmdCustomSeconds
        '
        Me.cmdCustomSeconds.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCustomSeconds.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCustomSeconds.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCustomSeconds.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCustomSeconds.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCustomSeconds.Location = New System.Drawing.Point(554, 265)
        Me.cmdCustomSeconds.Name = "cmdCustomSeconds"
        Me.cmdCustomSeconds.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCustomSeconds.Size = New System.Drawing.Size(47, 24)
        Me.cmdCustomSeconds.TabIndex = 24
        Me.cmdCustomSeconds.Text = "S:"
        Me.ToolTip1.SetToolTip(Me.cmdCustomSeconds, "Starts a custom timer immediately (Set the seconds first)")
        Me.cmdCustomSeconds.UseVisualStyleBackColor = True
        '
        'txtInstantSeconds
        '
        Me.txtInstantSeconds.AcceptsReturn = True
        Me.txtInstantSeconds.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInstantSeconds.BackColor = System.Drawing.SystemColors.Window
        Me.txtInstantSeconds.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInstantSeconds.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInstantSeconds.Location = New System.Drawing.Point(607, 266)
        Me.txtInstantSeconds.MaxLength = 3
        Me.txtInstantSeconds.Name = "txtInstantSeconds"
        Me.txtInstantSeconds.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInstantSeconds.Size = New System.Drawing.Size(47, 23)
        Me.txtInstantSeconds.TabIndex = 25
        Me.txtInstantSeconds.Text = "900"
        Me.txtInstantSeconds.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtInstantSeconds, "Number of seconds for custom timer")
        '
        'cmd5m
        '
        Me.cmd5m.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmd5m.BackColor = System.Drawing.SystemColors.Control
        Me.cmd5m.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd5m.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmd5m.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd5m.Location = New System.Drawing.Point(607, 235)
        Me.cmd5m.Name = "cmd5m"
        Me.cmd5m.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd5m.Size = New System.Drawing.Size(47, 24)
        Me.cmd5m.TabIndex = 23
        Me.cmd5m.Text = "5m"
        Me.ToolTip1.SetToolTip(Me.cmd5m, "Starts a 5m countdown timer immediately")
        Me.cmd5m.UseVisualStyleBackColor = True
        '
        'cmd1m
        '
        Me.cmd1m.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmd1m.BackColor = System.Drawing.SystemColors.Control
        Me.cmd1m.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd1m.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmd1m.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd1m.Location = New System.Drawing.Point(554, 235)
        Me.cmd1m.Name = "cmd1m"
        Me.cmd1m.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd1m.Size = New System.Drawing.Size(47, 24)
        Me.cmd1m.TabIndex = 22
        Me.cmd1m.Text = "1m"
        Me.ToolTip1.SetToolTip(Me.cmd1m, "Starts a 60 second countdown timer immediately")
        Me.cmd1m.UseVisualStyleBackColor = True
        '
        'cmd30s
        '
        Me.cmd30s.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmd30s.BackColor = System.Drawing.SystemColors.Control
        Me.cmd30s.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd30s.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmd30s.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd30s.Location = New System.Drawing.Point(607, 205)
        Me.cmd30s.Name = "cmd30s"
        Me.cmd30s.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd30s.Size = New System.Drawing.Size(47, 24)
        Me.cmd30s.TabIndex = 21
        Me.cmd30s.Text = "30s"
        Me.ToolTip1.SetToolTip(Me.cmd30s, "Starts a 30 second countdown timer immediately")
        Me.cmd30s.UseVisualStyleBackColor = True
        '
        'TimerSave
        '
        Me.TimerSave.Interval = 30000
        '
        'TimerUpdate
        '
        Me.TimerUpdate.Interval = 30000
        '
        'TimerClock
        '
        Me.TimerClock.Interval = 250
        '
        'cmdPause
        '
        Me.cmdPause.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPause.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPause.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPause.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdPause.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPause.Location = New System.Drawing.Point(554, 36)
        Me.cmdPause.Name = "cmdPause"
        Me.cmdPause.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPause.Size = New System.Drawing.Size(99, 26)
        Me.cmdPause.TabIndex = 13
        Me.cmdPause.Text = "Pause"
        Me.ToolTip1.SetToolTip(Me.cmdPause, "Pause/Restart Timer")
        Me.cmdPause.UseVisualStyleBackColor = True
        '
        'chkRun
        '
        Me.chkRun.BackColor = System.Drawing.SystemColors.Control
        Me.chkRun.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkRun.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkRun.Location = New System.Drawing.Point(14, 115)
        Me.chkRun.Name = "chkRun"
        Me.chkRun.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkRun.Size = New System.Drawing.Size(102, 21)
        Me.chkRun.TabIndex = 11
        Me.chkRun.Text = "Run a file"
        Me.ToolTip1.SetToolTip(Me.chkRun, "Run a file or a web URL")
        Me.chkRun.UseVisualStyleBackColor = False
        '
        'chkAlarm
        '
        Me.chkAlarm.BackColor = System.Drawing.SystemColors.Control
        Me.chkAlarm.Checked = True
        Me.chkAlarm.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAlarm.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAlarm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAlarm.Location = New System.Drawing.Point(14, 60)
        Me.chkAlarm.Name = "chkAlarm"
        Me.chkAlarm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAlarm.Size = New System.Drawing.Size(122, 22)
        Me.chkAlarm.TabIndex = 10
        Me.chkAlarm.Text = "Make a noise"
        Me.ToolTip1.SetToolTip(Me.chkAlarm, "When ticked, sound an alarm when the timer goes off")
        Me.chkAlarm.UseVisualStyleBackColor = False
        '
        'txtDesc
        '
        Me.txtDesc.AcceptsReturn = True
        Me.txtDesc.BackColor = System.Drawing.SystemColors.Window
        Me.txtDesc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDesc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDesc.Location = New System.Drawing.Point(110, 23)
        Me.txtDesc.MaxLength = 0
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDesc.Size = New System.Drawing.Size(526, 23)
        Me.txtDesc.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtDesc, "This message will be displayed when the timer reaches 0:00:00")
        '
        'cmdSave
        '
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSave.Location = New System.Drawing.Point(525, 142)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSave.Size = New System.Drawing.Size(73, 27)
        Me.cmdSave.TabIndex = 14
        Me.cmdSave.Text = "Apply"
        Me.ToolTip1.SetToolTip(Me.cmdSave, "Saves the timer and starts the countdown")
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdDuplicate
        '
        Me.cmdDuplicate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDuplicate.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDuplicate.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDuplicate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdDuplicate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDuplicate.Location = New System.Drawing.Point(554, 138)
        Me.cmdDuplicate.Name = "cmdDuplicate"
        Me.cmdDuplicate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDuplicate.Size = New System.Drawing.Size(100, 26)
        Me.cmdDuplicate.TabIndex = 13
        Me.cmdDuplicate.Text = "Copy"
        Me.ToolTip1.SetToolTip(Me.cmdDuplicate, "Duplicates the selected alarm")
        Me.cmdDuplicate.UseVisualStyleBackColor = True
        '
        'chkShowOnTop
        '
        Me.chkShowOnTop.BackColor = System.Drawing.SystemColors.Control
        Me.chkShowOnTop.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkShowOnTop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkShowOnTop.Location = New System.Drawing.Point(14, 142)
        Me.chkShowOnTop.Name = "chkShowOnTop"
        Me.chkShowOnTop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkShowOnTop.Size = New System.Drawing.Size(322, 27)
        Me.chkShowOnTop.TabIndex = 10
        Me.chkShowOnTop.Text = "Display alert on top of running programs"
        Me.ToolTip1.SetToolTip(Me.chkShowOnTop, "Untick this to prevent yTimer interrupting other programs")
        Me.chkShowOnTop.UseVisualStyleBackColor = False
        '
        'chkRepeat
        '
        Me.chkRepeat.BackColor = System.Drawing.SystemColors.Control
        Me.chkRepeat.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkRepeat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkRepeat.Location = New System.Drawing.Point(14, 87)
        Me.chkRepeat.Name = "chkRepeat"
        Me.chkRepeat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkRepeat.Size = New System.Drawing.Size(132, 22)
        Me.chkRepeat.TabIndex = 10
        Me.chkRepeat.Text = "Repeat timer"
        Me.ToolTip1.SetToolTip(Me.chkRepeat, "When the alarm goes off, immediately starts a new timer")
        Me.chkRepeat.UseVisualStyleBackColor = False
        '
        'cmdNew
        '
        Me.cmdNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNew.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNew.Location = New System.Drawing.Point(555, 105)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNew.Size = New System.Drawing.Size(99, 27)
        Me.cmdNew.TabIndex = 14
        Me.cmdNew.Text = "New"
        Me.ToolTip1.SetToolTip(Me.cmdNew, "Create a new timer")
        Me.cmdNew.UseVisualStyleBackColor = True
        '
        'chkOtherTimer
        '
        Me.chkOtherTimer.BackColor = System.Drawing.SystemColors.Control
        Me.chkOtherTimer.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkOtherTimer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkOtherTimer.Location = New System.Drawing.Point(14, 175)
        Me.chkOtherTimer.Name = "chkOtherTimer"
        Me.chkOtherTimer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkOtherTimer.Size = New System.Drawing.Size(177, 21)
        Me.chkOtherTimer.TabIndex = 11
        Me.chkOtherTimer.Text = "Run another timer"
        Me.ToolTip1.SetToolTip(Me.chkOtherTimer, "You can also get a timer to run itself on expiry")
        Me.chkOtherTimer.UseVisualStyleBackColor = False
        '
        'frameSpecificTime
        '
        Me.frameSpecificTime.BackColor = System.Drawing.Color.Transparent
        Me.frameSpecificTime.Controls.Add(Me.txtAtSec)
        Me.frameSpecificTime.Controls.Add(Me.txtAtMin)
        Me.frameSpecificTime.Controls.Add(Me.txtAtHour)
        Me.frameSpecificTime.Controls.Add(Me.Label2)
        Me.frameSpecificTime.Controls.Add(Me._lblAtMin_0)
        Me.frameSpecificTime.Controls.Add(Me._lblAtHour_0)
        Me.frameSpecificTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.frameSpecificTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameSpecificTime.Location = New System.Drawing.Point(291, 69)
        Me.frameSpecificTime.Name = "frameSpecificTime"
        Me.frameSpecificTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameSpecificTime.Size = New System.Drawing.Size(260, 39)
        Me.frameSpecificTime.TabIndex = 38
        Me.frameSpecificTime.Text = "Frame3"
        Me.frameSpecificTime.Visible = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(201, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(16, 20)
        Me.Label2.TabIndex = 40
        Me.Label2.Text = "s"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_lblAtMin_0
        '
        Me._lblAtMin_0.BackColor = System.Drawing.Color.Transparent
        Me._lblAtMin_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblAtMin_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblAtMin_0.Location = New System.Drawing.Point(139, 11)
        Me._lblAtMin_0.Name = "_lblAtMin_0"
        Me._lblAtMin_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblAtMin_0.Size = New System.Drawing.Size(16, 20)
        Me._lblAtMin_0.TabIndex = 40
        Me._lblAtMin_0.Text = "m"
        Me._lblAtMin_0.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_lblAtHour_0
        '
        Me._lblAtHour_0.BackColor = System.Drawing.Color.Transparent
        Me._lblAtHour_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblAtHour_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblAtHour_0.Location = New System.Drawing.Point(76, 11)
        Me._lblAtHour_0.Name = "_lblAtHour_0"
        Me._lblAtHour_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblAtHour_0.Size = New System.Drawing.Size(16, 20)
        Me._lblAtHour_0.TabIndex = 39
        Me._lblAtHour_0.Text = "h"
        Me._lblAtHour_0.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frameCountdown
        '
        Me.frameCountdown.BackColor = System.Drawing.Color.Transparent
        Me.frameCountdown.Controls.Add(Me.txtMinutes)
        Me.frameCountdown.Controls.Add(Me.txtSeconds)
        Me.frameCountdown.Controls.Add(Me.txtHours)
        Me.frameCountdown.Controls.Add(Me.txtDays)
        Me.frameCountdown.Controls.Add(Me._lblCountM_0)
        Me.frameCountdown.Controls.Add(Me._lblCountS_0)
        Me.frameCountdown.Controls.Add(Me._lblCountH_0)
        Me.frameCountdown.Controls.Add(Me._lblCountD_0)
        Me.frameCountdown.Cursor = System.Windows.Forms.Cursors.Default
        Me.frameCountdown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameCountdown.Location = New System.Drawing.Point(316, 65)
        Me.frameCountdown.Name = "frameCountdown"
        Me.frameCountdown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameCountdown.Size = New System.Drawing.Size(260, 39)
        Me.frameCountdown.TabIndex = 33
        Me.frameCountdown.Text = "Frame2"
        '
        '_lblCountM_0
        '
        Me._lblCountM_0.BackColor = System.Drawing.Color.Transparent
        Me._lblCountM_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblCountM_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblCountM_0.Location = New System.Drawing.Point(157, 11)
        Me._lblCountM_0.Name = "_lblCountM_0"
        Me._lblCountM_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblCountM_0.Size = New System.Drawing.Size(16, 20)
        Me._lblCountM_0.TabIndex = 37
        Me._lblCountM_0.Text = "m"
        '
        '_lblCountS_0
        '
        Me._lblCountS_0.BackColor = System.Drawing.Color.Transparent
        Me._lblCountS_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblCountS_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblCountS_0.Location = New System.Drawing.Point(215, 11)
        Me._lblCountS_0.Name = "_lblCountS_0"
        Me._lblCountS_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblCountS_0.Size = New System.Drawing.Size(15, 19)
        Me._lblCountS_0.TabIndex = 36
        Me._lblCountS_0.Text = "s"
        '
        '_lblCountH_0
        '
        Me._lblCountH_0.BackColor = System.Drawing.Color.Transparent
        Me._lblCountH_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblCountH_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblCountH_0.Location = New System.Drawing.Point(102, 11)
        Me._lblCountH_0.Name = "_lblCountH_0"
        Me._lblCountH_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblCountH_0.Size = New System.Drawing.Size(16, 20)
        Me._lblCountH_0.TabIndex = 35
        Me._lblCountH_0.Text = "h"
        '
        '_lblCountD_0
        '
        Me._lblCountD_0.BackColor = System.Drawing.Color.Transparent
        Me._lblCountD_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblCountD_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblCountD_0.Location = New System.Drawing.Point(47, 11)
        Me._lblCountD_0.Name = "_lblCountD_0"
        Me._lblCountD_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblCountD_0.Size = New System.Drawing.Size(16, 20)
        Me._lblCountD_0.TabIndex = 34
        Me._lblCountD_0.Text = "d"
        '
        '_Frame1_0
        '
        Me._Frame1_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._Frame1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Frame1_0.Controls.Add(Me.cmbAllTimers)
        Me._Frame1_0.Controls.Add(Me.frameSpecificTime)
        Me._Frame1_0.Controls.Add(Me.cmdChooseFile)
        Me._Frame1_0.Controls.Add(Me.frameCountdown)
        Me._Frame1_0.Controls.Add(Me.txtFileToRun)
        Me._Frame1_0.Controls.Add(Me.optSpecificTime)
        Me._Frame1_0.Controls.Add(Me.Label1)
        Me._Frame1_0.Controls.Add(Me.optCountdown)
        Me._Frame1_0.Controls.Add(Me.chkShowOnTop)
        Me._Frame1_0.Controls.Add(Me.chkRepeat)
        Me._Frame1_0.Controls.Add(Me.chkAlarm)
        Me._Frame1_0.Controls.Add(Me.cmdSave)
        Me._Frame1_0.Controls.Add(Me.txtDesc)
        Me._Frame1_0.Controls.Add(Me.chkOtherTimer)
        Me._Frame1_0.Controls.Add(Me.chkRun)
        Me._Frame1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Frame1_0.Location = New System.Drawing.Point(7, 325)
        Me._Frame1_0.Name = "_Frame1_0"
        Me._Frame1_0.Padding = New System.Windows.Forms.Padding(0)
        Me._Frame1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame1_0.Size = New System.Drawing.Size(647, 205)
        Me._Frame1_0.TabIndex = 29
        Me._Frame1_0.TabStop = False
        '
        'cmbAllTimers
        '
        Me.cmbAllTimers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAllTimers.FormattingEnabled = True
        Me.cmbAllTimers.Location = New System.Drawing.Point(201, 173)
        Me.cmbAllTimers.Name = "cmbAllTimers"
        Me.cmbAllTimers.Size = New System.Drawing.Size(182, 24)
        Me.cmbAllTimers.TabIndex = 46
        '
        'cmdChooseFile
        '
        Me.cmdChooseFile.Location = New System.Drawing.Point(604, 113)
        Me.cmdChooseFile.Name = "cmdChooseFile"
        Me.cmdChooseFile.Size = New System.Drawing.Size(39, 23)
        Me.cmdChooseFile.TabIndex = 13
        Me.cmdChooseFile.Text = "..."
        Me.cmdChooseFile.UseVisualStyleBackColor = True
        Me.cmdChooseFile.Visible = False
        '
        'txtFileToRun
        '
        Me.txtFileToRun.Location = New System.Drawing.Point(122, 113)
        Me.txtFileToRun.Name = "txtFileToRun"
        Me.txtFileToRun.Size = New System.Drawing.Size(476, 23)
        Me.txtFileToRun.TabIndex = 12
        Me.txtFileToRun.Visible = False
        '
        'optSpecificTime
        '
        Me.optSpecificTime.AutoSize = True
        Me.optSpecificTime.Location = New System.Drawing.Point(169, 87)
        Me.optSpecificTime.Name = "optSpecificTime"
        Me.optSpecificTime.Size = New System.Drawing.Size(116, 21)
        Me.optSpecificTime.TabIndex = 1
        Me.optSpecificTime.Text = "Specific time"
        Me.optSpecificTime.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(3, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(101, 23)
        Me.Label1.TabIndex = 45
        Me.Label1.Text = "Description:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'optCountdown
        '
        Me.optCountdown.AutoSize = True
        Me.optCountdown.Checked = True
        Me.optCountdown.Location = New System.Drawing.Point(169, 60)
        Me.optCountdown.Name = "optCountdown"
        Me.optCountdown.Size = New System.Drawing.Size(110, 21)
        Me.optCountdown.TabIndex = 0
        Me.optCountdown.TabStop = True
        Me.optCountdown.Text = "Countdown"
        Me.optCountdown.UseVisualStyleBackColor = True
        '
        'cmdCustomMinutes
        '
        Me.cmdCustomMinutes.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCustomMinutes.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCustomMinutes.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCustomMinutes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCustomMinutes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCustomMinutes.Location = New System.Drawing.Point(554, 295)
        Me.cmdCustomMinutes.Name = "cmdCustomMinutes"
        Me.cmdCustomMinutes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCustomMinutes.Size = New System.Drawing.Size(47, 24)
        Me.cmdCustomMinutes.TabIndex = 24
        Me.cmdCustomMinutes.Text = "M:"
        Me.cmdCustomMinutes.UseVisualStyleBackColor = True
        '
        'txtInstantMinutes
        '
        Me.txtInstantMinutes.AcceptsReturn = True
        Me.txtInstantMinutes.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInstantMinutes.BackColor = System.Drawing.SystemColors.Window
        Me.txtInstantMinutes.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInstantMinutes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInstantMinutes.Location = New System.Drawing.Point(607, 296)
        Me.txtInstantMinutes.MaxLength = 3
        Me.txtInstantMinutes.Name = "txtInstantMinutes"
        Me.txtInstantMinutes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInstantMinutes.Size = New System.Drawing.Size(47, 23)
        Me.txtInstantMinutes.TabIndex = 25
        Me.txtInstantMinutes.Text = "5"
        Me.txtInstantMinutes.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmd10s
        '
        Me.cmd10s.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmd10s.BackColor = System.Drawing.SystemColors.Control
        Me.cmd10s.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd10s.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmd10s.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd10s.Location = New System.Drawing.Point(554, 205)
        Me.cmd10s.Name = "cmd10s"
        Me.cmd10s.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd10s.Size = New System.Drawing.Size(47, 24)
        Me.cmd10s.TabIndex = 23
        Me.cmd10s.Text = "10s"
        Me.cmd10s.UseVisualStyleBackColor = True
        '
        'ListAlarms
        '
        Me.ListAlarms.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListAlarms.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListAlarms.FullRowSelect = True
        ListViewGroup1.Header = "Active"
        ListViewGroup1.Name = "lvgActive"
        ListViewGroup2.Header = "Inactive"
        ListViewGroup2.Name = "lvgInactive"
        Me.ListAlarms.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup1, ListViewGroup2})
        Me.ListAlarms.Location = New System.Drawing.Point(7, 36)
        Me.ListAlarms.Name = "ListAlarms"
        Me.ListAlarms.Size = New System.Drawing.Size(536, 283)
        Me.ListAlarms.SmallImageList = Me.ImageList1
        Me.ListAlarms.TabIndex = 40
        Me.ListAlarms.UseCompatibleStateImageBehavior = False
        Me.ListAlarms.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "State"
        Me.ColumnHeader3.Width = 64
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Time Left"
        Me.ColumnHeader1.Width = 89
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Event"
        Me.ColumnHeader2.Width = 363
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "yTimerRed16.ico")
        Me.ImageList1.Images.SetKeyName(1, "yTimerGreen16.ico")
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(661, 28)
        Me.MenuStrip1.TabIndex = 41
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.QuitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(44, 24)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'QuitToolStripMenuItem
        '
        Me.QuitToolStripMenuItem.Name = "QuitToolStripMenuItem"
        Me.QuitToolStripMenuItem.Size = New System.Drawing.Size(106, 24)
        Me.QuitToolStripMenuItem.Text = "Quit"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TestAlarmVolumeToolStripMenuItem, Me.ToolStripSeparator1, Me.SettingsToolStripMenuItem, Me.CheckForUpdateToolStripMenuItem, Me.DebugToolStripMenuItem, Me.ToolStripSeparator2, Me.HomepageToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(57, 24)
        Me.ToolsToolStripMenuItem.Text = "Tools"
        '
        'TestAlarmVolumeToolStripMenuItem
        '
        Me.TestAlarmVolumeToolStripMenuItem.Name = "TestAlarmVolumeToolStripMenuItem"
        Me.TestAlarmVolumeToolStripMenuItem.Size = New System.Drawing.Size(204, 24)
        Me.TestAlarmVolumeToolStripMenuItem.Text = "Test Alarm Volume"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(201, 6)
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.Size = New System.Drawing.Size(204, 24)
        Me.SettingsToolStripMenuItem.Text = "Settings"
        Me.SettingsToolStripMenuItem.Visible = False
        '
        'CheckForUpdateToolStripMenuItem
        '
        Me.CheckForUpdateToolStripMenuItem.Name = "CheckForUpdateToolStripMenuItem"
        Me.CheckForUpdateToolStripMenuItem.Size = New System.Drawing.Size(204, 24)
        Me.CheckForUpdateToolStripMenuItem.Text = "Check for Update"
        '
        'DebugToolStripMenuItem
        '
        Me.DebugToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewLogToolStripMenuItem, Me.CheckForBetaUpdateToolStripMenuItem})
        Me.DebugToolStripMenuItem.Name = "DebugToolStripMenuItem"
        Me.DebugToolStripMenuItem.Size = New System.Drawing.Size(204, 24)
        Me.DebugToolStripMenuItem.Text = "Debug"
        '
        'ViewLogToolStripMenuItem
        '
        Me.ViewLogToolStripMenuItem.Name = "ViewLogToolStripMenuItem"
        Me.ViewLogToolStripMenuItem.Size = New System.Drawing.Size(225, 24)
        Me.ViewLogToolStripMenuItem.Text = "View Log"
        '
        'CheckForBetaUpdateToolStripMenuItem
        '
        Me.CheckForBetaUpdateToolStripMenuItem.Name = "CheckForBetaUpdateToolStripMenuItem"
        Me.CheckForBetaUpdateToolStripMenuItem.Size = New System.Drawing.Size(225, 24)
        Me.CheckForBetaUpdateToolStripMenuItem.Text = "Check for Beta update"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(201, 6)
        '
        'HomepageToolStripMenuItem
        '
        Me.HomepageToolStripMenuItem.Name = "HomepageToolStripMenuItem"
        Me.HomepageToolStripMenuItem.Size = New System.Drawing.Size(204, 24)
        Me.HomepageToolStripMenuItem.Text = "Homepage"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem, Me.RegisterYTimer2ToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(53, 24)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(189, 24)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'RegisterYTimer2ToolStripMenuItem
        '
        Me.RegisterYTimer2ToolStripMenuItem.Name = "RegisterYTimer2ToolStripMenuItem"
        Me.RegisterYTimer2ToolStripMenuItem.Size = New System.Drawing.Size(189, 24)
        Me.RegisterYTimer2ToolStripMenuItem.Text = "Register yTimer2"
        '
        'cmdStop
        '
        Me.cmdStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdStop.BackColor = System.Drawing.SystemColors.Control
        Me.cmdStop.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdStop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdStop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdStop.Location = New System.Drawing.Point(554, 68)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdStop.Size = New System.Drawing.Size(99, 26)
        Me.cmdStop.TabIndex = 13
        Me.cmdStop.Text = "Stop"
        Me.cmdStop.UseVisualStyleBackColor = True
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenuStrip = Me.ctxTray
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "yTimer2 by Lorbeto Software"
        Me.NotifyIcon1.Visible = True
        '
        'ctxTray
        '
        Me.ctxTray.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.YTimer2ToolStripMenuItem, Me.ToolStripSeparator3, Me.QuitToolStripMenuItem1})
        Me.ctxTray.Name = "ctxTray"
        Me.ctxTray.Size = New System.Drawing.Size(132, 58)
        '
        'YTimer2ToolStripMenuItem
        '
        Me.YTimer2ToolStripMenuItem.Enabled = False
        Me.YTimer2ToolStripMenuItem.Name = "YTimer2ToolStripMenuItem"
        Me.YTimer2ToolStripMenuItem.Size = New System.Drawing.Size(131, 24)
        Me.YTimer2ToolStripMenuItem.Text = "yTimer2"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(128, 6)
        '
        'QuitToolStripMenuItem1
        '
        Me.QuitToolStripMenuItem1.Name = "QuitToolStripMenuItem1"
        Me.QuitToolStripMenuItem1.Size = New System.Drawing.Size(131, 24)
        Me.QuitToolStripMenuItem1.Text = "Quit"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tssStatus, Me.tssFreeware})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 535)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(661, 25)
        Me.StatusStrip1.TabIndex = 42
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tssStatus
        '
        Me.tssStatus.Name = "tssStatus"
        Me.tssStatus.Size = New System.Drawing.Size(21, 20)
        Me.tssStatus.Text = "   "
        '
        'tssFreeware
        '
        Me.tssFreeware.Name = "tssFreeware"
        Me.tssFreeware.Size = New System.Drawing.Size(625, 20)
        Me.tssFreeware.Spring = True
        Me.tssFreeware.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(554, 170)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(99, 26)
        Me.cmdDelete.TabIndex = 13
        Me.cmdDelete.Text = "Delete"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(661, 560)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.ListAlarms)
        Me.Controls.Add(Me.cmdCustomSeconds)
        Me.Controls.Add(Me.txtInstantMinutes)
        Me.Controls.Add(Me.cmdCustomMinutes)
        Me.Controls.Add(Me.cmdPause)
        Me.Controls.Add(Me.txtInstantSeconds)
        Me.Controls.Add(Me.cmd30s)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdNew)
        Me.Controls.Add(Me.cmdStop)
        Me.Controls.Add(Me.cmd10s)
        Me.Controls.Add(Me.cmdDuplicate)
        Me.Controls.Add(Me.cmd1m)
        Me.Controls.Add(Me.cmd5m)
        Me.Controls.Add(Me._Frame1_0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Verdana", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 28)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(679, 572)
        Me.Name = "frmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "yTimer2"
        Me.frameSpecificTime.ResumeLayout(False)
        Me.frameSpecificTime.PerformLayout()
        Me.frameCountdown.ResumeLayout(False)
        Me.frameCountdown.PerformLayout()
        Me._Frame1_0.ResumeLayout(False)
        Me._Frame1_0.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ctxTray.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
