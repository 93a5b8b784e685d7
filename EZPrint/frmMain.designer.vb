Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.LabelPreviewBox = New System.Windows.Forms.PictureBox()
        Me.tbtest = New System.Windows.Forms.TextBox()
        Me.picbox1 = New System.Windows.Forms.PictureBox()
        Me.prntDoc = New System.Drawing.Printing.PrintDocument()
        Me.StatusBar = New System.Windows.Forms.StatusStrip()
        Me.stlblone = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stlbllocation = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stlblstocksize = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stlbldescr = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stlblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stlblDebug = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tmrEdit = New System.Windows.Forms.Timer(Me.components)
        Me.tt = New System.Windows.Forms.ToolTip(Me.components)
        Me.hhp = New System.Windows.Forms.HelpProvider()
        Me.clrDlg = New System.Windows.Forms.ColorDialog()
        Me.sfDlg = New System.Windows.Forms.SaveFileDialog()
        Me.ofDlg = New System.Windows.Forms.OpenFileDialog()
        Me.prntDlg = New System.Windows.Forms.PrintDialog()
        Me.psDlg = New System.Windows.Forms.PageSetupDialog()
        Me.ppDlg = New System.Windows.Forms.PrintPreviewDialog()
        Me.lblSign = New System.Windows.Forms.Label()
        Me.VerticalToolStrip = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.tstbSrch = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.tscbDepts = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.tscbTemplates = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnSaveSign = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator22 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnOpenSign = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnPrefs = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator24 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnPrSet = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator25 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnPgSetup = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator26 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsPrintPreview = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator27 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnPrint = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator28 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnCopyAll = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator31 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnExit = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator33 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnImport = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator32 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator29 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator30 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnPrev = New System.Windows.Forms.ToolStripButton()
        Me.tsbtnNext = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.HorizontalToolStrip = New System.Windows.Forms.ToolStrip()
        Me.tsbtnRTF = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnEditRtf = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator23 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnMoveRtf = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnEraseRtf = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnPlaceBC = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnEditBC = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnMoveBC = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnEraseBC = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnImage = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnEditImage = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnMoveImage = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator21 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnEraseImage = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnHelp = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnAbout = New System.Windows.Forms.ToolStripButton()
        Me.tmrMisc = New System.Windows.Forms.Timer(Me.components)
        Me.RefreshPreviewBox = New System.Windows.Forms.PictureBox()
        CType(Me.LabelPreviewBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picbox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusBar.SuspendLayout()
        Me.VerticalToolStrip.SuspendLayout()
        Me.HorizontalToolStrip.SuspendLayout()
        CType(Me.RefreshPreviewBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelPreviewBox
        '
        Me.LabelPreviewBox.Location = New System.Drawing.Point(12, 483)
        Me.LabelPreviewBox.Name = "LabelPreviewBox"
        Me.LabelPreviewBox.Size = New System.Drawing.Size(40, 60)
        Me.LabelPreviewBox.TabIndex = 133
        Me.LabelPreviewBox.TabStop = False
        Me.tt.SetToolTip(Me.LabelPreviewBox, "Shows the arrangement of labels on this stock with the currently selected label s" & _
        "hown in white")
        '
        'tbtest
        '
        Me.tbtest.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tbtest.HideSelection = False
        Me.tbtest.Location = New System.Drawing.Point(336, 125)
        Me.tbtest.Margin = New System.Windows.Forms.Padding(20)
        Me.tbtest.Multiline = True
        Me.tbtest.Name = "tbtest"
        Me.tbtest.Size = New System.Drawing.Size(211, 81)
        Me.tbtest.TabIndex = 137
        Me.tbtest.Visible = False
        '
        'picbox1
        '
        Me.picbox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picbox1.Location = New System.Drawing.Point(184, 58)
        Me.picbox1.Name = "picbox1"
        Me.picbox1.Size = New System.Drawing.Size(792, 402)
        Me.picbox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picbox1.TabIndex = 134
        Me.picbox1.TabStop = False
        '
        'prntDoc
        '
        '
        'StatusBar
        '
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stlblone, Me.stlbllocation, Me.stlblstocksize, Me.stlbldescr, Me.stlblStatus, Me.stlblDebug})
        Me.StatusBar.Location = New System.Drawing.Point(0, 566)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Size = New System.Drawing.Size(1156, 22)
        Me.StatusBar.TabIndex = 139
        Me.StatusBar.Text = "StatusStrip1"
        '
        'stlblone
        '
        Me.stlblone.BorderSides = CType((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.stlblone.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.stlblone.Name = "stlblone"
        Me.stlblone.Size = New System.Drawing.Size(4, 17)
        '
        'stlbllocation
        '
        Me.stlbllocation.BorderSides = CType((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.stlbllocation.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.stlbllocation.Name = "stlbllocation"
        Me.stlbllocation.Size = New System.Drawing.Size(4, 17)
        '
        'stlblstocksize
        '
        Me.stlblstocksize.BorderSides = CType((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.stlblstocksize.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.stlblstocksize.Name = "stlblstocksize"
        Me.stlblstocksize.Size = New System.Drawing.Size(4, 17)
        '
        'stlbldescr
        '
        Me.stlbldescr.BorderSides = CType((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.stlbldescr.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.stlbldescr.Name = "stlbldescr"
        Me.stlbldescr.Size = New System.Drawing.Size(4, 17)
        '
        'stlblStatus
        '
        Me.stlblStatus.Name = "stlblStatus"
        Me.stlblStatus.Size = New System.Drawing.Size(57, 17)
        Me.stlblStatus.Text = "stlblStatus"
        '
        'stlblDebug
        '
        Me.stlblDebug.Name = "stlblDebug"
        Me.stlblDebug.Size = New System.Drawing.Size(0, 17)
        '
        'tmrEdit
        '
        Me.tmrEdit.Interval = 200
        '
        'hhp
        '
        Me.hhp.HelpNamespace = "ezprint.chm"
        '
        'prntDlg
        '
        Me.prntDlg.Document = Me.prntDoc
        Me.prntDlg.UseEXDialog = True
        '
        'psDlg
        '
        Me.psDlg.Document = Me.prntDoc
        '
        'ppDlg
        '
        Me.ppDlg.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.ppDlg.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.ppDlg.ClientSize = New System.Drawing.Size(400, 300)
        Me.ppDlg.Document = Me.prntDoc
        Me.ppDlg.Enabled = True
        Me.ppDlg.Icon = CType(resources.GetObject("ppDlg.Icon"), System.Drawing.Icon)
        Me.ppDlg.Name = "ppDlg"
        Me.ppDlg.Visible = False
        '
        'lblSign
        '
        Me.lblSign.AutoSize = True
        Me.lblSign.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSign.Location = New System.Drawing.Point(-9, 588)
        Me.lblSign.Name = "lblSign"
        Me.lblSign.Size = New System.Drawing.Size(0, 20)
        Me.lblSign.TabIndex = 146
        '
        'VerticalToolStrip
        '
        Me.VerticalToolStrip.Dock = System.Windows.Forms.DockStyle.Left
        Me.VerticalToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel3, Me.tstbSrch, Me.ToolStripSeparator9, Me.ToolStripLabel1, Me.tscbDepts, Me.ToolStripSeparator10, Me.ToolStripLabel2, Me.tscbTemplates, Me.ToolStripSeparator6, Me.ToolStripSeparator1, Me.tsbtnSaveSign, Me.ToolStripSeparator22, Me.tsbtnOpenSign, Me.ToolStripSeparator4, Me.tsbtnPrefs, Me.ToolStripSeparator24, Me.tsbtnPrSet, Me.ToolStripSeparator25, Me.tsbtnPgSetup, Me.ToolStripSeparator26, Me.tsPrintPreview, Me.ToolStripSeparator27, Me.tsbtnPrint, Me.ToolStripSeparator28, Me.tsbtnCopyAll, Me.ToolStripSeparator31, Me.tsbtnExit, Me.ToolStripSeparator33, Me.tsbtnImport, Me.ToolStripSeparator32, Me.ToolStripSeparator29, Me.ToolStripSeparator30, Me.tsbtnPrev, Me.tsbtnNext, Me.ToolStripSeparator5})
        Me.VerticalToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.VerticalToolStrip.Name = "VerticalToolStrip"
        Me.VerticalToolStrip.Size = New System.Drawing.Size(78, 566)
        Me.VerticalToolStrip.TabIndex = 150
        Me.VerticalToolStrip.Text = "ToolStrip3"
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(75, 13)
        Me.ToolStripLabel3.Text = "Search"
        '
        'tstbSrch
        '
        Me.tstbSrch.Name = "tstbSrch"
        Me.tstbSrch.Size = New System.Drawing.Size(73, 21)
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(75, 6)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(75, 13)
        Me.ToolStripLabel1.Text = "Type:"
        '
        'tscbDepts
        '
        Me.tscbDepts.Name = "tscbDepts"
        Me.tscbDepts.Size = New System.Drawing.Size(73, 21)
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(75, 6)
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(75, 13)
        Me.ToolStripLabel2.Text = "Label:"
        '
        'tscbTemplates
        '
        Me.tscbTemplates.Name = "tscbTemplates"
        Me.tscbTemplates.Size = New System.Drawing.Size(73, 21)
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(75, 6)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(75, 6)
        '
        'tsbtnSaveSign
        '
        Me.tsbtnSaveSign.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnSaveSign.Image = CType(resources.GetObject("tsbtnSaveSign.Image"), System.Drawing.Image)
        Me.tsbtnSaveSign.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnSaveSign.Name = "tsbtnSaveSign"
        Me.tsbtnSaveSign.Size = New System.Drawing.Size(75, 17)
        Me.tsbtnSaveSign.Text = "Save"
        Me.tsbtnSaveSign.ToolTipText = "Save Label"
        '
        'ToolStripSeparator22
        '
        Me.ToolStripSeparator22.Name = "ToolStripSeparator22"
        Me.ToolStripSeparator22.Size = New System.Drawing.Size(75, 6)
        '
        'tsbtnOpenSign
        '
        Me.tsbtnOpenSign.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnOpenSign.Image = CType(resources.GetObject("tsbtnOpenSign.Image"), System.Drawing.Image)
        Me.tsbtnOpenSign.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnOpenSign.Name = "tsbtnOpenSign"
        Me.tsbtnOpenSign.Size = New System.Drawing.Size(75, 17)
        Me.tsbtnOpenSign.Text = "Open"
        Me.tsbtnOpenSign.ToolTipText = "Open Saved Label"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(75, 6)
        '
        'tsbtnPrefs
        '
        Me.tsbtnPrefs.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnPrefs.Image = CType(resources.GetObject("tsbtnPrefs.Image"), System.Drawing.Image)
        Me.tsbtnPrefs.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnPrefs.Name = "tsbtnPrefs"
        Me.tsbtnPrefs.Size = New System.Drawing.Size(75, 17)
        Me.tsbtnPrefs.Text = "Preferences"
        Me.tsbtnPrefs.ToolTipText = "Open the preferences dialog."
        '
        'ToolStripSeparator24
        '
        Me.ToolStripSeparator24.Name = "ToolStripSeparator24"
        Me.ToolStripSeparator24.Size = New System.Drawing.Size(75, 6)
        '
        'tsbtnPrSet
        '
        Me.tsbtnPrSet.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnPrSet.Image = CType(resources.GetObject("tsbtnPrSet.Image"), System.Drawing.Image)
        Me.tsbtnPrSet.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnPrSet.Name = "tsbtnPrSet"
        Me.tsbtnPrSet.Size = New System.Drawing.Size(75, 17)
        Me.tsbtnPrSet.Text = "Pr Settings"
        Me.tsbtnPrSet.ToolTipText = "Printer Settings / Calibration"
        '
        'ToolStripSeparator25
        '
        Me.ToolStripSeparator25.Name = "ToolStripSeparator25"
        Me.ToolStripSeparator25.Size = New System.Drawing.Size(75, 6)
        '
        'tsbtnPgSetup
        '
        Me.tsbtnPgSetup.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnPgSetup.Image = CType(resources.GetObject("tsbtnPgSetup.Image"), System.Drawing.Image)
        Me.tsbtnPgSetup.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnPgSetup.Name = "tsbtnPgSetup"
        Me.tsbtnPgSetup.Size = New System.Drawing.Size(75, 17)
        Me.tsbtnPgSetup.Text = "Pg Setup"
        Me.tsbtnPgSetup.ToolTipText = "Page Setup"
        '
        'ToolStripSeparator26
        '
        Me.ToolStripSeparator26.Name = "ToolStripSeparator26"
        Me.ToolStripSeparator26.Size = New System.Drawing.Size(75, 6)
        '
        'tsPrintPreview
        '
        Me.tsPrintPreview.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsPrintPreview.Image = CType(resources.GetObject("tsPrintPreview.Image"), System.Drawing.Image)
        Me.tsPrintPreview.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsPrintPreview.Name = "tsPrintPreview"
        Me.tsPrintPreview.Size = New System.Drawing.Size(75, 17)
        Me.tsPrintPreview.Text = "Print Preview"
        '
        'ToolStripSeparator27
        '
        Me.ToolStripSeparator27.Name = "ToolStripSeparator27"
        Me.ToolStripSeparator27.Size = New System.Drawing.Size(75, 6)
        '
        'tsbtnPrint
        '
        Me.tsbtnPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnPrint.Image = CType(resources.GetObject("tsbtnPrint.Image"), System.Drawing.Image)
        Me.tsbtnPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnPrint.Name = "tsbtnPrint"
        Me.tsbtnPrint.Size = New System.Drawing.Size(75, 17)
        Me.tsbtnPrint.Text = "Print"
        Me.tsbtnPrint.ToolTipText = "Print Label"
        '
        'ToolStripSeparator28
        '
        Me.ToolStripSeparator28.Name = "ToolStripSeparator28"
        Me.ToolStripSeparator28.Size = New System.Drawing.Size(75, 6)
        '
        'tsbtnCopyAll
        '
        Me.tsbtnCopyAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnCopyAll.Image = CType(resources.GetObject("tsbtnCopyAll.Image"), System.Drawing.Image)
        Me.tsbtnCopyAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnCopyAll.Name = "tsbtnCopyAll"
        Me.tsbtnCopyAll.Size = New System.Drawing.Size(75, 17)
        Me.tsbtnCopyAll.Text = "Copy All"
        Me.tsbtnCopyAll.ToolTipText = "Copy this label to all other labels on this page"
        '
        'ToolStripSeparator31
        '
        Me.ToolStripSeparator31.Name = "ToolStripSeparator31"
        Me.ToolStripSeparator31.Size = New System.Drawing.Size(75, 6)
        '
        'tsbtnExit
        '
        Me.tsbtnExit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnExit.Image = CType(resources.GetObject("tsbtnExit.Image"), System.Drawing.Image)
        Me.tsbtnExit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnExit.Name = "tsbtnExit"
        Me.tsbtnExit.Size = New System.Drawing.Size(75, 17)
        Me.tsbtnExit.Text = "Exit"
        Me.tsbtnExit.ToolTipText = "Exit EZ Print"
        '
        'ToolStripSeparator33
        '
        Me.ToolStripSeparator33.Name = "ToolStripSeparator33"
        Me.ToolStripSeparator33.Size = New System.Drawing.Size(75, 6)
        '
        'tsbtnImport
        '
        Me.tsbtnImport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnImport.Image = CType(resources.GetObject("tsbtnImport.Image"), System.Drawing.Image)
        Me.tsbtnImport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnImport.Name = "tsbtnImport"
        Me.tsbtnImport.Size = New System.Drawing.Size(75, 17)
        Me.tsbtnImport.Text = "Import"
        Me.tsbtnImport.ToolTipText = "Import Label Templates"
        '
        'ToolStripSeparator32
        '
        Me.ToolStripSeparator32.Name = "ToolStripSeparator32"
        Me.ToolStripSeparator32.Size = New System.Drawing.Size(75, 6)
        '
        'ToolStripSeparator29
        '
        Me.ToolStripSeparator29.Name = "ToolStripSeparator29"
        Me.ToolStripSeparator29.Size = New System.Drawing.Size(75, 6)
        '
        'ToolStripSeparator30
        '
        Me.ToolStripSeparator30.Name = "ToolStripSeparator30"
        Me.ToolStripSeparator30.Size = New System.Drawing.Size(75, 6)
        '
        'tsbtnPrev
        '
        Me.tsbtnPrev.BackColor = System.Drawing.SystemColors.ControlLight
        Me.tsbtnPrev.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnPrev.Image = CType(resources.GetObject("tsbtnPrev.Image"), System.Drawing.Image)
        Me.tsbtnPrev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnPrev.Name = "tsbtnPrev"
        Me.tsbtnPrev.Size = New System.Drawing.Size(75, 17)
        Me.tsbtnPrev.Text = "Prev"
        Me.tsbtnPrev.ToolTipText = "Prev Label on page"
        '
        'tsbtnNext
        '
        Me.tsbtnNext.BackColor = System.Drawing.SystemColors.ControlLight
        Me.tsbtnNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnNext.Image = CType(resources.GetObject("tsbtnNext.Image"), System.Drawing.Image)
        Me.tsbtnNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnNext.Name = "tsbtnNext"
        Me.tsbtnNext.Size = New System.Drawing.Size(75, 17)
        Me.tsbtnNext.Text = "Next"
        Me.tsbtnNext.ToolTipText = "Next Label on page"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(75, 6)
        '
        'HorizontalToolStrip
        '
        Me.HorizontalToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbtnRTF, Me.ToolStripSeparator8, Me.tsbtnEditRtf, Me.ToolStripSeparator23, Me.tsbtnMoveRtf, Me.ToolStripSeparator11, Me.tsbtnEraseRtf, Me.ToolStripSeparator12, Me.ToolStripSeparator18, Me.tsbtnPlaceBC, Me.ToolStripSeparator14, Me.tsbtnEditBC, Me.ToolStripSeparator15, Me.tsbtnMoveBC, Me.ToolStripSeparator3, Me.tsbtnEraseBC, Me.ToolStripSeparator7, Me.ToolStripSeparator20, Me.tsbtnImage, Me.ToolStripSeparator13, Me.tsbtnEditImage, Me.ToolStripSeparator2, Me.tsbtnMoveImage, Me.ToolStripSeparator21, Me.tsbtnEraseImage, Me.ToolStripSeparator16, Me.ToolStripSeparator19, Me.tsbtnHelp, Me.ToolStripSeparator17, Me.tsbtnAbout})
        Me.HorizontalToolStrip.Location = New System.Drawing.Point(78, 0)
        Me.HorizontalToolStrip.Name = "HorizontalToolStrip"
        Me.HorizontalToolStrip.Size = New System.Drawing.Size(1078, 25)
        Me.HorizontalToolStrip.TabIndex = 151
        Me.HorizontalToolStrip.Text = "ToolStrip2"
        '
        'tsbtnRTF
        '
        Me.tsbtnRTF.BackColor = System.Drawing.SystemColors.Control
        Me.tsbtnRTF.CheckOnClick = True
        Me.tsbtnRTF.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnRTF.Image = CType(resources.GetObject("tsbtnRTF.Image"), System.Drawing.Image)
        Me.tsbtnRTF.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnRTF.Name = "tsbtnRTF"
        Me.tsbtnRTF.Size = New System.Drawing.Size(33, 22)
        Me.tsbtnRTF.Text = "Text"
        Me.tsbtnRTF.ToolTipText = "Create Text: Drag to select a region for text"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnEditRtf
        '
        Me.tsbtnEditRtf.BackColor = System.Drawing.SystemColors.Control
        Me.tsbtnEditRtf.CheckOnClick = True
        Me.tsbtnEditRtf.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnEditRtf.Image = CType(resources.GetObject("tsbtnEditRtf.Image"), System.Drawing.Image)
        Me.tsbtnEditRtf.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnEditRtf.Name = "tsbtnEditRtf"
        Me.tsbtnEditRtf.Size = New System.Drawing.Size(54, 22)
        Me.tsbtnEditRtf.Text = "Edit Text"
        Me.tsbtnEditRtf.ToolTipText = "Edit Text: click when the text you wish to edit is highlighted."
        '
        'ToolStripSeparator23
        '
        Me.ToolStripSeparator23.Name = "ToolStripSeparator23"
        Me.ToolStripSeparator23.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnMoveRtf
        '
        Me.tsbtnMoveRtf.BackColor = System.Drawing.SystemColors.Control
        Me.tsbtnMoveRtf.CheckOnClick = True
        Me.tsbtnMoveRtf.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnMoveRtf.Image = CType(resources.GetObject("tsbtnMoveRtf.Image"), System.Drawing.Image)
        Me.tsbtnMoveRtf.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnMoveRtf.Name = "tsbtnMoveRtf"
        Me.tsbtnMoveRtf.Size = New System.Drawing.Size(62, 22)
        Me.tsbtnMoveRtf.Text = "Move Text"
        Me.tsbtnMoveRtf.ToolTipText = "Move Text: select text to move."
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnEraseRtf
        '
        Me.tsbtnEraseRtf.BackColor = System.Drawing.SystemColors.Control
        Me.tsbtnEraseRtf.CheckOnClick = True
        Me.tsbtnEraseRtf.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnEraseRtf.Image = CType(resources.GetObject("tsbtnEraseRtf.Image"), System.Drawing.Image)
        Me.tsbtnEraseRtf.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnEraseRtf.Name = "tsbtnEraseRtf"
        Me.tsbtnEraseRtf.Size = New System.Drawing.Size(67, 22)
        Me.tsbtnEraseRtf.Text = "Delete Text"
        Me.tsbtnEraseRtf.ToolTipText = "Select Text to Delete"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnPlaceBC
        '
        Me.tsbtnPlaceBC.BackColor = System.Drawing.SystemColors.Control
        Me.tsbtnPlaceBC.CheckOnClick = True
        Me.tsbtnPlaceBC.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnPlaceBC.Image = CType(resources.GetObject("tsbtnPlaceBC.Image"), System.Drawing.Image)
        Me.tsbtnPlaceBC.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnPlaceBC.Name = "tsbtnPlaceBC"
        Me.tsbtnPlaceBC.Size = New System.Drawing.Size(50, 22)
        Me.tsbtnPlaceBC.Text = "Barcode"
        Me.tsbtnPlaceBC.ToolTipText = "Create Barcode: Drag to select a region"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnEditBC
        '
        Me.tsbtnEditBC.BackColor = System.Drawing.SystemColors.Control
        Me.tsbtnEditBC.CheckOnClick = True
        Me.tsbtnEditBC.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnEditBC.Image = CType(resources.GetObject("tsbtnEditBC.Image"), System.Drawing.Image)
        Me.tsbtnEditBC.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnEditBC.Name = "tsbtnEditBC"
        Me.tsbtnEditBC.Size = New System.Drawing.Size(71, 22)
        Me.tsbtnEditBC.Text = "Edit Barcode"
        Me.tsbtnEditBC.ToolTipText = "Edit Barcode: select a barcode to edit"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnMoveBC
        '
        Me.tsbtnMoveBC.BackColor = System.Drawing.SystemColors.Control
        Me.tsbtnMoveBC.CheckOnClick = True
        Me.tsbtnMoveBC.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnMoveBC.Image = CType(resources.GetObject("tsbtnMoveBC.Image"), System.Drawing.Image)
        Me.tsbtnMoveBC.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnMoveBC.Name = "tsbtnMoveBC"
        Me.tsbtnMoveBC.Size = New System.Drawing.Size(79, 22)
        Me.tsbtnMoveBC.Text = "Move Barcode"
        Me.tsbtnMoveBC.ToolTipText = "Move Barcode: select a abarcode to move"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnEraseBC
        '
        Me.tsbtnEraseBC.BackColor = System.Drawing.SystemColors.Control
        Me.tsbtnEraseBC.CheckOnClick = True
        Me.tsbtnEraseBC.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnEraseBC.Image = CType(resources.GetObject("tsbtnEraseBC.Image"), System.Drawing.Image)
        Me.tsbtnEraseBC.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnEraseBC.Name = "tsbtnEraseBC"
        Me.tsbtnEraseBC.Size = New System.Drawing.Size(84, 22)
        Me.tsbtnEraseBC.Text = "Delete Barcode"
        Me.tsbtnEraseBC.ToolTipText = "Erase Barcode: Select a barcode to erase."
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator20
        '
        Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
        Me.ToolStripSeparator20.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnImage
        '
        Me.tsbtnImage.BackColor = System.Drawing.SystemColors.Control
        Me.tsbtnImage.CheckOnClick = True
        Me.tsbtnImage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnImage.Image = CType(resources.GetObject("tsbtnImage.Image"), System.Drawing.Image)
        Me.tsbtnImage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnImage.Name = "tsbtnImage"
        Me.tsbtnImage.Size = New System.Drawing.Size(41, 22)
        Me.tsbtnImage.Text = "Image"
        Me.tsbtnImage.ToolTipText = "Insert Image: Drag to select a region for an image"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnEditImage
        '
        Me.tsbtnEditImage.BackColor = System.Drawing.SystemColors.Control
        Me.tsbtnEditImage.CheckOnClick = True
        Me.tsbtnEditImage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnEditImage.Image = CType(resources.GetObject("tsbtnEditImage.Image"), System.Drawing.Image)
        Me.tsbtnEditImage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnEditImage.Name = "tsbtnEditImage"
        Me.tsbtnEditImage.Size = New System.Drawing.Size(62, 22)
        Me.tsbtnEditImage.Text = "Edit Image"
        Me.tsbtnEditImage.ToolTipText = "Edit Image: Select the image to edit"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnMoveImage
        '
        Me.tsbtnMoveImage.BackColor = System.Drawing.SystemColors.Control
        Me.tsbtnMoveImage.CheckOnClick = True
        Me.tsbtnMoveImage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnMoveImage.Image = CType(resources.GetObject("tsbtnMoveImage.Image"), System.Drawing.Image)
        Me.tsbtnMoveImage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnMoveImage.Name = "tsbtnMoveImage"
        Me.tsbtnMoveImage.Size = New System.Drawing.Size(70, 22)
        Me.tsbtnMoveImage.Text = "Move Image"
        Me.tsbtnMoveImage.ToolTipText = "Move Image: Select an image to edit"
        '
        'ToolStripSeparator21
        '
        Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
        Me.ToolStripSeparator21.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnEraseImage
        '
        Me.tsbtnEraseImage.BackColor = System.Drawing.SystemColors.Control
        Me.tsbtnEraseImage.CheckOnClick = True
        Me.tsbtnEraseImage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnEraseImage.Image = CType(resources.GetObject("tsbtnEraseImage.Image"), System.Drawing.Image)
        Me.tsbtnEraseImage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnEraseImage.Name = "tsbtnEraseImage"
        Me.tsbtnEraseImage.Size = New System.Drawing.Size(75, 22)
        Me.tsbtnEraseImage.Text = "Delete Image"
        Me.tsbtnEraseImage.ToolTipText = "Erase Image: Select an image to delete"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        Me.ToolStripSeparator19.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnHelp
        '
        Me.tsbtnHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnHelp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tsbtnHelp.Image = CType(resources.GetObject("tsbtnHelp.Image"), System.Drawing.Image)
        Me.tsbtnHelp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnHelp.Name = "tsbtnHelp"
        Me.tsbtnHelp.Size = New System.Drawing.Size(36, 22)
        Me.tsbtnHelp.Text = "Help"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnAbout
        '
        Me.tsbtnAbout.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbtnAbout.Image = CType(resources.GetObject("tsbtnAbout.Image"), System.Drawing.Image)
        Me.tsbtnAbout.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnAbout.Name = "tsbtnAbout"
        Me.tsbtnAbout.Size = New System.Drawing.Size(40, 22)
        Me.tsbtnAbout.Text = "About"
        '
        'tmrMisc
        '
        Me.tmrMisc.Enabled = True
        Me.tmrMisc.Interval = 3000
        '
        'RefreshPreviewBox
        '
        Me.RefreshPreviewBox.BackColor = System.Drawing.SystemColors.Window
        Me.RefreshPreviewBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.RefreshPreviewBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RefreshPreviewBox.Location = New System.Drawing.Point(690, 156)
        Me.RefreshPreviewBox.Name = "RefreshPreviewBox"
        Me.RefreshPreviewBox.Size = New System.Drawing.Size(100, 50)
        Me.RefreshPreviewBox.TabIndex = 153
        Me.RefreshPreviewBox.TabStop = False
        Me.RefreshPreviewBox.Visible = False
        Me.RefreshPreviewBox.WaitOnLoad = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1156, 588)
        Me.Controls.Add(Me.RefreshPreviewBox)
        Me.Controls.Add(Me.HorizontalToolStrip)
        Me.Controls.Add(Me.LabelPreviewBox)
        Me.Controls.Add(Me.VerticalToolStrip)
        Me.Controls.Add(Me.lblSign)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.tbtest)
        Me.Controls.Add(Me.picbox1)
        Me.HelpButton = True
        Me.hhp.SetHelpKeyword(Me, "index.htm")
        Me.hhp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.hhp.SetShowHelp(Me, True)
        Me.Text = "EZ Print"
        CType(Me.LabelPreviewBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picbox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusBar.ResumeLayout(False)
        Me.StatusBar.PerformLayout()
        Me.VerticalToolStrip.ResumeLayout(False)
        Me.VerticalToolStrip.PerformLayout()
        Me.HorizontalToolStrip.ResumeLayout(False)
        Me.HorizontalToolStrip.PerformLayout()
        CType(Me.RefreshPreviewBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
