<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
      Me.components = New System.ComponentModel.Container()
      Dim ChartArea2 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
      Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
      Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
      Dim ChartArea4 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
      Dim Legend4 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
      Dim Series4 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
      Me.ComboPortList = New System.Windows.Forms.ComboBox()
      Me.Label1 = New System.Windows.Forms.Label()
      Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
      Me.DeviceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.LoadTemplateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.ConnectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.ApplicationProfileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.LoadToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
      Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
      Me.CommsTraceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.DevelopmentToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.AboutToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.SAMBAToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.FirmwareUpdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.TraceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.TemplateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.LoadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
      Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
      Me.TabControl1 = New System.Windows.Forms.TabControl()
      Me.TabPageDevice = New System.Windows.Forms.TabPage()
      Me.ButtonDefaults = New System.Windows.Forms.Button()
      Me.ButtonWriteConfig = New System.Windows.Forms.Button()
      Me.ButtonPersist = New System.Windows.Forms.Button()
      Me.ButtonSaveConfig = New System.Windows.Forms.Button()
      Me.ButtonReadAllConfig = New System.Windows.Forms.Button()
      Me.LabelJsconVersion = New System.Windows.Forms.Label()
      Me.ButtonLoadConfig = New System.Windows.Forms.Button()
      Me.ButtonConnect = New System.Windows.Forms.Button()
      Me.Panel1 = New System.Windows.Forms.Panel()
      Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
      Me.LabelFocus = New System.Windows.Forms.Label()
      Me.TreeView1 = New System.Windows.Forms.TreeView()
      Me.CheckBoxOnline = New System.Windows.Forms.CheckBox()
      Me.Label73 = New System.Windows.Forms.Label()
      Me.TabLog = New System.Windows.Forms.TabPage()
      Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
      Me.TextBox19 = New System.Windows.Forms.TextBox()
      Me.Label72 = New System.Windows.Forms.Label()
      Me.TextBox18 = New System.Windows.Forms.TextBox()
      Me.Label71 = New System.Windows.Forms.Label()
      Me.TextBox17 = New System.Windows.Forms.TextBox()
      Me.TextBox16 = New System.Windows.Forms.TextBox()
      Me.TextBox15 = New System.Windows.Forms.TextBox()
      Me.Label70 = New System.Windows.Forms.Label()
      Me.Label68 = New System.Windows.Forms.Label()
      Me.Label69 = New System.Windows.Forms.Label()
      Me.NumericUpDown3 = New System.Windows.Forms.NumericUpDown()
      Me.Label67 = New System.Windows.Forms.Label()
      Me.Button19 = New System.Windows.Forms.Button()
      Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown()
      Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
      Me.Label65 = New System.Windows.Forms.Label()
      Me.Label66 = New System.Windows.Forms.Label()
      Me.Chart2 = New System.Windows.Forms.DataVisualization.Charting.Chart()
      Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
      Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
      Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
      Me.TimerSettle = New System.Windows.Forms.Timer(Me.components)
      Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
      Me.TimerPoll = New System.Windows.Forms.Timer(Me.components)
      Me.Label2 = New System.Windows.Forms.Label()
      Me.EditboxSlaveAddress = New System.Windows.Forms.NumericUpDown()
      Me.Label3 = New System.Windows.Forms.Label()
      Me.ComboBoxBaud = New System.Windows.Forms.ComboBox()
      Me.Label4 = New System.Windows.Forms.Label()
      Me.ComboBoxParity = New System.Windows.Forms.ComboBox()
      Me.ComboBoxStopbits = New System.Windows.Forms.ComboBox()
      Me.Label5 = New System.Windows.Forms.Label()
      Me.TimerConnect = New System.Windows.Forms.Timer(Me.components)
      Me.LabelProductType = New System.Windows.Forms.Label()
      Me.MenuStrip1.SuspendLayout()
      Me.TabControl1.SuspendLayout()
      Me.TabPageDevice.SuspendLayout()
      Me.Panel1.SuspendLayout()
      Me.TabLog.SuspendLayout()
      CType(Me.Chart1,System.ComponentModel.ISupportInitialize).BeginInit
      CType(Me.NumericUpDown3,System.ComponentModel.ISupportInitialize).BeginInit
      CType(Me.NumericUpDown2,System.ComponentModel.ISupportInitialize).BeginInit
      CType(Me.NumericUpDown1,System.ComponentModel.ISupportInitialize).BeginInit
      CType(Me.Chart2,System.ComponentModel.ISupportInitialize).BeginInit
      CType(Me.EditboxSlaveAddress,System.ComponentModel.ISupportInitialize).BeginInit
      Me.SuspendLayout
      '
      'ComboPortList
      '
      Me.ComboPortList.FormattingEnabled = true
      Me.ComboPortList.Location = New System.Drawing.Point(474, 536)
      Me.ComboPortList.Name = "ComboPortList"
      Me.ComboPortList.Size = New System.Drawing.Size(67, 21)
      Me.ComboPortList.TabIndex = 0
      Me.ComboPortList.TabStop = false
      '
      'Label1
      '
      Me.Label1.AutoSize = true
      Me.Label1.Location = New System.Drawing.Point(473, 520)
      Me.Label1.Name = "Label1"
      Me.Label1.Size = New System.Drawing.Size(53, 13)
      Me.Label1.TabIndex = 1
      Me.Label1.Text = "COM Port"
      '
      'MenuStrip1
      '
      Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeviceToolStripMenuItem, Me.ToolsToolStripMenuItem1, Me.AboutToolStripMenuItem1})
      Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
      Me.MenuStrip1.Name = "MenuStrip1"
      Me.MenuStrip1.Size = New System.Drawing.Size(878, 24)
      Me.MenuStrip1.TabIndex = 4
      Me.MenuStrip1.Text = "MenuStrip1"
      '
      'DeviceToolStripMenuItem
      '
      Me.DeviceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LoadTemplateToolStripMenuItem, Me.ConnectToolStripMenuItem, Me.ApplicationProfileToolStripMenuItem})
      Me.DeviceToolStripMenuItem.Name = "DeviceToolStripMenuItem"
      Me.DeviceToolStripMenuItem.Size = New System.Drawing.Size(54, 20)
      Me.DeviceToolStripMenuItem.Text = "Device"
      '
      'LoadTemplateToolStripMenuItem
      '
      Me.LoadTemplateToolStripMenuItem.Name = "LoadTemplateToolStripMenuItem"
      Me.LoadTemplateToolStripMenuItem.Size = New System.Drawing.Size(226, 22)
      Me.LoadTemplateToolStripMenuItem.Text = "Load User Interface Template"
      Me.LoadTemplateToolStripMenuItem.Visible = false
      '
      'ConnectToolStripMenuItem
      '
      Me.ConnectToolStripMenuItem.Name = "ConnectToolStripMenuItem"
      Me.ConnectToolStripMenuItem.Size = New System.Drawing.Size(226, 22)
      Me.ConnectToolStripMenuItem.Text = "Connect"
      Me.ConnectToolStripMenuItem.Visible = false
      '
      'ApplicationProfileToolStripMenuItem
      '
      Me.ApplicationProfileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LoadToolStripMenuItem2, Me.SaveToolStripMenuItem})
      Me.ApplicationProfileToolStripMenuItem.Name = "ApplicationProfileToolStripMenuItem"
      Me.ApplicationProfileToolStripMenuItem.Size = New System.Drawing.Size(226, 22)
      Me.ApplicationProfileToolStripMenuItem.Text = "Application Profile"
      '
      'LoadToolStripMenuItem2
      '
      Me.LoadToolStripMenuItem2.Name = "LoadToolStripMenuItem2"
      Me.LoadToolStripMenuItem2.Size = New System.Drawing.Size(164, 22)
      Me.LoadToolStripMenuItem2.Text = "Load Application"
      '
      'SaveToolStripMenuItem
      '
      Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
      Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
      Me.SaveToolStripMenuItem.Text = "Save Application"
      '
      'ToolsToolStripMenuItem1
      '
      Me.ToolsToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CommsTraceToolStripMenuItem, Me.DevelopmentToolsToolStripMenuItem})
      Me.ToolsToolStripMenuItem1.Name = "ToolsToolStripMenuItem1"
      Me.ToolsToolStripMenuItem1.Size = New System.Drawing.Size(46, 20)
      Me.ToolsToolStripMenuItem1.Text = "Tools"
      '
      'CommsTraceToolStripMenuItem
      '
      Me.CommsTraceToolStripMenuItem.Name = "CommsTraceToolStripMenuItem"
      Me.CommsTraceToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
      Me.CommsTraceToolStripMenuItem.Text = "Comms Trace"
      '
      'DevelopmentToolsToolStripMenuItem
      '
      Me.DevelopmentToolsToolStripMenuItem.Name = "DevelopmentToolsToolStripMenuItem"
      Me.DevelopmentToolsToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
      Me.DevelopmentToolsToolStripMenuItem.Text = "Development Tools"
      Me.DevelopmentToolsToolStripMenuItem.Visible = false
      '
      'AboutToolStripMenuItem1
      '
      Me.AboutToolStripMenuItem1.Name = "AboutToolStripMenuItem1"
      Me.AboutToolStripMenuItem1.Size = New System.Drawing.Size(52, 20)
      Me.AboutToolStripMenuItem1.Text = "About"
      '
      'ToolsToolStripMenuItem
      '
      Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SAMBAToolStripMenuItem, Me.FirmwareUpdateToolStripMenuItem, Me.TraceToolStripMenuItem})
      Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
      Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
      Me.ToolsToolStripMenuItem.Text = "Tools"
      '
      'SAMBAToolStripMenuItem
      '
      Me.SAMBAToolStripMenuItem.Name = "SAMBAToolStripMenuItem"
      Me.SAMBAToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
      Me.SAMBAToolStripMenuItem.Text = "SAMBA"
      '
      'FirmwareUpdateToolStripMenuItem
      '
      Me.FirmwareUpdateToolStripMenuItem.Name = "FirmwareUpdateToolStripMenuItem"
      Me.FirmwareUpdateToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
      Me.FirmwareUpdateToolStripMenuItem.Text = "Firmware Update"
      '
      'TraceToolStripMenuItem
      '
      Me.TraceToolStripMenuItem.Name = "TraceToolStripMenuItem"
      Me.TraceToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
      Me.TraceToolStripMenuItem.Text = "Comms Trace"
      '
      'TemplateToolStripMenuItem
      '
      Me.TemplateToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LoadToolStripMenuItem})
      Me.TemplateToolStripMenuItem.Name = "TemplateToolStripMenuItem"
      Me.TemplateToolStripMenuItem.Size = New System.Drawing.Size(67, 20)
      Me.TemplateToolStripMenuItem.Text = "Template"
      '
      'LoadToolStripMenuItem
      '
      Me.LoadToolStripMenuItem.Name = "LoadToolStripMenuItem"
      Me.LoadToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
      Me.LoadToolStripMenuItem.Text = "Load"
      '
      'AboutToolStripMenuItem
      '
      Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
      Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(52, 20)
      Me.AboutToolStripMenuItem.Text = "About"
      '
      'OpenFileDialog1
      '
      Me.OpenFileDialog1.FileName = "OpenFileDialog1"
      '
      'Timer1
      '
      Me.Timer1.Enabled = true
      '
      'TabControl1
      '
      Me.TabControl1.Controls.Add(Me.TabPageDevice)
      Me.TabControl1.Controls.Add(Me.TabLog)
      Me.TabControl1.Location = New System.Drawing.Point(16, 24)
      Me.TabControl1.Name = "TabControl1"
      Me.TabControl1.SelectedIndex = 0
      Me.TabControl1.Size = New System.Drawing.Size(850, 493)
      Me.TabControl1.TabIndex = 0
      '
      'TabPageDevice
      '
      Me.TabPageDevice.Controls.Add(Me.LabelProductType)
      Me.TabPageDevice.Controls.Add(Me.ButtonDefaults)
      Me.TabPageDevice.Controls.Add(Me.ButtonWriteConfig)
      Me.TabPageDevice.Controls.Add(Me.ButtonPersist)
      Me.TabPageDevice.Controls.Add(Me.ButtonSaveConfig)
      Me.TabPageDevice.Controls.Add(Me.ButtonReadAllConfig)
      Me.TabPageDevice.Controls.Add(Me.LabelJsconVersion)
      Me.TabPageDevice.Controls.Add(Me.ButtonLoadConfig)
      Me.TabPageDevice.Controls.Add(Me.ButtonConnect)
      Me.TabPageDevice.Controls.Add(Me.Panel1)
      Me.TabPageDevice.Controls.Add(Me.LabelFocus)
      Me.TabPageDevice.Controls.Add(Me.TreeView1)
      Me.TabPageDevice.Controls.Add(Me.CheckBoxOnline)
      Me.TabPageDevice.Controls.Add(Me.Label73)
      Me.TabPageDevice.Location = New System.Drawing.Point(4, 22)
      Me.TabPageDevice.Name = "TabPageDevice"
      Me.TabPageDevice.Size = New System.Drawing.Size(842, 467)
      Me.TabPageDevice.TabIndex = 8
      Me.TabPageDevice.Text = "Device Configuration"
      Me.TabPageDevice.UseVisualStyleBackColor = true
      '
      'ButtonDefaults
      '
      Me.ButtonDefaults.Location = New System.Drawing.Point(15, 109)
      Me.ButtonDefaults.Name = "ButtonDefaults"
      Me.ButtonDefaults.Size = New System.Drawing.Size(108, 24)
      Me.ButtonDefaults.TabIndex = 9
      Me.ButtonDefaults.Text = "Factory Defaults"
      Me.ButtonDefaults.UseVisualStyleBackColor = true
      '
      'ButtonWriteConfig
      '
      Me.ButtonWriteConfig.Location = New System.Drawing.Point(15, 315)
      Me.ButtonWriteConfig.Name = "ButtonWriteConfig"
      Me.ButtonWriteConfig.Size = New System.Drawing.Size(108, 24)
      Me.ButtonWriteConfig.TabIndex = 3
      Me.ButtonWriteConfig.TabStop = false
      Me.ButtonWriteConfig.Text = "Write All Settings"
      Me.ToolTip1.SetToolTip(Me.ButtonWriteConfig, "Download complete configuration to device.")
      Me.ButtonWriteConfig.UseVisualStyleBackColor = true
      Me.ButtonWriteConfig.Visible = false
      '
      'ButtonPersist
      '
      Me.ButtonPersist.Location = New System.Drawing.Point(15, 59)
      Me.ButtonPersist.Name = "ButtonPersist"
      Me.ButtonPersist.Size = New System.Drawing.Size(108, 25)
      Me.ButtonPersist.TabIndex = 8
      Me.ButtonPersist.Text = "Apply Changes"
      Me.ToolTip1.SetToolTip(Me.ButtonPersist, "Write settings to nonvolatile memory and restart device.")
      Me.ButtonPersist.UseVisualStyleBackColor = true
      '
      'ButtonSaveConfig
      '
      Me.ButtonSaveConfig.Location = New System.Drawing.Point(15, 167)
      Me.ButtonSaveConfig.Name = "ButtonSaveConfig"
      Me.ButtonSaveConfig.Size = New System.Drawing.Size(108, 23)
      Me.ButtonSaveConfig.TabIndex = 5
      Me.ButtonSaveConfig.TabStop = false
      Me.ButtonSaveConfig.Text = "Save Application"
      Me.ToolTip1.SetToolTip(Me.ButtonSaveConfig, "Read device settings and save to file.")
      Me.ButtonSaveConfig.UseVisualStyleBackColor = true
      '
      'ButtonReadAllConfig
      '
      Me.ButtonReadAllConfig.Location = New System.Drawing.Point(15, 345)
      Me.ButtonReadAllConfig.Name = "ButtonReadAllConfig"
      Me.ButtonReadAllConfig.Size = New System.Drawing.Size(108, 23)
      Me.ButtonReadAllConfig.TabIndex = 2
      Me.ButtonReadAllConfig.TabStop = false
      Me.ButtonReadAllConfig.Text = "Read All Settings"
      Me.ToolTip1.SetToolTip(Me.ButtonReadAllConfig, "Upload complete configuration from device.")
      Me.ButtonReadAllConfig.UseVisualStyleBackColor = true
      Me.ButtonReadAllConfig.Visible = false
      '
      'LabelJsconVersion
      '
      Me.LabelJsconVersion.Location = New System.Drawing.Point(279, 443)
      Me.LabelJsconVersion.Name = "LabelJsconVersion"
      Me.LabelJsconVersion.Size = New System.Drawing.Size(150, 14)
      Me.LabelJsconVersion.TabIndex = 18
      Me.LabelJsconVersion.TextAlign = System.Drawing.ContentAlignment.TopRight
      '
      'ButtonLoadConfig
      '
      Me.ButtonLoadConfig.Location = New System.Drawing.Point(15, 139)
      Me.ButtonLoadConfig.Name = "ButtonLoadConfig"
      Me.ButtonLoadConfig.Size = New System.Drawing.Size(108, 22)
      Me.ButtonLoadConfig.TabIndex = 4
      Me.ButtonLoadConfig.TabStop = false
      Me.ButtonLoadConfig.Text = "Load Application"
      Me.ToolTip1.SetToolTip(Me.ButtonLoadConfig, "Load application file and send to device.")
      Me.ButtonLoadConfig.UseVisualStyleBackColor = true
      '
      'ButtonConnect
      '
      Me.ButtonConnect.Location = New System.Drawing.Point(15, 374)
      Me.ButtonConnect.Name = "ButtonConnect"
      Me.ButtonConnect.Size = New System.Drawing.Size(108, 25)
      Me.ButtonConnect.TabIndex = 7
      Me.ButtonConnect.Text = "Connect"
      Me.ButtonConnect.UseVisualStyleBackColor = true
      Me.ButtonConnect.Visible = false
      '
      'Panel1
      '
      Me.Panel1.BackColor = System.Drawing.Color.MistyRose
      Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.Panel1.Controls.Add(Me.TableLayoutPanel1)
      Me.Panel1.Location = New System.Drawing.Point(435, 20)
      Me.Panel1.Name = "Panel1"
      Me.Panel1.Size = New System.Drawing.Size(404, 444)
      Me.Panel1.TabIndex = 6
      '
      'TableLayoutPanel1
      '
      Me.TableLayoutPanel1.AutoSize = true
      Me.TableLayoutPanel1.ColumnCount = 2
      Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
      Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
      Me.TableLayoutPanel1.Location = New System.Drawing.Point(10, 16)
      Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(10, 3, 10, 3)
      Me.TableLayoutPanel1.MaximumSize = New System.Drawing.Size(0, 420)
      Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
      Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(0, 0, 25, 0)
      Me.TableLayoutPanel1.RowCount = 1
      Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
      Me.TableLayoutPanel1.Size = New System.Drawing.Size(25, 403)
      Me.TableLayoutPanel1.TabIndex = 3
      '
      'LabelFocus
      '
      Me.LabelFocus.AutoSize = true
      Me.LabelFocus.Location = New System.Drawing.Point(18, 380)
      Me.LabelFocus.Name = "LabelFocus"
      Me.LabelFocus.Size = New System.Drawing.Size(0, 13)
      Me.LabelFocus.TabIndex = 5
      '
      'TreeView1
      '
      Me.TreeView1.BackColor = System.Drawing.Color.MistyRose
      Me.TreeView1.Location = New System.Drawing.Point(135, 20)
      Me.TreeView1.Name = "TreeView1"
      Me.TreeView1.Size = New System.Drawing.Size(294, 420)
      Me.TreeView1.TabIndex = 0
      Me.TreeView1.TabStop = false
      '
      'CheckBoxOnline
      '
      Me.CheckBoxOnline.AutoSize = true
      Me.CheckBoxOnline.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
      Me.CheckBoxOnline.ForeColor = System.Drawing.Color.Red
      Me.CheckBoxOnline.Location = New System.Drawing.Point(15, 20)
      Me.CheckBoxOnline.Name = "CheckBoxOnline"
      Me.CheckBoxOnline.Size = New System.Drawing.Size(75, 22)
      Me.CheckBoxOnline.TabIndex = 9
      Me.CheckBoxOnline.TabStop = false
      Me.CheckBoxOnline.Text = "Online"
      Me.CheckBoxOnline.UseVisualStyleBackColor = true
      '
      'Label73
      '
      Me.Label73.AutoSize = true
      Me.Label73.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
      Me.Label73.Location = New System.Drawing.Point(132, 4)
      Me.Label73.Name = "Label73"
      Me.Label73.Size = New System.Drawing.Size(506, 13)
      Me.Label73.TabIndex = 19
      Me.Label73.Text = "Note: Not all parameters shown may be relevant to your application. Please refer "& _ 
    "to the Product Datasheet"
      '
      'TabLog
      '
      Me.TabLog.Controls.Add(Me.Chart1)
      Me.TabLog.Controls.Add(Me.TextBox19)
      Me.TabLog.Controls.Add(Me.Label72)
      Me.TabLog.Controls.Add(Me.TextBox18)
      Me.TabLog.Controls.Add(Me.Label71)
      Me.TabLog.Controls.Add(Me.TextBox17)
      Me.TabLog.Controls.Add(Me.TextBox16)
      Me.TabLog.Controls.Add(Me.TextBox15)
      Me.TabLog.Controls.Add(Me.Label70)
      Me.TabLog.Controls.Add(Me.Label68)
      Me.TabLog.Controls.Add(Me.Label69)
      Me.TabLog.Controls.Add(Me.NumericUpDown3)
      Me.TabLog.Controls.Add(Me.Label67)
      Me.TabLog.Controls.Add(Me.Button19)
      Me.TabLog.Controls.Add(Me.NumericUpDown2)
      Me.TabLog.Controls.Add(Me.NumericUpDown1)
      Me.TabLog.Controls.Add(Me.Label65)
      Me.TabLog.Controls.Add(Me.Label66)
      Me.TabLog.Controls.Add(Me.Chart2)
      Me.TabLog.Location = New System.Drawing.Point(4, 22)
      Me.TabLog.Name = "TabLog"
      Me.TabLog.Size = New System.Drawing.Size(842, 467)
      Me.TabLog.TabIndex = 9
      Me.TabLog.Text = "Log"
      Me.TabLog.UseVisualStyleBackColor = true
      '
      'Chart1
      '
      ChartArea2.Name = "ChartArea1"
      Me.Chart1.ChartAreas.Add(ChartArea2)
      Legend1.Name = "Legend1"
      Me.Chart1.Legends.Add(Legend1)
      Me.Chart1.Location = New System.Drawing.Point(154, 60)
      Me.Chart1.Name = "Chart1"
      Series1.ChartArea = "ChartArea1"
      Series1.Legend = "Legend1"
      Series1.Name = "Series1"
      Me.Chart1.Series.Add(Series1)
      Me.Chart1.Size = New System.Drawing.Size(8, 8)
      Me.Chart1.TabIndex = 59
      Me.Chart1.Text = "Chart1"
      '
      'TextBox19
      '
      Me.TextBox19.Location = New System.Drawing.Point(532, 49)
      Me.TextBox19.Name = "TextBox19"
      Me.TextBox19.ReadOnly = true
      Me.TextBox19.Size = New System.Drawing.Size(100, 20)
      Me.TextBox19.TabIndex = 58
      '
      'Label72
      '
      Me.Label72.AutoSize = true
      Me.Label72.Location = New System.Drawing.Point(471, 50)
      Me.Label72.Name = "Label72"
      Me.Label72.Size = New System.Drawing.Size(55, 13)
      Me.Label72.TabIndex = 57
      Me.Label72.Text = "Poll Count"
      Me.Label72.TextAlign = System.Drawing.ContentAlignment.MiddleRight
      '
      'TextBox18
      '
      Me.TextBox18.Location = New System.Drawing.Point(532, 23)
      Me.TextBox18.Name = "TextBox18"
      Me.TextBox18.ReadOnly = true
      Me.TextBox18.Size = New System.Drawing.Size(100, 20)
      Me.TextBox18.TabIndex = 56
      '
      'Label71
      '
      Me.Label71.AutoSize = true
      Me.Label71.Location = New System.Drawing.Point(424, 23)
      Me.Label71.Name = "Label71"
      Me.Label71.Size = New System.Drawing.Size(102, 13)
      Me.Label71.TabIndex = 55
      Me.Label71.Text = "Out of Range Count"
      '
      'TextBox17
      '
      Me.TextBox17.Location = New System.Drawing.Point(312, 73)
      Me.TextBox17.Name = "TextBox17"
      Me.TextBox17.ReadOnly = true
      Me.TextBox17.Size = New System.Drawing.Size(100, 20)
      Me.TextBox17.TabIndex = 54
      '
      'TextBox16
      '
      Me.TextBox16.Location = New System.Drawing.Point(312, 47)
      Me.TextBox16.Name = "TextBox16"
      Me.TextBox16.ReadOnly = true
      Me.TextBox16.Size = New System.Drawing.Size(100, 20)
      Me.TextBox16.TabIndex = 53
      '
      'TextBox15
      '
      Me.TextBox15.Location = New System.Drawing.Point(312, 21)
      Me.TextBox15.Name = "TextBox15"
      Me.TextBox15.ReadOnly = true
      Me.TextBox15.Size = New System.Drawing.Size(100, 20)
      Me.TextBox15.TabIndex = 52
      '
      'Label70
      '
      Me.Label70.AutoSize = true
      Me.Label70.Location = New System.Drawing.Point(272, 21)
      Me.Label70.Name = "Label70"
      Me.Label70.Size = New System.Drawing.Size(34, 13)
      Me.Label70.TabIndex = 51
      Me.Label70.Text = "Value"
      '
      'Label68
      '
      Me.Label68.AutoSize = true
      Me.Label68.Location = New System.Drawing.Point(272, 72)
      Me.Label68.Name = "Label68"
      Me.Label68.Size = New System.Drawing.Size(27, 13)
      Me.Label68.TabIndex = 50
      Me.Label68.Text = "Max"
      '
      'Label69
      '
      Me.Label69.AutoSize = true
      Me.Label69.Location = New System.Drawing.Point(272, 47)
      Me.Label69.Name = "Label69"
      Me.Label69.Size = New System.Drawing.Size(24, 13)
      Me.Label69.TabIndex = 49
      Me.Label69.Text = "Min"
      '
      'NumericUpDown3
      '
      Me.NumericUpDown3.Location = New System.Drawing.Point(112, 72)
      Me.NumericUpDown3.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
      Me.NumericUpDown3.Name = "NumericUpDown3"
      Me.NumericUpDown3.Size = New System.Drawing.Size(120, 20)
      Me.NumericUpDown3.TabIndex = 48
      Me.NumericUpDown3.Value = New Decimal(New Integer() {400, 0, 0, 0})
      '
      'Label67
      '
      Me.Label67.AutoSize = true
      Me.Label67.Location = New System.Drawing.Point(68, 73)
      Me.Label67.Name = "Label67"
      Me.Label67.Size = New System.Drawing.Size(37, 13)
      Me.Label67.TabIndex = 47
      Me.Label67.Text = "Param"
      '
      'Button19
      '
      Me.Button19.Location = New System.Drawing.Point(71, 109)
      Me.Button19.Name = "Button19"
      Me.Button19.Size = New System.Drawing.Size(75, 23)
      Me.Button19.TabIndex = 46
      Me.Button19.Text = "Go"
      Me.Button19.UseVisualStyleBackColor = true
      '
      'NumericUpDown2
      '
      Me.NumericUpDown2.Location = New System.Drawing.Point(112, 46)
      Me.NumericUpDown2.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
      Me.NumericUpDown2.Name = "NumericUpDown2"
      Me.NumericUpDown2.Size = New System.Drawing.Size(120, 20)
      Me.NumericUpDown2.TabIndex = 45
      Me.NumericUpDown2.Value = New Decimal(New Integer() {1000, 0, 0, 0})
      '
      'NumericUpDown1
      '
      Me.NumericUpDown1.Location = New System.Drawing.Point(112, 20)
      Me.NumericUpDown1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
      Me.NumericUpDown1.Name = "NumericUpDown1"
      Me.NumericUpDown1.Size = New System.Drawing.Size(120, 20)
      Me.NumericUpDown1.TabIndex = 44
      '
      'Label65
      '
      Me.Label65.AutoSize = true
      Me.Label65.Location = New System.Drawing.Point(68, 47)
      Me.Label65.Name = "Label65"
      Me.Label65.Size = New System.Drawing.Size(27, 13)
      Me.Label65.TabIndex = 43
      Me.Label65.Text = "Max"
      '
      'Label66
      '
      Me.Label66.AutoSize = true
      Me.Label66.Location = New System.Drawing.Point(68, 22)
      Me.Label66.Name = "Label66"
      Me.Label66.Size = New System.Drawing.Size(24, 13)
      Me.Label66.TabIndex = 42
      Me.Label66.Text = "Min"
      '
      'Chart2
      '
      Me.Chart2.BorderlineColor = System.Drawing.Color.DimGray
      ChartArea4.AxisX.Interval = 10!
      ChartArea4.AxisX.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Number
      ChartArea4.AxisX.MajorGrid.LineColor = System.Drawing.Color.DarkGray
      ChartArea4.AxisX.Maximum = 500!
      ChartArea4.AxisX.Minimum = 0!
      ChartArea4.AxisY.IntervalAutoMode = System.Windows.Forms.DataVisualization.Charting.IntervalAutoMode.VariableCount
      ChartArea4.AxisY.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Number
      ChartArea4.AxisY.MajorGrid.LineColor = System.Drawing.Color.Silver
      ChartArea4.Name = "ChartArea1"
      Me.Chart2.ChartAreas.Add(ChartArea4)
      Legend4.Enabled = false
      Legend4.Name = "Legend1"
      Me.Chart2.Legends.Add(Legend4)
      Me.Chart2.Location = New System.Drawing.Point(21, 138)
      Me.Chart2.Name = "Chart2"
      Me.Chart2.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.Bright
      Series4.BorderWidth = 2
      Series4.ChartArea = "ChartArea1"
      Series4.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastPoint
      Series4.Legend = "Legend1"
      Series4.Name = "Series1"
      Series4.YValuesPerPoint = 2
      Me.Chart2.Series.Add(Series4)
      Me.Chart2.Size = New System.Drawing.Size(800, 309)
      Me.Chart2.TabIndex = 41
      Me.Chart2.Text = "Chart2"
      '
      'ProgressBar1
      '
      Me.ProgressBar1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(192,Byte),Integer), CType(CType(192,Byte),Integer))
      Me.ProgressBar1.Location = New System.Drawing.Point(16, 536)
      Me.ProgressBar1.Name = "ProgressBar1"
      Me.ProgressBar1.Size = New System.Drawing.Size(181, 10)
      Me.ProgressBar1.Step = 1
      Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
      Me.ProgressBar1.TabIndex = 8
      '
      'ColorDialog1
      '
      Me.ColorDialog1.FullOpen = true
      '
      'SaveFileDialog1
      '
      Me.SaveFileDialog1.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
      '
      'TimerSettle
      '
      Me.TimerSettle.Interval = 10
      '
      'TimerPoll
      '
      Me.TimerPoll.Interval = 500
      '
      'Label2
      '
      Me.Label2.AutoSize = true
      Me.Label2.Location = New System.Drawing.Point(789, 519)
      Me.Label2.Name = "Label2"
      Me.Label2.Size = New System.Drawing.Size(75, 13)
      Me.Label2.TabIndex = 10
      Me.Label2.Text = "Slave Address"
      '
      'EditboxSlaveAddress
      '
      Me.EditboxSlaveAddress.Location = New System.Drawing.Point(792, 536)
      Me.EditboxSlaveAddress.Maximum = New Decimal(New Integer() {247, 0, 0, 0})
      Me.EditboxSlaveAddress.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
      Me.EditboxSlaveAddress.Name = "EditboxSlaveAddress"
      Me.EditboxSlaveAddress.Size = New System.Drawing.Size(67, 20)
      Me.EditboxSlaveAddress.TabIndex = 11
      Me.EditboxSlaveAddress.Value = New Decimal(New Integer() {1, 0, 0, 0})
      '
      'Label3
      '
      Me.Label3.AutoSize = true
      Me.Label3.Location = New System.Drawing.Point(544, 519)
      Me.Label3.Name = "Label3"
      Me.Label3.Size = New System.Drawing.Size(32, 13)
      Me.Label3.TabIndex = 12
      Me.Label3.Text = "Baud"
      '
      'ComboBoxBaud
      '
      Me.ComboBoxBaud.FormattingEnabled = true
      Me.ComboBoxBaud.Items.AddRange(New Object() {"9600", "19200", "38400", "57600", "76800", "115200"})
      Me.ComboBoxBaud.Location = New System.Drawing.Point(547, 536)
      Me.ComboBoxBaud.Name = "ComboBoxBaud"
      Me.ComboBoxBaud.Size = New System.Drawing.Size(67, 21)
      Me.ComboBoxBaud.TabIndex = 13
      Me.ComboBoxBaud.TabStop = false
      '
      'Label4
      '
      Me.Label4.AutoSize = true
      Me.Label4.Location = New System.Drawing.Point(617, 520)
      Me.Label4.Name = "Label4"
      Me.Label4.Size = New System.Drawing.Size(33, 13)
      Me.Label4.TabIndex = 14
      Me.Label4.Text = "Parity"
      '
      'ComboBoxParity
      '
      Me.ComboBoxParity.FormattingEnabled = true
      Me.ComboBoxParity.Items.AddRange(New Object() {"None", "Even", "Odd"})
      Me.ComboBoxParity.Location = New System.Drawing.Point(620, 536)
      Me.ComboBoxParity.Name = "ComboBoxParity"
      Me.ComboBoxParity.Size = New System.Drawing.Size(67, 21)
      Me.ComboBoxParity.TabIndex = 15
      Me.ComboBoxParity.TabStop = false
      '
      'ComboBoxStopbits
      '
      Me.ComboBoxStopbits.FormattingEnabled = true
      Me.ComboBoxStopbits.Items.AddRange(New Object() {"1", "2"})
      Me.ComboBoxStopbits.Location = New System.Drawing.Point(693, 535)
      Me.ComboBoxStopbits.Name = "ComboBoxStopbits"
      Me.ComboBoxStopbits.Size = New System.Drawing.Size(67, 21)
      Me.ComboBoxStopbits.TabIndex = 17
      Me.ComboBoxStopbits.TabStop = false
      '
      'Label5
      '
      Me.Label5.AutoSize = true
      Me.Label5.Location = New System.Drawing.Point(690, 519)
      Me.Label5.Name = "Label5"
      Me.Label5.Size = New System.Drawing.Size(46, 13)
      Me.Label5.TabIndex = 16
      Me.Label5.Text = "StopBits"
      '
      'TimerConnect
      '
      Me.TimerConnect.Interval = 200
      '
      'LabelProductType
      '
      Me.LabelProductType.Location = New System.Drawing.Point(132, 443)
      Me.LabelProductType.Name = "LabelProductType"
      Me.LabelProductType.Size = New System.Drawing.Size(141, 14)
      Me.LabelProductType.TabIndex = 20
      Me.LabelProductType.TextAlign = System.Drawing.ContentAlignment.TopRight
      '
      'Form1
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.ClientSize = New System.Drawing.Size(878, 566)
      Me.Controls.Add(Me.ComboBoxStopbits)
      Me.Controls.Add(Me.Label5)
      Me.Controls.Add(Me.ComboBoxParity)
      Me.Controls.Add(Me.Label4)
      Me.Controls.Add(Me.ComboBoxBaud)
      Me.Controls.Add(Me.Label3)
      Me.Controls.Add(Me.EditboxSlaveAddress)
      Me.Controls.Add(Me.Label2)
      Me.Controls.Add(Me.ProgressBar1)
      Me.Controls.Add(Me.TabControl1)
      Me.Controls.Add(Me.Label1)
      Me.Controls.Add(Me.ComboPortList)
      Me.Controls.Add(Me.MenuStrip1)
      Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
      Me.MainMenuStrip = Me.MenuStrip1
      Me.Name = "Form1"
      Me.Text = "Device Configuration Tool (Modbus)"
      Me.MenuStrip1.ResumeLayout(false)
      Me.MenuStrip1.PerformLayout
      Me.TabControl1.ResumeLayout(false)
      Me.TabPageDevice.ResumeLayout(false)
      Me.TabPageDevice.PerformLayout
      Me.Panel1.ResumeLayout(false)
      Me.Panel1.PerformLayout
      Me.TabLog.ResumeLayout(false)
      Me.TabLog.PerformLayout
      CType(Me.Chart1,System.ComponentModel.ISupportInitialize).EndInit
      CType(Me.NumericUpDown3,System.ComponentModel.ISupportInitialize).EndInit
      CType(Me.NumericUpDown2,System.ComponentModel.ISupportInitialize).EndInit
      CType(Me.NumericUpDown1,System.ComponentModel.ISupportInitialize).EndInit
      CType(Me.Chart2,System.ComponentModel.ISupportInitialize).EndInit
      CType(Me.EditboxSlaveAddress,System.ComponentModel.ISupportInitialize).EndInit
      Me.ResumeLayout(false)
      Me.PerformLayout

