Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        picCanvas = New PictureBox()
        btnLoadBack = New RoundedButton()
        btnLoadSpine = New RoundedButton()
        btnLoadFront = New RoundedButton()
        btnPrint = New RoundedButton()
        ofd = New OpenFileDialog()
        fontDlg = New FontDialog()
        colorDlg = New ColorDialog()
        btnLoadFull = New RoundedButton()
        sfd = New SaveFileDialog()
        btnAddText = New RoundedButton()
        cmbCoverType = New ComboBox()
        pnlTitleBar = New Panel()
        pbIcon = New PictureBox()
        halfzwaar = New Label()
        btnMaximize = New RoundedButton()
        btnMinimize = New RoundedButton()
        btnClose = New RoundedButton()
        lblFormTitle = New Label()
        Label2 = New Label()
        btnAddImage = New RoundedButton()
        ToolStrip1 = New ToolStrip()
        ToolStripDropDownButton1 = New ToolStripDropDownButton()
        btnOpen = New ToolStripMenuItem()
        btnSave = New ToolStripMenuItem()
        ToolStripSeparator1 = New ToolStripSeparator()
        btnSavePdf = New ToolStripMenuItem()
        btnExport = New ToolStripMenuItem()
        ddbLogos = New ToolStripDropDownButton()
        AddLogoToolStripMenuItem = New ToolStripMenuItem()
        tsBack = New ToolStripButton()
        tsSpine = New ToolStripButton()
        tsFront = New ToolStripButton()
        tsFull = New ToolStripButton()
        tsText = New ToolStripButton()
        tsImage = New ToolStripButton()
        tsBtnFancyText = New ToolStripButton()
        btnBackground = New ToolStripButton()
        btnReset = New RoundedButton()
        btnPrintPreview = New RoundedButton()
        CType(picCanvas, ComponentModel.ISupportInitialize).BeginInit()
        pnlTitleBar.SuspendLayout()
        CType(pbIcon, ComponentModel.ISupportInitialize).BeginInit()
        ToolStrip1.SuspendLayout()
        SuspendLayout()
        ' 
        ' picCanvas
        ' 
        picCanvas.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        picCanvas.BackColor = Color.White
        picCanvas.Location = New Point(31, 125)
        picCanvas.Name = "picCanvas"
        picCanvas.Size = New Size(868, 592)
        picCanvas.TabIndex = 0
        picCanvas.TabStop = False
        ' 
        ' btnLoadBack
        ' 
        btnLoadBack.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnLoadBack.BackColor = Color.Green
        btnLoadBack.CornerRadius = 5
        btnLoadBack.DisabledColor = Color.FromArgb(CByte(200), CByte(200), CByte(200))
        btnLoadBack.DisabledTextColor = Color.FromArgb(CByte(120), CByte(120), CByte(120))
        btnLoadBack.FlatStyle = FlatStyle.Flat
        btnLoadBack.Font = New Font("Segoe UI Emoji", 10F, FontStyle.Bold)
        btnLoadBack.ForeColor = Color.LightGray
        btnLoadBack.HoverColor = Color.LimeGreen
        btnLoadBack.HoverTextColor = Color.White
        btnLoadBack.Location = New Point(931, 128)
        btnLoadBack.Name = "btnLoadBack"
        btnLoadBack.NormalColor = Color.Green
        btnLoadBack.NormalTextColor = Color.LightGray
        btnLoadBack.Size = New Size(204, 37)
        btnLoadBack.TabIndex = 1
        btnLoadBack.Text = "Back"
        btnLoadBack.UseVisualStyleBackColor = False
        ' 
        ' btnLoadSpine
        ' 
        btnLoadSpine.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnLoadSpine.BackColor = Color.Green
        btnLoadSpine.CornerRadius = 5
        btnLoadSpine.DisabledColor = Color.FromArgb(CByte(200), CByte(200), CByte(200))
        btnLoadSpine.DisabledTextColor = Color.FromArgb(CByte(120), CByte(120), CByte(120))
        btnLoadSpine.FlatStyle = FlatStyle.Flat
        btnLoadSpine.Font = New Font("Segoe UI Emoji", 10F, FontStyle.Bold)
        btnLoadSpine.ForeColor = Color.LightGray
        btnLoadSpine.HoverColor = Color.LimeGreen
        btnLoadSpine.HoverTextColor = Color.White
        btnLoadSpine.Location = New Point(931, 171)
        btnLoadSpine.Name = "btnLoadSpine"
        btnLoadSpine.NormalColor = Color.Green
        btnLoadSpine.NormalTextColor = Color.LightGray
        btnLoadSpine.Size = New Size(204, 37)
        btnLoadSpine.TabIndex = 2
        btnLoadSpine.Text = "Spine"
        btnLoadSpine.UseVisualStyleBackColor = False
        ' 
        ' btnLoadFront
        ' 
        btnLoadFront.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnLoadFront.BackColor = Color.Green
        btnLoadFront.CornerRadius = 5
        btnLoadFront.DisabledColor = Color.FromArgb(CByte(200), CByte(200), CByte(200))
        btnLoadFront.DisabledTextColor = Color.FromArgb(CByte(120), CByte(120), CByte(120))
        btnLoadFront.FlatStyle = FlatStyle.Flat
        btnLoadFront.Font = New Font("Segoe UI Emoji", 10F, FontStyle.Bold)
        btnLoadFront.ForeColor = Color.LightGray
        btnLoadFront.HoverColor = Color.LimeGreen
        btnLoadFront.HoverTextColor = Color.White
        btnLoadFront.Location = New Point(931, 214)
        btnLoadFront.Name = "btnLoadFront"
        btnLoadFront.NormalColor = Color.Green
        btnLoadFront.NormalTextColor = Color.LightGray
        btnLoadFront.Size = New Size(204, 37)
        btnLoadFront.TabIndex = 3
        btnLoadFront.Text = "Front"
        btnLoadFront.UseVisualStyleBackColor = False
        ' 
        ' btnPrint
        ' 
        btnPrint.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnPrint.BackColor = Color.Green
        btnPrint.CornerRadius = 5
        btnPrint.DisabledColor = Color.FromArgb(CByte(200), CByte(200), CByte(200))
        btnPrint.DisabledTextColor = Color.FromArgb(CByte(120), CByte(120), CByte(120))
        btnPrint.FlatStyle = FlatStyle.Flat
        btnPrint.Font = New Font("Segoe UI Emoji", 14F, FontStyle.Bold)
        btnPrint.ForeColor = Color.LightGray
        btnPrint.HoverColor = Color.LimeGreen
        btnPrint.HoverTextColor = Color.White
        btnPrint.Location = New Point(931, 682)
        btnPrint.Name = "btnPrint"
        btnPrint.NormalColor = Color.Green
        btnPrint.NormalTextColor = Color.LightGray
        btnPrint.Size = New Size(204, 37)
        btnPrint.TabIndex = 4
        btnPrint.Text = "PRINT"
        btnPrint.UseVisualStyleBackColor = False
        ' 
        ' btnLoadFull
        ' 
        btnLoadFull.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnLoadFull.BackColor = Color.Green
        btnLoadFull.CornerRadius = 5
        btnLoadFull.DisabledColor = Color.FromArgb(CByte(200), CByte(200), CByte(200))
        btnLoadFull.DisabledTextColor = Color.FromArgb(CByte(120), CByte(120), CByte(120))
        btnLoadFull.FlatStyle = FlatStyle.Flat
        btnLoadFull.Font = New Font("Segoe UI Emoji", 10F, FontStyle.Bold)
        btnLoadFull.ForeColor = Color.LightGray
        btnLoadFull.HoverColor = Color.LimeGreen
        btnLoadFull.HoverTextColor = Color.White
        btnLoadFull.Location = New Point(931, 257)
        btnLoadFull.Name = "btnLoadFull"
        btnLoadFull.NormalColor = Color.Green
        btnLoadFull.NormalTextColor = Color.LightGray
        btnLoadFull.Size = New Size(204, 37)
        btnLoadFull.TabIndex = 9
        btnLoadFull.Text = "Full Cover"
        btnLoadFull.UseVisualStyleBackColor = False
        ' 
        ' btnAddText
        ' 
        btnAddText.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnAddText.BackColor = Color.Green
        btnAddText.CornerRadius = 5
        btnAddText.DisabledColor = Color.FromArgb(CByte(200), CByte(200), CByte(200))
        btnAddText.DisabledTextColor = Color.FromArgb(CByte(120), CByte(120), CByte(120))
        btnAddText.FlatStyle = FlatStyle.Flat
        btnAddText.Font = New Font("Segoe UI Emoji", 10F, FontStyle.Bold)
        btnAddText.ForeColor = Color.LightGray
        btnAddText.HoverColor = Color.LimeGreen
        btnAddText.HoverTextColor = Color.White
        btnAddText.Location = New Point(931, 300)
        btnAddText.Name = "btnAddText"
        btnAddText.NormalColor = Color.Green
        btnAddText.NormalTextColor = Color.LightGray
        btnAddText.Size = New Size(204, 37)
        btnAddText.TabIndex = 12
        btnAddText.Text = "Add Text"
        btnAddText.UseVisualStyleBackColor = False
        ' 
        ' cmbCoverType
        ' 
        cmbCoverType.FormattingEnabled = True
        cmbCoverType.Location = New Point(109, 96)
        cmbCoverType.Name = "cmbCoverType"
        cmbCoverType.Size = New Size(265, 23)
        cmbCoverType.TabIndex = 13
        ' 
        ' pnlTitleBar
        ' 
        pnlTitleBar.BackColor = Color.FromArgb(CByte(45), CByte(45), CByte(48))
        pnlTitleBar.Controls.Add(pbIcon)
        pnlTitleBar.Controls.Add(btnMaximize)
        pnlTitleBar.Controls.Add(btnMinimize)
        pnlTitleBar.Controls.Add(btnClose)
        pnlTitleBar.Controls.Add(halfzwaar)
        pnlTitleBar.Controls.Add(lblFormTitle)
        pnlTitleBar.Dock = DockStyle.Top
        pnlTitleBar.Location = New Point(0, 0)
        pnlTitleBar.Name = "pnlTitleBar"
        pnlTitleBar.Size = New Size(1167, 45)
        pnlTitleBar.TabIndex = 14
        ' 
        ' pbIcon
        ' 
        pbIcon.Image = CType(resources.GetObject("pbIcon.Image"), Image)
        pbIcon.Location = New Point(3, 3)
        pbIcon.Name = "pbIcon"
        pbIcon.Size = New Size(48, 36)
        pbIcon.TabIndex = 6
        pbIcon.TabStop = False
        ' 
        ' halfzwaar
        ' 
        halfzwaar.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        halfzwaar.AutoSize = True
        halfzwaar.Font = New Font("Segoe UI", 14.25F, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.Point, CByte(0))
        halfzwaar.ForeColor = Color.DarkGray
        halfzwaar.Location = New Point(882, 9)
        halfzwaar.Name = "halfzwaar"
        halfzwaar.Size = New Size(127, 25)
        halfzwaar.TabIndex = 5
        halfzwaar.Text = "coverstudio.example"
        ' 
        ' btnMaximize
        ' 
        btnMaximize.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnMaximize.BackColor = Color.ForestGreen
        btnMaximize.CornerRadius = 5
        btnMaximize.DisabledColor = Color.FromArgb(CByte(200), CByte(200), CByte(200))
        btnMaximize.DisabledTextColor = Color.FromArgb(CByte(120), CByte(120), CByte(120))
        btnMaximize.FlatStyle = FlatStyle.Flat
        btnMaximize.Font = New Font("Segoe UI Emoji", 10F, FontStyle.Bold)
        btnMaximize.ForeColor = Color.White
        btnMaximize.HoverColor = Color.Red
        btnMaximize.HoverTextColor = Color.FromArgb(CByte(255), CByte(255), CByte(150))
        btnMaximize.Location = New Point(1072, 6)
        btnMaximize.Name = "btnMaximize"
        btnMaximize.NormalColor = Color.ForestGreen
        btnMaximize.NormalTextColor = Color.White
        btnMaximize.Size = New Size(40, 32)
        btnMaximize.TabIndex = 4
        btnMaximize.Text = "🗖"
        btnMaximize.UseVisualStyleBackColor = False
        ' 
        ' btnMinimize
        ' 
        btnMinimize.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnMinimize.BackColor = Color.ForestGreen
        btnMinimize.CornerRadius = 5
        btnMinimize.DisabledColor = Color.FromArgb(CByte(200), CByte(200), CByte(200))
        btnMinimize.DisabledTextColor = Color.FromArgb(CByte(120), CByte(120), CByte(120))
        btnMinimize.FlatStyle = FlatStyle.Flat
        btnMinimize.Font = New Font("Segoe UI Emoji", 10F, FontStyle.Bold)
        btnMinimize.ForeColor = Color.White
        btnMinimize.HoverColor = Color.Red
        btnMinimize.HoverTextColor = Color.FromArgb(CByte(255), CByte(255), CByte(150))
        btnMinimize.Location = New Point(1026, 6)
        btnMinimize.Name = "btnMinimize"
        btnMinimize.NormalColor = Color.ForestGreen
        btnMinimize.NormalTextColor = Color.White
        btnMinimize.Size = New Size(40, 32)
        btnMinimize.TabIndex = 3
        btnMinimize.Text = "—"
        btnMinimize.UseVisualStyleBackColor = False
        ' 
        ' btnClose
        ' 
        btnClose.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnClose.BackColor = Color.ForestGreen
        btnClose.CornerRadius = 5
        btnClose.DisabledColor = Color.FromArgb(CByte(200), CByte(200), CByte(200))
        btnClose.DisabledTextColor = Color.FromArgb(CByte(120), CByte(120), CByte(120))
        btnClose.FlatStyle = FlatStyle.Flat
        btnClose.Font = New Font("Segoe UI Emoji", 10F, FontStyle.Bold)
        btnClose.ForeColor = Color.White
        btnClose.HoverColor = Color.Red
        btnClose.HoverTextColor = Color.FromArgb(CByte(255), CByte(255), CByte(150))
        btnClose.Location = New Point(1118, 6)
        btnClose.Name = "btnClose"
        btnClose.NormalColor = Color.ForestGreen
        btnClose.NormalTextColor = Color.White
        btnClose.Size = New Size(40, 32)
        btnClose.TabIndex = 2
        btnClose.Text = "✕"
        btnClose.UseVisualStyleBackColor = False
        ' 
        ' lblFormTitle
        ' 
        lblFormTitle.AutoSize = True
        lblFormTitle.Font = New Font("Segoe UI", 14.25F, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.Point, CByte(0))
        lblFormTitle.ForeColor = Color.White
        lblFormTitle.Location = New Point(57, 13)
        lblFormTitle.Name = "lblFormTitle"
        lblFormTitle.Size = New Size(146, 25)
        lblFormTitle.TabIndex = 0
        lblFormTitle.Text = "Cover Designer"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.ForeColor = Color.WhiteSmoke
        Label2.Location = New Point(28, 99)
        Label2.Name = "Label2"
        Label2.Size = New Size(75, 15)
        Label2.TabIndex = 15
        Label2.Text = "Select Cover:"
        ' 
        ' btnAddImage
        ' 
        btnAddImage.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnAddImage.BackColor = Color.Green
        btnAddImage.CornerRadius = 5
        btnAddImage.DisabledColor = Color.FromArgb(CByte(200), CByte(200), CByte(200))
        btnAddImage.DisabledTextColor = Color.FromArgb(CByte(120), CByte(120), CByte(120))
        btnAddImage.FlatStyle = FlatStyle.Flat
        btnAddImage.Font = New Font("Segoe UI Emoji", 10F, FontStyle.Bold)
        btnAddImage.ForeColor = Color.LightGray
        btnAddImage.HoverColor = Color.LimeGreen
        btnAddImage.HoverTextColor = Color.White
        btnAddImage.Location = New Point(931, 343)
        btnAddImage.Name = "btnAddImage"
        btnAddImage.NormalColor = Color.Green
        btnAddImage.NormalTextColor = Color.LightGray
        btnAddImage.Size = New Size(204, 37)
        btnAddImage.TabIndex = 16
        btnAddImage.Text = "Add Image"
        btnAddImage.UseVisualStyleBackColor = False
        ' 
        ' ToolStrip1
        ' 
        ToolStrip1.GripStyle = ToolStripGripStyle.Hidden
        ToolStrip1.Items.AddRange(New ToolStripItem() {ToolStripDropDownButton1, ddbLogos, tsBack, tsSpine, tsFront, tsFull, tsText, tsImage, tsBtnFancyText, btnBackground})
        ToolStrip1.Location = New Point(0, 45)
        ToolStrip1.Name = "ToolStrip1"
        ToolStrip1.Padding = New Padding(5)
        ToolStrip1.RenderMode = ToolStripRenderMode.System
        ToolStrip1.Size = New Size(1167, 36)
        ToolStrip1.TabIndex = 17
        ToolStrip1.Text = "ToolStrip1"
        ' 
        ' ToolStripDropDownButton1
        ' 
        ToolStripDropDownButton1.AutoToolTip = False
        ToolStripDropDownButton1.DisplayStyle = ToolStripItemDisplayStyle.Text
        ToolStripDropDownButton1.DropDownItems.AddRange(New ToolStripItem() {btnOpen, btnSave, ToolStripSeparator1, btnSavePdf, btnExport})
        ToolStripDropDownButton1.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        ToolStripDropDownButton1.Image = CType(resources.GetObject("ToolStripDropDownButton1.Image"), Image)
        ToolStripDropDownButton1.ImageTransparentColor = Color.Magenta
        ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        ToolStripDropDownButton1.Size = New Size(45, 23)
        ToolStripDropDownButton1.Text = "File"
        ' 
        ' btnOpen
        ' 
        btnOpen.BackColor = Color.Black
        btnOpen.ForeColor = Color.White
        btnOpen.Name = "btnOpen"
        btnOpen.Size = New Size(186, 24)
        btnOpen.Text = "Open"
        ' 
        ' btnSave
        ' 
        btnSave.BackColor = Color.Black
        btnSave.ForeColor = Color.White
        btnSave.Name = "btnSave"
        btnSave.Size = New Size(186, 24)
        btnSave.Text = "Save"
        ' 
        ' ToolStripSeparator1
        ' 
        ToolStripSeparator1.Name = "ToolStripSeparator1"
        ToolStripSeparator1.Size = New Size(183, 6)
        ' 
        ' btnSavePdf
        ' 
        btnSavePdf.ForeColor = Color.White
        btnSavePdf.Name = "btnSavePdf"
        btnSavePdf.Size = New Size(186, 24)
        btnSavePdf.Text = "Save as PDF"
        ' 
        ' btnExport
        ' 
        btnExport.BackColor = Color.Black
        btnExport.ForeColor = Color.White
        btnExport.Name = "btnExport"
        btnExport.Size = New Size(186, 24)
        btnExport.Text = "Export as Image"
        ' 
        ' ddbLogos
        ' 
        ddbLogos.AutoToolTip = False
        ddbLogos.DisplayStyle = ToolStripItemDisplayStyle.Text
        ddbLogos.DropDownItems.AddRange(New ToolStripItem() {AddLogoToolStripMenuItem})
        ddbLogos.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        ddbLogos.Image = CType(resources.GetObject("ddbLogos.Image"), Image)
        ddbLogos.ImageTransparentColor = Color.Magenta
        ddbLogos.Name = "ddbLogos"
        ddbLogos.Size = New Size(88, 23)
        ddbLogos.Text = "Add Logo"
        ' 
        ' AddLogoToolStripMenuItem
        ' 
        AddLogoToolStripMenuItem.Name = "AddLogoToolStripMenuItem"
        AddLogoToolStripMenuItem.Size = New Size(144, 24)
        AddLogoToolStripMenuItem.Text = "Add Logo"
        ' 
        ' tsBack
        ' 
        tsBack.AutoToolTip = False
        tsBack.DisplayStyle = ToolStripItemDisplayStyle.Text
        tsBack.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        tsBack.Image = CType(resources.GetObject("tsBack.Image"), Image)
        tsBack.ImageTransparentColor = Color.Magenta
        tsBack.Name = "tsBack"
        tsBack.Size = New Size(89, 23)
        tsBack.Text = "Back Cover"
        ' 
        ' tsSpine
        ' 
        tsSpine.AutoToolTip = False
        tsSpine.DisplayStyle = ToolStripItemDisplayStyle.Text
        tsSpine.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        tsSpine.Image = CType(resources.GetObject("tsSpine.Image"), Image)
        tsSpine.ImageTransparentColor = Color.Magenta
        tsSpine.Name = "tsSpine"
        tsSpine.Size = New Size(50, 23)
        tsSpine.Text = "Spine"
        ' 
        ' tsFront
        ' 
        tsFront.AutoToolTip = False
        tsFront.DisplayStyle = ToolStripItemDisplayStyle.Text
        tsFront.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        tsFront.Image = CType(resources.GetObject("tsFront.Image"), Image)
        tsFront.ImageTransparentColor = Color.Magenta
        tsFront.Name = "tsFront"
        tsFront.Size = New Size(92, 23)
        tsFront.Text = "Front Cover"
        ' 
        ' tsFull
        ' 
        tsFull.AutoSize = False
        tsFull.DisplayStyle = ToolStripItemDisplayStyle.Text
        tsFull.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        tsFull.Image = CType(resources.GetObject("tsFull.Image"), Image)
        tsFull.ImageTransparentColor = Color.Magenta
        tsFull.Name = "tsFull"
        tsFull.Size = New Size(80, 23)
        tsFull.Text = "Full Cover"
        ' 
        ' tsText
        ' 
        tsText.AutoToolTip = False
        tsText.DisplayStyle = ToolStripItemDisplayStyle.Text
        tsText.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        tsText.Image = CType(resources.GetObject("tsText.Image"), Image)
        tsText.ImageTransparentColor = Color.Magenta
        tsText.Name = "tsText"
        tsText.Size = New Size(73, 23)
        tsText.Text = "Add Text"
        ' 
        ' tsImage
        ' 
        tsImage.AutoToolTip = False
        tsImage.DisplayStyle = ToolStripItemDisplayStyle.Text
        tsImage.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        tsImage.Image = CType(resources.GetObject("tsImage.Image"), Image)
        tsImage.ImageTransparentColor = Color.Magenta
        tsImage.Name = "tsImage"
        tsImage.Padding = New Padding(0, 0, 20, 0)
        tsImage.Size = New Size(107, 23)
        tsImage.Text = "Add Image"
        ' 
        ' tsBtnFancyText
        ' 
        tsBtnFancyText.AutoToolTip = False
        tsBtnFancyText.DisplayStyle = ToolStripItemDisplayStyle.Text
        tsBtnFancyText.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        tsBtnFancyText.Image = CType(resources.GetObject("tsBtnFancyText.Image"), Image)
        tsBtnFancyText.ImageTransparentColor = Color.Magenta
        tsBtnFancyText.Name = "tsBtnFancyText"
        tsBtnFancyText.Size = New Size(83, 23)
        tsBtnFancyText.Text = "Fancy Text"
        ' 
        ' btnBackground
        ' 
        btnBackground.AutoToolTip = False
        btnBackground.DisplayStyle = ToolStripItemDisplayStyle.Text
        btnBackground.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        btnBackground.Image = CType(resources.GetObject("btnBackground.Image"), Image)
        btnBackground.ImageTransparentColor = Color.Magenta
        btnBackground.Name = "btnBackground"
        btnBackground.Size = New Size(174, 23)
        btnBackground.Text = "Background Colorshape"
        ' 
        ' btnReset
        ' 
        btnReset.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnReset.BackColor = Color.Green
        btnReset.CornerRadius = 5
        btnReset.DisabledColor = Color.FromArgb(CByte(200), CByte(200), CByte(200))
        btnReset.DisabledTextColor = Color.FromArgb(CByte(120), CByte(120), CByte(120))
        btnReset.FlatStyle = FlatStyle.Flat
        btnReset.Font = New Font("Segoe UI Emoji", 10F, FontStyle.Bold)
        btnReset.ForeColor = Color.LightGray
        btnReset.HoverColor = Color.LimeGreen
        btnReset.HoverTextColor = Color.White
        btnReset.Location = New Point(931, 388)
        btnReset.Name = "btnReset"
        btnReset.NormalColor = Color.Green
        btnReset.NormalTextColor = Color.LightGray
        btnReset.Size = New Size(204, 37)
        btnReset.TabIndex = 18
        btnReset.Text = "Reset"
        btnReset.UseVisualStyleBackColor = False
        ' 
        ' btnPrintPreview
        ' 
        btnPrintPreview.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnPrintPreview.BackColor = Color.Green
        btnPrintPreview.CornerRadius = 5
        btnPrintPreview.DisabledColor = Color.FromArgb(CByte(200), CByte(200), CByte(200))
        btnPrintPreview.DisabledTextColor = Color.FromArgb(CByte(120), CByte(120), CByte(120))
        btnPrintPreview.FlatStyle = FlatStyle.Flat
        btnPrintPreview.Font = New Font("Segoe UI Emoji", 10F, FontStyle.Bold)
        btnPrintPreview.ForeColor = Color.LightGray
        btnPrintPreview.HoverColor = Color.LimeGreen
        btnPrintPreview.HoverTextColor = Color.White
        btnPrintPreview.Location = New Point(931, 630)
        btnPrintPreview.Name = "btnPrintPreview"
        btnPrintPreview.NormalColor = Color.Green
        btnPrintPreview.NormalTextColor = Color.LightGray
        btnPrintPreview.Size = New Size(204, 37)
        btnPrintPreview.TabIndex = 19
        btnPrintPreview.Text = "PREVIEW"
        btnPrintPreview.UseVisualStyleBackColor = False
        ' 
        ' Form1
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.FromArgb(CByte(30), CByte(30), CByte(30))
        ClientSize = New Size(1167, 776)
        Controls.Add(btnPrintPreview)
        Controls.Add(btnReset)
        Controls.Add(ToolStrip1)
        Controls.Add(btnAddImage)
        Controls.Add(Label2)
        Controls.Add(pnlTitleBar)
        Controls.Add(cmbCoverType)
        Controls.Add(btnAddText)
        Controls.Add(btnLoadFull)
        Controls.Add(btnPrint)
        Controls.Add(btnLoadFront)
        Controls.Add(btnLoadSpine)
        Controls.Add(btnLoadBack)
        Controls.Add(picCanvas)
        FormBorderStyle = FormBorderStyle.None
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        KeyPreview = True
        MinimumSize = New Size(1040, 734)
        Name = "Form1"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Cover Designer"
        CType(picCanvas, ComponentModel.ISupportInitialize).EndInit()
        pnlTitleBar.ResumeLayout(False)
        pnlTitleBar.PerformLayout()
        CType(pbIcon, ComponentModel.ISupportInitialize).EndInit()
        ToolStrip1.ResumeLayout(False)
        ToolStrip1.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub
End Class
