' Sets up the designer window when it loads, loads the panel artwork and preset logos, and paints
' the whole cover. Form1_Load fills the cover-type list, the image dialog, the dark toolbar and a
' logo menu read from a "logos" folder beside the executable, then calls InitializeLayerMenu last.
' Items live in the shared coverItems list, and activeItem marks the one the context menu acts on.
' DrawCover splits the target bounds into back, spine and front rectangles by currentCoverType and
' saves them in the currentXxxRect fields. It then paints imgFullCover or the single panel images,
' then every shape item, then the text and image items, and finally the separator lines and the
' border.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The four ordering entries are kept in fields because cmsLayerMenu_Opening toggles them
    ''' later; Copy and Delete stay local since nothing else touches them. Each call appends another
    ''' full set of entries and handlers to cmsLayerMenu, so it is meant to run once.
    ''' </summary>
    Private Sub InitializeLayerMenu()
        mnuFront = New ToolStripMenuItem("Bring to Front")
        mnuForward = New ToolStripMenuItem("Bring Forward")
        mnuBackward = New ToolStripMenuItem("Send Backward")
        mnuBack = New ToolStripMenuItem("Send to Back")
        Dim mnuCopy As New ToolStripMenuItem("Copy")
        Dim mnuDelete As New ToolStripMenuItem("Delete")

        AddHandler mnuFront.Click, AddressOf mnuBringToFront_Click
        AddHandler mnuForward.Click, AddressOf mnuBringForward_Click
        AddHandler mnuBackward.Click, AddressOf mnuSendBackward_Click
        AddHandler mnuBack.Click, AddressOf mnuSendToBack_Click
        AddHandler mnuCopy.Click, AddressOf mnuCopy_Click
        AddHandler mnuDelete.Click, AddressOf mnuDelete_Click


        cmsLayerMenu.Items.AddRange({
            mnuFront,
            mnuForward,
            New ToolStripSeparator,
            mnuBackward,
            mnuBack,
            New ToolStripSeparator,
            mnuCopy,
            New ToolStripSeparator,
            mnuDelete
        })

        ' Opening fires before every display, so the enabled state always follows the item that is
        ' active at that moment.
        AddHandler cmsLayerMenu.Opening, AddressOf cmsLayerMenu_Opening
    End Sub

    Private Sub cmsLayerMenu_Opening(sender As Object, e As CancelEventArgs)
        ' DrawCover paints all shape items in a pass of their own, beneath every text and image
        ' item, so moving a shape within coverItems could never lift it above those. Its ordering
        ' entries are therefore disabled; a text item, an image item or no active item leaves all
        ' four enabled.
        Dim isShape As Boolean = TypeOf activeItem Is CoverShapeItem
        mnuFront.Enabled = Not isShape
        mnuForward.Enabled = Not isShape
        mnuBackward.Enabled = Not isShape
        mnuBack.Enabled = Not isShape
    End Sub

    Private Sub mnuDelete_Click(sender As Object, e As EventArgs)
        ' With no active item this does nothing. Otherwise the three selection references are all
        ' cleared, so no later handler keeps acting on the item just removed from the list.
        If activeItem IsNot Nothing Then
            coverItems.Remove(activeItem)
            activeItem = Nothing
            activeTextItem = Nothing
            activeImageItem = Nothing
            picCanvas.Invalidate()
        End If
    End Sub

    'Handles the Copy click event
    Private Sub mnuCopy_Click(sender As Object, e As EventArgs)
        ' The copy is built field by field. Font and Image are cloned rather than shared, so
        ' disposing either item's GDI+ object leaves the other one intact.
        If activeItem IsNot Nothing Then
            Dim newItem As CoverItem = Nothing

            If TypeOf activeItem Is CoverTextItem Then
                Dim textItem = CType(activeItem, CoverTextItem)
                ' The offset is in relative units. RelX 0.40 becomes 0.43, which is 3% of the
                ' cover width to the right, and RelY moves 3% of the height down, so the copy sits
                ' visibly beside the original. Nothing clamps the result: an item at 0.99 lands at
                ' 1.02, past the edge.
                newItem = New CoverTextItem With {
                    .Text = textItem.Text,
                    .Font = If(textItem.Font IsNot Nothing, CType(textItem.Font.Clone(), Font), Nothing),
                    .Color = textItem.Color,
                    .UseGradient = textItem.UseGradient,
                    .GradientColor2 = textItem.GradientColor2,
                    .UseOutline = textItem.UseOutline,
                    .OutlineColor = textItem.OutlineColor,
                    .OutlineWidth = textItem.OutlineWidth,
                    .RelX = textItem.RelX + 0.03F,
                    .RelY = textItem.RelY + 0.03F,
                    .RelWidth = textItem.RelWidth,
                    .RelHeight = textItem.RelHeight,
                    .RotationAngle = textItem.RotationAngle,
                    .IsSelected = True
                }
            ElseIf TypeOf activeItem Is ImageItem Then
                Dim imgItem = CType(activeItem, ImageItem)
                Dim clonedImage As Image = If(imgItem.Image IsNot Nothing, CType(imgItem.Image.Clone(), Image), Nothing)
                ' The image copy is given an empty path instead of the original's path.
                newItem = New ImageItem(clonedImage, imgItem.RelX + 0.03F, imgItem.RelY + 0.03F, imgItem.RelWidth, imgItem.RelHeight, "") With {
                    .RotationAngle = imgItem.RotationAngle,
                    .IsSelected = True
                }
            ElseIf TypeOf activeItem Is CoverShapeItem Then
                Dim shapeItem = CType(activeItem, CoverShapeItem)
                newItem = New CoverShapeItem With {
                    .FillColor = shapeItem.FillColor,
                    .GradientColor2 = shapeItem.GradientColor2,
                    .UseGradient = shapeItem.UseGradient,
                    .BorderColor = shapeItem.BorderColor,
                    .CornerRadius = shapeItem.CornerRadius,
                    .BorderWidth = shapeItem.BorderWidth,
                    .RelX = shapeItem.RelX + 0.03F,
                    .RelY = shapeItem.RelY + 0.03F,
                    .RelWidth = shapeItem.RelWidth,
                    .RelHeight = shapeItem.RelHeight,
                    .RotationAngle = shapeItem.RotationAngle,
                    .IsSelected = True
                }
            End If

            ' For an item of any other type newItem stays Nothing and nothing changes. Otherwise
            ' every item is deselected, and the copy is appended last, so it is drawn after every
            ' other item of its pass.
            If newItem IsNot Nothing Then
                For Each item In coverItems
                    item.IsSelected = False
                Next

                coverItems.Add(newItem)
                activeItem = newItem

                picCanvas.Invalidate()
            End If
        End If
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        ' Set up the form
        normalBounds = Me.Bounds 'Store the normal form bounds at loadtime
        ' The title shows only the first three parts of the executing assembly's version,
        ' Major.Minor.Build.
        Dim version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
        lblFormTitle.Text = $"Cover Designer - v{version.Major}.{version.Minor}.{version.Build}"
        AddHandler picCanvas.MouseWheel, AddressOf picCanvas_MouseWheel
        ' KeyPreview lets the form see key presses before the focused control does.
        Me.KeyPreview = True
        Me.MinimumSize = New Size(911, 608)
        ' ResizeRedraw repaints the whole form on every resize, and double buffering avoids
        ' flicker during those repaints.
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.DoubleBuffered = True

        ' Initialize cover type dropdown
        cmbCoverType.Items.Clear()
        ' The order of these entries is the index order that cmbCoverType_SelectedIndexChanged
        ' maps to CoverType values. Inserting or moving an entry here shifts that mapping.
        cmbCoverType.Items.Add("DVD (Standard - 14mm back)")
        cmbCoverType.Items.Add("DVD (Slimline - 7mm back)")
        cmbCoverType.Items.Add("Blu-ray (12mm back)")
        cmbCoverType.Items.Add("CD Jewel Case (Back)")
        cmbCoverType.Items.Add("CD Jewel Case (Front / Booklet)")
        cmbCoverType.Items.Add("CD Jewel Case (Double Booklet 240x120mm)")
        cmbCoverType.Items.Add("CD Slimline")
        ' After Clear the index is -1, so setting it to 0 raises SelectedIndexChanged. That sets
        ' currentCoverType before the first paint.
        cmbCoverType.SelectedIndex = 0 ' Default to DVD

        ' Configure file dialog for images 
        ofd.Filter = "Image Files (*.png;*.jpg;*.jpeg;*.jfif)|*.png;*.jpg;*.jpeg;*.jfif|All Files (*.*)|*.*"
        ofd.Title = "Select Image"
        ofd.RestoreDirectory = True

        ToolStrip1.RenderMode = ToolStripRenderMode.Professional
        ' The toolbar takes its colours from DarkToolStripColorTable through the professional
        ' renderer.
        ToolStrip1.Renderer = New ToolStripProfessionalRenderer(New DarkToolStripColorTable())

        ' Set bigger fonts and padding
        ToolStrip1.ImageScalingSize = New Size(24, 24) ' Optional: match image size
        ddbLogos.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        ddbLogos.Padding = New Padding(4, 4, 4, 4)

        'Ensure the text is white too
        ToolStrip1.ForeColor = Color.White
        ddbLogos.ForeColor = Color.White

        'Load Preset Logos in the ToolStrip
        Dim logosFolder = Path.Combine(Application.StartupPath, "logos")

        ' If the folder is missing, the drop-down keeps whatever items it already had.
        If Directory.Exists(logosFolder) Then

            ddbLogos.DropDownItems.Clear()

            ' Add one sub‑menu per logo file
            Dim di As New DirectoryInfo(logosFolder)
            ' Extensions are lower-cased before the test, so ".PNG" passes too. Only these three
            ' types are listed, even though the image dialog also offers .jfif.
            For Each fi In di.GetFiles("*.*")
                Dim ext = fi.Extension.ToLower()
                If ext = ".png" OrElse ext = ".jpg" OrElse ext = ".jpeg" Then
                    Dim logoName = Path.GetFileNameWithoutExtension(fi.FullName)

                    ' A clean name for the parent item
                    Dim logoItem As New ToolStripMenuItem(logoName)
                    logoItem.ForeColor = Color.White ' In case the default theme changes on hover

                    Dim strPath = fi.FullName
                    ' A file that cannot be read as an image gets no menu entry, as its click could
                    ' not load it.
                    Try
                        ' The file is opened only to make the 16×16 thumbnail. Using disposes it
                        ' right away, so the file is not held open by the menu. The thumbnail is
                        ' stretched to a square whatever the logo's aspect.
                        Using img2 = Image.FromFile(strPath)
                            logoItem.Image = New Bitmap(img2, New Size(16, 16)) 'Create thumbnail
                        End Using
                    Catch
                        Continue For
                    End Try
                    ' strPath is declared inside the loop, so each lambda captures its own path.
                    ' Every click reads the file again, giving each added logo its own Image
                    ' object.
                    AddHandler logoItem.Click, Sub() AddPresetLogo(Image.FromFile(strPath), strPath)

                    ddbLogos.DropDownItems.Add(logoItem)
                End If
            Next
        End If

        ' The menu is built last, after the rest of the form is configured.
        InitializeLayerMenu()

    End Sub

    Private Sub picCanvas_MouseWheel(sender As Object, e As MouseEventArgs)
        ' Zoom in or out depending on scroll direction
        Dim oldZoom As Single = zoomFactor

        ' A zero Delta falls into the zoom-out branch. Each notch multiplies or divides by 1.15
        ' within MIN_ZOOM and MAX_ZOOM, so 1.0 goes to 1.15 and back to 1.0.
        If e.Delta > 0 Then
            ' Zoom in
            zoomFactor = Math.Min(MAX_ZOOM, zoomFactor * 1.15F)
        Else
            ' Zoom out
            zoomFactor = Math.Max(MIN_ZOOM, zoomFactor / 1.15F)
        End If

        ' Only invalidate if zoom actually changed
        If zoomFactor <> oldZoom Then
            ' Adjust pan to zoom toward mouse position
            Dim mousePoint As PointF = e.Location
            ' The distance from the cursor to the offset is scaled by the zoom ratio. With pan 0,
            ' mouse X 200 and zoom going from 1 to 1.15, pan.X = 200 − 200 × 1.15 = −30, so the
            ' content point at 200 is still under the cursor (−30 + 200 × 1.15 = 200).
            panOffset.X = mousePoint.X - (mousePoint.X - panOffset.X) * (zoomFactor / oldZoom)
            panOffset.Y = mousePoint.Y - (mousePoint.Y - panOffset.Y) * (zoomFactor / oldZoom)

            ' Reset pan if zooming out to default
            If zoomFactor <= 1.0F Then
                ' At zoom 1 or below, any pan is dropped, so panning only persists while
                ' magnified.
                panOffset = New PointF(0, 0)
            End If

            picCanvas.Invalidate()
        End If
    End Sub

    Private Sub AddPresetLogo(logoImage As Image, Optional imagePath As String = "")
        If logoImage Is Nothing Then Exit Sub

        ' Default size ~30% of cover width
        Dim defaultWidth As Single = 0.3F
        ' The cover type current at the moment of adding sets the proportions; changing the type
        ' later does not recompute this item.
        Dim coverDims = CoverDimensions.GetDimensions(currentCoverType)

        ' Height based on aspect ratio, compensated for image ratio vs. canvas ratio
        Dim imageRatio As Single = CSng(logoImage.Height) / CSng(logoImage.Width)
        Dim canvasAspectRatio As Single = coverDims.TotalWidthMM / coverDims.HeightMM

        ' Relative height is corrected by the cover's width-to-height ratio, so the logo keeps its
        ' own aspect on screen. For a square logo on a cover 270 mm by 180 mm: 0.3 × 1 × 1.5 =
        ' 0.45, giving Y = 0.85 − 0.45 = 0.40. A tall enough logo pushes Y below 0.
        Dim defaultHeight As Single = defaultWidth * imageRatio * canvasAspectRatio

        ' Place it near the left edge
        Dim defaultX As Single = 0.05F
        ' Place it near bottom (bottom edge at 85% of the height)
        Dim defaultY As Single = 0.85F - defaultHeight

        For Each i In coverItems
            i.IsSelected = False
        Next

        ' The passed Image is stored in the item, not copied or disposed here.
        Dim newImageItem As New ImageItem(logoImage, defaultX, defaultY, defaultWidth, defaultHeight, imagePath)
        newImageItem.IsSelected = True

        coverItems.Add(newImageItem)
        activeItem = newImageItem
        picCanvas.Invalidate()
    End Sub

    Private Sub cmbCoverType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCoverType.SelectedIndexChanged
        ' An index outside 0–6, such as −1, leaves currentCoverType unchanged.
        Me.KeyPreview = True
        Select Case cmbCoverType.SelectedIndex
            Case 0
                currentCoverType = CoverType.DVD_Standard
            Case 1
                currentCoverType = CoverType.DVD_Slim
            Case 2
                currentCoverType = CoverType.BluRay
            Case 3
                currentCoverType = CoverType.CD_JewelCase_Back
            Case 4
                currentCoverType = CoverType.CD_JewelCase_Front
            Case 5
                currentCoverType = CoverType.CD_JewelCase_Front_Double
            Case 6
                currentCoverType = CoverType.CD_SlimLine
        End Select
        ' Clearing ActiveControl takes focus off the combo box, so later key presses go to the
        ' form rather than to the list.
        ActiveControl = Nothing
        picCanvas.Invalidate()
    End Sub

    ''' <summary>
    ''' The button and the toolbar item share this handler. Cancelling the dialog leaves everything
    ''' as it was.
    ''' </summary>
    Private Sub btnLoadBack_Click(sender As Object, e As EventArgs) Handles btnLoadBack.Click, tsBack.Click
        If ofd.ShowDialog() = DialogResult.OK Then
            Try
                ' The new image is read first, so a file that is no image leaves the panel and its
                ' path as they were; the image it replaces is released.
                Dim loaded = Image.FromFile(ofd.FileName)
                If imgBack IsNot Nothing Then imgBack.Dispose()
                backImagePath = ofd.FileName
                imgBack = loaded
                ' DrawCover prefers imgFullCover whenever it is set, so it is dropped here, with
                ' its path, or the newly loaded panel would never show, nor after a save and open.
                If imgFullCover IsNot Nothing Then imgFullCover.Dispose()
                imgFullCover = Nothing
                fullCoverImagePath = ""
                picCanvas.Invalidate()
            Catch ex As Exception
                ' On failure the message box is the only effect, because nothing was assigned
                ' before the exception.
                MessageBox.Show("Could not load image: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Spine loading follows the same order as the back panel, including dropping imgFullCover.
    ''' </summary>
    Private Sub btnLoadSpine_Click(sender As Object, e As EventArgs) Handles btnLoadSpine.Click, tsSpine.Click
        If ofd.ShowDialog() = DialogResult.OK Then
            Try
                Dim loaded = Image.FromFile(ofd.FileName)
                If imgSpine IsNot Nothing Then imgSpine.Dispose()
                spineImagePath = ofd.FileName
                imgSpine = loaded
                If imgFullCover IsNot Nothing Then imgFullCover.Dispose()
                imgFullCover = Nothing
                fullCoverImagePath = ""
                picCanvas.Invalidate()
            Catch ex As Exception
                MessageBox.Show("Could not load image: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Front loading follows the same order as the back panel.
    ''' </summary>
    Private Sub btnLoadFront_Click(sender As Object, e As EventArgs) Handles btnLoadFront.Click, tsFront.Click
        If ofd.ShowDialog() = DialogResult.OK Then
            Try
                Dim loaded = Image.FromFile(ofd.FileName)
                If imgFront IsNot Nothing Then imgFront.Dispose()
                frontImagePath = ofd.FileName
                imgFront = loaded
                If imgFullCover IsNot Nothing Then imgFullCover.Dispose()
                imgFullCover = Nothing
                fullCoverImagePath = ""
                picCanvas.Invalidate()
            Catch ex As Exception
                MessageBox.Show("Could not load image: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    Private Sub btnLoadFull_Click(sender As Object, e As EventArgs) Handles btnLoadFull.Click, tsFull.Click
        ' Loads a pre-printed full cover
        If ofd.ShowDialog() = DialogResult.OK Then
            Try
                ' The panel images stay loaded beneath. DrawCover draws them again once a panel
                ' load clears imgFullCover. The CD back and front-only layouts never draw
                ' imgFullCover at all.
                Dim loaded = Image.FromFile(ofd.FileName)
                If imgFullCover IsNot Nothing Then imgFullCover.Dispose()
                fullCoverImagePath = ofd.FileName
                imgFullCover = loaded
                picCanvas.Invalidate()
            Catch ex As Exception
                MessageBox.Show("Could not load image: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    Private Sub btnSelectFont_Click(sender As Object, e As EventArgs)
        ' The dialog opens showing the current title font and colour; Cancel keeps them.
        fontDlg.Font = titleFont
        If fontDlg.ShowDialog() = DialogResult.OK Then
            titleFont = fontDlg.Font
            picCanvas.Invalidate()
        End If
    End Sub

    Private Sub btnSelectColor_Click(sender As Object, e As EventArgs)
        colorDlg.Color = titleColor
        If colorDlg.ShowDialog() = DialogResult.OK Then
            titleColor = colorDlg.Color
            picCanvas.Invalidate()
        End If
    End Sub

    Private Sub txtTitle_TextChanged(sender As Object, e As EventArgs)
        ' Repainting re-runs DrawCover with the changed title text.
        picCanvas.Invalidate()
    End Sub

    Private Sub DrawOutlinedText(g As Graphics, text As String, font As Font, textColor As Color, x As Single, y As Single,
                             format As StringFormat, coverHeight As Single)

        Using path As New Drawing2D.GraphicsPath()
            ' The glyph size scales with the cover height: (font.Size / 16) × coverHeight × 0.06.
            ' A 16-point font on a 500-unit-high cover gives 30, and 32 points gives 60.
            Dim scaleFactor As Single = font.Size / 16.0F ' base font size
            Dim scaledFontSize As Single = scaleFactor * (coverHeight * 0.06F)
            ' AddString takes the style as an integer, so the FontStyle flags are converted with
            ' CInt.
            path.AddString(text, font.FontFamily, CInt(font.Style),
                           scaledFontSize, New PointF(x, y), format)

            ' The outline is 1/12 of the glyph size but at least 1.5. A 30-unit glyph gets 2.5,
            ' and a 12-unit one gets 1.5.
            Dim outlineWidth As Single = Math.Max(1.5F, scaledFontSize / 12F) ' scale outline
            Using outlinePen As New Pen(Color.Black, outlineWidth) With {.LineJoin = Drawing2D.LineJoin.Round}
                ' The black stroke is drawn before the fill. The fill then covers the stroke's
                ' inner half, so only the outer half shows around the letters.
                g.DrawPath(outlinePen, path)
            End Using

            Using fillBrush As New SolidBrush(textColor)
                g.FillPath(fillBrush, path)
            End Using
        End Using

    End Sub

    Private Sub DrawRoundedRectangle(g As Graphics, rect As RectangleF, radius As Integer,
                                 fillColor As Color, borderColor As Color, borderWidth As Single,
                                 Optional useGradient As Boolean = False, Optional gradientColor2 As Color = Nothing)
        ' Empty or negative rectangles are skipped before any path is built.
        If rect.Width <= 0 OrElse rect.Height <= 0 Then Return

        Using path As GraphicsPath = New GraphicsPath()
            ' The corner diameter is clamped to both sides. A radius of 20 on a 30 × 100 rectangle
            ' gives a diameter of 30, which fully rounds the narrow ends.
            Dim diameter As Single = radius * 2.0F
            diameter = Math.Min(diameter, rect.Width)
            diameter = Math.Min(diameter, rect.Height)

            ' Four corners
            path.AddArc(rect.X, rect.Y, diameter, diameter, 180, 90)
            ' The arcs run clockwise from top-left at 180°, then top-right, bottom-right and
            ' bottom-left. The path joins each arc to the next with a straight edge, and
            ' CloseFigure joins the last to the first.
            path.AddArc(rect.Right - diameter, rect.Y, diameter, diameter, 270, 90)
            path.AddArc(rect.Right - diameter, rect.Bottom - diameter, diameter, diameter, 0, 90)
            path.AddArc(rect.X, rect.Bottom - diameter, diameter, diameter, 90, 90)
            path.CloseFigure()

            If useGradient Then
                ' The gradient runs from fillColor at the top to gradientColor2 at the bottom of
                ' rect.
                Using brush As New Drawing2D.LinearGradientBrush(rect, fillColor, gradientColor2, Drawing2D.LinearGradientMode.Vertical)
                    g.FillPath(brush, path)
                End Using
            Else
                Using brush As New SolidBrush(fillColor)
                    g.FillPath(brush, path)
                End Using
            End If

            ' A zero or negative width, or exactly Color.Transparent, draws no border.
            If borderWidth > 0 AndAlso borderColor <> Color.Transparent Then
                Using pen As New Pen(borderColor, borderWidth)
                    g.DrawPath(pen, path)
                End Using
            End If
        End Using
    End Sub

    Private Sub DrawCover(g As Graphics, bounds As RectangleF, Optional isPrinting As Boolean = False)
        Dim coverWidth As Single = bounds.Width
        Dim coverHeight As Single = bounds.Height

        ' Look up the geometry for the current cover type
        Dim dims = CoverDimensions.GetDimensions(currentCoverType)
        ' The total is clamped to at least 1 so the divisions below can never divide by zero.
        Dim totalWidthMM As Single = Math.Max(1.0F, dims.TotalWidthMM)

        ' Define cover sections
        Dim backRect As RectangleF
        Dim spineRect As RectangleF
        Dim frontRect As RectangleF

        If currentCoverType = CoverType.CD_JewelCase_Back Then
            ' CD back inlay: a narrow spine panel on each side of the back panel
            Dim spinePanelWidth As Single = coverWidth * (6.0F / totalWidthMM)
            ' The CD back uses fixed widths of 6 + 138 + 6 mm. If TotalWidthMM is 150, the three
            ' panels fill the width exactly: 750 units give 30 + 690 + 30. Here frontRect is the
            ' right-hand spine panel.
            Dim backPanelWidth As Single = coverWidth * (138.0F / totalWidthMM)
            spineRect = New RectangleF(bounds.X, bounds.Y, spinePanelWidth, coverHeight)
            backRect = New RectangleF(bounds.X + spinePanelWidth, bounds.Y, backPanelWidth, coverHeight)
            frontRect = New RectangleF(bounds.X + spinePanelWidth + backPanelWidth, bounds.Y, spinePanelWidth, coverHeight)
        ElseIf currentCoverType = CoverType.CD_JewelCase_Front_Double Then
            ' Equal split for front/back panels
            Dim panelW As Single = coverWidth / 2.0F
            backRect = New RectangleF(bounds.X, bounds.Y, panelW, coverHeight)
            frontRect = New RectangleF(bounds.X + panelW, bounds.Y, panelW, coverHeight)
            spineRect = RectangleF.Empty
        ElseIf currentCoverType = CoverType.CD_JewelCase_Front OrElse currentCoverType = CoverType.CD_SlimLine Then
            ' Only front (booklet content)
            frontRect = bounds
            backRect = RectangleF.Empty
            spineRect = RectangleF.Empty
        Else
            ' Traditional split
            ' Calculate section widths as proportions
            Dim dvdBackWidth As Single = coverWidth * (dims.BackWidthMM / totalWidthMM)
            Dim dvdSpineWidth As Single = coverWidth * (dims.SpineWidthMM / totalWidthMM)
            ' Front takes the remainder, so the three panels always sum to coverWidth. With 544
            ' units, 272 mm total, 130 mm back and 14 mm spine: back 260, spine 28, front 256.
            Dim dvdFrontWidth As Single = coverWidth - dvdBackWidth - dvdSpineWidth
            backRect = New RectangleF(bounds.X, bounds.Y, dvdBackWidth, coverHeight)
            spineRect = New RectangleF(bounds.X + dvdBackWidth, bounds.Y, dvdSpineWidth, coverHeight)
            frontRect = New RectangleF(bounds.X + dvdBackWidth + dvdSpineWidth, bounds.Y, dvdFrontWidth, coverHeight)
        End If

        ' Store the rectangles for event handling
        currentFrontRect = frontRect
        currentBackRect = backRect
        currentSpineRect = spineRect

        ' === Draw background images / fallback watermark ===
        If currentCoverType = CoverType.CD_JewelCase_Front_Double Then
            ' Front/back panels, no spine - fill the whole cover unless a full art image is loaded
            If imgFullCover IsNot Nothing Then
                ' For the double booklet, the full image replaces both panels. Watermarks appear
                ' only on screen; printing keeps just the white fill.
                g.DrawImage(imgFullCover, bounds) ' Already includes sleeve/inlay
            Else
                ' Back
                If imgBack IsNot Nothing Then
                    g.DrawImage(imgBack, backRect)
                Else
                    g.FillRectangle(Brushes.White, backRect)
                    If Not isPrinting Then DrawWatermark(g, backRect, "BACK / TRACKLIST", False)
                End If
                ' Front
                If imgFront IsNot Nothing Then
                    g.DrawImage(imgFront, frontRect)
                Else
                    g.FillRectangle(Brushes.White, frontRect)
                    If Not isPrinting Then DrawWatermark(g, frontRect, "FRONT", False)
                End If
            End If
        ElseIf currentCoverType = CoverType.CD_JewelCase_Front OrElse currentCoverType = CoverType.CD_SlimLine Then
            ' This CoverType can be only for front art.
            If imgFront IsNot Nothing Then
                g.DrawImage(imgFront, frontRect)
            Else
                g.FillRectangle(Brushes.White, frontRect)
                If Not isPrinting Then
                    DrawWatermark(g, frontRect, "FRONT", False)
                End If
            End If
        ElseIf currentCoverType = CoverType.CD_JewelCase_Back Then
            If imgBack IsNot Nothing Then
                ' On the CD back, imgBack spans the whole bounds, spine panels included, so
                ' imgSpine is not drawn then. Without imgBack, the spine image is repeated on both
                ' side panels.
                g.DrawImage(imgBack, bounds)
            Else
                ' No back image: fill white and draw the spine image on both spine panels
                g.FillRectangle(Brushes.White, bounds)
                If imgSpine IsNot Nothing Then
                    g.DrawImage(imgSpine, spineRect)
                    g.DrawImage(imgSpine, frontRect)
                ElseIf Not isPrinting Then
                    DrawWatermark(g, backRect, "BACK", False)
                    DrawWatermark(g, spineRect, "SPINE", True)
                    DrawWatermark(g, frontRect, "SPINE", True)
                End If
            End If
        Else
            ' Standard DVD, Blu-ray, etc.
            If imgFullCover IsNot Nothing Then
                ' For the remaining types, a full cover image hides all three panel images.
                g.DrawImage(imgFullCover, bounds)
            Else
                If imgBack IsNot Nothing Then
                    g.DrawImage(imgBack, backRect)
                Else
                    g.FillRectangle(Brushes.White, backRect)
                    If Not isPrinting Then DrawWatermark(g, backRect, "BACK", False)
                End If

                If imgSpine IsNot Nothing Then
                    g.DrawImage(imgSpine, spineRect)
                Else
                    g.FillRectangle(Brushes.White, spineRect)
                    If Not isPrinting Then DrawWatermark(g, spineRect, "SPINE", True)
                End If

                If imgFront IsNot Nothing Then
                    g.DrawImage(imgFront, frontRect)
                Else
                    g.FillRectangle(Brushes.White, frontRect)
                    If Not isPrinting Then DrawWatermark(g, frontRect, "FRONT", False)
                End If
            End If
        End If

        ' Shapes are drawn in their own first pass, so they always sit under the text and image
        ' items that follow.
        For Each item In coverItems
            If TypeOf item Is CoverShapeItem Then
                Dim shapeItem As CoverShapeItem = CType(item, CoverShapeItem)
                DrawSingleShapeItem(g, shapeItem, bounds, isPrinting)
            End If
        Next

        ' Draw all items (text or images)
        For Each item In coverItems
            ' Text and image items are drawn in list order, so later entries cover earlier ones.
            If TypeOf item Is CoverTextItem Then
                Dim textItem As CoverTextItem = CType(item, CoverTextItem)
                DrawSingleTextItem(g, textItem, bounds, isPrinting)
            ElseIf TypeOf item Is ImageItem Then
                Dim imageItem As ImageItem = CType(item, ImageItem)
                DrawSingleImageItem(g, imageItem, bounds, isPrinting)
            End If
        Next


        ' Visual separators for different cover types
        Using linePen As New Pen(Color.LightGray, 1.0F) With {.DashStyle = DashStyle.Dot}
            If currentCoverType = CoverType.CD_JewelCase_Front_Double Then
                g.DrawLine(linePen, bounds.X + coverWidth / 2, bounds.Y, bounds.X + coverWidth / 2, bounds.Y + coverHeight)
            ElseIf currentCoverType = CoverType.CD_JewelCase_Back Then
                ' Lines at both edges of the back panel
                g.DrawLine(linePen, backRect.X, bounds.Y, backRect.X, bounds.Y + coverHeight)
                g.DrawLine(linePen, backRect.Right, bounds.Y, backRect.Right, bounds.Y + coverHeight)
            ElseIf currentCoverType = CoverType.DVD_Standard OrElse currentCoverType = CoverType.DVD_Slim OrElse currentCoverType = CoverType.BluRay Then
                g.DrawLine(linePen, spineRect.X, bounds.Y, spineRect.X, bounds.Y + coverHeight)
                g.DrawLine(linePen, spineRect.Right, bounds.Y, spineRect.Right, bounds.Y + coverHeight)
            End If
        End Using

        ' Draw border around whole cover
        Using borderPen As New Pen(Color.Black, 1.5F)
            ' The border is drawn last, on top of everything else.
            g.DrawRectangle(borderPen, bounds.X, bounds.Y, bounds.Width, bounds.Height)
        End Using
    End Sub

    ''' <summary>
    ''' The size steps down one point at a time until the measured width fits or the size reaches 6
    ''' or below. A 20-point font that first fits at 17 takes four attempts, and three fonts are
    ''' disposed along the way. A base size already at or below 6 is returned unchanged. The
    ''' returned Font is always new and is owned by the caller.
    ''' </summary>
    Private Function GetAutoFitItemFont(g As Graphics, text As String, baseFont As Font, maxRectWidth As Single) As Font
        ' If no text, just use the default with no special processing
        If String.IsNullOrEmpty(text) Then Return New Font(baseFont.FontFamily, baseFont.Size, baseFont.Style)

        ' Start at the font size
        Dim adjustedFontSize As Single = baseFont.Size

        Dim scaledFont As Font

        Do
            scaledFont = New Font(baseFont.FontFamily, adjustedFontSize, baseFont.Style)
            Dim testSize As SizeF = g.MeasureString(text, scaledFont)

            ' Is it within bounds? Then, we're good
            If testSize.Width <= maxRectWidth OrElse adjustedFontSize <= 6 Then
                Return scaledFont
            End If

            ' The text is too wide, so we shrink the size and try again
            adjustedFontSize -= 1

            ' The font size has changed, so dispose the previous font
            scaledFont.Dispose()
        Loop

    End Function

    ' Draw Shape Items
    Private Sub DrawSingleShapeItem(g As Graphics, shapeItem As CoverShapeItem, bounds As RectangleF, isPrinting As Boolean)
        If shapeItem Is Nothing Then Exit Sub

        ' Relative values scale to the bounds. RelX 0.1 with bounds X 20 and width 800 gives r.X =
        ' 20 + 80 = 100.
        Dim r As New RectangleF(
            bounds.X + shapeItem.RelX * bounds.Width,
            bounds.Y + shapeItem.RelY * bounds.Height,
            shapeItem.RelWidth * bounds.Width,
            shapeItem.RelHeight * bounds.Height
        )

        ' A zero-sized shape draws nothing, not even its selection handles.
        If r.Width <= 0 OrElse r.Height <= 0 Then Exit Sub

        Dim state As GraphicsState = Nothing
        If shapeItem.RotationAngle <> 0 Then
            ' The shape turns about its own centre by translating there, rotating, and translating
            ' back. The graphics state is saved only when there is a rotation, and restored right
            ' after drawing.
            state = g.Save()
            Dim centerX As Single = r.X + r.Width / 2
            Dim centerY As Single = r.Y + r.Height / 2
            g.TranslateTransform(centerX, centerY)
            g.RotateTransform(shapeItem.RotationAngle)
            g.TranslateTransform(-centerX, -centerY)
        End If

        DrawRoundedRectangle(g, r, shapeItem.CornerRadius, shapeItem.FillColor, shapeItem.BorderColor, shapeItem.BorderWidth, shapeItem.UseGradient, shapeItem.GradientColor2)

        If state IsNot Nothing Then g.Restore(state)

        ' Draw selection and handles
        If shapeItem.IsSelected AndAlso Not isPrinting Then
            ' The same transform is applied again, so the outline and handles turn with the shape.
            ' Nothing is drawn while printing.
            If shapeItem.RotationAngle <> 0 Then
                state = g.Save()
                Dim centerX As Single = r.X + r.Width / 2
                Dim centerY As Single = r.Y + r.Height / 2
                g.TranslateTransform(centerX, centerY)
                g.RotateTransform(shapeItem.RotationAngle)
                g.TranslateTransform(-centerX, -centerY)
            End If

            Using selectionPen As New Pen(Color.Blue, 1.0F) With {.DashStyle = DashStyle.Dash}
                g.DrawRectangle(selectionPen, r.X, r.Y, r.Width, r.Height)
            End Using

            Using handleBrush As New SolidBrush(Color.Blue)
                ' Square handles mark three corners. The bottom-right corner gets the larger white
                ' resize box drawn below.
                g.FillRectangle(handleBrush, r.X - 3, r.Y - 3, 6, 6)
                g.FillRectangle(handleBrush, r.Right - 3, r.Y - 3, 6, 6)
                g.FillRectangle(handleBrush, r.X - 3, r.Bottom - 3, 6, 6)
                ' The rotation handle is centred 24 units above the top edge, 20 above the 4-unit
                ' padding, where picCanvas_MouseDown grabs it for every kind of item.
                g.FillEllipse(Brushes.Green, r.X + r.Width / 2 - 4, r.Y - 24 - 4, 8, 8)
            End Using

            Using resizePen As New Pen(Color.Blue, 1.5F), whiteBrush As New SolidBrush(Color.White)
                Dim x = r.Right - 4
                Dim y = r.Bottom - 4
                g.FillRectangle(whiteBrush, x, y, 8, 8)
                g.DrawRectangle(resizePen, x, y, 8, 8)
            End Using

            If state IsNot Nothing Then g.Restore(state)
        End If
    End Sub

End Class