End Sub

   Friend WithEvents ComboPortList As System.Windows.Forms.ComboBox
   Friend WithEvents Label1 As System.Windows.Forms.Label
   Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
   Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents SAMBAToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents FirmwareUpdateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
   Friend WithEvents Timer1 As System.Windows.Forms.Timer
   Friend WithEvents TraceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
   Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
   Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
   Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
   Friend WithEvents TemplateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents LoadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents TabPageDevice As System.Windows.Forms.TabPage
   Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
   Friend WithEvents TimerSettle As System.Windows.Forms.Timer
   Friend WithEvents LabelFocus As System.Windows.Forms.Label
   Friend WithEvents Panel1 As System.Windows.Forms.Panel
   Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
   Friend WithEvents ButtonReadAllConfig As System.Windows.Forms.Button
   Friend WithEvents ButtonSaveConfig As System.Windows.Forms.Button
   Friend WithEvents ButtonWriteConfig As System.Windows.Forms.Button
   Friend WithEvents ButtonLoadConfig As System.Windows.Forms.Button
   Friend WithEvents CheckBoxOnline As System.Windows.Forms.CheckBox
   Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
   Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents TimerPoll As System.Windows.Forms.Timer
   Friend WithEvents ToolsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents CommsTraceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents AboutToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
   Friend WithEvents Label2 As System.Windows.Forms.Label
   Friend WithEvents EditboxSlaveAddress As System.Windows.Forms.NumericUpDown
   Friend WithEvents Label3 As System.Windows.Forms.Label
   Friend WithEvents ComboBoxBaud As System.Windows.Forms.ComboBox
   Friend WithEvents Label4 As System.Windows.Forms.Label
   Friend WithEvents ComboBoxParity As System.Windows.Forms.ComboBox
   Friend WithEvents ComboBoxStopbits As System.Windows.Forms.ComboBox
   Friend WithEvents Label5 As System.Windows.Forms.Label
   Friend WithEvents ButtonConnect As System.Windows.Forms.Button
    Friend WithEvents TimerConnect As Timer
    Friend WithEvents LabelJsconVersion As Label
    Friend WithEvents DeviceToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ConnectToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LoadTemplateToolStripMenuItem As ToolStripMenuItem

    Friend WithEvents ApplicationProfileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LoadToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As ToolStripMenuItem

    Friend WithEvents ButtonPersist As Button
   Friend WithEvents ButtonDefaults As Button
   Friend WithEvents DevelopmentToolsToolStripMenuItem As ToolStripMenuItem
   Friend WithEvents Label73 As Label
   Friend WithEvents TabLog As TabPage
   Friend WithEvents TextBox19 As TextBox
   Friend WithEvents Label72 As Label
   Friend WithEvents TextBox18 As TextBox
   Friend WithEvents Label71 As Label
   Friend WithEvents TextBox17 As TextBox
   Friend WithEvents TextBox16 As TextBox
   Friend WithEvents TextBox15 As TextBox
   Friend WithEvents Label70 As Label
   Friend WithEvents Label68 As Label
   Friend WithEvents Label69 As Label
   Friend WithEvents NumericUpDown3 As NumericUpDown
   Friend WithEvents Label67 As Label
   Friend WithEvents Button19 As Button
   Friend WithEvents NumericUpDown2 As NumericUpDown
   Friend WithEvents NumericUpDown1 As NumericUpDown
   Friend WithEvents Label65 As Label
   Friend WithEvents Label66 As Label
   Friend WithEvents Chart2 As DataVisualization.Charting.Chart
   Friend WithEvents Chart1 As DataVisualization.Charting.Chart
   Friend WithEvents LabelProductType As Label
End Class
