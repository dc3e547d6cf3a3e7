' Runs a dialog for editing a text item's content, alignment, font family and style, fill colors
' (solid or a two-color gradient) and outline. Callers set the public properties before showing
' it. Load fills the font and alignment combos, applies color defaults and syncs button swatches
' and enabled states. The color buttons store picks in private fields and repaint the two preview
' panels. OK rebuilds the font from the combo and checkboxes and closes with OK, while the close
' button returns Cancel, but an alignment change is written to EditingTextItem as soon as the
' combo selection changes.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Runtime.InteropServices

Public Class TextPropertiesForm
#Region "Variables"

    ''' <summary>
    ''' Holds an alignment assigned before Load has filled the combo; the getter falls back to it
    ''' while nothing is selected, and Load reapplies it once the items exist.
    ''' </summary>
    Private _initialAlignment As StringAlignment = StringAlignment.Near ' Default

    Public Property TextAlignment As StringAlignment
        Get
            ' Reads the enum from the selected KeyValuePair, so the combo is the source of truth
            ' once it has a selection.
            Return If(cmbAlignment.SelectedItem IsNot Nothing,
                  DirectCast(cmbAlignment.SelectedItem, KeyValuePair(Of String, StringAlignment)).Value,
                  _initialAlignment)
        End Get
        Set(value As StringAlignment)
            _initialAlignment = value
            ' Before Load the combo has no items, so nothing is selected here and the stored field
            ' carries the value until Load calls this again.
            SelectAlignmentInCombo(value)
        End Set
    End Property

    ''' <summary>
    ''' Linear search comparing each pair's enum value; if none matches, the current selection is
    ''' left as it is. Every item must be a KeyValuePair(Of String, StringAlignment) or DirectCast
    ''' throws, and selecting one raises SelectedIndexChanged, which also writes the alignment to
    ''' EditingTextItem.
    ''' </summary>
    Private Sub SelectAlignmentInCombo(val As StringAlignment)
        If cmbAlignment IsNot Nothing Then
            For Each item In cmbAlignment.Items
                Dim kvp = DirectCast(item, KeyValuePair(Of String, StringAlignment))
                If kvp.Value = val Then
                    cmbAlignment.SelectedItem = kvp
                    Return
                End If
            Next
        End If
    End Sub

    ' Holds the item being edited
    Public Property EditingTextItem As CoverTextItem

    ' Holds the 'original' values for comparison if needed
    Private _primaryColor As Color = Color.Black
    Private _secondaryColor As Color = Color.White
    Private _outlineColor As Color = Color.Black
    ''' <summary>
    ''' Load reads this font's family and bold/italic flags into the controls; OK replaces it with a
    ''' newly built font.
    ''' </summary>
    Private _selectedFont As Font = New Font("Arial", 12, FontStyle.Bold)
#End Region

