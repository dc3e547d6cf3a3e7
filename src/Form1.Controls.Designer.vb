Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents picCanvas As PictureBox
    Friend WithEvents btnLoadBack As RoundedButton
    Friend WithEvents btnLoadSpine As RoundedButton
    Friend WithEvents btnLoadFront As RoundedButton
    Friend WithEvents btnPrint As RoundedButton
    Friend WithEvents ofd As OpenFileDialog
    Friend WithEvents fontDlg As FontDialog
    Friend WithEvents colorDlg As ColorDialog
    Friend WithEvents btnLoadFull As RoundedButton
    Friend WithEvents sfd As SaveFileDialog
    Friend WithEvents btnAddText As RoundedButton
    Friend WithEvents cmbCoverType As ComboBox
    Friend WithEvents pnlTitleBar As Panel
    Friend WithEvents btnClose As RoundedButton
    Friend WithEvents lblFormTitle As Label
    Friend WithEvents btnMinimize As RoundedButton
    Friend WithEvents btnMaximize As RoundedButton
    Friend WithEvents Label2 As Label
    Friend WithEvents halfzwaar As Label
    Friend WithEvents btnAddImage As RoundedButton
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ddbLogos As ToolStripDropDownButton
    Friend WithEvents AddLogoToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents tsBack As ToolStripButton
    Friend WithEvents tsSpine As ToolStripButton
    Friend WithEvents tsFront As ToolStripButton
    Friend WithEvents tsFull As ToolStripButton
    Friend WithEvents tsText As ToolStripButton
    Friend WithEvents tsImage As ToolStripButton
    Friend WithEvents btnReset As RoundedButton
    Friend WithEvents pbIcon As PictureBox
    Friend WithEvents btnPrintPreview As RoundedButton
    Friend WithEvents tsBtnFancyText As ToolStripButton
    Friend WithEvents ToolStripDropDownButton1 As ToolStripDropDownButton
    Friend WithEvents btnOpen As ToolStripMenuItem
    Friend WithEvents btnSave As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents btnSavePdf As ToolStripMenuItem
    Friend WithEvents btnExport As ToolStripMenuItem
End Class
