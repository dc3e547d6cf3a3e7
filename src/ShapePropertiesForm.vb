' A borderless dark dialog for editing a CoverShapeItem's fill colour, gradient colour, border
' colour, corner radius and border width, with a live rounded-rectangle preview. The fill and
' border choices wait in the colour buttons' BackColor until OK copies them onto the item.
' Gradient choices are written to the item at once, because the preview reads GradientColor2 and
' UseGradient from the item. The title bar is dragged through a Win32 message, and the pipette
' buttons sample a screen pixel through a near-transparent full-screen overlay.
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D


Public Class ShapePropertiesForm
    ''' <summary>
    ''' SendMessage and ReleaseCapture are used together so the borderless form can be dragged by
    ''' its title bar.
    ''' </summary>
    <DllImport("user32.dll")>
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer,
                                         ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    End Function

    <DllImport("user32.dll")>
    Private Shared Function ReleaseCapture() As Boolean
    End Function

    ''' <summary>
    ''' Posting a non-client left-button-down with HTCAPTION makes Windows act as if the caption was
    ''' pressed, which starts its own window-move loop.
    ''' </summary>
    Private Const WM_NCLBUTTONDOWN As Integer = &HA1
    Private Const HTCAPTION As Integer = 2

    ''' <summary>
    ''' The dialog writes straight into this item: gradient edits right away, the rest in
    ''' btnOk_Click.
    ''' </summary>
    Private _ShapeItem As CoverShapeItem

    Public Property ShapeItem As CoverShapeItem
        Get
            Return _ShapeItem
        End Get
        Set(value As CoverShapeItem)
            _ShapeItem = value
        End Set
    End Property

    ''' <summary>
    ''' InitializeComponent must run before any control is touched, and ShapeItem must be set before
    ''' its values are read into the controls.
    ''' </summary>
    Public Sub New(item As CoverShapeItem)
        InitializeComponent()
        ShapeItem = item
        ApplyDarkTheme()

        btnFillColor.BackColor = ShapeItem.FillColor
        btnBorderColor.BackColor = ShapeItem.BorderColor
        ' With no stored second colour, the gradient end is derived from the fill, a lighter shade
        ' from ControlPaint.Light with 0.8.
        If ShapeItem.GradientColor2 = Color.Empty Then
            ShapeItem.GradientColor2 = ControlPaint.Light(ShapeItem.FillColor, 0.8F)
        End If
        btnGradientColor.BackColor = ShapeItem.GradientColor2
        ' Setting a NumericUpDown Value outside Minimum..Maximum throws, so the stored radius is
        ' clamped first; with a maximum of 100, a radius of 500 loads as 100.
        nudCornerRadius.Value = Math.Max(nudCornerRadius.Minimum, Math.Min(nudCornerRadius.Maximum, CDec(ShapeItem.CornerRadius)))
        nudBorderWidth.Value = CDec(ShapeItem.BorderWidth)

        ' The spinners only trigger a repaint; picPreview_Paint reads their current values itself.
        AddHandler nudCornerRadius.ValueChanged, Sub(s, e) picPreview.Invalidate()
        AddHandler nudBorderWidth.ValueChanged, Sub(s, e) picPreview.Invalidate()


    End Sub

    ''' <summary>
    ''' Removing the OS frame leaves pnlTitleBar as the only caption. Me.Controls holds only direct
    ''' children, so labels nested in panels keep their colour.
    ''' </summary>
    Private Sub ApplyDarkTheme()
        Me.FormBorderStyle = FormBorderStyle.None
        Me.BackColor = Color.FromArgb(60, 60, 60)
        Me.ForeColor = Color.FromArgb(241, 241, 241)
        ' Text color for the form

        ' Set text color for all controls
        For Each ctrl As Control In Me.Controls
            If TypeOf ctrl Is Label Then
                ctrl.ForeColor = Color.FromArgb(241, 241, 241)
            End If
        Next
        pnlTitleBar.BackColor = Color.Black ' Color of the title bar
        picPreview.BackColor = Color.White ' Background color of the preview picture box

    End Sub

    ''' <summary>
    ''' The mouse-down gives the panel mouse capture, which has to be released before the system
    ''' move loop can take over.
    ''' </summary>
    Private Sub pnlTitleBar_MouseDown(sender As Object, e As MouseEventArgs) Handles pnlTitleBar.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' move the form
            ReleaseCapture()
            SendMessage(Me.Handle, WM_NCLBUTTONDOWN, HTCAPTION, 0)
        End If
    End Sub

    ''' <summary>
    ''' Same drag handling as the panel, so grabbing the title text also moves the form.
    ''' </summary>
    Private Sub lblTitle_MouseDown(sender As Object, e As MouseEventArgs) Handles lblTitle.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' move the form
            ReleaseCapture()
            SendMessage(Me.Handle, WM_NCLBUTTONDOWN, HTCAPTION, 0)
        End If
    End Sub

    ''' <summary>
    ''' Cancel leaves the fields that only btnOk_Click writes unchanged. GradientColor2 and
    ''' UseGradient may already have been set by the colour handlers.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub btnFillColor_Click(sender As Object, e As EventArgs) Handles btnFillColor.Click
        Using dlg As New ColorDialog()
            dlg.Color = btnFillColor.BackColor
            If dlg.ShowDialog() = DialogResult.OK Then
                btnFillColor.BackColor = dlg.Color
                ' The preview reads the gradient from the item and OK saves btnGradientColor, so
                ' both get the derived colour.
                ShapeItem.GradientColor2 = ControlPaint.Light(dlg.Color, 0.8F)
                btnGradientColor.BackColor = ShapeItem.GradientColor2
                picPreview.Invalidate()
            End If
        End Using
    End Sub

    Private Sub btnBorderColor_Click(sender As Object, e As EventArgs) Handles btnBorderColor.Click
        Using dlg As New ColorDialog()
            dlg.Color = btnBorderColor.BackColor
            If dlg.ShowDialog() = DialogResult.OK Then
                btnBorderColor.BackColor = dlg.Color
                picPreview.Invalidate()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The preview takes fill and border from the buttons and gradient settings from the item, so
    ''' it matches what OK will store.
    ''' </summary>
    Private Sub picPreview_Paint(sender As Object, e As PaintEventArgs) Handles picPreview.Paint
        Dim g = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias

        ' Fill the background with a white color
        g.Clear(Color.FromArgb(255, 255, 255)) ' White background

        ' Calculate the scaled rectangle size to fit within the picture box
        Dim padding = 15 ' Padding around the rectangle
        ' There are 15 pixels of padding on each side. For example, a 200x150 box gives a
        ' rectangle at (15,15) sized 170x120, which leaves room for the border pen.
        Dim scaledRect As New RectangleF(padding, padding, picPreview.Width - padding * 2, picPreview.Height - padding * 2)

        ' Draw the rounded rectangle with the selected radius, fill color, and border color
        If scaledRect.Width > 0 AndAlso scaledRect.Height > 0 Then
            Dim fillColor = btnFillColor.BackColor
            Dim borderColor = btnBorderColor.BackColor
            Dim gradientColor = ShapeItem.GradientColor2
            Dim radius = Convert.ToInt32(nudCornerRadius.Value)
            Dim borderWidth = Convert.ToSingle(nudBorderWidth.Value)
            Dim useGradient As Boolean = ShapeItem.UseGradient
            DrawRoundedRectanglePreview(g, scaledRect, radius, fillColor, gradientColor, borderColor, borderWidth, useGradient)
        End If
    End Sub



    ''' <summary>
    ''' Builds a closed path from four quarter-circle arcs, clockwise from the top left. CloseFigure
    ''' and the arc ends supply the straight edges.
    ''' </summary>
    Private Sub DrawRoundedRectanglePreview(g As Graphics, rect As RectangleF, radius As Integer, fillColor As Color, gradientColor2 As Color, borderColor As Color, borderWidth As Single, useGradient As Boolean)
        If rect.Width <= 0 OrElse rect.Height <= 0 Then Exit Sub

        Using path As New GraphicsPath()
            ' The arc box is the diameter, capped by the shorter side. Radius 80 on a 170x120
            ' rectangle gives d=120, so the left and right arcs meet and the shape becomes a
            ' stadium.
            Dim d As Single = radius * 2
            d = Math.Min(d, rect.Width)
            d = Math.Min(d, rect.Height)
            ' Top left
            path.AddArc(rect.X, rect.Y, d, d, 180, 90)
            ' Top right
            path.AddArc(rect.Right - d, rect.Y, d, d, 270, 90)
            ' Bottom right
            path.AddArc(rect.Right - d, rect.Bottom - d, d, d, 0, 90)
            ' Bottom left
            path.AddArc(rect.X, rect.Bottom - d, d, d, 90, 90)
            path.CloseFigure()
            If useGradient Then
                ' The vertical gradient runs from fillColor at the rectangle's top to
                ' gradientColor2 at its bottom.
                Using brush As New LinearGradientBrush(rect, fillColor, gradientColor2, LinearGradientMode.Vertical)
                    g.FillPath(brush, path)
                End Using
            Else
                Using brush As New SolidBrush(fillColor)
                    g.FillPath(brush, path)
                End Using
            End If
            ' The pen is centred on the path, so half the border width lies outside rect. A zero
            ' width or a Transparent colour skips the stroke.
            If borderWidth > 0 AndAlso borderColor <> Color.Transparent Then
                Using pen As New Pen(borderColor, borderWidth)
                    g.DrawPath(pen, path)
                End Using
            End If
        End Using
    End Sub


    ''' <summary>
    ''' Commits every button and spinner value to the item and turns on the gradient, whatever
    ''' UseGradient was before.
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ShapeItem.FillColor = btnFillColor.BackColor
        ShapeItem.GradientColor2 = btnGradientColor.BackColor
        ShapeItem.BorderColor = btnBorderColor.BackColor
        ShapeItem.CornerRadius = Convert.ToInt32(nudCornerRadius.Value)
        ShapeItem.BorderWidth = Convert.ToSingle(nudBorderWidth.Value)
        ShapeItem.UseGradient = True
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub


    Private Sub ShapePropertiesForm_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ' Draw a light gray border around the form
        Using pen As New Pen(Color.LightGray, 1)
            ' DrawRectangle with a 1-pixel pen covers Width+1 by Height+1 pixels, so shrinking the
            ' rectangle keeps the right and bottom edges inside the client area.
            Dim rect As Rectangle = Me.ClientRectangle
            rect.Width -= 2
            rect.Height -= 2
            e.Graphics.DrawRectangle(pen, rect)
        End Using
    End Sub

    ''' <summary>
    ''' Hiding the form and pumping messages takes the dialog off the screen before sampling. An
    ''' Empty result means the pick was cancelled, and the colour is kept.
    ''' </summary>
    Private Sub btnFillPipet_Click(sender As Object, e As EventArgs) Handles btnFillPipet.Click
        Me.Hide()
        Application.DoEvents()
        Dim picked = PickColorFromScreen()
        Me.Show()
        If picked <> Color.Empty Then
            btnFillColor.BackColor = picked
            picPreview.Invalidate()
        End If
    End Sub

    Private Sub btnBorderPipet_Click(sender As Object, e As EventArgs) Handles btnBorderPipet.Click
        Me.Hide()
        Application.DoEvents()
        Dim picked = PickColorFromScreen()
        Me.Show()
        If picked <> Color.Empty Then
            btnBorderColor.BackColor = picked
            picPreview.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Unlike the fill and border pipettes, this one also writes the item and turns the gradient
    ''' on, so the preview shows it at once.
    ''' </summary>
    Private Sub btnGradientPipet_Click(sender As Object, e As EventArgs) Handles btnGradientPipet.Click
        Me.Hide()
        Application.DoEvents()
        Dim picked = PickColorFromScreen()
        Me.Show()
        If picked <> Color.Empty Then
            btnGradientColor.BackColor = picked
            ShapeItem.GradientColor2 = btnGradientColor.BackColor
            ShapeItem.UseGradient = True
            picPreview.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' A topmost, 5% opaque black form over the primary screen catches the click. A left-click
    ''' copies the single pixel under the cursor, and any other button cancels and returns
    ''' Color.Empty.
    ''' </summary>
    Private Function PickColorFromScreen() As Color
        Dim pickedColor As Color = Color.Empty
        Me.Hide()
        Application.DoEvents()
        Using overlay As New Form()
            overlay.FormBorderStyle = FormBorderStyle.None
            overlay.StartPosition = FormStartPosition.Manual
            overlay.Bounds = Screen.PrimaryScreen.Bounds
            overlay.Cursor = Cursors.Cross
            overlay.TopMost = True
            overlay.BackColor = Color.Black
            overlay.Opacity = 0.05
            AddHandler overlay.MouseDown, Sub(s, ev)
                                              If ev.Button = MouseButtons.Left Then
                                                  Using bmp As New Bitmap(1, 1)
                                                      Using g = Graphics.FromImage(bmp)
                                                          g.CopyFromScreen(Cursor.Position, Point.Empty, New Size(1, 1))
                                                      End Using
                                                      ' A colour read from a pixel never equals
                                                      ' Color.Empty, so callers can use Empty to detect a
                                                      ' cancel.
                                                      pickedColor = bmp.GetPixel(0, 0)
                                                  End Using
                                                  overlay.DialogResult = DialogResult.OK
                                              Else
                                                  overlay.DialogResult = DialogResult.Cancel
                                              End If
                                              overlay.Close()
                                          End Sub
            ' The first form in OpenForms becomes the overlay's owner, unless it is this dialog,
            ' in which case the overlay is shown without one.
            Dim ownerForm As Form = Application.OpenForms.Item(0)
            If ownerForm IsNot Nothing AndAlso ownerForm IsNot Me Then
                overlay.ShowDialog(ownerForm)
            Else
                overlay.ShowDialog()
            End If
        End Using

        Return pickedColor
    End Function

    ''' <summary>
    ''' The choice goes to both the button and the item, and the gradient is turned on, because the
    ''' preview reads the gradient from the item.
    ''' </summary>
    Private Sub btnGradientColor_Click(sender As Object, e As EventArgs) Handles btnGradientColor.Click
        Using dlg As New ColorDialog()
            dlg.Color = btnGradientColor.BackColor
            dlg.FullOpen = True ' Always show the custom colors layout
            If dlg.ShowDialog() = DialogResult.OK Then
                btnGradientColor.BackColor = dlg.Color
                ShapeItem.GradientColor2 = dlg.Color
                ShapeItem.UseGradient = True
                picPreview.Invalidate()
            End If
        End Using
    End Sub


End Class