#Region "Control Handling"

    ' For moving a borderless window
    <DllImport("user32.dll", EntryPoint:="ReleaseCapture")>
    Private Shared Function ReleaseCapture() As Boolean
    End Function

    <DllImport("user32.dll", EntryPoint:="SendMessage")>
    Private Shared Function SendMessage(hWnd As IntPtr, Msg As Integer, wParam As Integer, lParam As Integer) As IntPtr
    End Function

    Private Sub pnlTitleBar_MouseDown(sender As Object, e As MouseEventArgs) Handles lblFormTitle.MouseDown, pnlTitleBar.MouseDown
        If (e.Button = MouseButtons.Left) Then
            ' Drops the mouse capture the control took on mouse-down so the window can handle the
            ' following non-client message.
            ReleaseCapture()
            ' &HA1 is WM_NCLBUTTONDOWN and 2 is HTCAPTION, so Windows treats the press as a click
            ' on a caption and runs its own move loop, letting the form follow the mouse.
            SendMessage(Me.Handle, &HA1, 2, 0)
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Public Property EnteredText As String
        Get
            Return txtContent.Text
        End Get
        Set(value As String)
            txtContent.Text = value
        End Set
    End Property

    Public Property PrimaryColor As Color
        Get
            ' Colors live in fields rather than being read back from the buttons; each setter also
            ' paints its button so the swatch shows the value.
            Return _primaryColor
        End Get
        Set(value As Color)
            _primaryColor = value
            btnPrimaryColor.BackColor = value
        End Set
    End Property

    Public Property SecondaryColor As Color
        Get
            Return _secondaryColor
        End Get
        Set(value As Color)
            _secondaryColor = value
            btnSecondaryColor.BackColor = value
        End Set
    End Property

    Public Property OutlineColor As Color
        Get
            Return _outlineColor
        End Get
        Set(value As Color)
            _outlineColor = value
            btnOutlineColor.BackColor = value
        End Set
    End Property

    Public Property OutlineWidth As Single
        Get
            Return CSng(numOutlineWidth.Value)
        End Get
        Set(value As Single)
            ' NumericUpDown.Value throws ArgumentOutOfRangeException if the value lies outside the
            ' control's Minimum and Maximum.
            numOutlineWidth.Value = CDec(value)
        End Set
    End Property

    Public Property UseGradient As Boolean
        Get
            Return chkUseGradient.Checked
        End Get
        Set(value As Boolean)
            chkUseGradient.Checked = value
            ' Setting Checked to its current value raises no CheckedChanged, so the toggle is
            ' applied directly to keep enabled states right either way.
            ToggleGradientControls(value)
        End Set
    End Property

    Public Property UseOutline As Boolean
        Get
            Return chkUseOutline.Checked
        End Get
        Set(value As Boolean)
            chkUseOutline.Checked = value
            ToggleOutlineControls(value)
        End Set
    End Property

    ' Font as property
    Public Property SelectedFont As Font
        Get
            Return _selectedFont
        End Get
        Set(value As Font)
            ' Only stores the font; the combo and checkboxes pick it up in Load, not here.
            _selectedFont = value
        End Set
    End Property

    ' On form load, populate controls
    Private Sub TextPropertiesForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Font families combobox
        cmbFontFamily.Items.Clear()
        ' Only families that support the Regular style are listed, so a SelectedFont from a family
        ' without it finds no entry and OK then falls back to Arial.
        For Each family As FontFamily In FontFamily.Families
            If family.IsStyleAvailable(FontStyle.Regular) Then
                cmbFontFamily.Items.Add(family.Name)
            End If
        Next

        ' The three pairs are added only when the combo is empty; DisplayMember shows the Key text
        ' while the enum stays in Value.
        If cmbAlignment.Items.Count = 0 Then
            cmbAlignment.Items.Add(New KeyValuePair(Of String, StringAlignment)("Left", StringAlignment.Near))
            cmbAlignment.Items.Add(New KeyValuePair(Of String, StringAlignment)("Center", StringAlignment.Center))
            cmbAlignment.Items.Add(New KeyValuePair(Of String, StringAlignment)("Right", StringAlignment.Far))

            cmbAlignment.DisplayMember = "Key"   ' What's shown in the dropdown
            cmbAlignment.ValueMember = "Value"   ' The actual value
        End If
        ' Applies the stored alignment now that items exist, which also pushes it to
        ' EditingTextItem through SelectedIndexChanged.
        Call SelectAlignmentInCombo(_initialAlignment)

        ' Preselect font
        If SelectedFont IsNot Nothing Then
            ' A family name not present in the list leaves no entry selected. The Else branch is
            ' reached only if a caller set SelectedFont to Nothing, since the field starts as
            ' Arial.
            cmbFontFamily.SelectedItem = SelectedFont.FontFamily.Name
            chkBold.Checked = SelectedFont.Bold
            chkItalic.Checked = SelectedFont.Italic
        Else
            cmbFontFamily.SelectedItem = "Arial"
        End If

        ' The fields start as Black and White, so this runs only when a caller set both colors to
        ' Color.Empty; for example, both Empty gives a red-to-yellow gradient with a black outline
        ' and both checkboxes on.
        If _primaryColor = Color.Empty AndAlso _secondaryColor = Color.Empty Then
            _primaryColor = Color.Red
            _secondaryColor = Color.Yellow
            _outlineColor = Color.Black

            chkUseGradient.Checked = True
            chkUseOutline.Checked = True
        End If
        ' Covers an Empty outline color on its own, when the two fill colors were given.
        If _outlineColor = Color.Empty Then _outlineColor = Color.Black

        ' Colors
        btnPrimaryColor.BackColor = _primaryColor
        btnSecondaryColor.BackColor = _secondaryColor
        btnOutlineColor.BackColor = _outlineColor

        ' UI states
        ToggleGradientControls(chkUseGradient.Checked)
        ToggleOutlineControls(chkUseOutline.Checked)

        ' Give focus to text box
        txtContent.Focus()
        ' Selecting all lets typing replace the existing text straight away.
        txtContent.SelectAll()
    End Sub

    ' ========== FONT SELECT LOGIC ============
    Private Sub btnSelectFont_Click(sender As Object, e As EventArgs)
        ' Seeds the dialog with the current font; on Cancel SelectedFont is left untouched.
        FontDialog1.Font = _selectedFont
        If FontDialog1.ShowDialog() = DialogResult.OK Then
            SelectedFont = FontDialog1.Font
        End If
    End Sub

    ' ========== COLOR PICK LOGIC ============
    ' Pick first color and set it as 'primary color'
    Private Sub btnPrimaryColor_Click(sender As Object, e As EventArgs) Handles btnPrimaryColor.Click
        ColorDialog1.Color = _primaryColor
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            PrimaryColor = ColorDialog1.Color
        End If
        ' Repaints the preview so the gradient reflects the new color; this also runs after
        ' Cancel.
        pnlGradientPreview.Invalidate()
    End Sub

    ' Pick second color and set it as 'secondary color'
    Private Sub btnSecondaryColor_Click(sender As Object, e As EventArgs) Handles btnSecondaryColor.Click
        ColorDialog1.Color = _secondaryColor
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            SecondaryColor = ColorDialog1.Color
        End If
        pnlGradientPreview.Invalidate()
    End Sub

    ' Pick outline color
    Private Sub btnOutlineColor_Click(sender As Object, e As EventArgs) Handles btnOutlineColor.Click
        ColorDialog1.Color = _outlineColor
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            OutlineColor = ColorDialog1.Color
        End If
        pnlOutlinePreview.Invalidate()
    End Sub
