<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TextPropertiesForm
    Inherits Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TextPropertiesForm))
        txtContent = New TextBox()
        btnPrimaryColor = New RoundedButton()
        btnSecondaryColor = New RoundedButton()
        chkUseGradient = New CheckBox()
        chkUseOutline = New CheckBox()
        FontDialog1 = New FontDialog()
        ColorDialog1 = New ColorDialog()
        btnOutlineColor = New RoundedButton()
        numOutlineWidth = New NumericUpDown()
        btnOk = New RoundedButton()
        btnCancel = New RoundedButton()
        cmbFontFamily = New ComboBox()
        chkBold = New CheckBox()
        chkItalic = New CheckBox()
        pnlTitleBar = New Panel()
        lblFormTitle = New Label()
        btnClose = New RoundedButton()
        Label1 = New Label()
        pnlGradientPreview = New Panel()
        pnlOutlinePreview = New Panel()
        cmbAlignment = New ComboBox()
        Label2 = New Label()
        CType(numOutlineWidth, ComponentModel.ISupportInitialize).BeginInit()
        pnlTitleBar.SuspendLayout()
        SuspendLayout()
        ' 
        ' txtContent
        ' 
        txtContent.BackColor = Color.Gainsboro
        txtContent.Font = New Font("Segoe UI", 11F)
        txtContent.Location = New Point(12, 84)
        txtContent.Multiline = True
        txtContent.Name = "txtContent"
        txtContent.ScrollBars = ScrollBars.Vertical
        txtContent.Size = New Size(327, 143)
        txtContent.TabIndex = 0
        txtContent.Text = "Enter text here..."
        ' 
        ' btnPrimaryColor
        ' 
        btnPrimaryColor.BackColor = Color.ForestGreen
        btnPrimaryColor.CornerRadius = 5
        btnPrimaryColor.DisabledColor = Color.FromArgb(CByte(200), CByte(200), CByte(200))
        btnPrimaryColor.DisabledTextColor = Color.FromArgb(CByte(120), CByte(120), CByte(120))
        btnPrimaryColor.FlatStyle = FlatStyle.Flat
        btnPrimaryColor.Font = New Font("Segoe UI Emoji", 10F, FontStyle.Bold)
        btnPrimaryColor.ForeColor = Color.WhiteSmoke
        btnPrimaryColor.HoverColor = Color.FromArgb(CByte(22), CByte(163), CByte(74))
        btnPrimaryColor.HoverTextColor = Color.White
        btnPrimaryColor.Location = New Point(24, 289)
        btnPrimaryColor.Name = "btnPrimaryColor"
        btnPrimaryColor.NormalColor = Color.ForestGreen
        btnPrimaryColor.NormalTextColor = Color.WhiteSmoke
        btnPrimaryColor.Size = New Size(75, 23)
        btnPrimaryColor.TabIndex = 1
        btnPrimaryColor.Text = "Color 1"
        btnPrimaryColor.UseVisualStyleBackColor = False
        ' 
        ' btnSecondaryColor
        ' 
        btnSecondaryColor.BackColor = Color.ForestGreen
        btnSecondaryColor.CornerRadius = 5
        btnSecondaryColor.DisabledColor = Color.FromArgb(CByte(200), CByte(200), CByte(200))
        btnSecondaryColor.DisabledTextColor = Color.FromArgb(CByte(120), CByte(120), CByte(120))
        btnSecondaryColor.FlatStyle = FlatStyle.Flat
        btnSecondaryColor.Font = New Font("Segoe UI Emoji", 10F, FontStyle.Bold)
        btnSecondaryColor.ForeColor = Color.WhiteSmoke
        btnSecondaryColor.HoverColor = Color.FromArgb(CByte(22), CByte(163), CByte(74))
        btnSecondaryColor.HoverTextColor = Color.White
        btnSecondaryColor.Location = New Point(118, 289)
        btnSecondaryColor.Name = "btnSecondaryColor"
        btnSecondaryColor.NormalColor = Color.ForestGreen
        btnSecondaryColor.NormalTextColor = Color.WhiteSmoke
        btnSecondaryColor.Size = New Size(75, 23)
        btnSecondaryColor.TabIndex = 2
        btnSecondaryColor.Text = "Color 2"
        btnSecondaryColor.UseVisualStyleBackColor = False
        ' 
        ' chkUseGradient
        ' 
        chkUseGradient.AutoSize = True
        chkUseGradient.Checked = True
        chkUseGradient.CheckState = CheckState.Checked
        chkUseGradient.ForeColor = Color.WhiteSmoke
        chkUseGradient.Location = New Point(26, 334)
        chkUseGradient.Name = "chkUseGradient"
        chkUseGradient.Size = New Size(71, 19)
        chkUseGradient.TabIndex = 3
        chkUseGradient.Text = "Gradient"
        chkUseGradient.UseVisualStyleBackColor = True
        ' 
        ' chkUseOutline
        ' 
        chkUseOutline.AutoSize = True
        chkUseOutline.Checked = True
        chkUseOutline.CheckState = CheckState.Checked
        chkUseOutline.ForeColor = Color.WhiteSmoke
        chkUseOutline.Location = New Point(120, 334)
        chkUseOutline.Name = "chkUseOutline"
        chkUseOutline.Size = New Size(65, 19)
        chkUseOutline.TabIndex = 4
        chkUseOutline.Text = "Outline"
        chkUseOutline.UseVisualStyleBackColor = True
        ' 
        ' btnOutlineColor
        ' 
        btnOutlineColor.BackColor = Color.ForestGreen
        btnOutlineColor.CornerRadius = 5
        btnOutlineColor.DisabledColor = Color.FromArgb(CByte(200), CByte(200), CByte(200))
        btnOutlineColor.DisabledTextColor = Color.FromArgb(CByte(120), CByte(120), CByte(120))
        btnOutlineColor.FlatStyle = FlatStyle.Flat
        btnOutlineColor.Font = New Font("Segoe UI Emoji", 10F, FontStyle.Bold)
        btnOutlineColor.ForeColor = Color.WhiteSmoke
        btnOutlineColor.HoverColor = Color.FromArgb(CByte(22), CByte(163), CByte(74))
        btnOutlineColor.HoverTextColor = Color.White
        btnOutlineColor.Location = New Point(219, 289)
        btnOutlineColor.Name = "btnOutlineColor"
        btnOutlineColor.NormalColor = Color.ForestGreen
        btnOutlineColor.NormalTextColor = Color.WhiteSmoke
        btnOutlineColor.Size = New Size(120, 23)
        btnOutlineColor.TabIndex = 6
        btnOutlineColor.Text = "Outline Color"
        btnOutlineColor.UseVisualStyleBackColor = False
        ' 
        ' numOutlineWidth
        ' 
        numOutlineWidth.DecimalPlaces = 1
        numOutlineWidth.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        numOutlineWidth.Location = New Point(220, 328)
        numOutlineWidth.Name = "numOutlineWidth"
        numOutlineWidth.Size = New Size(120, 23)
        numOutlineWidth.TabIndex = 7
        numOutlineWidth.Value = New Decimal(New Integer() {5, 0, 0, 65536})
        ' 
        ' btnOk
        ' 
        btnOk.BackColor = Color.ForestGreen
        btnOk.CornerRadius = 5
        btnOk.DialogResult = DialogResult.OK
        btnOk.DisabledColor = Color.FromArgb(CByte(200), CByte(200), CByte(200))
        btnOk.DisabledTextColor = Color.FromArgb(CByte(120), CByte(120), CByte(120))
        btnOk.FlatStyle = FlatStyle.Flat
        btnOk.Font = New Font("Segoe UI Emoji", 10F, FontStyle.Bold)
        btnOk.ForeColor = Color.WhiteSmoke
        btnOk.HoverColor = Color.FromArgb(CByte(22), CByte(163), CByte(74))
        btnOk.HoverTextColor = Color.White
        btnOk.Location = New Point(613, 328)
        btnOk.Name = "btnOk"
        btnOk.NormalColor = Color.ForestGreen
        btnOk.NormalTextColor = Color.WhiteSmoke
        btnOk.Size = New Size(94, 36)
        btnOk.TabIndex = 8
        btnOk.Text = "OK"
        btnOk.UseVisualStyleBackColor = False
        ' 
        ' btnCancel
        ' 
        btnCancel.BackColor = Color.ForestGreen
        btnCancel.CornerRadius = 5
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.DisabledColor = Color.FromArgb(CByte(200), CByte(200), CByte(200))
        btnCancel.DisabledTextColor = Color.FromArgb(CByte(120), CByte(120), CByte(120))
        btnCancel.FlatStyle = FlatStyle.Flat
        btnCancel.Font = New Font("Segoe UI Emoji", 10F, FontStyle.Bold)
        btnCancel.ForeColor = Color.WhiteSmoke
        btnCancel.HoverColor = Color.FromArgb(CByte(22), CByte(163), CByte(74))
        btnCancel.HoverTextColor = Color.White
        btnCancel.Location = New Point(509, 328)
        btnCancel.Name = "btnCancel"
        btnCancel.NormalColor = Color.ForestGreen
        btnCancel.NormalTextColor = Color.WhiteSmoke
        btnCancel.Size = New Size(98, 36)
        btnCancel.TabIndex = 9
        btnCancel.Text = "Cancel"
        btnCancel.UseVisualStyleBackColor = False
        ' 
        ' cmbFontFamily
        ' 
        cmbFontFamily.DrawMode = DrawMode.OwnerDrawFixed
        cmbFontFamily.DropDownStyle = ComboBoxStyle.DropDownList
        cmbFontFamily.Font = New Font("Segoe UI", 12F)
        cmbFontFamily.FormattingEnabled = True
        cmbFontFamily.Location = New Point(361, 195)
        cmbFontFamily.Name = "cmbFontFamily"
        cmbFontFamily.Size = New Size(246, 30)
        cmbFontFamily.TabIndex = 11
        ' 
        ' chkBold
        ' 
        chkBold.AutoSize = True
        chkBold.ForeColor = Color.WhiteSmoke
        chkBold.Location = New Point(634, 197)
        chkBold.Name = "chkBold"
        chkBold.Size = New Size(50, 19)
        chkBold.TabIndex = 12
        chkBold.Text = "Bold"
        chkBold.UseVisualStyleBackColor = True
        ' 
        ' chkItalic
        ' 
        chkItalic.AutoSize = True
        chkItalic.ForeColor = Color.WhiteSmoke
        chkItalic.Location = New Point(635, 222)
        chkItalic.Name = "chkItalic"
        chkItalic.Size = New Size(51, 19)
        chkItalic.TabIndex = 13
        chkItalic.Text = "Italic"
        chkItalic.UseVisualStyleBackColor = True
        ' 
        ' pnlTitleBar
        ' 
        pnlTitleBar.BackColor = Color.Black
        pnlTitleBar.Controls.Add(lblFormTitle)
        pnlTitleBar.Controls.Add(btnClose)
        pnlTitleBar.Dock = DockStyle.Top
        pnlTitleBar.Location = New Point(2, 2)
        pnlTitleBar.Name = "pnlTitleBar"
        pnlTitleBar.Size = New Size(715, 51)
        pnlTitleBar.TabIndex = 14
        ' 
        ' lblFormTitle
        ' 
        lblFormTitle.AutoSize = True
        lblFormTitle.Font = New Font("Segoe UI", 14F, FontStyle.Bold Or FontStyle.Italic)
        lblFormTitle.ForeColor = Color.WhiteSmoke
        lblFormTitle.Location = New Point(11, 6)
        lblFormTitle.Name = "lblFormTitle"
        lblFormTitle.Size = New Size(258, 25)
        lblFormTitle.TabIndex = 10
        lblFormTitle.Text = "Cover Designer - Fancy Text"
        ' 
        ' btnClose
        ' 
        btnClose.BackColor = Color.ForestGreen
        btnClose.CornerRadius = 5
        btnClose.DialogResult = DialogResult.OK
        btnClose.DisabledColor = Color.FromArgb(CByte(200), CByte(200), CByte(200))
        btnClose.DisabledTextColor = Color.FromArgb(CByte(120), CByte(120), CByte(120))
        btnClose.FlatStyle = FlatStyle.Flat
        btnClose.Font = New Font("Segoe UI Emoji", 14F, FontStyle.Bold)
        btnClose.ForeColor = Color.WhiteSmoke
        btnClose.HoverColor = Color.Red
        btnClose.HoverTextColor = Color.White
        btnClose.Location = New Point(664, 6)
        btnClose.Name = "btnClose"
        btnClose.NormalColor = Color.ForestGreen
        btnClose.NormalTextColor = Color.WhiteSmoke
        btnClose.Size = New Size(50, 42)
        btnClose.TabIndex = 9
        btnClose.Text = "X"
        btnClose.UseVisualStyleBackColor = False
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.ForeColor = Color.WhiteSmoke
        Label1.Location = New Point(362, 168)
        Label1.Name = "Label1"
        Label1.Size = New Size(34, 15)
        Label1.TabIndex = 15
        Label1.Text = "Font:"
        ' 
        ' pnlGradientPreview
        ' 
        pnlGradientPreview.Location = New Point(24, 233)
        pnlGradientPreview.Name = "pnlGradientPreview"
        pnlGradientPreview.Size = New Size(169, 40)
        pnlGradientPreview.TabIndex = 16
        ' 
        ' pnlOutlinePreview
        ' 
        pnlOutlinePreview.Location = New Point(219, 233)
        pnlOutlinePreview.Name = "pnlOutlinePreview"
        pnlOutlinePreview.Size = New Size(121, 40)
        pnlOutlinePreview.TabIndex = 17
        ' 
        ' cmbAlignment
        ' 
        cmbAlignment.FormattingEnabled = True
        cmbAlignment.Location = New Point(361, 132)
        cmbAlignment.Name = "cmbAlignment"
        cmbAlignment.Size = New Size(246, 23)
        cmbAlignment.TabIndex = 18
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.ForeColor = Color.WhiteSmoke
        Label2.Location = New Point(362, 105)
        Label2.Name = "Label2"
        Label2.Size = New Size(66, 15)
        Label2.TabIndex = 19
        Label2.Text = "Alignment:"
        ' 
        ' TextPropertiesForm
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.FromArgb(CByte(60), CByte(60), CByte(60))
        ClientSize = New Size(719, 376)
        Controls.Add(Label2)
        Controls.Add(cmbAlignment)
        Controls.Add(pnlOutlinePreview)
        Controls.Add(pnlGradientPreview)
        Controls.Add(Label1)
        Controls.Add(pnlTitleBar)
        Controls.Add(chkItalic)
        Controls.Add(chkBold)
        Controls.Add(cmbFontFamily)
        Controls.Add(btnCancel)
        Controls.Add(btnOk)
        Controls.Add(numOutlineWidth)
        Controls.Add(btnOutlineColor)
        Controls.Add(chkUseOutline)
        Controls.Add(chkUseGradient)
        Controls.Add(btnSecondaryColor)
        Controls.Add(btnPrimaryColor)
        Controls.Add(txtContent)
        FormBorderStyle = FormBorderStyle.None
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        Name = "TextPropertiesForm"
        Padding = New Padding(2)
        StartPosition = FormStartPosition.CenterScreen
        Text = "Fancy Text"
        CType(numOutlineWidth, ComponentModel.ISupportInitialize).EndInit()
        pnlTitleBar.ResumeLayout(False)
        pnlTitleBar.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents txtContent As TextBox
    Friend WithEvents btnPrimaryColor As RoundedButton
    Friend WithEvents btnSecondaryColor As RoundedButton
    Friend WithEvents chkUseGradient As CheckBox
    Friend WithEvents chkUseOutline As CheckBox
    Friend WithEvents FontDialog1 As FontDialog
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents btnOutlineColor As RoundedButton
    Friend WithEvents numOutlineWidth As NumericUpDown
    Friend WithEvents btnOk As RoundedButton
    Friend WithEvents btnCancel As RoundedButton
    Friend WithEvents cmbFontFamily As ComboBox
    Friend WithEvents chkBold As CheckBox
    Friend WithEvents chkItalic As CheckBox
    Friend WithEvents pnlTitleBar As Panel
    Friend WithEvents btnClose As RoundedButton
    Friend WithEvents lblFormTitle As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents pnlGradientPreview As Panel
    Friend WithEvents pnlOutlinePreview As Panel
    Friend WithEvents cmbAlignment As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
