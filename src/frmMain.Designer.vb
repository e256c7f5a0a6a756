<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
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
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public cdl_DIALOGOpen As System.Windows.Forms.OpenFileDialog
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea
		Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series
		Dim DataPoint1 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(400.0!, 0.0!)
		Dim DataPoint2 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(410.0!, 0.0!)
		Dim DataPoint3 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(420.0!, 0.0!)
		Dim DataPoint4 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(430.0!, 0.0!)
		Dim DataPoint5 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(440.0!, 0.0!)
		Dim DataPoint6 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(450.0!, 0.0!)
		Dim DataPoint7 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(460.0!, 0.0!)
		Dim DataPoint8 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(470.0!, 0.0!)
		Dim DataPoint9 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(480.0!, 0.0!)
		Dim DataPoint10 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(490.0!, 0.0!)
		Dim DataPoint11 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(500.0!, 0.0!)
		Dim DataPoint12 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(510.0!, 0.0!)
		Dim DataPoint13 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(520.0!, 0.0!)
		Dim DataPoint14 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(530.0!, 0.0!)
		Dim DataPoint15 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(540.0!, 0.0!)
		Dim DataPoint16 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(550.0!, 0.0!)
		Dim DataPoint17 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(560.0!, 0.0!)
		Dim DataPoint18 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(570.0!, 0.0!)
		Dim DataPoint19 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(580.0!, 0.0!)
		Dim DataPoint20 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(590.0!, 0.0!)
		Dim DataPoint21 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(600.0!, 0.0!)
		Dim DataPoint22 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(610.0!, 0.0!)
		Dim DataPoint23 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(620.0!, 0.0!)
		Dim DataPoint24 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(630.0!, 0.0!)
		Dim DataPoint25 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(640.0!, 0.0!)
		Dim DataPoint26 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(650.0!, 0.0!)
		Dim DataPoint27 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(660.0!, 0.0!)
		Dim DataPoint28 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(670.0!, 0.0!)
		Dim DataPoint29 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(680.0!, 0.0!)
		Dim DataPoint30 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(690.0!, 0.0!)
		Dim DataPoint31 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(700.0!, 0.0!)
		Dim Title1 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.cdl_DIALOGOpen = New System.Windows.Forms.OpenFileDialog
		Me.cdl_DIALOGSave = New System.Windows.Forms.SaveFileDialog
		Me.sbStatus = New System.Windows.Forms.StatusStrip
		Me.stConnectionStatus = New System.Windows.Forms.ToolStripStatusLabel
		Me.sbProgressbar = New System.Windows.Forms.ToolStripProgressBar
		Me.tmrRepeatability = New System.Windows.Forms.Timer(Me.components)
		Me.tabExport = New System.Windows.Forms.TabPage
		Me.m_grpExportSettings = New System.Windows.Forms.GroupBox
		Me.m_cboMeasurementSep = New System.Windows.Forms.ComboBox
		Me.m_cboDecimalSep = New System.Windows.Forms.ComboBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.m_lblDecimalSep = New System.Windows.Forms.Label
		Me.m_grpMeasvals = New System.Windows.Forms.GroupBox
		Me.lstvDExportTest = New System.Windows.Forms.ListView
		Me.ColumnHeader54 = New System.Windows.Forms.ColumnHeader
		Me.ColumnHeader55 = New System.Windows.Forms.ColumnHeader
		Me.ColumnHeader56 = New System.Windows.Forms.ColumnHeader
		Me.ColumnHeader57 = New System.Windows.Forms.ColumnHeader
		Me.tabDevice = New System.Windows.Forms.TabPage
		Me.GroupBox6 = New System.Windows.Forms.GroupBox
		Me.txtHardwareVersion = New DensService.ExtendedTextBox
		Me.m_lblHardwareVersion = New System.Windows.Forms.Label
		Me.lblK = New System.Windows.Forms.Label
		Me.lblY = New System.Windows.Forms.Label
		Me.lblM = New System.Windows.Forms.Label
		Me.lblC = New System.Windows.Forms.Label
		Me.lblSlopeT = New System.Windows.Forms.Label
		Me.lblSlopeCMYK = New System.Windows.Forms.Label
		Me.txtSlopeT = New DensService.ExtendedTextBox
		Me.txtSlopeK = New DensService.ExtendedTextBox
		Me.txtSlopeY = New DensService.ExtendedTextBox
		Me.txtSlopeM = New DensService.ExtendedTextBox
		Me.txtSlopeC = New DensService.ExtendedTextBox
		Me.btnResetSlope = New System.Windows.Forms.Button
		Me.txtSerialNo = New DensService.ExtendedTextBox
		Me.txtFirmwareVersion = New DensService.ExtendedTextBox
		Me.txtDeviceType = New DensService.ExtendedTextBox
		Me.txtFirmwareDate = New DensService.ExtendedTextBox
		Me.m_grpBeep = New System.Windows.Forms.GroupBox
		Me.rbBeepOn = New System.Windows.Forms.RadioButton
		Me.rbBeepOff = New System.Windows.Forms.RadioButton
		Me.cmdFirmwareUpdate = New System.Windows.Forms.Button
		Me.m_lblBeep = New System.Windows.Forms.Label
		Me.m_lblDeviceType = New System.Windows.Forms.Label
		Me.m_lblFirmwareDate = New System.Windows.Forms.Label
		Me.m_lblFirmwareVersion = New System.Windows.Forms.Label
		Me.m_lblSerialNo = New System.Windows.Forms.Label
		Me.tabDensService = New System.Windows.Forms.TabControl
		Me.tabAdvanced = New System.Windows.Forms.TabPage
		Me.m_grpColorimetric = New System.Windows.Forms.GroupBox
		Me.graDExportTest = New System.Windows.Forms.DataVisualization.Charting.Chart
		Me.lstLabValues = New System.Windows.Forms.ListView
		Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
		Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
		Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
		Me.sbStatus.SuspendLayout()
		Me.tabExport.SuspendLayout()
		Me.m_grpExportSettings.SuspendLayout()
		Me.m_grpMeasvals.SuspendLayout()
		Me.tabDevice.SuspendLayout()
		Me.GroupBox6.SuspendLayout()
		Me.m_grpBeep.SuspendLayout()
		Me.tabDensService.SuspendLayout()
		Me.tabAdvanced.SuspendLayout()
		Me.m_grpColorimetric.SuspendLayout()
		CType(Me.graDExportTest, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'cdl_DIALOGOpen
		'
		Me.cdl_DIALOGOpen.Filter = "Remissions Referenz Datei |*.txt"
		'
		'sbStatus
		'
		Me.sbStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stConnectionStatus, Me.sbProgressbar})
		Me.sbStatus.Location = New System.Drawing.Point(0, 378)
		Me.sbStatus.Name = "sbStatus"
		Me.sbStatus.Padding = New System.Windows.Forms.Padding(1, 0, 18, 0)
		Me.sbStatus.Size = New System.Drawing.Size(774, 24)
		Me.sbStatus.TabIndex = 0
		Me.sbStatus.Text = "StatusStrip1"
		'
		'stConnectionStatus
		'
		Me.stConnectionStatus.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
		Me.stConnectionStatus.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
		Me.stConnectionStatus.Name = "stConnectionStatus"
		Me.stConnectionStatus.Size = New System.Drawing.Size(755, 19)
		Me.stConnectionStatus.Spring = True
		Me.stConnectionStatus.Text = "Connection Status"
		'
		'sbProgressbar
		'
		Me.sbProgressbar.Name = "sbProgressbar"
		Me.sbProgressbar.Size = New System.Drawing.Size(200, 20)
		Me.sbProgressbar.Visible = False
		'
		'tabExport
		'
		Me.tabExport.Controls.Add(Me.m_grpExportSettings)
		Me.tabExport.Controls.Add(Me.m_grpMeasvals)
		Me.tabExport.Location = New System.Drawing.Point(4, 29)
		Me.tabExport.Margin = New System.Windows.Forms.Padding(4)
		Me.tabExport.Name = "tabExport"
		Me.tabExport.Size = New System.Drawing.Size(766, 369)
		Me.tabExport.TabIndex = 3
		Me.tabExport.Text = "Measurement / Export"
		Me.tabExport.UseVisualStyleBackColor = True
		'
		'm_grpExportSettings
		'
		Me.m_grpExportSettings.Controls.Add(Me.m_cboMeasurementSep)
		Me.m_grpExportSettings.Controls.Add(Me.m_cboDecimalSep)
		Me.m_grpExportSettings.Controls.Add(Me.Label1)
		Me.m_grpExportSettings.Controls.Add(Me.m_lblDecimalSep)
		Me.m_grpExportSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.m_grpExportSettings.Location = New System.Drawing.Point(25, 153)
		Me.m_grpExportSettings.Margin = New System.Windows.Forms.Padding(4)
		Me.m_grpExportSettings.Name = "m_grpExportSettings"
		Me.m_grpExportSettings.Padding = New System.Windows.Forms.Padding(4)
		Me.m_grpExportSettings.Size = New System.Drawing.Size(712, 126)
		Me.m_grpExportSettings.TabIndex = 1
		Me.m_grpExportSettings.TabStop = False
		Me.m_grpExportSettings.Text = "Export settings"
		'
		'm_cboMeasurementSep
		'
		Me.m_cboMeasurementSep.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.m_cboMeasurementSep.FormattingEnabled = True
		Me.m_cboMeasurementSep.Items.AddRange(New Object() {"Next row", "Next column"})
		Me.m_cboMeasurementSep.Location = New System.Drawing.Point(326, 70)
		Me.m_cboMeasurementSep.Name = "m_cboMeasurementSep"
		Me.m_cboMeasurementSep.Size = New System.Drawing.Size(121, 28)
		Me.m_cboMeasurementSep.TabIndex = 3
		'
		'm_cboDecimalSep
		'
		Me.m_cboDecimalSep.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.m_cboDecimalSep.FormattingEnabled = True
		Me.m_cboDecimalSep.Items.AddRange(New Object() {".", ","})
		Me.m_cboDecimalSep.Location = New System.Drawing.Point(326, 30)
		Me.m_cboDecimalSep.Name = "m_cboDecimalSep"
		Me.m_cboDecimalSep.Size = New System.Drawing.Size(121, 28)
		Me.m_cboDecimalSep.TabIndex = 1
		'
		'Label1
		'
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.Location = New System.Drawing.Point(77, 73)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(197, 20)
		Me.Label1.TabIndex = 2
		Me.Label1.Text = "Measurement separator"
		'
		'm_lblDecimalSep
		'
		Me.m_lblDecimalSep.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.m_lblDecimalSep.Location = New System.Drawing.Point(77, 33)
		Me.m_lblDecimalSep.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.m_lblDecimalSep.Name = "m_lblDecimalSep"
		Me.m_lblDecimalSep.Size = New System.Drawing.Size(197, 20)
		Me.m_lblDecimalSep.TabIndex = 0
		Me.m_lblDecimalSep.Text = "Decimal separator"
		'
		'm_grpMeasvals
		'
		Me.m_grpMeasvals.Controls.Add(Me.lstvDExportTest)
		Me.m_grpMeasvals.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.m_grpMeasvals.Location = New System.Drawing.Point(25, 25)
		Me.m_grpMeasvals.Margin = New System.Windows.Forms.Padding(4)
		Me.m_grpMeasvals.Name = "m_grpMeasvals"
		Me.m_grpMeasvals.Padding = New System.Windows.Forms.Padding(4)
		Me.m_grpMeasvals.Size = New System.Drawing.Size(712, 107)
		Me.m_grpMeasvals.TabIndex = 0
		Me.m_grpMeasvals.TabStop = False
		Me.m_grpMeasvals.Text = "Measurement values"
		'
		'lstvDExportTest
		'
		Me.lstvDExportTest.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
				Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lstvDExportTest.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader54, Me.ColumnHeader55, Me.ColumnHeader56, Me.ColumnHeader57})
		Me.lstvDExportTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstvDExportTest.FullRowSelect = True
		Me.lstvDExportTest.GridLines = True
		Me.lstvDExportTest.HideSelection = False
		Me.lstvDExportTest.Location = New System.Drawing.Point(326, 27)
		Me.lstvDExportTest.Margin = New System.Windows.Forms.Padding(4)
		Me.lstvDExportTest.MultiSelect = False
		Me.lstvDExportTest.Name = "lstvDExportTest"
		Me.lstvDExportTest.Scrollable = False
		Me.lstvDExportTest.Size = New System.Drawing.Size(344, 57)
		Me.lstvDExportTest.TabIndex = 0
		Me.lstvDExportTest.UseCompatibleStateImageBehavior = False
		Me.lstvDExportTest.View = System.Windows.Forms.View.Details
		'
		'ColumnHeader54
		'
		Me.ColumnHeader54.Text = "C"
		Me.ColumnHeader54.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.ColumnHeader54.Width = 85
		'
		'ColumnHeader55
		'
		Me.ColumnHeader55.Text = "M"
		Me.ColumnHeader55.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.ColumnHeader55.Width = 85
		'
		'ColumnHeader56
		'
		Me.ColumnHeader56.Text = "Y"
		Me.ColumnHeader56.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.ColumnHeader56.Width = 85
		'
		'ColumnHeader57
		'
		Me.ColumnHeader57.Text = "K"
		Me.ColumnHeader57.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.ColumnHeader57.Width = 85
		'
		'tabDevice
		'
		Me.tabDevice.Controls.Add(Me.GroupBox6)
		Me.tabDevice.Location = New System.Drawing.Point(4, 29)
		Me.tabDevice.Margin = New System.Windows.Forms.Padding(4)
		Me.tabDevice.Name = "tabDevice"
		Me.tabDevice.Size = New System.Drawing.Size(766, 369)
		Me.tabDevice.TabIndex = 5
		Me.tabDevice.Text = "Settings"
		Me.tabDevice.UseVisualStyleBackColor = True
		'
		'GroupBox6
		'
		Me.GroupBox6.Controls.Add(Me.txtHardwareVersion)
		Me.GroupBox6.Controls.Add(Me.m_lblHardwareVersion)
		Me.GroupBox6.Controls.Add(Me.lblK)
		Me.GroupBox6.Controls.Add(Me.lblY)
		Me.GroupBox6.Controls.Add(Me.lblM)
		Me.GroupBox6.Controls.Add(Me.lblC)
		Me.GroupBox6.Controls.Add(Me.lblSlopeT)
		Me.GroupBox6.Controls.Add(Me.lblSlopeCMYK)
		Me.GroupBox6.Controls.Add(Me.txtSlopeT)
		Me.GroupBox6.Controls.Add(Me.txtSlopeK)
		Me.GroupBox6.Controls.Add(Me.txtSlopeY)
		Me.GroupBox6.Controls.Add(Me.txtSlopeM)
		Me.GroupBox6.Controls.Add(Me.txtSlopeC)
		Me.GroupBox6.Controls.Add(Me.btnResetSlope)
		Me.GroupBox6.Controls.Add(Me.txtSerialNo)
		Me.GroupBox6.Controls.Add(Me.txtFirmwareVersion)
		Me.GroupBox6.Controls.Add(Me.txtDeviceType)
		Me.GroupBox6.Controls.Add(Me.txtFirmwareDate)
		Me.GroupBox6.Controls.Add(Me.m_grpBeep)
		Me.GroupBox6.Controls.Add(Me.cmdFirmwareUpdate)
		Me.GroupBox6.Controls.Add(Me.m_lblBeep)
		Me.GroupBox6.Controls.Add(Me.m_lblDeviceType)
		Me.GroupBox6.Controls.Add(Me.m_lblFirmwareDate)
		Me.GroupBox6.Controls.Add(Me.m_lblFirmwareVersion)
		Me.GroupBox6.Controls.Add(Me.m_lblSerialNo)
		Me.GroupBox6.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GroupBox6.Location = New System.Drawing.Point(25, 25)
		Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4)
		Me.GroupBox6.Name = "GroupBox6"
		Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4)
		Me.GroupBox6.Size = New System.Drawing.Size(712, 298)
		Me.GroupBox6.TabIndex = 0
		Me.GroupBox6.TabStop = False
		Me.GroupBox6.Text = "Device"
		'
		'txtHardwareVersion
		'
		Me.txtHardwareVersion.AutoSelect = True
		Me.txtHardwareVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtHardwareVersion.Location = New System.Drawing.Point(225, 171)
		Me.txtHardwareVersion.Margin = New System.Windows.Forms.Padding(4)
		Me.txtHardwareVersion.Name = "txtHardwareVersion"
		Me.txtHardwareVersion.ReadOnly = True
		Me.txtHardwareVersion.Size = New System.Drawing.Size(214, 26)
		Me.txtHardwareVersion.TabIndex = 44
		'
		'm_lblHardwareVersion
		'
		Me.m_lblHardwareVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.m_lblHardwareVersion.Location = New System.Drawing.Point(20, 173)
		Me.m_lblHardwareVersion.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.m_lblHardwareVersion.Name = "m_lblHardwareVersion"
		Me.m_lblHardwareVersion.Size = New System.Drawing.Size(197, 20)
		Me.m_lblHardwareVersion.TabIndex = 43
		Me.m_lblHardwareVersion.Text = "Hardware Version"
		'
		'lblK
		'
		Me.lblK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblK.Location = New System.Drawing.Point(638, 131)
		Me.lblK.Name = "lblK"
		Me.lblK.Size = New System.Drawing.Size(43, 17)
		Me.lblK.TabIndex = 42
		Me.lblK.Text = "K"
		Me.lblK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblY
		'
		Me.lblY.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblY.Location = New System.Drawing.Point(589, 131)
		Me.lblY.Name = "lblY"
		Me.lblY.Size = New System.Drawing.Size(43, 17)
		Me.lblY.TabIndex = 41
		Me.lblY.Text = "Y"
		Me.lblY.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblM
		'
		Me.lblM.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblM.Location = New System.Drawing.Point(540, 131)
		Me.lblM.Name = "lblM"
		Me.lblM.Size = New System.Drawing.Size(43, 17)
		Me.lblM.TabIndex = 40
		Me.lblM.Text = "M"
		Me.lblM.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblC
		'
		Me.lblC.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblC.Location = New System.Drawing.Point(491, 131)
		Me.lblC.Name = "lblC"
		Me.lblC.Size = New System.Drawing.Size(43, 17)
		Me.lblC.TabIndex = 39
		Me.lblC.Text = "C"
		Me.lblC.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblSlopeT
		'
		Me.lblSlopeT.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSlopeT.Location = New System.Drawing.Point(491, 186)
		Me.lblSlopeT.Name = "lblSlopeT"
		Me.lblSlopeT.Size = New System.Drawing.Size(190, 20)
		Me.lblSlopeT.TabIndex = 38
		Me.lblSlopeT.Text = "Slope Transmission"
		Me.lblSlopeT.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.lblSlopeT.Visible = False
		'
		'lblSlopeCMYK
		'
		Me.lblSlopeCMYK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSlopeCMYK.Location = New System.Drawing.Point(491, 110)
		Me.lblSlopeCMYK.Name = "lblSlopeCMYK"
		Me.lblSlopeCMYK.Size = New System.Drawing.Size(190, 17)
		Me.lblSlopeCMYK.TabIndex = 30
		Me.lblSlopeCMYK.Text = "Slope Density"
		Me.lblSlopeCMYK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.lblSlopeCMYK.Visible = False
		'
		'txtSlopeT
		'
		Me.txtSlopeT.AutoSelect = True
		Me.txtSlopeT.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSlopeT.Location = New System.Drawing.Point(491, 209)
		Me.txtSlopeT.Name = "txtSlopeT"
		Me.txtSlopeT.Size = New System.Drawing.Size(43, 22)
		Me.txtSlopeT.TabIndex = 37
		Me.txtSlopeT.Text = "1,000"
		Me.txtSlopeT.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.txtSlopeT.Visible = False
		'
		'txtSlopeK
		'
		Me.txtSlopeK.AutoSelect = True
		Me.txtSlopeK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSlopeK.Location = New System.Drawing.Point(638, 150)
		Me.txtSlopeK.Name = "txtSlopeK"
		Me.txtSlopeK.Size = New System.Drawing.Size(43, 22)
		Me.txtSlopeK.TabIndex = 35
		Me.txtSlopeK.Text = "1,000"
		Me.txtSlopeK.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.txtSlopeK.Visible = False
		'
		'txtSlopeY
		'
		Me.txtSlopeY.AutoSelect = True
		Me.txtSlopeY.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSlopeY.Location = New System.Drawing.Point(589, 150)
		Me.txtSlopeY.Name = "txtSlopeY"
		Me.txtSlopeY.Size = New System.Drawing.Size(43, 22)
		Me.txtSlopeY.TabIndex = 33
		Me.txtSlopeY.Text = "1,000"
		Me.txtSlopeY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.txtSlopeY.Visible = False
		'
		'txtSlopeM
		'
		Me.txtSlopeM.AutoSelect = True
		Me.txtSlopeM.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSlopeM.Location = New System.Drawing.Point(540, 151)
		Me.txtSlopeM.Name = "txtSlopeM"
		Me.txtSlopeM.Size = New System.Drawing.Size(43, 22)
		Me.txtSlopeM.TabIndex = 31
		Me.txtSlopeM.Text = "1,000"
		Me.txtSlopeM.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.txtSlopeM.Visible = False
		'
		'txtSlopeC
		'
		Me.txtSlopeC.AutoSelect = True
		Me.txtSlopeC.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSlopeC.Location = New System.Drawing.Point(491, 151)
		Me.txtSlopeC.Name = "txtSlopeC"
		Me.txtSlopeC.Size = New System.Drawing.Size(43, 22)
		Me.txtSlopeC.TabIndex = 29
		Me.txtSlopeC.Text = "1,000"
		Me.txtSlopeC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.txtSlopeC.Visible = False
		'
		'btnResetSlope
		'
		Me.btnResetSlope.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btnResetSlope.Location = New System.Drawing.Point(491, 236)
		Me.btnResetSlope.Name = "btnResetSlope"
		Me.btnResetSlope.Size = New System.Drawing.Size(190, 41)
		Me.btnResetSlope.TabIndex = 11
		Me.btnResetSlope.Text = "Reset Slope"
		Me.btnResetSlope.UseVisualStyleBackColor = True
		Me.btnResetSlope.Visible = False
		'
		'txtSerialNo
		'
		Me.txtSerialNo.AutoSelect = True
		Me.txtSerialNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSerialNo.Location = New System.Drawing.Point(225, 36)
		Me.txtSerialNo.Margin = New System.Windows.Forms.Padding(4)
		Me.txtSerialNo.Name = "txtSerialNo"
		Me.txtSerialNo.ReadOnly = True
		Me.txtSerialNo.Size = New System.Drawing.Size(214, 26)
		Me.txtSerialNo.TabIndex = 1
		'
		'txtFirmwareVersion
		'
		Me.txtFirmwareVersion.AutoSelect = True
		Me.txtFirmwareVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtFirmwareVersion.Location = New System.Drawing.Point(225, 69)
		Me.txtFirmwareVersion.Margin = New System.Windows.Forms.Padding(4)
		Me.txtFirmwareVersion.Name = "txtFirmwareVersion"
		Me.txtFirmwareVersion.ReadOnly = True
		Me.txtFirmwareVersion.Size = New System.Drawing.Size(214, 26)
		Me.txtFirmwareVersion.TabIndex = 3
		'
		'txtDeviceType
		'
		Me.txtDeviceType.AutoSelect = True
		Me.txtDeviceType.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDeviceType.Location = New System.Drawing.Point(225, 137)
		Me.txtDeviceType.Margin = New System.Windows.Forms.Padding(4)
		Me.txtDeviceType.Name = "txtDeviceType"
		Me.txtDeviceType.ReadOnly = True
		Me.txtDeviceType.Size = New System.Drawing.Size(214, 26)
		Me.txtDeviceType.TabIndex = 7
		'
		'txtFirmwareDate
		'
		Me.txtFirmwareDate.AutoSelect = True
		Me.txtFirmwareDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtFirmwareDate.Location = New System.Drawing.Point(225, 103)
		Me.txtFirmwareDate.Margin = New System.Windows.Forms.Padding(4)
		Me.txtFirmwareDate.Name = "txtFirmwareDate"
		Me.txtFirmwareDate.ReadOnly = True
		Me.txtFirmwareDate.Size = New System.Drawing.Size(214, 26)
		Me.txtFirmwareDate.TabIndex = 5
		'
		'm_grpBeep
		'
		Me.m_grpBeep.Controls.Add(Me.rbBeepOn)
		Me.m_grpBeep.Controls.Add(Me.rbBeepOff)
		Me.m_grpBeep.Enabled = False
		Me.m_grpBeep.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.m_grpBeep.Location = New System.Drawing.Point(225, 207)
		Me.m_grpBeep.Margin = New System.Windows.Forms.Padding(4)
		Me.m_grpBeep.Name = "m_grpBeep"
		Me.m_grpBeep.Padding = New System.Windows.Forms.Padding(4)
		Me.m_grpBeep.Size = New System.Drawing.Size(214, 70)
		Me.m_grpBeep.TabIndex = 9
		Me.m_grpBeep.TabStop = False
		'
		'rbBeepOn
		'
		Me.rbBeepOn.AutoSize = True
		Me.rbBeepOn.Location = New System.Drawing.Point(25, 27)
		Me.rbBeepOn.Margin = New System.Windows.Forms.Padding(4)
		Me.rbBeepOn.Name = "rbBeepOn"
		Me.rbBeepOn.Size = New System.Drawing.Size(48, 24)
		Me.rbBeepOn.TabIndex = 0
		Me.rbBeepOn.TabStop = True
		Me.rbBeepOn.Text = "On"
		Me.rbBeepOn.UseVisualStyleBackColor = True
		'
		'rbBeepOff
		'
		Me.rbBeepOff.AutoSize = True
		Me.rbBeepOff.Location = New System.Drawing.Point(102, 27)
		Me.rbBeepOff.Margin = New System.Windows.Forms.Padding(4)
		Me.rbBeepOff.Name = "rbBeepOff"
		Me.rbBeepOff.Size = New System.Drawing.Size(49, 24)
		Me.rbBeepOff.TabIndex = 1
		Me.rbBeepOff.TabStop = True
		Me.rbBeepOff.Text = "Off"
		Me.rbBeepOff.UseVisualStyleBackColor = True
		'
		'cmdFirmwareUpdate
		'
		Me.cmdFirmwareUpdate.BackColor = System.Drawing.SystemColors.Control
		Me.cmdFirmwareUpdate.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdFirmwareUpdate.Enabled = False
		Me.cmdFirmwareUpdate.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdFirmwareUpdate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdFirmwareUpdate.Location = New System.Drawing.Point(491, 36)
		Me.cmdFirmwareUpdate.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdFirmwareUpdate.Name = "cmdFirmwareUpdate"
		Me.cmdFirmwareUpdate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdFirmwareUpdate.Size = New System.Drawing.Size(190, 41)
		Me.cmdFirmwareUpdate.TabIndex = 10
		Me.cmdFirmwareUpdate.Text = "Firmware Update"
		Me.cmdFirmwareUpdate.UseVisualStyleBackColor = True
		'
		'm_lblBeep
		'
		Me.m_lblBeep.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.m_lblBeep.Location = New System.Drawing.Point(20, 236)
		Me.m_lblBeep.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.m_lblBeep.Name = "m_lblBeep"
		Me.m_lblBeep.Size = New System.Drawing.Size(197, 20)
		Me.m_lblBeep.TabIndex = 8
		Me.m_lblBeep.Text = "Beep"
		'
		'm_lblDeviceType
		'
		Me.m_lblDeviceType.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.m_lblDeviceType.Location = New System.Drawing.Point(20, 139)
		Me.m_lblDeviceType.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.m_lblDeviceType.Name = "m_lblDeviceType"
		Me.m_lblDeviceType.Size = New System.Drawing.Size(197, 20)
		Me.m_lblDeviceType.TabIndex = 6
		Me.m_lblDeviceType.Text = "Device Type"
		'
		'm_lblFirmwareDate
		'
		Me.m_lblFirmwareDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.m_lblFirmwareDate.Location = New System.Drawing.Point(20, 107)
		Me.m_lblFirmwareDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.m_lblFirmwareDate.Name = "m_lblFirmwareDate"
		Me.m_lblFirmwareDate.Size = New System.Drawing.Size(197, 20)
		Me.m_lblFirmwareDate.TabIndex = 4
		Me.m_lblFirmwareDate.Text = "Firmware Date"
		'
		'm_lblFirmwareVersion
		'
		Me.m_lblFirmwareVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.m_lblFirmwareVersion.Location = New System.Drawing.Point(20, 73)
		Me.m_lblFirmwareVersion.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.m_lblFirmwareVersion.Name = "m_lblFirmwareVersion"
		Me.m_lblFirmwareVersion.Size = New System.Drawing.Size(197, 20)
		Me.m_lblFirmwareVersion.TabIndex = 2
		Me.m_lblFirmwareVersion.Text = "Firmware Version"
		'
		'm_lblSerialNo
		'
		Me.m_lblSerialNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.m_lblSerialNo.Location = New System.Drawing.Point(20, 38)
		Me.m_lblSerialNo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.m_lblSerialNo.Name = "m_lblSerialNo"
		Me.m_lblSerialNo.Size = New System.Drawing.Size(197, 20)
		Me.m_lblSerialNo.TabIndex = 0
		Me.m_lblSerialNo.Text = "Serial Number"
		'
		'tabDensService
		'
		Me.tabDensService.Controls.Add(Me.tabDevice)
		Me.tabDensService.Controls.Add(Me.tabExport)
		Me.tabDensService.Controls.Add(Me.tabAdvanced)
		Me.tabDensService.Dock = System.Windows.Forms.DockStyle.Fill
		Me.tabDensService.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.tabDensService.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.tabDensService.Location = New System.Drawing.Point(0, 0)
		Me.tabDensService.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
		Me.tabDensService.Name = "tabDensService"
		Me.tabDensService.SelectedIndex = 0
		Me.tabDensService.Size = New System.Drawing.Size(774, 402)
		Me.tabDensService.TabIndex = 0
		'
		'tabAdvanced
		'
		Me.tabAdvanced.Controls.Add(Me.m_grpColorimetric)
		Me.tabAdvanced.Location = New System.Drawing.Point(4, 29)
		Me.tabAdvanced.Name = "tabAdvanced"
		Me.tabAdvanced.Size = New System.Drawing.Size(766, 369)
		Me.tabAdvanced.TabIndex = 6
		Me.tabAdvanced.Text = "Advanced"
		Me.tabAdvanced.UseVisualStyleBackColor = True
		'
		'm_grpColorimetric
		'
		Me.m_grpColorimetric.Controls.Add(Me.graDExportTest)
		Me.m_grpColorimetric.Controls.Add(Me.lstLabValues)
		Me.m_grpColorimetric.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.m_grpColorimetric.Location = New System.Drawing.Point(25, 25)
		Me.m_grpColorimetric.Name = "m_grpColorimetric"
		Me.m_grpColorimetric.Size = New System.Drawing.Size(717, 302)
		Me.m_grpColorimetric.TabIndex = 0
		Me.m_grpColorimetric.TabStop = False
		Me.m_grpColorimetric.Text = "Colorimetric"
		'
		'graDExportTest
		'
		Me.graDExportTest.BackColor = System.Drawing.Color.Transparent
		Me.graDExportTest.BackSecondaryColor = System.Drawing.Color.Transparent
		Me.graDExportTest.BorderlineColor = System.Drawing.Color.Black
		Me.graDExportTest.BorderSkin.BackColor = System.Drawing.Color.DarkGray
		Me.graDExportTest.BorderSkin.BackImageTransparentColor = System.Drawing.Color.Transparent
		Me.graDExportTest.BorderSkin.BackSecondaryColor = System.Drawing.Color.Transparent
		Me.graDExportTest.BorderSkin.BorderColor = System.Drawing.Color.DimGray
		Me.graDExportTest.BorderSkin.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
		Me.graDExportTest.BorderSkin.BorderWidth = 3
		ChartArea1.AxisX.Maximum = 700
		ChartArea1.AxisX.Minimum = 400
		ChartArea1.BackColor = System.Drawing.Color.Silver
		ChartArea1.BorderColor = System.Drawing.Color.Transparent
		ChartArea1.Name = "ChartArea1"
		Me.graDExportTest.ChartAreas.Add(ChartArea1)
		Me.graDExportTest.Location = New System.Drawing.Point(22, 85)
		Me.graDExportTest.Name = "graDExportTest"
		Series1.ChartArea = "ChartArea1"
		Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Spline
		Series1.Color = System.Drawing.Color.Black
		Series1.Name = "Series1"
		Series1.Points.Add(DataPoint1)
		Series1.Points.Add(DataPoint2)
		Series1.Points.Add(DataPoint3)
		Series1.Points.Add(DataPoint4)
		Series1.Points.Add(DataPoint5)
		Series1.Points.Add(DataPoint6)
		Series1.Points.Add(DataPoint7)
		Series1.Points.Add(DataPoint8)
		Series1.Points.Add(DataPoint9)
		Series1.Points.Add(DataPoint10)
		Series1.Points.Add(DataPoint11)
		Series1.Points.Add(DataPoint12)
		Series1.Points.Add(DataPoint13)
		Series1.Points.Add(DataPoint14)
		Series1.Points.Add(DataPoint15)
		Series1.Points.Add(DataPoint16)
		Series1.Points.Add(DataPoint17)
		Series1.Points.Add(DataPoint18)
		Series1.Points.Add(DataPoint19)
		Series1.Points.Add(DataPoint20)
		Series1.Points.Add(DataPoint21)
		Series1.Points.Add(DataPoint22)
		Series1.Points.Add(DataPoint23)
		Series1.Points.Add(DataPoint24)
		Series1.Points.Add(DataPoint25)
		Series1.Points.Add(DataPoint26)
		Series1.Points.Add(DataPoint27)
		Series1.Points.Add(DataPoint28)
		Series1.Points.Add(DataPoint29)
		Series1.Points.Add(DataPoint30)
		Series1.Points.Add(DataPoint31)
		Me.graDExportTest.Series.Add(Series1)
		Me.graDExportTest.Size = New System.Drawing.Size(665, 205)
		Me.graDExportTest.TabIndex = 32
		Me.graDExportTest.Text = "Chart2"
		Title1.Name = "Title1"
		Title1.Text = "Remission"
		Me.graDExportTest.Titles.Add(Title1)
		'
		'lstLabValues
		'
		Me.lstLabValues.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
				Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lstLabValues.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
		Me.lstLabValues.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstLabValues.FullRowSelect = True
		Me.lstLabValues.GridLines = True
		Me.lstLabValues.HideSelection = False
		Me.lstLabValues.Location = New System.Drawing.Point(221, 17)
		Me.lstLabValues.Margin = New System.Windows.Forms.Padding(4)
		Me.lstLabValues.MultiSelect = False
		Me.lstLabValues.Name = "lstLabValues"
		Me.lstLabValues.Scrollable = False
		Me.lstLabValues.Size = New System.Drawing.Size(260, 57)
		Me.lstLabValues.TabIndex = 1
		Me.lstLabValues.UseCompatibleStateImageBehavior = False
		Me.lstLabValues.View = System.Windows.Forms.View.Details
		'
		'ColumnHeader1
		'
		Me.ColumnHeader1.Text = "L"
		Me.ColumnHeader1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.ColumnHeader1.Width = 85
		'
		'ColumnHeader2
		'
		Me.ColumnHeader2.Text = "a"
		Me.ColumnHeader2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.ColumnHeader2.Width = 85
		'
		'ColumnHeader3
		'
		Me.ColumnHeader3.Text = "b"
		Me.ColumnHeader3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.ColumnHeader3.Width = 85
		'
		'frmMain
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(774, 402)
		Me.Controls.Add(Me.sbStatus)
		Me.Controls.Add(Me.tabDensService)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Location = New System.Drawing.Point(8, 30)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MinimumSize = New System.Drawing.Size(790, 440)
		Me.Name = "frmMain"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "DENS Connect"
		Me.sbStatus.ResumeLayout(False)
		Me.sbStatus.PerformLayout()
		Me.tabExport.ResumeLayout(False)
		Me.m_grpExportSettings.ResumeLayout(False)
		Me.m_grpMeasvals.ResumeLayout(False)
		Me.tabDevice.ResumeLayout(False)
		Me.GroupBox6.ResumeLayout(False)
		Me.GroupBox6.PerformLayout()
		Me.m_grpBeep.ResumeLayout(False)
		Me.m_grpBeep.PerformLayout()
		Me.tabDensService.ResumeLayout(False)
		Me.tabAdvanced.ResumeLayout(False)
		Me.m_grpColorimetric.ResumeLayout(False)
		CType(Me.graDExportTest, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents cdl_DIALOGSave As System.Windows.Forms.SaveFileDialog
	Friend WithEvents sbStatus As System.Windows.Forms.StatusStrip
	Friend WithEvents stConnectionStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tmrRepeatability As System.Windows.Forms.Timer
    Friend WithEvents tabExport As System.Windows.Forms.TabPage
    Friend WithEvents lstvDExportTest As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader54 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader55 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader56 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader57 As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtResults As DensService.ExtendedTextBox
    Friend WithEvents tabDevice As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents m_grpBeep As System.Windows.Forms.GroupBox
	Friend WithEvents rbBeepOn As System.Windows.Forms.RadioButton
	Friend WithEvents rbBeepOff As System.Windows.Forms.RadioButton
	Public WithEvents cmdFirmwareUpdate As System.Windows.Forms.Button
    Friend WithEvents m_lblFirmwareDate As System.Windows.Forms.Label
	Friend WithEvents m_lblFirmwareVersion As System.Windows.Forms.Label
	Friend WithEvents m_lblSerialNo As System.Windows.Forms.Label
    Friend WithEvents tabDensService As System.Windows.Forms.TabControl
    Friend WithEvents sbProgressbar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents txtSerialNo As DensService.ExtendedTextBox
	Friend WithEvents txtFirmwareVersion As DensService.ExtendedTextBox
	Friend WithEvents txtFirmwareDate As DensService.ExtendedTextBox
    Friend WithEvents txtDeviceType As DensService.ExtendedTextBox
    Friend WithEvents m_lblDeviceType As System.Windows.Forms.Label
    Friend WithEvents m_grpExportSettings As System.Windows.Forms.GroupBox
    Friend WithEvents m_grpMeasvals As System.Windows.Forms.GroupBox
    Friend WithEvents m_lblBeep As System.Windows.Forms.Label
    Friend WithEvents m_cboMeasurementSep As System.Windows.Forms.ComboBox
    Friend WithEvents m_cboDecimalSep As System.Windows.Forms.ComboBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents m_lblDecimalSep As System.Windows.Forms.Label
    Friend WithEvents tabAdvanced As System.Windows.Forms.TabPage
    Friend WithEvents m_grpColorimetric As System.Windows.Forms.GroupBox
    Friend WithEvents graDExportTest As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents lstLabValues As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnResetSlope As System.Windows.Forms.Button
    Friend WithEvents lblSlopeT As System.Windows.Forms.Label
    Friend WithEvents lblSlopeCMYK As System.Windows.Forms.Label
    Friend WithEvents txtSlopeT As DensService.ExtendedTextBox
    Friend WithEvents txtSlopeK As DensService.ExtendedTextBox
    Friend WithEvents txtSlopeY As DensService.ExtendedTextBox
    Friend WithEvents txtSlopeM As DensService.ExtendedTextBox
    Friend WithEvents txtSlopeC As DensService.ExtendedTextBox
    Friend WithEvents lblK As System.Windows.Forms.Label
    Friend WithEvents lblY As System.Windows.Forms.Label
    Friend WithEvents lblM As System.Windows.Forms.Label
    Friend WithEvents lblC As System.Windows.Forms.Label
    Friend WithEvents txtHardwareVersion As DensService.ExtendedTextBox
    Friend WithEvents m_lblHardwareVersion As System.Windows.Forms.Label

#End Region
End Class
