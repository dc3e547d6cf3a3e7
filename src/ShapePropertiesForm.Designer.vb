<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShapePropertiesForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShapePropertiesForm))
        btnFillColor = New RoundedButton()
        btnBorderColor = New RoundedButton()
        nudCornerRadius = New NumericUpDown()
        nudBorderWidth = New NumericUpDown()
        btnOk = New RoundedButton()
        picPreview = New PictureBox()
        Label1 = New Label()
        Label2 = New Label()
        pnlTitleBar = New Panel()
        btnClose = New RoundedButton()
        lblTitle = New Label()
        btnFillPipet = New PictureBox()
        btnBorderPipet = New PictureBox()
        btnGradientColor = New RoundedButton()
        btnGradientPipet = New PictureBox()
        CType(nudCornerRadius, ComponentModel.ISupportInitialize).BeginInit()
        CType(nudBorderWidth, ComponentModel.ISupportInitialize).BeginInit()
        CType(picPreview, ComponentModel.ISupportInitialize).BeginInit()
        pnlTitleBar.SuspendLayout()
        CType(btnFillPipet, ComponentModel.ISupportInitialize).BeginInit()
        CType(btnBorderPipet, ComponentModel.ISupportInitialize).BeginInit()
        CType(btnGradientPipet, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' btnFillColor
        ' 
        btnFillColor.BackColor = Color.ForestGreen
        btnFillColor.CornerRadius = 5
        btnFillColor.DisabledColor = Color.FromArgb(CByte(200), CByte(200), CByte(200))
        btnFillColor.DisabledTextColor = Color.FromArgb(CByte(120), CByte(120), CByte(120))
        btnFillColor.FlatAppearance.BorderSize = 0
        btnFillColor.FlatStyle = FlatStyle.Flat
        btnFillColor.Font = New Font("Segoe UI Emoji", 10F, FontStyle.Bold)
        btnFillColor.ForeColor = Color.LightGray
        btnFillColor.HoverColor = Color.LimeGreen
        btnFillColor.HoverTextColor = Color.FromArgb(CByte(255), CByte(255), CByte(150))
        btnFillColor.Location = New Point(247, 81)
        btnFillColor.Name = "btnFillColor"
        btnFillColor.NormalColor = Color.ForestGreen
        btnFillColor.NormalTextColor = Color.LightGray
        btnFillColor.Size = New Size(115, 40)
        btnFillColor.TabIndex = 0
        btnFillColor.Text = "Fill Color"
        btnFillColor.UseVisualStyleBackColor = False
        ' 
        ' btnBorderColor
        ' 
        btnBorderColor.BackColor = Color.ForestGreen
        btnBorderColor.CornerRadius = 5
        btnBorderColor.DisabledColor = Color.FromArgb(CByte(200), CByte(200), CByte(200))
        btnBorderColor.DisabledTextColor = Color.FromArgb(CByte(120), CByte(120), CByte(120))
        btnBorderColor.FlatAppearance.BorderSize = 0
        btnBorderColor.FlatStyle = FlatStyle.Flat
        btnBorderColor.Font = New Font("Segoe UI Emoji", 10F, FontStyle.Bold)
        btnBorderColor.ForeColor = Color.LightGray
        btnBorderColor.HoverColor = Color.LimeGreen
        btnBorderColor.HoverTextColor = Color.FromArgb(CByte(255), CByte(255), CByte(150))
        btnBorderColor.Location = New Point(244, 189)
        btnBorderColor.Name = "btnBorderColor"
        btnBorderColor.NormalColor = Color.ForestGreen
        btnBorderColor.NormalTextColor = Color.LightGray
        btnBorderColor.Size = New Size(118, 40)
        btnBorderColor.TabIndex = 1
        btnBorderColor.Text = "Border Color"
        btnBorderColor.UseVisualStyleBackColor = False
        ' 
        ' nudCornerRadius
        ' 
        nudCornerRadius.Location = New Point(127, 237)
        nudCornerRadius.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        nudCornerRadius.Name = "nudCornerRadius"
        nudCornerRadius.Size = New Size(44, 23)
        nudCornerRadius.TabIndex = 2
        nudCornerRadius.Value = New Decimal(New Integer() {1, 0, 0, 0})
        ' 
        ' nudBorderWidth
        ' 
        nudBorderWidth.Location = New Point(125, 266)
        nudBorderWidth.Name = "nudBorderWidth"
        nudBorderWidth.Size = New Size(46, 23)
        nudBorderWidth.TabIndex = 3
        nudBorderWidth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        ' 
        ' btnOk
        ' 
        btnOk.BackColor = Color.ForestGreen
        btnOk.CornerRadius = 5
        btnOk.DisabledColor = Color.FromArgb(CByte(200), CByte(200), CByte(200))
        btnOk.DisabledTextColor = Color.FromArgb(CByte(120), CByte(120), CByte(120))
        btnOk.FlatAppearance.BorderSize = 0
        btnOk.FlatStyle = FlatStyle.Flat
        btnOk.Font = New Font("Segoe UI Emoji", 10F, FontStyle.Bold)
        btnOk.ForeColor = Color.LightGray
        btnOk.HoverColor = Color.LimeGreen
        btnOk.HoverTextColor = Color.FromArgb(CByte(255), CByte(255), CByte(150))
        btnOk.Location = New Point(296, 256)
        btnOk.Name = "btnOk"
        btnOk.NormalColor = Color.ForestGreen
        btnOk.NormalTextColor = Color.LightGray
        btnOk.Size = New Size(115, 40)
        btnOk.TabIndex = 4
        btnOk.Text = "OK"
        btnOk.UseVisualStyleBackColor = False
        ' 
        ' picPreview
        ' 
        picPreview.Location = New Point(37, 81)
        picPreview.Name = "picPreview"
        picPreview.Size = New Size(200, 150)
        picPreview.TabIndex = 5
        picPreview.TabStop = False
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(39, 241)
        Label1.Name = "Label1"
        Label1.Size = New Size(84, 15)
        Label1.TabIndex = 6
        Label1.Text = "Corner Radius:"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(53, 270)
        Label2.Name = "Label2"
        Label2.Size = New Size(68, 15)
        Label2.TabIndex = 7
        Label2.Text = "Border Size:"
        ' 
        ' pnlTitleBar
        ' 
        pnlTitleBar.Controls.Add(btnClose)
        pnlTitleBar.Controls.Add(lblTitle)
        pnlTitleBar.Dock = DockStyle.Top
        pnlTitleBar.Location = New Point(2, 2)
        pnlTitleBar.Name = "pnlTitleBar"
        pnlTitleBar.Size = New Size(432, 49)
        pnlTitleBar.TabIndex = 8
        ' 
        ' btnClose
        ' 
        btnClose.BackColor = Color.ForestGreen
        btnClose.CornerRadius = 5
        btnClose.DisabledColor = Color.FromArgb(CByte(200), CByte(200), CByte(200))
        btnClose.DisabledTextColor = Color.FromArgb(CByte(120), CByte(120), CByte(120))
        btnClose.FlatAppearance.BorderSize = 0
        btnClose.FlatStyle = FlatStyle.Flat
        btnClose.Font = New Font("Segoe UI Emoji", 14F, FontStyle.Bold)
        btnClose.ForeColor = Color.LightGray
        btnClose.HoverColor = Color.Red
        btnClose.HoverTextColor = Color.FromArgb(CByte(255), CByte(255), CByte(150))
        btnClose.Location = New Point(377, 4)
        btnClose.Name = "btnClose"
        btnClose.NormalColor = Color.ForestGreen
        btnClose.NormalTextColor = Color.LightGray
        btnClose.Size = New Size(52, 42)
        btnClose.TabIndex = 5
        btnClose.Text = "x"
        btnClose.UseVisualStyleBackColor = False
        ' 
        ' lblTitle
        ' 
        lblTitle.AutoSize = True
        lblTitle.Font = New Font("Segoe UI Semibold", 14.25F, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.Point, CByte(0))
        lblTitle.Location = New Point(12, 8)
        lblTitle.Name = "lblTitle"
        lblTitle.Size = New Size(157, 25)
        lblTitle.TabIndex = 0
        lblTitle.Text = "Shape Properties"
        ' 
        ' btnFillPipet
        ' 
        btnFillPipet.BackColor = Color.LightGray
        btnFillPipet.Cursor = Cursors.Hand
        btnFillPipet.Image = My.Resources.Resources.eyedropper
        btnFillPipet.Location = New Point(368, 85)
        btnFillPipet.Name = "btnFillPipet"
        btnFillPipet.Size = New Size(43, 36)
        btnFillPipet.SizeMode = PictureBoxSizeMode.StretchImage
        btnFillPipet.TabIndex = 9
        btnFillPipet.TabStop = False
        ' 
        ' btnBorderPipet
        ' 
        btnBorderPipet.BackColor = Color.LightGray
        btnBorderPipet.Cursor = Cursors.Hand
        btnBorderPipet.Image = My.Resources.Resources.eyedropper
        btnBorderPipet.Location = New Point(368, 193)
        btnBorderPipet.Name = "btnBorderPipet"
        btnBorderPipet.Size = New Size(43, 36)
        btnBorderPipet.SizeMode = PictureBoxSizeMode.StretchImage
        btnBorderPipet.TabIndex = 10
        btnBorderPipet.TabStop = False
        ' 
        ' btnGradientColor
        ' 
        btnGradientColor.BackColor = Color.ForestGreen
        btnGradientColor.CornerRadius = 5
        btnGradientColor.DisabledColor = Color.FromArgb(CByte(200), CByte(200), CByte(200))
        btnGradientColor.DisabledTextColor = Color.FromArgb(CByte(120), CByte(120), CByte(120))
        btnGradientColor.FlatAppearance.BorderSize = 0
        btnGradientColor.FlatStyle = FlatStyle.Flat
        btnGradientColor.Font = New Font("Segoe UI Emoji", 10F, FontStyle.Bold)
        btnGradientColor.ForeColor = Color.LightGray
        btnGradientColor.HoverColor = Color.LimeGreen
        btnGradientColor.HoverTextColor = Color.FromArgb(CByte(255), CByte(255), CByte(150))
        btnGradientColor.Location = New Point(247, 136)
        btnGradientColor.Name = "btnGradientColor"
        btnGradientColor.NormalColor = Color.ForestGreen
        btnGradientColor.NormalTextColor = Color.LightGray
        btnGradientColor.Size = New Size(115, 40)
        btnGradientColor.TabIndex = 11
        btnGradientColor.Text = "Gradient Color"
        btnGradientColor.UseVisualStyleBackColor = False
        ' 
        ' btnGradientPipet
        ' 
        btnGradientPipet.BackColor = Color.LightGray
        btnGradientPipet.Cursor = Cursors.Hand
        btnGradientPipet.Image = My.Resources.Resources.eyedropper
        btnGradientPipet.Location = New Point(368, 136)
        btnGradientPipet.Name = "btnGradientPipet"
        btnGradientPipet.Size = New Size(43, 36)
        btnGradientPipet.SizeMode = PictureBoxSizeMode.StretchImage
        btnGradientPipet.TabIndex = 12
        btnGradientPipet.TabStop = False
        ' 
        ' ShapePropertiesForm
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(436, 313)
        Controls.Add(btnGradientPipet)
        Controls.Add(btnGradientColor)
        Controls.Add(btnBorderPipet)
        Controls.Add(btnFillPipet)
        Controls.Add(pnlTitleBar)
        Controls.Add(Label2)
        Controls.Add(Label1)
        Controls.Add(picPreview)
        Controls.Add(btnOk)
        Controls.Add(nudBorderWidth)
        Controls.Add(nudCornerRadius)
        Controls.Add(btnBorderColor)
        Controls.Add(btnFillColor)
        FormBorderStyle = FormBorderStyle.FixedSingle
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        Name = "ShapePropertiesForm"
        Padding = New Padding(2)
        StartPosition = FormStartPosition.CenterParent
        Text = "Background Shape"
        CType(nudCornerRadius, ComponentModel.ISupportInitialize).EndInit()
        CType(nudBorderWidth, ComponentModel.ISupportInitialize).EndInit()
        CType(picPreview, ComponentModel.ISupportInitialize).EndInit()
        pnlTitleBar.ResumeLayout(False)
        pnlTitleBar.PerformLayout()
        CType(btnFillPipet, ComponentModel.ISupportInitialize).EndInit()
        CType(btnBorderPipet, ComponentModel.ISupportInitialize).EndInit()
        CType(btnGradientPipet, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents btnFillColor As RoundedButton
    Friend WithEvents btnBorderColor As RoundedButton
    Friend WithEvents nudCornerRadius As NumericUpDown
    Friend WithEvents nudBorderWidth As NumericUpDown
    Friend WithEvents btnOk As RoundedButton
    Friend WithEvents picPreview As PictureBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents pnlTitleBar As Panel
    Friend WithEvents lblTitle As Label
    Friend WithEvents btnClose As RoundedButton
    Friend WithEvents btnFillPipet As PictureBox
    Friend WithEvents btnBorderPipet As PictureBox
    Friend WithEvents btnGradientColor As RoundedButton
    Friend WithEvents btnGradientPipet As PictureBox
End Class