#End Region

#Region "Gradient/Outline Controls"

    ''' <summary>
    ''' Keeps the button's enabled state and the preview in step with the checkbox.
    ''' </summary>
    Private Sub chkUseGradient_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseGradient.CheckedChanged
        ToggleGradientControls(chkUseGradient.Checked)
        pnlGradientPreview.Invalidate()
    End Sub

    Private Sub chkUseOutline_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseOutline.CheckedChanged
        ToggleOutlineControls(chkUseOutline.Checked)
        pnlOutlinePreview.Invalidate()
    End Sub

    ' Enables/disables the secondary color button based on gradient checkbox
    Private Sub ToggleGradientControls(enabled As Boolean)
        ' Only the secondary button is toggled because the primary color is also the solid fill
        ' used when the gradient is off.
        btnSecondaryColor.Enabled = enabled
    End Sub

    ' Enables/disables outline color and width
    Private Sub ToggleOutlineControls(enabled As Boolean)
        btnOutlineColor.Enabled = enabled
        numOutlineWidth.Enabled = enabled
    End Sub
#End Region

#Region "Final Action"

    ' When user hits "OK"
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' Build a new Font based on the font family & style
        Dim selectedFamilyName As String =
            If(cmbFontFamily.SelectedItem IsNot Nothing,
               cmbFontFamily.SelectedItem.ToString(),
               "Arial")

        ' Style flags are combined with Or; for example, bold and italic checked gives Bold Or
        ' Italic, and neither gives Regular.
        Dim style As FontStyle = FontStyle.Regular
        If chkBold.Checked Then style = style Or FontStyle.Bold
        If chkItalic.Checked Then style = style Or FontStyle.Italic

        ' Size is fixed at 12 points whatever size the incoming or dialog-picked font had.
        Dim finalFont As New Font(selectedFamilyName, 12, style)
        SelectedFont = finalFont

        ' Close the dialog with a "OK" result
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
#End Region

#Region "Paint Handling"
    Private Sub cmbFontFamily_DrawItem(sender As Object, e As DrawItemEventArgs) Handles cmbFontFamily.DrawItem
        ' Index is -1 when the combo draws with no item, so nothing is drawn then.
        If e.Index >= 0 Then
            Dim fontName As String = cmbFontFamily.Items(e.Index).ToString()
            ' Masks the Selected flag out of the combined state bits.
            Dim isSelected = (e.State And DrawItemState.Selected) = DrawItemState.Selected

            ' BACKGROUND
            If isSelected Then
                Using highlightBrush As New SolidBrush(Color.FromArgb(0, 122, 204))
                    e.Graphics.FillRectangle(highlightBrush, e.Bounds) ' Highlight color
                End Using
            Else
                Using normalBrush As New SolidBrush(Color.FromArgb(40, 40, 40))
                    e.Graphics.FillRectangle(normalBrush, e.Bounds) 'Normal color
                End Using
            End If

            ' FONT
            Try
                ' Each entry is previewed in its own typeface at 11 points; if creating or drawing
                ' with it throws, the name is drawn in white Arial 10 instead.
                Using fontPreview As New Font(fontName, 11, FontStyle.Regular),
                      textBrush As New SolidBrush(If(isSelected, Color.White, Color.FromArgb(220, 220, 220)))
                    e.Graphics.DrawString(fontName, fontPreview, textBrush, e.Bounds.X + 4, e.Bounds.Y + 3)
                End Using
            Catch ex As Exception
                ' Fallback in case font fails to load
                Using fallbackFont As New Font("Arial", 10, FontStyle.Regular)
                    e.Graphics.DrawString(fontName, fallbackFont, Brushes.White, e.Bounds.X + 4, e.Bounds.Y + 3)
                End Using
            End Try

            e.DrawFocusRectangle()
        End If
    End Sub

    Private Sub TextPropertiesForm_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint
        Dim borderWidth As Single = 2.5
        Using pen As New Pen(Color.FromArgb(90, 90, 90), borderWidth)
            ' Adjust rectangle to align the inside edge with the panel
            Dim adjustedRect = New RectangleF(borderWidth / 2, borderWidth / 2, Me.ClientSize.Width - borderWidth, Me.ClientSize.Height - borderWidth)
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            e.Graphics.DrawRectangle(pen, adjustedRect.X, adjustedRect.Y, adjustedRect.Width, adjustedRect.Height)
        End Using
    End Sub

    Private Sub pnlGradientPreview_Paint(sender As Object, e As PaintEventArgs) Handles pnlGradientPreview.Paint
        Dim rect = pnlGradientPreview.ClientRectangle

        ' Draw gradient or solid fill depending on checkbox
        If UseGradient Then
            ' The gradient runs left to right across the panel from the primary to the secondary
            ' color.
            Using gradBrush = New Drawing2D.LinearGradientBrush(rect, PrimaryColor, SecondaryColor, Drawing2D.LinearGradientMode.Horizontal)
                e.Graphics.FillRectangle(gradBrush, rect)
            End Using
        Else
            Using solidBrush = New SolidBrush(PrimaryColor)
                e.Graphics.FillRectangle(solidBrush, rect)
            End Using
        End If

        ' Draw border
        Using pen As New Pen(Color.FromArgb(80, 80, 80), 1)
            ' Width and height minus one keep the one-pixel border inside the client area.
            e.Graphics.DrawRectangle(pen, 0, 0, rect.Width - 1, rect.Height - 1)
        End Using
    End Sub

    Private Sub pnlOutlinePreview_Paint(sender As Object, e As PaintEventArgs) Handles pnlOutlinePreview.Paint
        Dim rect = pnlOutlinePreview.ClientRectangle

        ' Fill background
        e.Graphics.Clear(Color.FromArgb(200, 200, 200))
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        e.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias

        ' Draw outlined "Aa" if outline is enabled
        If UseOutline Then
            Using sf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                Using demoFont = New Font("Arial", 16, FontStyle.Bold)
                    Using path As New Drawing2D.GraphicsPath()
                        ' AddString takes its own em size, 30, so only demoFont's family and style
                        ' are used; the StringFormat centers the text in the panel.
                        path.AddString("Aa", demoFont.FontFamily, demoFont.Style, 30, rect, sf)

                        ' Pen for outline
                        Dim penWidth = Math.Max(1.0F, OutlineWidth)
                        Using outlinePen As New Pen(OutlineColor, penWidth)
                            outlinePen.LineJoin = Drawing2D.LineJoin.Round
                            ' The stroke is drawn before the fill, so the white fill hides its
                            ' inner half; a width of 4 shows about 2 pixels outside the glyphs.
                            e.Graphics.DrawPath(outlinePen, path)
                        End Using

                        ' Fill text interior
                        e.Graphics.FillPath(Brushes.White, path)
                    End Using
                End Using
            End Using
        Else
            ' Just show plain off-state preview
            Using sf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                ' Shows gray placeholder text centered in the panel when the outline is off.
                e.Graphics.DrawString("Uit", Me.Font, Brushes.Gray, rect, sf)
            End Using
        End If

        ' Draw border
        Using pen As New Pen(Color.FromArgb(80, 80, 80), 1)
            e.Graphics.DrawRectangle(pen, 0, 0, rect.Width - 1, rect.Height - 1)
        End Using
    End Sub

    ' Redraw outline preview when width changes
    Private Sub numOutlineWidth_ValueChanged(sender As Object, e As EventArgs) Handles numOutlineWidth.ValueChanged
        pnlOutlinePreview.Invalidate()
    End Sub
#End Region

#Region "Other Controls"
    Private Sub cmbAlignment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAlignment.SelectedIndexChanged
        ' Writes straight to the edited item, so the change stays even if the dialog is then
        ' cancelled; nothing happens while EditingTextItem is Nothing.
        If cmbAlignment.SelectedItem IsNot Nothing AndAlso EditingTextItem IsNot Nothing Then
            Dim selected = DirectCast(cmbAlignment.SelectedItem, KeyValuePair(Of String, StringAlignment))
            EditingTextItem.Alignment = selected.Value
        End If
    End Sub
#End Region
End Class
