Imports System.Drawing.Printing
Imports System.IO
Imports System.Text.Json

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' ==========================================
    ' Cover Types and Drag Targets
    ' ==========================================

    Public Enum CoverType
        DVD_Standard
        DVD_Slim
        BluRay
        CD_JewelCase_Back
        CD_JewelCase_Front
        CD_JewelCase_Front_Double
        CD_SlimLine
    End Enum

    Public Enum DragTarget
        None
        MainTitle
        ExtraTextItem
        ResizeTextItem
        RotateTextItem
        ExtraImageItem
        ResizeImageItem
        ExtraShapeItem
        ResizeShapeItem
        RotateItem
    End Enum

    ' ==========================================
    ' Hit testing for Custom Borders
    ' ==========================================

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' The base procedure runs first, so its hit-test result stays in place unless one of the
        ' border zones below replaces it.
        MyBase.WndProc(m)

        ' Corners are tested before edges, so a point inside two zones resolves to the corner. For
        ' example, client point (5, 5) on a 10-pixel border gives HTTOPLEFT, not HTLEFT. A point
        ' outside all eight zones keeps the base result.
        If m.Msg = WM_NCHITTEST Then
            Dim borderSize As Integer = 10
            ' The message carries the cursor's screen position packed into LParam. The
            ' Point(Integer) constructor takes the low 16 bits as X and the high 16 bits as Y, and
            ' the result is then turned into client coordinates.
            Dim pos As Point = Me.PointToClient(New Point(m.LParam.ToInt32()))

            If pos.X <= borderSize AndAlso pos.Y <= borderSize Then
                m.Result = CType(HTTOPLEFT, IntPtr)
            ElseIf pos.X >= Me.ClientSize.Width - borderSize AndAlso pos.Y <= borderSize Then
                m.Result = CType(HTTOPRIGHT, IntPtr)
            ElseIf pos.X <= borderSize AndAlso pos.Y >= Me.ClientSize.Height - borderSize Then
                m.Result = CType(HTBOTTOMLEFT, IntPtr)
            ElseIf pos.X >= Me.ClientSize.Width - borderSize AndAlso pos.Y >= Me.ClientSize.Height - borderSize Then
                m.Result = CType(HTBOTTOMRIGHT, IntPtr)
            ElseIf pos.X <= borderSize Then
                m.Result = CType(HTLEFT, IntPtr)
            ElseIf pos.X >= Me.ClientSize.Width - borderSize Then
                m.Result = CType(HTRIGHT, IntPtr)
            ElseIf pos.Y <= borderSize Then
                m.Result = CType(HTTOP, IntPtr)
            ElseIf pos.Y >= Me.ClientSize.Height - borderSize Then
                m.Result = CType(HTBOTTOM, IntPtr)
            End If
        End If

        ' When a move or resize loop ends, a cursor within 5 pixels of the working area's top edge
        ' maximises the window. A cursor near the left or right edge fills that half instead. The
        ' top test runs first, so a top corner maximises.
        If m.Msg = &H232 Then ' WM_EXITSIZEMOVE
            Dim pos As Point = Cursor.Position
            Dim wa As Rectangle = Screen.GetWorkingArea(Me)

            If pos.Y <= wa.Top + 5 Then
                Me.WindowState = FormWindowState.Maximized
            ElseIf pos.X <= wa.Left + 5 Then
                Me.WindowState = FormWindowState.Normal
                Me.Bounds = New Rectangle(wa.Left, wa.Top, CInt(wa.Width / 2), wa.Height)
            ElseIf pos.X >= wa.Right - 5 Then
                Me.WindowState = FormWindowState.Normal
                Me.Bounds = New Rectangle(CInt(wa.Left + wa.Width / 2), wa.Top, CInt(wa.Width / 2), wa.Height)
            End If
        End If
    End Sub

    ' ==========================================
    ' Form Paint
    ' ==========================================
    Private Sub Form1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' The frame is drawn one pixel in from the right and bottom, so all four sides fall inside
        ' the painted area.
        Dim borderColor As Color = Color.FromArgb(70, 70, 75)
        Using p As New Pen(borderColor, 1.0F)
            e.Graphics.DrawRectangle(p, 0, 0, Me.Width - 1, Me.Height - 1)
        End Using
    End Sub

    ' ==========================================
    ' Add Image Button Handler
    ' ==========================================
    Private Sub btnAddImage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddImage.Click, tsImage.Click
        ' This dialog is the form's shared image dialog; Form1_Load sets its filter and title.
        If ofd.ShowDialog() = DialogResult.OK Then
            Try
                Dim newImg As Image
                Using fs As New FileStream(ofd.FileName, FileMode.Open, FileAccess.Read)
                    ' The image reads from its stream for as long as it lives, so the memory
                    ' stream is left open; only the file is closed.
                    Dim ms As New MemoryStream()
                    fs.CopyTo(ms)
                    newImg = Image.FromStream(ms)
                End Using

                ' The new image always starts 0.3 of the cover width wide.
                Dim relWidth As Single = 0.3F
                Dim dims = CoverDimensions.GetDimensions(currentCoverType)
                ' Height divided by width, so a 200 by 100 image gives 0.5.
                Dim imgAspect As Single = CSng(newImg.Height) / newImg.Width
                Dim coverAspect As Single = dims.TotalWidthMM / dims.HeightMM

                ' Rel values are fractions of the cover's width and height separately, so the
                ' cover's width-to-height ratio keeps the image's own shape. With the 0.5 image
                ' above on a cover twice as wide as tall, relHeight is 0.3 * 0.5 * 2 = 0.3.
                Dim relHeight As Single = relWidth * imgAspect * coverAspect

                ' These values centre the item on the cover. A relHeight of 0.3 gives relY 0.35,
                ' and the fixed relWidth gives relX 0.35.
                Dim relX As Single = 0.5F - (relWidth / 2)
                Dim relY As Single = 0.5F - (relHeight / 2)

                ' Everything else is deselected, so the new image is the only selected item.
                For Each item In coverItems
                    item.IsSelected = False
                Next

                ' ImagePath records the source file alongside the image.
                Dim newItem As ImageItem = New ImageItem(newImg, relX, relY, relWidth, relHeight, "") With {
                    .IsSelected = True,
                    .ImagePath = ofd.FileName
                }
                coverItems.Add(newItem)
                activeItem = newItem

                picCanvas.Invalidate()
            Catch ex As Exception
                ' Any failure in reading or decoding lands here before the item is added, so
                ' coverItems and the selection stay as they were.
                MessageBox.Show("Could not load image: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ' ==========================================
    ' Clear Canvas
    ' ==========================================
    Private Sub ClearCanvas()
        ' Answering No leaves every image, list and selection untouched.
        If MessageBox.Show("Are you sure you want to clear the entire design?", "Clear Design", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            If imgFullCover IsNot Nothing Then
                ' Each background image is disposed before its field is cleared, so its GDI+
                ' resources are released at once rather than left to the finalizer.
                imgFullCover.Dispose()
                imgFullCover = Nothing
            End If

            If imgFront IsNot Nothing Then
                imgFront.Dispose()
                imgFront = Nothing
            End If
            If imgBack IsNot Nothing Then
                imgBack.Dispose()
                imgBack = Nothing
            End If
            If imgSpine IsNot Nothing Then
                imgSpine.Dispose()
                imgSpine = Nothing
            End If
            ' The paths are emptied along with the images, so a save after clearing records no
            ' background files.
            backImagePath = ""
            spineImagePath = ""
            frontImagePath = ""
            fullCoverImagePath = ""

            ' extraImages and extraTexts are lists of their own, apart from coverItems, and are
            ' emptied here too.
            For Each img In extraImages
                If img.Image IsNot Nothing Then img.Image.Dispose()
            Next
            extraImages.Clear()
            extraTexts.Clear()

            ' Only image items hold an Image to dispose; text and shape items are simply dropped
            ' by the Clear that follows.
            For Each item In coverItems.OfType(Of ImageItem)()
                If item.Image IsNot Nothing Then item.Image.Dispose()
            Next
            coverItems.Clear()
            ' All three selection references are cleared, so none of them keeps pointing at a
            ' removed or disposed item.
            activeItem = Nothing
            activeTextItem = Nothing
            activeImageItem = Nothing

            currentDragTarget = DragTarget.None
            picCanvas.Invalidate()
        End If
    End Sub

    Private Sub picCanvas_Click(ByVal sender As Object, ByVal e As EventArgs) Handles picCanvas.Click
        ' Clicking the canvas moves keyboard focus onto it and away from any other control.
        picCanvas.Focus()
    End Sub

    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReset.Click
        ClearCanvas()
    End Sub

    Private Sub btnPrintPreview_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrintPreview.Click
        ' Items in all three lists are deselected before the preview renders. activeItem and the
        ' typed references are left as they are here, unlike in the PDF export.
        For Each tItem In extraTexts
            tItem.IsSelected = False
        Next
        For Each iItem In extraImages
            iItem.IsSelected = False
        Next
        For Each sItem In coverItems
            sItem.IsSelected = False
        Next

        Using pd As New PrintDocument()
            Dim dims = CoverDimensions.GetDimensions(currentCoverType)
            ' A cover wider than 210 mm prints landscape, and one of 210 mm or less prints
            ' portrait. The PDF export instead compares width with height.
            pd.DefaultPageSettings.Landscape = (dims.TotalWidthMM > 210)
            ' The handler is attached to this one document only; the Using block disposes the
            ' document once the preview dialog closes.
            AddHandler pd.PrintPage, AddressOf PrintDoc_PrintPage

            Using ppd As New PrintPreviewDialog()
                ppd.Document = pd
                ppd.WindowState = FormWindowState.Maximized
                ppd.Text = "Afdrukvoorbeeld - " & currentCoverType.ToString()
                ppd.ShowDialog()
            End Using
        End Using
    End Sub

    ' ==========================================
    ' Drawing Extra Text Items
    ' ==========================================
    Private Sub DrawCoverTextItem(ByVal g As Graphics, ByVal item As CoverTextItem, ByVal coverWidth As Integer, ByVal coverHeight As Integer)
        ' Each rel value is multiplied by the cover size and rounded by CInt. No cover origin is
        ' added, so the rectangle is relative to the graphics origin. For example, RelX 0.25 on a
        ' cover 400 wide gives X 100.
        Dim itemRect As New Rectangle(
            CInt(item.RelX * coverWidth),
            CInt(item.RelY * coverHeight),
            CInt(item.RelWidth * coverWidth),
            CInt(item.RelHeight * coverHeight)
        )

        ' Rich text takes precedence; the plain Text path below is used only when RtfText is null
        ' or empty.
        If Not String.IsNullOrEmpty(item.RtfText) Then
            Using rtb As New RichTextBox()
                ' CreateControl forces the rich text box into existence even though it is never
                ' placed on a form.
                rtb.CreateControl()
                rtb.Rtf = item.RtfText
                rtb.Size = New Size(itemRect.Width, itemRect.Height)
                rtb.BorderStyle = BorderStyle.None
                ' A rich text box takes no transparent back colour; white is made clear below.
                rtb.BackColor = Color.White

                ' The floor of 1 is there because a Bitmap cannot be created with a zero width or
                ' height, which a very thin item would give after rounding.
                Using bmp As New Bitmap(Math.Max(1, itemRect.Width), Math.Max(1, itemRect.Height))
                    rtb.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
                    bmp.MakeTransparent(Color.White)
                    g.DrawImage(bmp, itemRect.Location)
                End Using
            End Using
            ' Returning here keeps the plain-text drawing below from painting over the rendered
            ' rich text.
            Return
        End If

        Using brush As New SolidBrush(item.Color)
            ' On this path only Text, Font and Color are used, and DrawString wraps the text
            ' within itemRect.
            g.DrawString(item.Text, item.Font, brush, itemRect)
        End Using
    End Sub

    Private Sub tsBtnFancyText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsBtnFancyText.Click
        Using dlg As New TextPropertiesForm()
            ' These presets are what the dialog shows first; the values read back afterwards are
            ' whatever the user leaves set.
            dlg.PrimaryColor = Color.Red
            dlg.SecondaryColor = Color.Yellow
            dlg.OutlineColor = Color.Black
            dlg.UseGradient = True
            dlg.UseOutline = True

            If dlg.ShowDialog() = DialogResult.OK Then
                ' The new text starts a quarter of the way in from the left and top and spans half
                ' the width, so it sits centred horizontally (0.25 + 0.5 = 0.75).
                Dim newItem = New CoverTextItem With {
                    .Text = dlg.EnteredText,
                    .Font = dlg.SelectedFont,
                    .Color = dlg.PrimaryColor,
                    .UseGradient = dlg.UseGradient,
                    .GradientColor2 = dlg.SecondaryColor,
                    .UseOutline = dlg.UseOutline,
                    .OutlineColor = dlg.OutlineColor,
                    .OutlineWidth = dlg.OutlineWidth,
                    .Alignment = dlg.TextAlignment,
                    .RelX = 0.25F,
                    .RelY = 0.25F,
                    .RelWidth = 0.5F,
                    .RelHeight = 0.15F,
                    .IsSelected = True
                }
                ' This loop runs before the Add, so the new item is not in coverItems yet and
                ' keeps its IsSelected of True.
                For Each item In coverItems
                    item.IsSelected = False
                Next

                coverItems.Add(newItem)
                activeItem = newItem
                picCanvas.Invalidate()
            End If
        End Using
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Using sfd As New SaveFileDialog()
            sfd.Filter = "Cover Project (*.json)|*.json|All Files (*.*)|*.*"
            sfd.Title = "Save Cover Project"
            sfd.FileName = "MijnCoverProject.json"

            If sfd.ShowDialog() = DialogResult.OK Then
                Try
                    Dim proj As New CoverProject()
                    ' The cover type is stored as its integer value, so reordering the CoverType
                    ' members would reopen saved projects as a different cover type.
                    proj.CoverType = CInt(currentCoverType)
                    ' Items are split into three lists by type. Order within each list is kept,
                    ' but on open the lists are appended text first, then images, then shapes.
                    proj.TextItems = coverItems.OfType(Of CoverTextItem)().ToList()
                    proj.ImageItems = coverItems.OfType(Of ImageItem)().ToList()
                    proj.ShapeItems = coverItems.OfType(Of CoverShapeItem)().ToList()

                    ' Only the file paths of the background images are written; opening a project
                    ' loads those files again from disk.
                    proj.BackImagePath = backImagePath
                    proj.SpineImagePath = spineImagePath
                    proj.FrontImagePath = frontImagePath
                    proj.FullCoverImagePath = fullCoverImagePath

                    Dim options As New JsonSerializerOptions With {.WriteIndented = True}
                    Dim jsonString As String = JsonSerializer.Serialize(proj, options)

                    ' WriteAllText replaces any existing file at the chosen path.
                    File.WriteAllText(sfd.FileName, jsonString)
                    MessageBox.Show("Project succesvol opgeslagen!", "Opslaan", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Catch ex As Exception
                    MessageBox.Show("Fout bij het opslaan van het project: " & ex.Message, "Fout", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End Using
    End Sub

    Private Sub btnOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOpen.Click
        ' This local dialog hides the form's shared image dialog, so that dialog's filter and
        ' title are left unchanged.
        Using ofd As New OpenFileDialog()
            ofd.Filter = "Cover Project (*.json)|*.json|All Files (*.*)|*.*"
            ofd.Title = "Open Cover Project"

            If ofd.ShowDialog() = DialogResult.OK Then
                Try
                    Dim jsonString As String = File.ReadAllText(ofd.FileName)
                    ' Deserialize gives Nothing for a file holding only JSON null, and then the
                    ' current design is left unchanged.
                    Dim proj As CoverProject = JsonSerializer.Deserialize(Of CoverProject)(jsonString)

                    If proj IsNot Nothing Then
                        currentCoverType = CType(proj.CoverType, CoverType)
                        ' Setting the index raises SelectedIndexChanged, which sets
                        ' currentCoverType again from the index and repaints.
                        cmbCoverType.SelectedIndex = CInt(currentCoverType)

                        ' Images owned by the items being replaced are disposed before the list is
                        ' cleared.
                        For Each item In coverItems.OfType(Of ImageItem)()
                            If item.Image IsNot Nothing Then item.Image.Dispose()
                        Next
                        coverItems.Clear()
                        If proj.TextItems IsNot Nothing Then coverItems.AddRange(proj.TextItems)
                        If proj.ImageItems IsNot Nothing Then coverItems.AddRange(proj.ImageItems)
                        If proj.ShapeItems IsNot Nothing Then coverItems.AddRange(proj.ShapeItems)

                        ' A path missing from the file becomes an empty string rather than
                        ' Nothing.
                        backImagePath = If(proj.BackImagePath, "")
                        spineImagePath = If(proj.SpineImagePath, "")
                        frontImagePath = If(proj.FrontImagePath, "")
                        fullCoverImagePath = If(proj.FullCoverImagePath, "")

                        ' The images these replace are released once the new ones are loaded.
                        Dim replaced = {imgBack, imgSpine, imgFront, imgFullCover}
                        ' A blank path or a file no longer on disk leaves the panel as Nothing, so
                        ' DrawCover falls back to white for it.
                        imgBack = If(Not String.IsNullOrEmpty(backImagePath) AndAlso File.Exists(backImagePath), Image.FromFile(backImagePath), Nothing)
                        imgSpine = If(Not String.IsNullOrEmpty(spineImagePath) AndAlso File.Exists(spineImagePath), Image.FromFile(spineImagePath), Nothing)
                        imgFront = If(Not String.IsNullOrEmpty(frontImagePath) AndAlso File.Exists(frontImagePath), Image.FromFile(frontImagePath), Nothing)
                        imgFullCover = If(Not String.IsNullOrEmpty(fullCoverImagePath) AndAlso File.Exists(fullCoverImagePath), Image.FromFile(fullCoverImagePath), Nothing)
                        For Each old In replaced
                            If old IsNot Nothing Then old.Dispose()
                        Next

                        ' The selection references are cleared, as none of the loaded items is the
                        ' previous selection.
                        activeItem = Nothing
                        activeTextItem = Nothing
                        activeImageItem = Nothing
                        picCanvas.Invalidate()

                        MessageBox.Show("Project succesvol geopend!", "Openen", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Catch ex As Exception
                    ' Any failure in reading, parsing or loading an image shows this message.
                    MessageBox.Show("Fout bij het openen van het project: " & ex.Message, "Fout", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End Using
    End Sub

    Private Sub btnSavePdf_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSavePdf.Click
        Using sfd As New SaveFileDialog()
            sfd.Filter = "PDF File (*.pdf)|*.pdf"
            sfd.Title = "Save Cover as PDF"
            sfd.FileName = "CoverProject.pdf"

            If sfd.ShowDialog() = DialogResult.OK Then
                Dim pd As New PrintDocument()
                ' PDF output goes through PrintPageHandler, a different handler from the one the
                ' print preview uses.
                AddHandler pd.PrintPage, AddressOf PrintPageHandler

                ' Get cover dimensions
                Dim dims = CoverDimensions.GetDimensions(currentCoverType)

                ' Deselect all for clean export
                For Each c In coverItems
                    ' Every item is deselected and the selection references are cleared before
                    ' printing. The canvas is repainted afterwards to show the deselected state.
                    c.IsSelected = False
                Next

                activeItem = Nothing
                activeTextItem = Nothing
                activeImageItem = Nothing

                ' Enforce that it uses a PDF printer (requires "Microsoft Print to PDF" installed in Windows, standard on modern Windows)
                pd.PrinterSettings.PrinterName = "Microsoft Print to PDF"
                ' With PrintToFile and a PrintFileName set, the output is written to the path
                ' chosen in the save dialog.
                pd.PrinterSettings.PrintToFile = True
                pd.PrinterSettings.PrintFileName = sfd.FileName

                ' Set paper orientation based on cover type
                pd.DefaultPageSettings.Landscape = (dims.TotalWidthMM > dims.HeightMM)
                ' Zero margins leave the whole page area to the print handler.
                pd.DefaultPageSettings.Margins = New Margins(0, 0, 0, 0)

                Try
                    ' Print runs the whole job before returning, so the success message follows a
                    ' completed print. Any exception shows the error message instead.
                    pd.Print()
                    MessageBox.Show("PDF successfully saved!", "Export", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Catch ex As Exception
                    MessageBox.Show("Error saving as PDF: " + ex.Message + vbCrLf + "Please check if 'Microsoft Print to PDF' is available in Windows.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

                picCanvas.Invalidate()
            End If
        End Using
    End Sub

#Region "Background Shapes"

    Private Sub btnBackground_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackground.Click
        ' The default shape spans 0.3 to 0.7 of the width, so it is centred horizontally, with its
        ' top at 0.4 of the cover height.
        Dim newShape As New CoverShapeItem() With {
            .RelX = 0.3F,
            .RelY = 0.4F,
            .RelWidth = 0.4F,
            .RelHeight = 0.15F,
            .CornerRadius = 15,
            .FillColor = Color.LightGray,
            .GradientColor2 = Color.White,
            .UseGradient = True,
            .BorderColor = Color.Black,
            .BorderWidth = 2.0F
        }

        ' The dialog receives this same shape object rather than a copy.
        Using dlg As New ShapePropertiesForm(newShape)
            ' Only OK adds the shape; on Cancel it is dropped and coverItems is unchanged.
            If dlg.ShowDialog() = DialogResult.OK Then
                coverItems.Add(newShape)
                activeItem = newShape
                picCanvas.Invalidate()
            End If
        End Using
    End Sub

#End Region

#Region "Title Bar Interaction / Snapping"

    Private Sub TitleBar_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles pnlTitleBar.MouseUp, lblFormTitle.MouseUp, halfzwaar.MouseUp, pbIcon.MouseUp
        ' isDragging is cleared on release, so the MouseMove handler stops moving the form.
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso isDragging Then
            isDragging = False
            Dim p As Point = System.Windows.Forms.Cursor.Position
            Dim wa As Rectangle = Screen.GetWorkingArea(Me)

            ' These are the same 5-pixel edge zones as in WndProc: top maximises, and left or
            ' right fills that half of the working area.
            If p.Y <= wa.Top + 5 Then
                ' normalBounds is recorded only when a normal window snaps for the first time, so
                ' a second snap does not overwrite the size it had before snapping.
                If Not isSnapped AndAlso Me.WindowState = FormWindowState.Normal Then normalBounds = Me.Bounds
                Me.WindowState = FormWindowState.Maximized
                isSnapped = True
            ElseIf p.X <= wa.Left + 5 Then
                If Not isSnapped AndAlso Me.WindowState = FormWindowState.Normal Then normalBounds = Me.Bounds
                Me.WindowState = FormWindowState.Normal
                Me.Bounds = New Rectangle(wa.Left, wa.Top, CInt(wa.Width / 2), wa.Height)
                isSnapped = True
            ElseIf p.X >= wa.Right - 5 Then
                If Not isSnapped AndAlso Me.WindowState = FormWindowState.Normal Then normalBounds = Me.Bounds
                Me.WindowState = FormWindowState.Normal
                Me.Bounds = New Rectangle(CInt(wa.Left + wa.Width / 2), wa.Top, CInt(wa.Width / 2), wa.Height)
                isSnapped = True
            End If
        End If
    End Sub

    Private Sub TitleBar_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles pnlTitleBar.MouseMove, lblFormTitle.MouseMove, halfzwaar.MouseMove, pbIcon.MouseMove
        If isDragging Then
            ' The movement is measured in screen coordinates, because e.Location is relative to
            ' the control being moved.
            Dim dx = System.Windows.Forms.Cursor.Position.X - dragCursorPoint.X
            Dim dy = System.Windows.Forms.Cursor.Position.Y - dragCursorPoint.Y
            Me.Location = Point.Add(Me.Location, New Size(dx, dy))
            ' The reference point moves with the cursor, so each move event applies only the
            ' change since the last one. A cursor moved 10 pixels right moves the form 10 pixels
            ' right.
            dragCursorPoint = System.Windows.Forms.Cursor.Position
        End If
    End Sub

#End Region

End Class
