Partial Class Form1
    Inherits System.Windows.Forms.Form

    '重要: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.EndToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RS232CToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BaudRateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BPS_600 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BPS_1200 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BPS_2400 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BPS_4800 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BPS_9600 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BPS_19200 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BPS_38400 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ParityToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PARITY_EVEN = New System.Windows.Forms.ToolStripMenuItem()
        Me.PARITY_ODD = New System.Windows.Forms.ToolStripMenuItem()
        Me.PARITY_NONE = New System.Windows.Forms.ToolStripMenuItem()
        Me.LengthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LENGTH_7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.LENGTH_8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComboBox_Com = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.Timer_Timeout = New System.Windows.Forms.Timer(Me.components)
        Me.Button_AutoSetting = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label_Process = New System.Windows.Forms.Label()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.Timer_Monitor = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_Blink = New System.Windows.Forms.Timer(Me.components)
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button_Undo2 = New System.Windows.Forms.Button()
        Me.Button_Change2 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button_Change = New System.Windows.Forms.Button()
        Me.Button_Start = New System.Windows.Forms.Button()
        Me.Button_Undo = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox_ID = New System.Windows.Forms.TextBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.Label_TN = New System.Windows.Forms.Label()
        Me.Label_SN = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Button_Start1 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.RadioButton_DMY = New System.Windows.Forms.RadioButton()
        Me.RadioButton_MDY = New System.Windows.Forms.RadioButton()
        Me.TextBox_Time = New System.Windows.Forms.TextBox()
        Me.RadioButton_YMD = New System.Windows.Forms.RadioButton()
        Me.TextBox_Date = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Button_Init = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.RadioButton2_User = New System.Windows.Forms.RadioButton()
        Me.RadioButton1_Standard = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.DataSet1 = New System.Data.DataSet()
        Me.DataTable1 = New System.Data.DataTable()
        Me.DataColumn1 = New System.Data.DataColumn()
        Me.DataColumn2 = New System.Data.DataColumn()
        Me.DataColumn3 = New System.Data.DataColumn()
        Me.DataColumn4 = New System.Data.DataColumn()
        Me.DataColumn5 = New System.Data.DataColumn()
        Me.DataColumn6 = New System.Data.DataColumn()
        Me.DataColumn7 = New System.Data.DataColumn()
        Me.DataColumn8 = New System.Data.DataColumn()
        Me.DataColumn9 = New System.Data.DataColumn()
        Me.DataColumn10 = New System.Data.DataColumn()
        Me.DataColumn11 = New System.Data.DataColumn()
        Me.DataColumn12 = New System.Data.DataColumn()
        Me.DataColumn13 = New System.Data.DataColumn()
        Me.DataColumn14 = New System.Data.DataColumn()
        Me.DataColumn15 = New System.Data.DataColumn()
        Me.DataColumn16 = New System.Data.DataColumn()
        Me.DataColumn17 = New System.Data.DataColumn()
        Me.DataColumn18 = New System.Data.DataColumn()
        Me.DataColumn19 = New System.Data.DataColumn()
        Me.DataColumn20 = New System.Data.DataColumn()
        Me.DataColumn21 = New System.Data.DataColumn()
        Me.DataColumn22 = New System.Data.DataColumn()
        Me.DataColumn23 = New System.Data.DataColumn()
        Me.DataColumn24 = New System.Data.DataColumn()
        Me.DataColumn25 = New System.Data.DataColumn()
        Me.DataColumn26 = New System.Data.DataColumn()
        Me.DataColumn27 = New System.Data.DataColumn()
        Me.DataColumn28 = New System.Data.DataColumn()
        Me.DataColumn29 = New System.Data.DataColumn()
        Me.DataColumn30 = New System.Data.DataColumn()
        Me.DataColumn31 = New System.Data.DataColumn()
        Me.DataColumn32 = New System.Data.DataColumn()
        Me.DataColumn33 = New System.Data.DataColumn()
        Me.DataColumn34 = New System.Data.DataColumn()
        Me.DataColumn35 = New System.Data.DataColumn()
        Me.DataColumn36 = New System.Data.DataColumn()
        Me.DataColumn37 = New System.Data.DataColumn()
        Me.DataColumn38 = New System.Data.DataColumn()
        Me.DataColumn39 = New System.Data.DataColumn()
        Me.DataColumn40 = New System.Data.DataColumn()
        Me.DataTable2 = New System.Data.DataTable()
        Me.DataColumn41 = New System.Data.DataColumn()
        Me.DataColumn43 = New System.Data.DataColumn()
        Me.DataTable3 = New System.Data.DataTable()
        Me.DataColumn42 = New System.Data.DataColumn()
        Me.BindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.DataSet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataTable1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataTable2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataTable3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.RS232CToolStripMenuItem})
        resources.ApplyResources(Me.MenuStrip1, "MenuStrip1")
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Tag = ""
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripMenuItem, Me.SaveToolStripMenuItem, Me.ToolStripSeparator1, Me.EndToolStripMenuItem})
        resources.ApplyResources(Me.FileToolStripMenuItem, "FileToolStripMenuItem")
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        resources.ApplyResources(Me.OpenToolStripMenuItem, "OpenToolStripMenuItem")
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        resources.ApplyResources(Me.SaveToolStripMenuItem, "SaveToolStripMenuItem")
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'EndToolStripMenuItem
        '
        Me.EndToolStripMenuItem.Name = "EndToolStripMenuItem"
        resources.ApplyResources(Me.EndToolStripMenuItem, "EndToolStripMenuItem")
        '
        'RS232CToolStripMenuItem
        '
        Me.RS232CToolStripMenuItem.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.RS232CToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BaudRateToolStripMenuItem, Me.ParityToolStripMenuItem, Me.LengthToolStripMenuItem})
        resources.ApplyResources(Me.RS232CToolStripMenuItem, "RS232CToolStripMenuItem")
        Me.RS232CToolStripMenuItem.Name = "RS232CToolStripMenuItem"
        '
        'BaudRateToolStripMenuItem
        '
        Me.BaudRateToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BPS_600, Me.BPS_1200, Me.BPS_2400, Me.BPS_4800, Me.BPS_9600, Me.BPS_19200, Me.BPS_38400})
        Me.BaudRateToolStripMenuItem.Name = "BaudRateToolStripMenuItem"
        resources.ApplyResources(Me.BaudRateToolStripMenuItem, "BaudRateToolStripMenuItem")
        '
        'BPS_600
        '
        Me.BPS_600.CheckOnClick = True
        Me.BPS_600.Name = "BPS_600"
        resources.ApplyResources(Me.BPS_600, "BPS_600")
        '
        'BPS_1200
        '
        Me.BPS_1200.CheckOnClick = True
        Me.BPS_1200.Name = "BPS_1200"
        resources.ApplyResources(Me.BPS_1200, "BPS_1200")
        '
        'BPS_2400
        '
        Me.BPS_2400.Checked = True
        Me.BPS_2400.CheckOnClick = True
        Me.BPS_2400.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BPS_2400.Name = "BPS_2400"
        resources.ApplyResources(Me.BPS_2400, "BPS_2400")
        '
        'BPS_4800
        '
        Me.BPS_4800.CheckOnClick = True
        Me.BPS_4800.Name = "BPS_4800"
        resources.ApplyResources(Me.BPS_4800, "BPS_4800")
        '
        'BPS_9600
        '
        Me.BPS_9600.CheckOnClick = True
        Me.BPS_9600.Name = "BPS_9600"
        resources.ApplyResources(Me.BPS_9600, "BPS_9600")
        '
        'BPS_19200
        '
        Me.BPS_19200.CheckOnClick = True
        Me.BPS_19200.Name = "BPS_19200"
        resources.ApplyResources(Me.BPS_19200, "BPS_19200")
        '
        'BPS_38400
        '
        Me.BPS_38400.Name = "BPS_38400"
        resources.ApplyResources(Me.BPS_38400, "BPS_38400")
        '
        'ParityToolStripMenuItem
        '
        Me.ParityToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PARITY_EVEN, Me.PARITY_ODD, Me.PARITY_NONE})
        Me.ParityToolStripMenuItem.Name = "ParityToolStripMenuItem"
        resources.ApplyResources(Me.ParityToolStripMenuItem, "ParityToolStripMenuItem")
        '
        'PARITY_EVEN
        '
        Me.PARITY_EVEN.Checked = True
        Me.PARITY_EVEN.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PARITY_EVEN.Name = "PARITY_EVEN"
        resources.ApplyResources(Me.PARITY_EVEN, "PARITY_EVEN")
        '
        'PARITY_ODD
        '
        Me.PARITY_ODD.Name = "PARITY_ODD"
        resources.ApplyResources(Me.PARITY_ODD, "PARITY_ODD")
        '
        'PARITY_NONE
        '
        Me.PARITY_NONE.Name = "PARITY_NONE"
        resources.ApplyResources(Me.PARITY_NONE, "PARITY_NONE")
        '
        'LengthToolStripMenuItem
        '
        Me.LengthToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LENGTH_7, Me.LENGTH_8})
        Me.LengthToolStripMenuItem.Name = "LengthToolStripMenuItem"
        resources.ApplyResources(Me.LengthToolStripMenuItem, "LengthToolStripMenuItem")
        '
        'LENGTH_7
        '
        Me.LENGTH_7.Checked = True
        Me.LENGTH_7.CheckState = System.Windows.Forms.CheckState.Checked
        Me.LENGTH_7.Name = "LENGTH_7"
        resources.ApplyResources(Me.LENGTH_7, "LENGTH_7")
        '
        'LENGTH_8
        '
        Me.LENGTH_8.Name = "LENGTH_8"
        resources.ApplyResources(Me.LENGTH_8, "LENGTH_8")
        '
        'ComboBox_Com
        '
        Me.ComboBox_Com.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ComboBox_Com.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBox_Com, "ComboBox_Com")
        Me.ComboBox_Com.Name = "ComboBox_Com"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'SerialPort1
        '
        Me.SerialPort1.BaudRate = 2400
        Me.SerialPort1.DataBits = 7
        Me.SerialPort1.Parity = System.IO.Ports.Parity.Even
        Me.SerialPort1.ReadBufferSize = 8192
        '
        'Timer_Timeout
        '
        Me.Timer_Timeout.Interval = 2000
        '
        'Button_AutoSetting
        '
        Me.Button_AutoSetting.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.Button_AutoSetting, "Button_AutoSetting")
        Me.Button_AutoSetting.Name = "Button_AutoSetting"
        Me.Button_AutoSetting.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        resources.ApplyResources(Me.ProgressBar1, "ProgressBar1")
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'Label_Process
        '
        resources.ApplyResources(Me.Label_Process, "Label_Process")
        Me.Label_Process.Name = "Label_Process"
        '
        'Timer_Monitor
        '
        Me.Timer_Monitor.Interval = 10
        '
        'Timer_Blink
        '
        Me.Timer_Blink.Interval = 1000
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Image = My.Resources.Resources.ANDロゴ_塗り_青_10ps
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.Label_Process)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.ProgressBar1)
        Me.GroupBox1.Controls.Add(Me.ComboBox_Com)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'Button_Undo2
        '
        resources.ApplyResources(Me.Button_Undo2, "Button_Undo2")
        Me.Button_Undo2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_Undo2.Name = "Button_Undo2"
        Me.Button_Undo2.UseVisualStyleBackColor = True
        '
        'Button_Change2
        '
        resources.ApplyResources(Me.Button_Change2, "Button_Change2")
        Me.Button_Change2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_Change2.Name = "Button_Change2"
        Me.Button_Change2.UseVisualStyleBackColor = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Button_Change
        '
        resources.ApplyResources(Me.Button_Change, "Button_Change")
        Me.Button_Change.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_Change.Name = "Button_Change"
        Me.Button_Change.UseVisualStyleBackColor = True
        '
        'Button_Start
        '
        Me.Button_Start.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.Button_Start, "Button_Start")
        Me.Button_Start.Name = "Button_Start"
        Me.Button_Start.UseVisualStyleBackColor = True
        '
        'Button_Undo
        '
        resources.ApplyResources(Me.Button_Undo, "Button_Undo")
        Me.Button_Undo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_Undo.Name = "Button_Undo"
        Me.Button_Undo.UseVisualStyleBackColor = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'TextBox_ID
        '
        resources.ApplyResources(Me.TextBox_ID, "TextBox_ID")
        Me.TextBox_ID.Name = "TextBox_ID"
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        '
        'Label_TN
        '
        resources.ApplyResources(Me.Label_TN, "Label_TN")
        Me.Label_TN.Name = "Label_TN"
        '
        'Label_SN
        '
        resources.ApplyResources(Me.Label_SN, "Label_SN")
        Me.Label_SN.Name = "Label_SN"
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.Button_Start1)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.RadioButton_DMY)
        Me.GroupBox2.Controls.Add(Me.RadioButton_MDY)
        Me.GroupBox2.Controls.Add(Me.TextBox_Time)
        Me.GroupBox2.Controls.Add(Me.RadioButton_YMD)
        Me.GroupBox2.Controls.Add(Me.TextBox_Date)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Button_Undo2)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Button_Change2)
        Me.GroupBox2.Controls.Add(Me.Label_SN)
        Me.GroupBox2.Controls.Add(Me.Label_TN)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.TextBox_ID)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'Button_Start1
        '
        Me.Button_Start1.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.Button_Start1, "Button_Start1")
        Me.Button_Start1.Name = "Button_Start1"
        Me.Button_Start1.UseVisualStyleBackColor = True
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'RadioButton_DMY
        '
        resources.ApplyResources(Me.RadioButton_DMY, "RadioButton_DMY")
        Me.RadioButton_DMY.Name = "RadioButton_DMY"
        Me.RadioButton_DMY.UseVisualStyleBackColor = True
        '
        'RadioButton_MDY
        '
        resources.ApplyResources(Me.RadioButton_MDY, "RadioButton_MDY")
        Me.RadioButton_MDY.Name = "RadioButton_MDY"
        Me.RadioButton_MDY.UseVisualStyleBackColor = True
        '
        'TextBox_Time
        '
        resources.ApplyResources(Me.TextBox_Time, "TextBox_Time")
        Me.TextBox_Time.Name = "TextBox_Time"
        '
        'RadioButton_YMD
        '
        resources.ApplyResources(Me.RadioButton_YMD, "RadioButton_YMD")
        Me.RadioButton_YMD.Checked = True
        Me.RadioButton_YMD.Name = "RadioButton_YMD"
        Me.RadioButton_YMD.TabStop = True
        Me.RadioButton_YMD.UseVisualStyleBackColor = True
        '
        'TextBox_Date
        '
        resources.ApplyResources(Me.TextBox_Date, "TextBox_Date")
        Me.TextBox_Date.Name = "TextBox_Date"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Controls.Add(Me.Button_Init)
        Me.GroupBox3.Controls.Add(Me.GroupBox4)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Button_Start)
        Me.GroupBox3.Controls.Add(Me.Button_Change)
        Me.GroupBox3.Controls.Add(Me.Button_Undo)
        Me.GroupBox3.Controls.Add(Me.TabControl1)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'Button_Init
        '
        resources.ApplyResources(Me.Button_Init, "Button_Init")
        Me.Button_Init.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_Init.Name = "Button_Init"
        Me.Button_Init.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.RadioButton2_User)
        Me.GroupBox4.Controls.Add(Me.RadioButton1_Standard)
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'RadioButton2_User
        '
        Me.RadioButton2_User.AutoCheck = False
        resources.ApplyResources(Me.RadioButton2_User, "RadioButton2_User")
        Me.RadioButton2_User.Name = "RadioButton2_User"
        Me.RadioButton2_User.UseVisualStyleBackColor = True
        '
        'RadioButton1_Standard
        '
        Me.RadioButton1_Standard.AutoCheck = False
        resources.ApplyResources(Me.RadioButton1_Standard, "RadioButton1_Standard")
        Me.RadioButton1_Standard.Checked = True
        Me.RadioButton1_Standard.Name = "RadioButton1_Standard"
        Me.RadioButton1_Standard.TabStop = True
        Me.RadioButton1_Standard.UseVisualStyleBackColor = True
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.DefaultExt = "txt"
        resources.ApplyResources(Me.OpenFileDialog1, "OpenFileDialog1")
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "txt"
        Me.SaveFileDialog1.FileName = "Data.csv"
        resources.ApplyResources(Me.SaveFileDialog1, "SaveFileDialog1")
        '
        'DataSet1
        '
        Me.DataSet1.DataSetName = "NewDataSet"
        Me.DataSet1.Tables.AddRange(New System.Data.DataTable() {Me.DataTable1, Me.DataTable2, Me.DataTable3})
        '
        'DataTable1
        '
        Me.DataTable1.Columns.AddRange(New System.Data.DataColumn() {Me.DataColumn1, Me.DataColumn2, Me.DataColumn3, Me.DataColumn4, Me.DataColumn5, Me.DataColumn6, Me.DataColumn7, Me.DataColumn8, Me.DataColumn9, Me.DataColumn10, Me.DataColumn11, Me.DataColumn12, Me.DataColumn13, Me.DataColumn14, Me.DataColumn15, Me.DataColumn16, Me.DataColumn17, Me.DataColumn18, Me.DataColumn19, Me.DataColumn20, Me.DataColumn21, Me.DataColumn22, Me.DataColumn23, Me.DataColumn24, Me.DataColumn25, Me.DataColumn26, Me.DataColumn27, Me.DataColumn28, Me.DataColumn29, Me.DataColumn30, Me.DataColumn31, Me.DataColumn32, Me.DataColumn33, Me.DataColumn34, Me.DataColumn35, Me.DataColumn36, Me.DataColumn37, Me.DataColumn38, Me.DataColumn39, Me.DataColumn40})
        Me.DataTable1.TableName = "Table1"
        '
        'DataColumn1
        '
        Me.DataColumn1.ColumnName = "Column1"
        '
        'DataColumn2
        '
        Me.DataColumn2.ColumnName = "Column2"
        '
        'DataColumn3
        '
        Me.DataColumn3.ColumnName = "Column3"
        '
        'DataColumn4
        '
        Me.DataColumn4.ColumnName = "Column4"
        '
        'DataColumn5
        '
        Me.DataColumn5.ColumnName = "Column5"
        '
        'DataColumn6
        '
        Me.DataColumn6.ColumnName = "Column6"
        '
        'DataColumn7
        '
        Me.DataColumn7.ColumnName = "Column7"
        '
        'DataColumn8
        '
        Me.DataColumn8.ColumnName = "Column8"
        '
        'DataColumn9
        '
        Me.DataColumn9.ColumnName = "Column9"
        '
        'DataColumn10
        '
        Me.DataColumn10.ColumnName = "Column10"
        '
        'DataColumn11
        '
        Me.DataColumn11.ColumnName = "Column11"
        '
        'DataColumn12
        '
        Me.DataColumn12.ColumnName = "Column12"
        '
        'DataColumn13
        '
        Me.DataColumn13.ColumnName = "Column13"
        '
        'DataColumn14
        '
        Me.DataColumn14.ColumnName = "Column14"
        '
        'DataColumn15
        '
        Me.DataColumn15.ColumnName = "Column15"
        '
        'DataColumn16
        '
        Me.DataColumn16.ColumnName = "Column16"
        '
        'DataColumn17
        '
        Me.DataColumn17.ColumnName = "Column17"
        '
        'DataColumn18
        '
        Me.DataColumn18.ColumnName = "Column18"
        '
        'DataColumn19
        '
        Me.DataColumn19.ColumnName = "Column19"
        '
        'DataColumn20
        '
        Me.DataColumn20.ColumnName = "Column20"
        '
        'DataColumn21
        '
        Me.DataColumn21.ColumnName = "Column21"
        '
        'DataColumn22
        '
        Me.DataColumn22.ColumnName = "Column22"
        '
        'DataColumn23
        '
        Me.DataColumn23.ColumnName = "Column23"
        '
        'DataColumn24
        '
        Me.DataColumn24.ColumnName = "Column24"
        '
        'DataColumn25
        '
        Me.DataColumn25.ColumnName = "Column25"
        '
        'DataColumn26
        '
        Me.DataColumn26.ColumnName = "Column26"
        '
        'DataColumn27
        '
        Me.DataColumn27.ColumnName = "Column27"
        '
        'DataColumn28
        '
        Me.DataColumn28.ColumnName = "Column28"
        '
        'DataColumn29
        '
        Me.DataColumn29.ColumnName = "Column29"
        '
        'DataColumn30
        '
        Me.DataColumn30.ColumnName = "Column30"
        '
        'DataColumn31
        '
        Me.DataColumn31.ColumnName = "Column31"
        '
        'DataColumn32
        '
        Me.DataColumn32.ColumnName = "Column32"
        '
        'DataColumn33
        '
        Me.DataColumn33.ColumnName = "Column33"
        '
        'DataColumn34
        '
        Me.DataColumn34.ColumnName = "Column34"
        '
        'DataColumn35
        '
        Me.DataColumn35.ColumnName = "Column35"
        '
        'DataColumn36
        '
        Me.DataColumn36.ColumnName = "Column36"
        '
        'DataColumn37
        '
        Me.DataColumn37.ColumnName = "Column37"
        '
        'DataColumn38
        '
        Me.DataColumn38.ColumnName = "Column38"
        '
        'DataColumn39
        '
        Me.DataColumn39.ColumnName = "Column39"
        '
        'DataColumn40
        '
        Me.DataColumn40.ColumnName = "Column40"
        '
        'DataTable2
        '
        Me.DataTable2.Columns.AddRange(New System.Data.DataColumn() {Me.DataColumn41, Me.DataColumn43})
        Me.DataTable2.TableName = "Table2"
        '
        'DataColumn41
        '
        Me.DataColumn41.ColumnName = "Column1"
        '
        'DataColumn43
        '
        Me.DataColumn43.ColumnName = "Column2"
        '
        'DataTable3
        '
        Me.DataTable3.Columns.AddRange(New System.Data.DataColumn() {Me.DataColumn42})
        Me.DataTable3.TableName = "Table3"
        '
        'DataColumn42
        '
        Me.DataColumn42.ColumnName = "Column1"
        '
        'BindingSource1
        '
        Me.BindingSource1.DataMember = "Table1"
        Me.BindingSource1.DataSource = Me.DataSet1
        '
        'Timer1
        '
        Me.Timer1.Interval = 10
        '
        'Form1
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Button_AutoSetting)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.DataSet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataTable1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataTable2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataTable3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RS232CToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BaudRateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
