Partial Class Form1
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents trkCount As System.Windows.Forms.TrackBar
    Friend WithEvents trkSize As System.Windows.Forms.TrackBar
    Friend WithEvents btnGenerate As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents listBackground As System.Windows.Forms.ListView
    Friend WithEvents radBackTile As System.Windows.Forms.RadioButton
    Friend WithEvents radBackColor As System.Windows.Forms.RadioButton
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents picColor As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents btnColor As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents TimerClear As System.Windows.Forms.Timer
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblMaxCount As System.Windows.Forms.Label
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents lblSize As System.Windows.Forms.Label
    Friend WithEvents txtFolder As System.Windows.Forms.TextBox
    Friend WithEvents fld As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnFolder As System.Windows.Forms.Button
    Friend WithEvents pb As System.Windows.Forms.ProgressBar
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents sfd As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents chkIncludeSubfolders As System.Windows.Forms.CheckBox
    Friend WithEvents radBackPic As System.Windows.Forms.RadioButton
    Friend WithEvents txtBackPic As System.Windows.Forms.TextBox
    Friend WithEvents btnBackPic As System.Windows.Forms.Button
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents ofd1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnHideSettings As System.Windows.Forms.Button
    Friend WithEvents btnGenerate2 As System.Windows.Forms.Button
    Friend WithEvents btnShowSettings As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnRefresh2 As System.Windows.Forms.Button
    Friend WithEvents pb2 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnTimer As System.Windows.Forms.Button
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.btnGenerate = New System.Windows.Forms.Button()
        Me.trkCount = New System.Windows.Forms.TrackBar()
        Me.trkSize = New System.Windows.Forms.TrackBar()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblMaxCount = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnBackPic = New System.Windows.Forms.Button()
        Me.txtBackPic = New System.Windows.Forms.TextBox()
        Me.radBackPic = New System.Windows.Forms.RadioButton()
        Me.btnColor = New System.Windows.Forms.Button()
        Me.picColor = New System.Windows.Forms.PictureBox()
        Me.radBackColor = New System.Windows.Forms.RadioButton()
        Me.listBackground = New System.Windows.Forms.ListView()
        Me.radBackTile = New System.Windows.Forms.RadioButton()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.lblSize = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.TimerClear = New System.Windows.Forms.Timer(Me.components)
        Me.txtFolder = New System.Windows.Forms.TextBox()
        Me.btnFolder = New System.Windows.Forms.Button()
        Me.fld = New System.Windows.Forms.FolderBrowserDialog()
        Me.pb = New System.Windows.Forms.ProgressBar()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.sfd = New System.Windows.Forms.SaveFileDialog()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnHideSettings = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.chkIncludeSubfolders = New System.Windows.Forms.CheckBox()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.ofd1 = New System.Windows.Forms.OpenFileDialog()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.btnShowSettings = New System.Windows.Forms.Button()
        Me.btnGenerate2 = New System.Windows.Forms.Button()
        Me.btnRefresh2 = New System.Windows.Forms.Button()
        Me.pb2 = New System.Windows.Forms.ProgressBar()
        Me.btnTimer = New System.Windows.Forms.Button()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        CType(Me.trkCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnGenerate
        '
        Me.btnGenerate.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnGenerate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGenerate.Location = New System.Drawing.Point(198, 424)
        Me.btnGenerate.Name = "btnGenerate"
        Me.btnGenerate.Size = New System.Drawing.Size(62, 23)
        Me.btnGenerate.TabIndex = 9
        Me.btnGenerate.Text = "Generate"
        '
        'trkCount
        '
        Me.trkCount.Location = New System.Drawing.Point(8, 24)
        Me.trkCount.Maximum = 100
        Me.trkCount.Minimum = 1
        Me.trkCount.Name = "trkCount"
        Me.trkCount.Size = New System.Drawing.Size(240, 45)
        Me.trkCount.TabIndex = 3
        Me.trkCount.TickStyle = System.Windows.Forms.TickStyle.None
        Me.trkCount.Value = 50
        '
        'trkSize
        '
        Me.trkSize.Location = New System.Drawing.Point(8, 24)
        Me.trkSize.Maximum = 320
        Me.trkSize.Minimum = 48
        Me.trkSize.Name = "trkSize"
        Me.trkSize.Size = New System.Drawing.Size(240, 45)
        Me.trkSize.TabIndex = 4
        Me.trkSize.TickStyle = System.Windows.Forms.TickStyle.None
        Me.trkSize.Value = 181
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(200, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 16)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "(Large)"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMaxCount
        '
        Me.lblMaxCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxCount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMaxCount.Location = New System.Drawing.Point(176, 48)
        Me.lblMaxCount.Name = "lblMaxCount"
        Me.lblMaxCount.Size = New System.Drawing.Size(64, 16)
        Me.lblMaxCount.TabIndex = 9
        Me.lblMaxCount.Text = "(1)"
        Me.lblMaxCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(8, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 16)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "(1)"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(8, 48)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(40, 16)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "(Small)"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.GroupBox2.Controls.Add(Me.lblCount)
        Me.GroupBox2.Controls.Add(Me.lblMaxCount)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.trkCount)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox2.Location = New System.Drawing.Point(8, 92)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(255, 72)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Count"
        '
        'lblCount
        '
        Me.lblCount.BackColor = System.Drawing.Color.Transparent
        Me.lblCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCount.Location = New System.Drawing.Point(80, 8)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(100, 16)
        Me.lblCount.TabIndex = 11
        Me.lblCount.Text = "2"
        Me.lblCount.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.GroupBox3.Controls.Add(Me.LinkLabel2)
        Me.GroupBox3.Controls.Add(Me.btnBackPic)
        Me.GroupBox3.Controls.Add(Me.txtBackPic)
        Me.GroupBox3.Controls.Add(Me.radBackPic)
        Me.GroupBox3.Controls.Add(Me.btnColor)
        Me.GroupBox3.Controls.Add(Me.picColor)
        Me.GroupBox3.Controls.Add(Me.radBackColor)
        Me.GroupBox3.Controls.Add(Me.listBackground)
        Me.GroupBox3.Controls.Add(Me.radBackTile)
        Me.GroupBox3.Controls.Add(Me.LinkLabel1)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox3.Location = New System.Drawing.Point(8, 244)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(255, 172)
        Me.GroupBox3.TabIndex = 13
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Background"
        '
        'btnBackPic
        '
        Me.btnBackPic.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBackPic.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBackPic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnBackPic.Location = New System.Drawing.Point(184, 136)
        Me.btnBackPic.Name = "btnBackPic"
        Me.btnBackPic.Size = New System.Drawing.Size(64, 21)
        Me.btnBackPic.TabIndex = 20
        Me.btnBackPic.Text = "Browse..."
        '
        'txtBackPic
        '
        Me.txtBackPic.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBackPic.Location = New System.Drawing.Point(32, 136)
        Me.txtBackPic.Name = "txtBackPic"
        Me.txtBackPic.Size = New System.Drawing.Size(144, 21)
        Me.txtBackPic.TabIndex = 19
        Me.txtBackPic.Text = ""
        '
        'radBackPic
        '
        Me.radBackPic.Location = New System.Drawing.Point(8, 136)
        Me.radBackPic.Name = "radBackPic"
        Me.radBackPic.Size = New System.Drawing.Size(24, 24)
        Me.radBackPic.TabIndex = 18
        Me.radBackPic.TabStop = True
        '
        'btnColor
        '
        Me.btnColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnColor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnColor.Location = New System.Drawing.Point(88, 32)
        Me.btnColor.Name = "btnColor"
        Me.btnColor.Size = New System.Drawing.Size(64, 23)
        Me.btnColor.TabIndex = 6
        Me.btnColor.Text = "Color..."
        '
        'picColor
        '
        Me.picColor.BackColor = System.Drawing.Color.LightSlateGray
        Me.picColor.Location = New System.Drawing.Point(32, 32)
        Me.picColor.Name = "picColor"
        Me.picColor.Size = New System.Drawing.Size(48, 24)
        Me.picColor.TabIndex = 17
        Me.picColor.TabStop = False
        '
        'radBackColor
        '
        Me.radBackColor.Checked = True
        Me.radBackColor.Location = New System.Drawing.Point(8, 32)
        Me.radBackColor.Name = "radBackColor"
        Me.radBackColor.Size = New System.Drawing.Size(16, 24)
        Me.radBackColor.TabIndex = 5
        Me.radBackColor.TabStop = True
        '
        'listBackground
        '
        Me.listBackground.BackColor = System.Drawing.SystemColors.WindowText
        Me.listBackground.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.listBackground.Location = New System.Drawing.Point(32, 64)
        Me.listBackground.MultiSelect = False
        Me.listBackground.Name = "listBackground"
        Me.listBackground.Size = New System.Drawing.Size(216, 64)
        Me.listBackground.TabIndex = 8
        '
        'radBackTile
        '
        Me.radBackTile.Location = New System.Drawing.Point(8, 80)
        Me.radBackTile.Name = "radBackTile"
        Me.radBackTile.Size = New System.Drawing.Size(24, 24)
        Me.radBackTile.TabIndex = 7
        Me.radBackTile.TabStop = True
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LinkLabel1.LinkColor = System.Drawing.Color.Blue
        Me.LinkLabel1.Location = New System.Drawing.Point(160, 24)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(88, 16)
        Me.LinkLabel1.TabIndex = 10
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "www.dordebex.com"
        Me.LinkLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.trkSize)
        Me.GroupBox4.Controls.Add(Me.lblSize)
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox4.Location = New System.Drawing.Point(8, 168)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(256, 72)
        Me.GroupBox4.TabIndex = 14
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Size"
        '
        'lblSize
        '
        Me.lblSize.BackColor = System.Drawing.Color.Transparent
        Me.lblSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSize.Location = New System.Drawing.Point(80, 8)
        Me.lblSize.Name = "lblSize"
        Me.lblSize.Size = New System.Drawing.Size(100, 16)
        Me.lblSize.TabIndex = 12
        Me.lblSize.Text = "2"
        Me.lblSize.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblStatus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblStatus.Location = New System.Drawing.Point(8, 452)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(256, 16)
        Me.lblStatus.TabIndex = 15
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TimerClear
        '
        Me.TimerClear.Interval = 5000
        '
        'txtFolder
        '
        Me.txtFolder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFolder.Location = New System.Drawing.Point(8, 52)
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.ReadOnly = True
        Me.txtFolder.Size = New System.Drawing.Size(240, 21)
        Me.txtFolder.TabIndex = 17
        Me.txtFolder.Text = ""
        '
        'btnFolder
        '
        Me.btnFolder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFolder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnFolder.Location = New System.Drawing.Point(8, 20)
        Me.btnFolder.Name = "btnFolder"
        Me.btnFolder.Size = New System.Drawing.Size(64, 24)
        Me.btnFolder.TabIndex = 18
        Me.btnFolder.Text = "Browse..."
        '
        'pb
        '
        Me.pb.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.pb.Location = New System.Drawing.Point(8, 468)
        Me.pb.Name = "pb"
        Me.pb.Size = New System.Drawing.Size(256, 12)
        Me.pb.TabIndex = 21
        '
        'btnSave
        '
        Me.btnSave.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Location = New System.Drawing.Point(8, 424)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(62, 23)
        Me.btnSave.TabIndex = 22
        Me.btnSave.Text = "Export..."
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.btnHelp)
        Me.Panel1.Controls.Add(Me.GroupBox4)
        Me.Panel1.Controls.Add(Me.lblStatus)
        Me.Panel1.Controls.Add(Me.pb)
        Me.Panel1.Controls.Add(Me.btnSave)
        Me.Panel1.Controls.Add(Me.btnGenerate)
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Controls.Add(Me.GroupBox3)
        Me.Panel1.Controls.Add(Me.btnHideSettings)
        Me.Panel1.Controls.Add(Me.GroupBox5)
        Me.Panel1.Controls.Add(Me.btnRefresh)
        Me.Panel1.Location = New System.Drawing.Point(8, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(272, 488)
        Me.Panel1.TabIndex = 18
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelp.Location = New System.Drawing.Point(78, 424)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(40, 23)
        Me.btnHelp.TabIndex = 25
        Me.btnHelp.Text = "Help"
        '
        'btnHideSettings
        '
        Me.btnHideSettings.BackColor = System.Drawing.Color.DimGray
        Me.btnHideSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHideSettings.ForeColor = System.Drawing.Color.Black
        Me.btnHideSettings.Location = New System.Drawing.Point(261, 1)
        Me.btnHideSettings.Name = "btnHideSettings"
        Me.btnHideSettings.Size = New System.Drawing.Size(8, 8)
        Me.btnHideSettings.TabIndex = 20
        '
        'GroupBox5
        '
        Me.GroupBox5.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.GroupBox5.Controls.Add(Me.chkIncludeSubfolders)
        Me.GroupBox5.Controls.Add(Me.txtFolder)
        Me.GroupBox5.Controls.Add(Me.btnFolder)
        Me.GroupBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox5.Location = New System.Drawing.Point(8, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(255, 84)
        Me.GroupBox5.TabIndex = 24
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Picture Folder"
        '
        'chkIncludeSubfolders
        '
        Me.chkIncludeSubfolders.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIncludeSubfolders.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkIncludeSubfolders.Location = New System.Drawing.Point(128, 20)
        Me.chkIncludeSubfolders.Name = "chkIncludeSubfolders"
        Me.chkIncludeSubfolders.Size = New System.Drawing.Size(120, 24)
        Me.chkIncludeSubfolders.TabIndex = 23
        Me.chkIncludeSubfolders.Text = "Include Subfolders"
        Me.chkIncludeSubfolders.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnRefresh
        '
        Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRefresh.Location = New System.Drawing.Point(128, 424)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(62, 23)
        Me.btnRefresh.TabIndex = 21
        Me.btnRefresh.Text = "Refresh"
        '
        'btnShowSettings
        '
        Me.btnShowSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnShowSettings.Location = New System.Drawing.Point(8, 8)
        Me.btnShowSettings.Name = "btnShowSettings"
        Me.btnShowSettings.Size = New System.Drawing.Size(64, 23)
        Me.btnShowSettings.TabIndex = 19
        Me.btnShowSettings.Text = "Settings"
        Me.btnShowSettings.Visible = False
        '
        'btnGenerate2
        '
        Me.btnGenerate2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGenerate2.Location = New System.Drawing.Point(152, 8)
        Me.btnGenerate2.Name = "btnGenerate2"
        Me.btnGenerate2.Size = New System.Drawing.Size(64, 23)
        Me.btnGenerate2.TabIndex = 20
        Me.btnGenerate2.Text = "Generate"
        Me.btnGenerate2.Visible = False
        '
        'btnRefresh2
        '
        Me.btnRefresh2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRefresh2.Location = New System.Drawing.Point(80, 8)
        Me.btnRefresh2.Name = "btnRefresh2"
        Me.btnRefresh2.Size = New System.Drawing.Size(64, 23)
        Me.btnRefresh2.TabIndex = 22
        Me.btnRefresh2.Text = "Refresh"
        Me.btnRefresh2.Visible = False
        '
        'pb2
        '
        Me.pb2.Location = New System.Drawing.Point(8, 36)
        Me.pb2.Name = "pb2"
        Me.pb2.Size = New System.Drawing.Size(208, 12)
        Me.pb2.TabIndex = 23
        Me.pb2.Visible = False
        '
        'btnTimer
        '
        Me.btnTimer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTimer.Location = New System.Drawing.Point(288, 8)
        Me.btnTimer.Name = "btnTimer"
        Me.btnTimer.Size = New System.Drawing.Size(62, 23)
        Me.btnTimer.TabIndex = 24
        Me.btnTimer.Text = "Timer..."
        Me.btnTimer.Visible = False
        '
        'LinkLabel2
        '
        Me.LinkLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LinkLabel2.LinkColor = System.Drawing.Color.Blue
        Me.LinkLabel2.Location = New System.Drawing.Point(160, 40)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(88, 16)
        Me.LinkLabel2.TabIndex = 21
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "Donate"
        Me.LinkLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(570, 504)
        Me.Controls.Add(Me.btnTimer)
        Me.Controls.Add(Me.pb2)
        Me.Controls.Add(Me.btnRefresh2)
        Me.Controls.Add(Me.btnGenerate2)
        Me.Controls.Add(Me.btnShowSettings)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.MinimumSize = New System.Drawing.Size(294, 536)
        Me.Name = "Form1"
        Me.Text = "Photo Stacker"
        CType(Me.trkCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
