' Renders the cover for printing and for 300 DPI image export, draws crop and fold marks around
' it, and handles editing of the cover items on the canvas. Printing and export both go through
' DrawCover with a target rectangle sized from CoverDimensions for the current cover type.
' Printing then adds the corner and spine marks, while export writes either a PNG or a JPEG at a
' quality the user picks. Text and shape items store their position as fractions of a group
' rectangle built from currentBackRect, currentSpineRect and currentFrontRect, so
' CalculateCoverRectangles must have filled those fields before a double-click hit test can match
' anything. The remaining handlers delete the selected items and manage the custom title bar's
' drag, snap and maximize state.
Imports System.Text.Json
Imports System.Drawing.Printing

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Draws crop marks at the four outer corners of bounds and dashed fold marks at both spine
    ''' edges. All lengths are in hundredths of an inch, so the mark is 5 mm long and sits 2 mm
    ''' outside the trim edge.
    ''' </summary>
    Private Sub DrawCropAndFoldMarks(g As Graphics, bounds As RectangleF, spineWidthMM As Single, coverWidthMM As Single)
        Dim markLength As Single = 19.68504F ' 5 mm at 100 DPI
        Dim whiteSpace As Single = 7.874016F ' 2 mm at 100 DPI
        ' 100 / 25.4 is about 3.937 units per mm, so a 14 mm spine becomes about 55.1 units.
        Dim spineWidthPixels As Single = spineWidthMM * (100 / 25.4F)
        ' Assumes the back and front panels split the non-spine width equally. For example, a 273
        ' mm cover with a 14 mm spine gives a 129.5 mm back panel, about 509.8 units.
        Dim backWidth As Single = (coverWidthMM - spineWidthMM) / 2 * (100 / 25.4F)
        Dim leftX = bounds.Left
        Dim spineLeftX = bounds.Left + backWidth
        Dim spineRightX = spineLeftX + spineWidthPixels
        Dim rightX = bounds.Right
        Dim topY = bounds.Top
        Dim bottomY = bounds.Bottom

        Using cropPen As New Pen(Color.Black, 0.5F)
            Using foldPen As New Pen(Color.Gray, 0.5F)
                foldPen.DashStyle = Drawing2D.DashStyle.Dash
                ' Each corner gets one horizontal and one vertical tick, both starting whiteSpace
                ' past the edge, so no mark reaches into the printed area.
                g.DrawLine(cropPen, leftX - whiteSpace - markLength, topY, leftX - whiteSpace, topY)
                g.DrawLine(cropPen, leftX, topY - whiteSpace - markLength, leftX, topY - whiteSpace)
                g.DrawLine(cropPen, rightX + whiteSpace, topY, rightX + whiteSpace + markLength, topY)
                g.DrawLine(cropPen, rightX, topY - whiteSpace - markLength, rightX, topY - whiteSpace)
                g.DrawLine(cropPen, leftX - whiteSpace - markLength, bottomY, leftX - whiteSpace, bottomY)
                g.DrawLine(cropPen, leftX, bottomY + whiteSpace, leftX, bottomY + whiteSpace + markLength)
                g.DrawLine(cropPen, rightX + whiteSpace, bottomY, rightX + whiteSpace + markLength, bottomY)
                g.DrawLine(cropPen, rightX, bottomY + whiteSpace, rightX, bottomY + whiteSpace + markLength)

                ' Covers with no spine get no fold marks. The dashed gray pen keeps fold lines
                ' visually distinct from the solid black cut lines.
                If spineWidthPixels > 0 Then
                    g.DrawLine(foldPen, spineLeftX, topY - whiteSpace - markLength, spineLeftX, topY - whiteSpace)
                    g.DrawLine(foldPen, spineLeftX, bottomY + whiteSpace, spineLeftX, bottomY + whiteSpace + markLength)
                    g.DrawLine(foldPen, spineRightX, topY - whiteSpace - markLength, spineRightX, topY - whiteSpace)
                    g.DrawLine(foldPen, spineRightX, bottomY + whiteSpace, spineRightX, bottomY + whiteSpace + markLength)
                End If
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Prints one copy of the cover at true size, centered on the page. Sizes are converted from mm
    ''' to the print Graphics' default unit of hundredths of an inch.
    ''' </summary>
    Private Sub PrintPageHandler(sender As Object, e As PrintPageEventArgs)
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        Dim cd = CoverDimensions.GetDimensions(currentCoverType)
        ' mm / 25.4 gives inches, and times 100 gives print units. A 100 mm width therefore
        ' becomes about 393.7 units.
        Dim coverWidthPixels As Single = (cd.TotalWidthMM / 25.4F) * 100
        Dim coverHeightPixels As Single = (cd.HeightMM / 25.4F) * 100
        Dim scale As Single = 1.0F
        Dim printWidth As Single = coverWidthPixels * scale
        Dim printHeight As Single = coverHeightPixels * scale
        Dim pageWidth As Single = e.PageBounds.Width
        Dim pageHeight As Single = e.PageBounds.Height
        ' The cover is centered on the full page bounds, not on the margin bounds. If the cover is
        ' larger than the page, startX or startY goes negative and the cover runs off the edges.
        Dim startX As Single = (pageWidth - printWidth) / 2
        Dim startY As Single = (pageHeight - printHeight) / 2
        Dim printRect As New RectangleF(startX, startY, printWidth, printHeight)

        ' The cover is drawn first so that the marks, drawn afterwards, land on top of it.
        DrawCover(g, printRect, True)
        DrawCropMarks(g, printRect)
        DrawSpineCropMarks(g, printRect, cd)

        ' Setting HasMorePages to False ends the print job after this single page.
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Exports the cover at 300 DPI as JPEG or PNG. Without crop marks, the image is exactly the
    ''' trimmed cover size.
    ''' </summary>
    Private Sub btnExportImage_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        Dim cd = CoverDimensions.GetDimensions(currentCoverType)

        sfd.Filter = "JPEG Image (*.jpg)|*.jpg|PNG Image (*.png)|*.png"
        sfd.Title = "Export Cover"
        sfd.FileName = $"Cover_{currentCoverType}.jpg"

        If sfd.ShowDialog() = DialogResult.OK Then
            ' The format follows the extension of the chosen file name, not the selected filter.
            ' Any name not ending in .jpg or .jpeg is saved as PNG.
            Dim isJpeg = sfd.FileName.EndsWith(".jpg", StringComparison.OrdinalIgnoreCase) OrElse sfd.FileName.EndsWith(".jpeg", StringComparison.OrdinalIgnoreCase)
            ' This is the starting slider position for the quality dialog, on its 1-to-12 scale.
            Dim jpgQuality As Integer = 10 ' JPEG quality slider value (1-12)

            If isJpeg Then
                ' Cancelling the quality dialog aborts the export before any file is written.
                If Not ShowJpgQualityDialog(jpgQuality) Then
                    Return
                End If
            End If

            ' Calculate pixels at 300 DPI (1 inch = 25.4 mm, 300/25.4 = 11.811 dots per mm)
            Dim dotsPerMm = 300 / 25.4F
            ' Both sizes are rounded up so the bitmap never falls short of the physical size. For
            ' example, 100 mm × 11.811 gives 1181.1, which becomes 1182 pixels.
            Dim imgW = CInt(Math.Ceiling(cd.TotalWidthMM * dotsPerMm))
            Dim imgH = CInt(Math.Ceiling(cd.HeightMM * dotsPerMm))

            Using bmp As New Bitmap(imgW, imgH)
                bmp.SetResolution(300, 300)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                    g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                    g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
                    g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit

                    ' Draw background
                    g.Clear(Color.White)

                    ' The target rectangle equals the whole bitmap, so the cover fills the image
                    ' with no margin.
                    Dim targetRect = New RectangleF(0, 0, imgW, imgH)
                    DrawCover(g, targetRect, True)
                End Using

                If isJpeg Then
                    ' Maps the 1–12 slider value to the encoder's 0–100 quality. For example, 10 /
                    ' 12 × 100 = 83.33, which CLng rounds to 83, and 12 maps to 100.
                    Dim jpegQ As Long = CLng(jpgQuality / 12 * 100)
                    ' The image is copied onto a 24-bit RGB bitmap over white, so any transparent
                    ' pixels become white and no alpha channel reaches the JPEG encoder.
                    Using noAlphaBmp As New Bitmap(imgW, imgH, Drawing.Imaging.PixelFormat.Format24bppRgb)
                        noAlphaBmp.SetResolution(300, 300)
                        Using g2 As Graphics = Graphics.FromImage(noAlphaBmp)
                            g2.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                            g2.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                            g2.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
                            g2.Clear(Color.White)
                            g2.DrawImage(bmp, 0, 0)
                        End Using
                        SaveCompressedJpeg(noAlphaBmp, sfd.FileName, jpegQ)
                    End Using
                Else
                    ' The PNG is written straight from the 32-bit ARGB bitmap, so it keeps the
                    ' alpha channel.
                    bmp.Save(sfd.FileName, Imaging.ImageFormat.Png)
                End If
            End Using

            ' This is reached only if saving did not throw, because an exception from Save leaves
            ' the handler before this line.
            MessageBox.Show("The cover has been successfully saved at the exact scale (300 DPI)!", "Export Completed", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Shows a modal 1-to-12 slider. It returns True and writes the slider value to qualityOut only
    ''' when Save is pressed. On Cancel or close it returns False and leaves qualityOut unchanged.
    ''' </summary>
    Private Function ShowJpgQualityDialog(ByRef qualityOut As Integer) As Boolean
        Using form As New Form()
            form.Text = "JPEG Quality Settings"
            form.Width = 340
            form.Height = 180
            form.FormBorderStyle = FormBorderStyle.Fixed3D
            form.MaximizeBox = False
            form.MinimizeBox = False
            form.StartPosition = FormStartPosition.CenterParent

            Dim lblValue As New Label()
            lblValue.Text = $"Quality (1 - 12): {qualityOut}"
            lblValue.Left = 20
            lblValue.Top = 20
            lblValue.Width = 280
            form.Controls.Add(lblValue)

            Dim tb As New TrackBar()
            tb.Minimum = 1
            tb.Maximum = 12
            ' qualityOut must already be between 1 and 12, because TrackBar.Value rejects values
            ' outside Minimum..Maximum.
            tb.Value = qualityOut
            tb.TickFrequency = 1
            tb.Left = 15
            tb.Top = 50
            tb.Width = 290
            form.Controls.Add(tb)

            ' Keeps the label in step with the slider while the user drags it.
            AddHandler tb.Scroll, Sub(s, ev)
                                      lblValue.Text = $"Quality (1 - 12): {tb.Value}"
                                  End Sub

            Dim btnOk As New Button()
            btnOk.Text = "Save"
            ' A button with a DialogResult closes the modal form by itself, so no Click handler is
            ' needed.
            btnOk.DialogResult = DialogResult.OK
            btnOk.Left = 145
            btnOk.Top = 100
            btnOk.Width = 75
            form.AcceptButton = btnOk
            form.Controls.Add(btnOk)

            Dim btnCancel As New Button()
            btnCancel.Text = "Cancel"
            btnCancel.DialogResult = DialogResult.Cancel
            btnCancel.Left = 230
            btnCancel.Top = 100
            btnCancel.Width = 75
            form.CancelButton = btnCancel
            form.Controls.Add(btnCancel)

            ' The slider value is read here while the form still exists, before the Using block
            ' disposes it.
            If form.ShowDialog(Me) = DialogResult.OK Then
                qualityOut = tb.Value
                Return True
            End If
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Saves the image as JPEG through the codec found by GetEncoder, passing the single Quality
    ''' parameter given on the encoder's 0–100 scale.
    ''' </summary>
    Private Sub SaveCompressedJpeg(imageToSave As Image, filePath As String, quality As Long)
        Dim jpgEncoder As Imaging.ImageCodecInfo = GetEncoder(Imaging.ImageFormat.Jpeg)
        Dim myEncoderParameters As New Imaging.EncoderParameters(1)
        myEncoderParameters.Param(0) = New Imaging.EncoderParameter(Imaging.Encoder.Quality, quality)
        imageToSave.Save(filePath, jpgEncoder, myEncoderParameters)
    End Sub

    ''' <summary>
    ''' Searches the installed GDI+ encoders for the one whose FormatID matches the format's GUID.
    ''' It returns the first match, or Nothing if none matches.
    ''' </summary>
    Private Function GetEncoder(format As Imaging.ImageFormat) As Imaging.ImageCodecInfo
        Dim codecs As Imaging.ImageCodecInfo() = Imaging.ImageCodecInfo.GetImageEncoders()
        For Each codec As Imaging.ImageCodecInfo In codecs
            If codec.FormatID = format.Guid Then
                Return codec
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds a default text item, selects only that item, and repaints the canvas.
    ''' </summary>
    Private Sub btnAddText_Click(sender As Object, e As EventArgs) Handles btnAddText.Click, tsText.Click

        ' Create new CoverTextItem with default text
        Dim newText As New CoverTextItem()
        newText.Text = "Enter your text here..." & vbNewLine & "Double click to edit"
        ' The values are fractions of the group rectangle. The box covers 10%–90% of its width and
        ' 10%–70% of its height.
        newText.RelX = 0.1F
        newText.RelY = 0.1F
        newText.RelWidth = 0.8F
        newText.RelHeight = 0.6F

        ' Deselect all others
        For Each item In coverItems
            item.IsSelected = False
        Next

        ' Select the new one
        newText.IsSelected = True
        activeItem = newText
        ' Appending puts the new item last in coverItems, which the reverse scan in
        ' picCanvas_MouseDoubleClick treats as top-most.
        coverItems.Add(newText)
        picCanvas.Invalidate()

    End Sub

    ''' <summary>
    ''' Opens the editor for the top-most text or shape item under the cursor. If no item is hit, it
    ''' resets zoom and pan instead.
    ''' </summary>
    Private Sub picCanvas_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles picCanvas.MouseDoubleClick
        Dim pt As PointF = GetUnzoomedMousePoint(e.Location)

        ' Builds the same group rectangle that item fractions are relative to. Front-only types
        ' use the front panel, the jewel-case back spans spine plus front, types with both panels
        ' span back to front, and otherwise whichever panel has width is used.
        Dim groupRect As RectangleF
        If currentCoverType = CoverType.CD_JewelCase_Front OrElse currentCoverType = CoverType.CD_SlimLine Then
            groupRect = currentFrontRect
        ElseIf currentCoverType = CoverType.CD_JewelCase_Back Then
            groupRect = New RectangleF(currentSpineRect.X, currentSpineRect.Y, currentFrontRect.Right - currentSpineRect.Left, currentFrontRect.Height)
        ElseIf currentBackRect.Width > 0 AndAlso currentFrontRect.Width > 0 Then
            groupRect = New RectangleF(currentBackRect.X, currentBackRect.Y, currentFrontRect.Right - currentBackRect.Left, currentFrontRect.Height)
        Else
            groupRect = If(currentFrontRect.Width > 0, currentFrontRect, currentBackRect)
        End If

        ' Check from top-most to bottom-most
        For i As Integer = coverItems.Count - 1 To 0 Step -1
            Dim item As CoverItem = coverItems(i)

            If TypeOf item Is CoverTextItem Then
                Dim ti As CoverTextItem = CType(item, CoverTextItem)
                Dim area As New RectangleF(
                groupRect.X + groupRect.Width * ti.RelX,
                groupRect.Y + groupRect.Height * ti.RelY,
                groupRect.Width * ti.RelWidth,
                groupRect.Height * ti.RelHeight)

                ' Calculate autofit text area just as in DrawCover to accurately find boundaries
                Dim drawArea As RectangleF = area
                ' This default size is only used inside the gradient/outline branch. Plain text
                ' keeps drawArea equal to the full item area.
                Dim fontPx As Single = 10.0F
                If ti.UseGradient OrElse ti.UseOutline Then
                    Using sf As New StringFormat()
                        sf.Alignment = ti.Alignment
                        sf.LineAlignment = StringAlignment.Near
                        sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
                        Using gp As New Drawing2D.GraphicsPath()
                            ' The text is first measured as a path at 10 px in a huge box, so its
                            ' natural bounds at that size are known without wrapping.
                            gp.AddString(ti.Text, ti.Font.FontFamily, CInt(ti.Font.Style), 10.0F, New RectangleF(0, 0, 10000, 10000), sf)
                            Dim b As RectangleF = gp.GetBounds()
                            If b.Width > 0 AndAlso b.Height > 0 Then
                                Dim scaleX As Single = area.Width / b.Width
                                Dim scaleY As Single = area.Height / b.Height
                                Dim maxScale As Single = Math.Min(scaleX, scaleY)
                                ' The font scales by the tighter axis, with an 8% margin and a 6
                                ' px floor. For example, an area of 200×100 and 10 px bounds of
                                ' 50×20 give scales of 4 and 5, then 4 × 0.92 = 3.68, so fontPx is
                                ' 36.8.
                                maxScale *= 0.92F
                                fontPx = Math.Max(6.0F, 10.0F * maxScale)
                            Else
                                ' Text with empty bounds, such as whitespace, falls back to three
                                ' quarters of the area height.
                                fontPx = Math.Max(6.0F, area.Height * 0.75F)
                            End If
                        End Using
                        Using gp As New Drawing2D.GraphicsPath()
                            gp.AddString(ti.Text, ti.Font.FontFamily, CInt(ti.Font.Style), fontPx, area, sf)
                            ' The hit box becomes the bounds of the text actually laid out at
                            ' fontPx, grown by 4 on each side, rather than the whole item box.
                            drawArea = gp.GetBounds()
                            drawArea.Inflate(4, 4)
                        End Using
                    End Using
                End If

                ' The rotation test measures the mouse point relative to the box centre, since the
                ' item rotates about that centre.
                Dim tcx As Single = drawArea.X + drawArea.Width / 2
                Dim tcy As Single = drawArea.Y + drawArea.Height / 2
                Dim tmx As Single = pt.X - tcx
                Dim tmy As Single = pt.Y - tcy

                If ti.RotationAngle <> 0 Then
                    ' Rotating the mouse offset by the negative angle takes it into the item's
                    ' unrotated frame. There, a plain axis-aligned rectangle test is enough.
                    Dim tr As Double = -ti.RotationAngle * (Math.PI / 180.0)
                    Dim tcos As Single = CSng(Math.Cos(tr))
                    Dim tsin As Single = CSng(Math.Sin(tr))
                    Dim trx As Single = tmx * tcos - tmy * tsin
                    Dim tryy As Single = tmx * tsin + tmy * tcos
                    tmx = trx : tmy = tryy
                End If

                Dim tHit As New RectangleF(-drawArea.Width / 2, -drawArea.Height / 2, drawArea.Width, drawArea.Height)
                ' Adds 3 units of slack on every side so clicks just outside the edge still count.
                tHit.Inflate(3, 3)

                If tHit.Contains(tmx, tmy) Then
                    For Each _item In coverItems : _item.IsSelected = False : Next
                    ti.IsSelected = True
                    activeItem = ti
                    ' Gradient or outline text opens TextPropertiesForm. Other text opens the
                    ' rich-text dialog.
                    If ti.UseGradient OrElse ti.UseOutline Then
                        Using tform As New TextPropertiesForm()
                            tform.EnteredText = ti.Text
                            tform.SelectedFont = ti.Font
                            tform.PrimaryColor = ti.Color
                            tform.UseGradient = ti.UseGradient
                            tform.SecondaryColor = ti.GradientColor2
                            tform.UseOutline = ti.UseOutline
                            tform.OutlineColor = ti.OutlineColor
                            tform.OutlineWidth = ti.OutlineWidth
                            tform.TextAlignment = ti.Alignment

                            tform.EditingTextItem = ti ' The CoverTextItem currently being edited

                            ' Values are copied back to the item only on OK, so Cancel leaves it
                            ' unchanged.
                            If tform.ShowDialog() = DialogResult.OK Then
                                ti.Text = tform.EnteredText
                                ti.Font = tform.SelectedFont
                                ti.Color = tform.PrimaryColor
                                ti.UseGradient = tform.UseGradient
                                ti.GradientColor2 = tform.SecondaryColor
                                ti.UseOutline = tform.UseOutline
                                ti.OutlineColor = tform.OutlineColor
                                ti.OutlineWidth = tform.OutlineWidth
                                ti.Alignment = tform.TextAlignment
                                picCanvas.Invalidate()
                            End If
                        End Using
                    Else
                        ' On Cancel the handler returns without repainting, although the selection
                        ' change above has already happened.
                        If Not ShowMultiLineInputDialog("Edit text and formatting:", "Edit Text", ti) Then
                            Return
                        End If
                        picCanvas.Invalidate()
                    End If
                    ' Only the first hit is handled, so at most one editor opens per double-click.
                    Return
                End If

            ElseIf TypeOf item Is CoverShapeItem Then
                Dim si As CoverShapeItem = CType(item, CoverShapeItem)
                Dim area As New RectangleF(
                groupRect.X + groupRect.Width * si.RelX,
                groupRect.Y + groupRect.Height * si.RelY,
                groupRect.Width * si.RelWidth,
                groupRect.Height * si.RelHeight)

                ' Shapes use the same centre-relative rotated hit test as text, but against their
                ' full item box.
                Dim cx As Single = area.X + area.Width / 2
                Dim cy As Single = area.Y + area.Height / 2
                Dim mx As Single = pt.X - cx
                Dim my As Single = pt.Y - cy

                If si.RotationAngle <> 0 Then
                    Dim r As Double = -si.RotationAngle * (Math.PI / 180.0)
                    Dim cos As Single = CSng(Math.Cos(r))
                    Dim sin As Single = CSng(Math.Sin(r))
                    Dim rx As Single = mx * cos - my * sin
                    Dim ry As Single = mx * sin + my * cos
                    mx = rx : my = ry
                End If

                Dim hit As New RectangleF(-area.Width / 2, -area.Height / 2, area.Width, area.Height)
                hit.Inflate(3, 3)

                If hit.Contains(mx, my) Then
                    For Each _item In coverItems : _item.IsSelected = False : Next
                    si.IsSelected = True
                    activeItem = si
                    ' The form receives the item itself, and this handler copies nothing back. OK
                    ' only triggers a repaint.
                    Using sform As New ShapePropertiesForm(si)
                        If sform.ShowDialog() = DialogResult.OK Then
                            picCanvas.Invalidate()
                        End If
                    End Using
                    Return
                End If
            End If
        Next

        ' Reset zoom on double click
        zoomFactor = 1.0F
        ' Reached only when no item was hit, so double-clicking empty canvas restores 100% zoom
        ' with no pan.
        panOffset = New PointF(0, 0)
        picCanvas.Invalidate()
    End Sub

    ' Calculate the coordinates of all three square panels (Back, Spine, Front)
    Private Function GetCoverRectangles(canvasBounds As RectangleF) As (Back As RectangleF, Spine As RectangleF, Front As RectangleF)
        ' Dimensions of the printed cover (in mm) - Jewel case
        Dim totalWidthMM As Single = TOTAL_WIDTH_MM   ' 273 mm
        ' Height and spine width are fixed here regardless of currentCoverType. Only the total
        ' width comes from TOTAL_WIDTH_MM.
        Dim heightMM As Single = 183.0F   ' 183 mm
        Dim spineWidthMM As Single = 14.0F  ' 14 mm

        ' Panel width (equally along width: (273-14)/2 = 129.5 mm)
        Dim panelWidthMM As Single = (totalWidthMM - spineWidthMM) / 2

        ' Calculate the scaling factor to fit the template in the visible area
        Dim scale As Single = Math.Min(canvasBounds.Width / totalWidthMM, canvasBounds.Height / heightMM)

        ' Total width and height in pixels on the screen
        Dim totalWidthPx As Single = totalWidthMM * scale
        Dim heightPx As Single = heightMM * scale

        ' Center alignment: so that the template remains visually centered
        Dim startX As Single = (canvasBounds.Width - totalWidthPx) / 2
        Dim startY As Single = (canvasBounds.Height - heightPx) / 2

        ' Width of a panel and the spine in pixels
        Dim panelWidthPx As Single = panelWidthMM * scale
        Dim spineWidthPx As Single = spineWidthMM * scale
        ' This has the same value as panelWidthPx, so the back and front rectangles always come
        ' out the same width.
        Dim backWidthPx As Single = panelWidthMM * scale

        ' Rectangle for the back
        Dim backRect As New RectangleF(startX, startY, panelWidthPx, heightPx)

        ' Rectangle for the spine
        Dim spineRect As New RectangleF(startX + panelWidthPx, startY, spineWidthPx, heightPx)

        ' Rectangle for the front
        Dim frontRect As New RectangleF(startX + panelWidthPx + spineWidthPx, startY, backWidthPx, heightPx)

        ' Unlike CalculateCoverRectangles, this fits the template to the canvas with no padding
        ' and writes no fields.
        Return (backRect, spineRect, frontRect)
    End Function

    ' A specialized InputBox with a larger textbox (multiline = True)
    Private Function ShowMultiLineInputDialog(prompt As String, title As String, currentItem As CoverTextItem) As Boolean
        ' Shows a rich-text editor for a text item. It returns True and stores the result in the
        ' item only when OK is pressed.
        Dim form As New Form()
        form.Width = 540
        form.Height = 460
        form.FormBorderStyle = FormBorderStyle.FixedDialog
        form.Text = title
        form.StartPosition = FormStartPosition.CenterParent
        form.MaximizeBox = False
        form.MinimizeBox = False

        Dim label As New Label() With {.Left = 20, .Top = 15, .Width = 480, .Height = 20, .Text = prompt}
        Dim textBox As New RichTextBox() With {.Left = 20, .Top = 40, .Width = 480, .Height = 220, .ScrollBars = RichTextBoxScrollBars.Vertical}
        textBox.AcceptsTab = True

        ' Saved RTF takes priority, so earlier formatting survives. Otherwise the plain text is
        ' shown in the item's font and colour.
        If Not String.IsNullOrEmpty(currentItem.RtfText) Then
            textBox.Rtf = currentItem.RtfText
        Else
            textBox.Text = currentItem.Text
            textBox.Font = currentItem.Font
            textBox.ForeColor = currentItem.Color
        End If

        Dim btnBold As New Button() With {.Text = "B", .Font = New Font(form.Font, FontStyle.Bold), .Left = 20, .Top = 270, .Width = 40, .Height = 30}
        Dim btnItalic As New Button() With {.Text = "I", .Font = New Font(form.Font, FontStyle.Italic), .Left = 65, .Top = 270, .Width = 40, .Height = 30}
        Dim btnUnderline As New Button() With {.Text = "U", .Font = New Font(form.Font, FontStyle.Underline), .Left = 110, .Top = 270, .Width = 40, .Height = 30}
        Dim btnFont As New Button() With {.Text = "Font...", .Left = 160, .Top = 270, .Width = 90, .Height = 30}
        Dim btnColor As New Button() With {.Text = "Color...", .Left = 255, .Top = 270, .Width = 90, .Height = 30}
        Dim btnPaste As New Button() With {.Text = "Paste", .Left = 350, .Top = 270, .Width = 90, .Height = 30}

        ' Event handlers for inline buttons
        AddHandler btnBold.Click, Sub() textBox.SelectionFont = New Font(If(textBox.SelectionFont, textBox.Font), If(textBox.SelectionFont, textBox.Font).Style Xor FontStyle.Bold)
        ' Each style button flips one flag with Xor on the selection's font and keeps the
        ' other flags. A selection of several fonts has no SelectionFont, so the box's own font
        ' stands in for it.
        AddHandler btnItalic.Click, Sub() textBox.SelectionFont = New Font(If(textBox.SelectionFont, textBox.Font), If(textBox.SelectionFont, textBox.Font).Style Xor FontStyle.Italic)
        AddHandler btnUnderline.Click, Sub() textBox.SelectionFont = New Font(If(textBox.SelectionFont, textBox.Font), If(textBox.SelectionFont, textBox.Font).Style Xor FontStyle.Underline)
        AddHandler btnFont.Click, Sub()
                                      Using fDialog As New FontDialog()
                                          Dim selStart = textBox.SelectionStart
                                          Dim selLen = textBox.SelectionLength
                                          fDialog.Font = textBox.SelectionFont
                                          textBox.Select(selStart, selLen)
                                          fDialog.ShowColor = False
                                          If fDialog.ShowDialog() = DialogResult.OK Then
                                              ' The range noted before the dialog opened is
                                              ' selected again, so the font applies to that range.
                                              textBox.Select(selStart, selLen)
                                              textBox.SelectionFont = fDialog.Font
                                          End If
                                      End Using
                                  End Sub
        AddHandler btnColor.Click, Sub()
                                       Using cDialog As New ColorDialog()
                                           Dim selStart = textBox.SelectionStart
                                           Dim selLen = textBox.SelectionLength
                                           cDialog.Color = textBox.SelectionColor
                                           textBox.Select(selStart, selLen)
                                           If cDialog.ShowDialog() = DialogResult.OK Then
                                               ' As with the font button, the colour applies to the
                                               ' range that was selected when the button was
                                               ' clicked.
                                               textBox.Select(selStart, selLen)
                                               textBox.SelectionColor = cDialog.Color
                                           End If
                                       End Using
                                   End Sub
        ' Pastes from the clipboard at the caret, replacing any selection.
        AddHandler btnPaste.Click, Sub() textBox.Paste()

        Dim btnOK As New Button() With {.Text = "OK", .Left = 290, .Top = 360, .Width = 100, .DialogResult = DialogResult.OK}
        Dim btnCancel As New Button() With {.Text = "Cancel", .Left = 400, .Top = 360, .Width = 100, .DialogResult = DialogResult.Cancel}

        form.Controls.AddRange({label, textBox, btnBold, btnItalic, btnUnderline, btnFont, btnColor, btnPaste, btnOK, btnCancel})
        form.AcceptButton = btnOK
        form.CancelButton = btnCancel

        If form.ShowDialog() = DialogResult.OK Then
            ' Both forms are stored: RtfText keeps the formatting, while Text is the unformatted
            ' content.
            currentItem.RtfText = textBox.Rtf
            currentItem.Text = textBox.Text
            ' The form is created without Using, so it is disposed explicitly on both return
            ' paths.
            form.Dispose()
            Return True
        End If
        form.Dispose()
        Return False
    End Function

    ''' <summary>
    ''' Draws an outward tick continuing each edge at all four corners of rect, so both cuts can be
    ''' lined up without marks inside the cover.
    ''' </summary>
    Private Sub DrawCropMarks(g As Graphics, rect As RectangleF)
        ' Length of the marks
        Dim markLength As Single = 15.0F

        ' Offset of the marks relative to the edge
        Dim offset As Single = 5.0F

        ' Length and offset are in the Graphics' own units. Each mark stops offset units short
        ' of the edge.
        Using cropPen As New Pen(Color.Black, 1.0F)
            ' Top left corner (Back)
            g.DrawLine(cropPen, rect.Left - offset - markLength, rect.Top, rect.Left - offset, rect.Top)
            g.DrawLine(cropPen, rect.Left, rect.Top - offset - markLength, rect.Left, rect.Top - offset)

            ' Top right corner (Front)
            g.DrawLine(cropPen, rect.Right + offset, rect.Top, rect.Right + offset + markLength, rect.Top)
            g.DrawLine(cropPen, rect.Right, rect.Top - offset - markLength, rect.Right, rect.Top - offset)

            ' Bottom left corner (Back)
            g.DrawLine(cropPen, rect.Left - offset - markLength, rect.Bottom, rect.Left - offset, rect.Bottom)
            g.DrawLine(cropPen, rect.Left, rect.Bottom + offset, rect.Left, rect.Bottom + offset + markLength)

            ' Bottom right corner (Front)
            g.DrawLine(cropPen, rect.Right + offset, rect.Bottom, rect.Right + offset + markLength, rect.Bottom)
            g.DrawLine(cropPen, rect.Right, rect.Bottom + offset, rect.Right, rect.Bottom + offset + markLength)
        End Using
    End Sub

    ''' <summary>
    ''' Draws dashed fold marks above and below rect at two x positions. Despite their names,
    ''' backWidthPx and spineWidthPx hold x coordinates, not widths.
    ''' </summary>
    Private Sub DrawSpineCropMarks(g As Graphics, rect As RectangleF, dims As CoverDimensions)
        Dim length As Single = 12.0F
        Dim offset As Single = 5.0F
        ' Gives units per mm for the rect as it is actually drawn, so the mark positions follow
        ' any size rect.
        Dim scale As Single = rect.Width / dims.TotalWidthMM

        Dim backWidthPx As Single = 0
        Dim spineWidthPx As Single = 0
        Dim drawMarks As Boolean = False

        If currentCoverType = CoverType.CD_JewelCase_Back Then
            ' For the jewel-case back, the marks sit FrontWidthMM × scale in from both the left
            ' and the right edge.
            backWidthPx = rect.Left + dims.FrontWidthMM * scale
            spineWidthPx = rect.Right - dims.FrontWidthMM * scale
            drawMarks = True
        ElseIf dims.SpineWidthMM > 0 Then ' Only draw spine marks for cover types that actually have a spine
            ' In the general case the marks sit at the back/spine and spine/front boundaries. For
            ' example, with a 129.5 mm back, a 14 mm spine and a scale of 4, they are at Left +
            ' 518 and Left + 574.
            backWidthPx = rect.Left + dims.BackWidthMM * scale
            spineWidthPx = backWidthPx + dims.SpineWidthMM * scale
            drawMarks = True
        End If

        If drawMarks Then
            ' These marks are gray, dashed and shorter than the corner marks, so fold lines are
            ' not mistaken for cut lines.
            Using cropPen As New Pen(Color.Gray, 0.8F) With {.DashStyle = Drawing.Drawing2D.DashStyle.Dash}
                ' Top back/spine marks
                g.DrawLine(cropPen, backWidthPx, rect.Top - offset - length, backWidthPx, rect.Top - offset)
                g.DrawLine(cropPen, spineWidthPx, rect.Top - offset - length, spineWidthPx, rect.Top - offset)

                ' Bottom Line marks
                g.DrawLine(cropPen, backWidthPx, rect.Bottom + offset, backWidthPx, rect.Bottom + offset + length)
                g.DrawLine(cropPen, spineWidthPx, rect.Bottom + offset, spineWidthPx, rect.Bottom + offset + length)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Delete removes all selected cover items.
    ''' </summary>
    Private Sub Form1_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Keys are ignored while a text box, combo box or rich text box has focus, so Delete still
        ' edits text there.
        If TypeOf Me.ActiveControl Is TextBox OrElse TypeOf Me.ActiveControl Is ComboBox OrElse TypeOf Me.ActiveControl Is RichTextBox Then Return

        If e.KeyCode = Keys.Delete Then
            ' Delete the selected item(s)
            If coverItems.RemoveAll(Function(item) item.IsSelected) > 0 Then
                activeItem = Nothing
                ' Clears the drag target so no drag continues on an item that was just removed.
                currentDragTarget = DragTarget.None
                picCanvas.Cursor = Cursors.Default
                picCanvas.Invalidate()
                e.Handled = True
                e.SuppressKeyPress = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works on extraTexts and activeTextItem, which are separate from coverItems and activeItem.
    ''' Removal happens only after a Yes answer to the confirmation.
    ''' </summary>
    Private Sub DeleteActiveTextItem()
        If activeTextItem IsNot Nothing Then
            Dim dr = MessageBox.Show("Weet je zeker dat je dit tekstblok wilt verwijderen?", "Tekstblok Verwijderen", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If dr = DialogResult.Yes Then
                extraTexts.Remove(activeTextItem)
                activeTextItem = Nothing
                picCanvas.Invalidate()
            End If
        End If
    End Sub


    ' Calculate the coordinates of all three square panels (Back, Spine, Front) for visual UI
    Private Sub CalculateCoverRectangles(canvasBounds As Rectangle)
        ' Fits the current cover type's panels into the canvas with 20 px padding on each side. It
        ' stores the results in currentBackRect, currentSpineRect and currentFrontRect, which the
        ' double-click hit test reads.
        Dim dims = CoverDimensions.GetDimensions(currentCoverType)
        Dim totalW As Single = dims.TotalWidthMM
        Dim totalH As Single = dims.HeightMM

        ' Leave some padding
        Const padding As Integer = 20

        ' Calculate the maximum size based on margin and available area
        Dim scaleX As Single = (canvasBounds.Width - 2 * padding) / totalW
        Dim scaleY As Single = (canvasBounds.Height - 2 * padding) / totalH
        Dim scale As Single = Math.Min(scaleX, scaleY)

        ' Total width and height in pixels on the screen
        Dim totalWidthPx As Single = totalW * scale
        Dim heightPx As Single = totalH * scale

        ' Center alignment: so that the template remains visually centered
        Dim startX As Single = (canvasBounds.Width - totalWidthPx) / 2
        Dim startY As Single = (canvasBounds.Height - heightPx) / 2

        ' Create the rectangles relative to total width (reference point)
        currentBackRect = New RectangleF(startX, startY, dims.BackWidthMM * scale, heightPx)

        ' Spine and front follow the back panel
        currentSpineRect = New RectangleF(currentBackRect.Right, startY, dims.SpineWidthMM * scale, heightPx)
        currentFrontRect = New RectangleF(currentSpineRect.Right, startY, dims.FrontWidthMM * scale, heightPx)
    End Sub

    ''' <summary>
    ''' Starts a window drag from the custom title bar on a left-button press. A maximized or
    ''' snapped window is first restored to normalBounds.
    ''' </summary>
    Private Sub TitleBar_MouseDown(sender As Object, e As MouseEventArgs) Handles pnlTitleBar.MouseDown, lblFormTitle.MouseDown, halfzwaar.MouseDown, pbIcon.MouseDown
        If e.Button = MouseButtons.Left Then
            ' Drag-to-Sticky logic: Un-snap when dragging a snapped window
            If Me.WindowState = FormWindowState.Maximized OrElse isSnapped Then
                Me.WindowState = FormWindowState.Normal
                Me.Bounds = normalBounds
                isSnapped = False
                ' Adjust location so the window stays under the cursor proportionally
                Me.Location = New Point(Cursor.Position.X - (normalBounds.Width \ 2), Cursor.Position.Y - 15)
            End If
            isDragging = True
            ' The screen position of the cursor is kept as the drag origin.
            dragCursorPoint = Cursor.Position
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnMinimize_Click(sender As Object, e As EventArgs) Handles btnMinimize.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub btnMaximize_Click(sender As Object, e As EventArgs) Handles btnMaximize.Click
        ToggleMaximize()
    End Sub

    ''' <summary>
    ''' Toggles between maximized or snapped and the saved normal bounds.
    ''' </summary>
    Private Sub TitleBar_DoubleClick(sender As Object, e As EventArgs) Handles pnlTitleBar.DoubleClick, lblFormTitle.DoubleClick, halfzwaar.DoubleClick, pbIcon.DoubleClick
        If Me.WindowState = FormWindowState.Maximized OrElse isSnapped Then
            Me.WindowState = FormWindowState.Normal
            Me.Bounds = normalBounds
            isSnapped = False
        Else
            ' normalBounds is saved before maximizing, so a later restore can return to it.
            normalBounds = Me.Bounds
            Me.WindowState = FormWindowState.Maximized
            isSnapped = True
        End If
    End Sub

    ''' <summary>
    ''' Switches between normal and maximized and swaps the button glyph. Unlike
    ''' TitleBar_DoubleClick, it does not update normalBounds or isSnapped.
    ''' </summary>
    Private Sub ToggleMaximize()
        If Me.WindowState = FormWindowState.Normal Then
            Me.WindowState = FormWindowState.Maximized
            btnMaximize.Text = "🗗" ' icon to restore
        Else
            Me.WindowState = FormWindowState.Normal
            btnMaximize.Text = "🗖" ' icon to maximize
        End If
    End Sub

End Class
