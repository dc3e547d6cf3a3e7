' Paints the cover editor canvas: the paint handler fits the cover's millimetre proportions into
' the control, applies the shared pan offset and zoom factor, hands the fitted rectangle to
' DrawCover, then draws the rulers in untransformed screen pixels. Every item is placed by
' multiplying its relative X, Y, width and height fractions by a target rectangle, so items follow
' the cover when the view is resized or zoomed. Text items are laid out as glyph paths, plain
' strings or rendered rich text, and image items are stretched into their rectangle. Single items
' and extra texts can rotate about a centre, and all draw selection handles unless printing.
' GetItemPaddedRect repeats the text fitting so its rect matches what is drawn, and
' GetUnzoomedMousePoint undoes the paint transform for mouse input.
Imports System.Drawing.Drawing2D

Partial Public Class Form1
    Inherits Form


    ''' <summary>
    ''' Draws one text item inside bounds, and isPrinting suppresses the selection frame and
    ''' handles. Any rotation is undone through the saved state before returning, so the caller's
    ''' transform is unchanged.
    ''' </summary>
    Private Sub DrawSingleTextItem(g As Graphics, item As CoverTextItem, bounds As RectangleF, isPrinting As Boolean)
        If item Is Nothing Then
            Return
        End If

        ' 1. Calculate absolute rectangle
        Dim absItemRect = New RectangleF(bounds.X + (bounds.Width * item.RelX),
                                         bounds.Y + (bounds.Height * item.RelY),
                                         bounds.Width * item.RelWidth,
                                         bounds.Height * item.RelHeight)

        ' Zero or negative fractions give an empty rect, and then nothing is drawn, not even a
        ' selection frame.
        If absItemRect.Width <= 0 OrElse absItemRect.Height <= 0 Then
            Return
        End If

        ' 2. Calculate font size
        Dim calculatedFontSize As Single = 10
        ' Plain and rich-text items keep the item rect here; only outline or gradient items
        ' replace it with glyph bounds below.
        Dim finalDrawRect As RectangleF = absItemRect ' This is the un-inflated rect for drawing

        If String.IsNullOrEmpty(item.RtfText) Then
            If item.UseGradient OrElse item.UseOutline Then
                Using fmt As New StringFormat()
                    fmt.Alignment = item.Alignment
                    fmt.LineAlignment = StringAlignment.Near
                    fmt.FormatFlags = StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.NoWrap


                    Using basePath As New GraphicsPath()
                        ' The text is laid out once at em size 10 in a large box to measure its
                        ' natural bounds, and the real size is then scaled from that.
                        basePath.AddString(item.Text, item.Font.FontFamily, CInt(item.Font.Style), 10, New RectangleF(0, 0, 10000, 10000), fmt)
                        Dim pathBounds = basePath.GetBounds()
                        If pathBounds.Width > 0 AndAlso pathBounds.Height > 0 Then
                            Dim scaleX = (absItemRect.Width * 0.9F) / pathBounds.Width
                            Dim scaleY = (absItemRect.Height * 0.9F) / pathBounds.Height
                            Dim finalScale = Math.Min(scaleX, scaleY)
                            ' Both axes are fitted to 90% and the smaller scale wins. Example:
                            ' bounds of 50 by 12 at size 10 in a 200 by 40 rect give scaleX 3.6
                            ' and scaleY 3, so the size is 30. The size never goes below 6.
                            calculatedFontSize = Math.Max(6, 10 * finalScale)
                        Else
                            ' Empty or whitespace text gives no measurable bounds, so the size
                            ' falls back to three quarters of the rect height.
                            calculatedFontSize = Math.Max(6, absItemRect.Height * 0.75F)
                        End If
                    End Using

                    ' Now get the tighter bounds for drawing our selection rect
                    Using path As New GraphicsPath()
                        ' Laying the text out again in the item rect with the item's alignment
                        ' gives the glyph bounds used for the gradient, the selection frame and
                        ' the rotation centre.
                        path.AddString(item.Text, item.Font.FontFamily, CInt(item.Font.Style), calculatedFontSize, absItemRect, fmt)
                        finalDrawRect = path.GetBounds()
                    End Using
                End Using
            End If
        End If

        ' Final padded rect for drawing selection
        Dim drawRectPadded = finalDrawRect
        ' GetItemPaddedRect returns the same 4-unit padding, so the two must change together.
        drawRectPadded.Inflate(4, 4)

        ' 3. Draw text and selection highlight
        Dim savedState As GraphicsState = Nothing
        ' Rotation is about the centre of the padded rect, which for outline and gradient text is
        ' the centre of the glyphs rather than of the item box. Example: a padded rect at (100,
        ' 50) sized 80 by 20 turns about (140, 60).
        If item.RotationAngle <> 0 Then
            savedState = g.Save()
            Dim center As New PointF(drawRectPadded.X + drawRectPadded.Width / 2, drawRectPadded.Y + drawRectPadded.Height / 2)
            g.TranslateTransform(center.X, center.Y)
            g.RotateTransform(item.RotationAngle)
            g.TranslateTransform(-center.X, -center.Y)
        End If

        ' Rich text takes precedence over the outline and gradient flags.
        If Not String.IsNullOrEmpty(item.RtfText) Then
            Using rtb As New RichTextBox()
                ' The box lays out its lines only once it has a handle, so the handle is made
                ' before the Rtf is set. The box is never put on the form.
                rtb.CreateControl()
                rtb.Rtf = item.RtfText
                rtb.Size = New Size(CInt(absItemRect.Width), CInt(absItemRect.Height))
                rtb.BorderStyle = BorderStyle.None
                rtb.BackColor = Color.White
                ' The bitmap is at least 1 by 1, so a sub-pixel rect does not throw. White is
                ' keyed out afterwards, so any white in the rich text itself also turns
                ' transparent.
                Using bmp As New Bitmap(CInt(Math.Max(1.0F, absItemRect.Width)), CInt(Math.Max(1.0F, absItemRect.Height)))
                    rtb.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
                    bmp.MakeTransparent(Color.White)
                    ' Placed at the item rect's top-left corner, inside any rotation set up above.
                    g.DrawImage(bmp, absItemRect.Location)
                End Using
            End Using
        Else
            If item.UseGradient OrElse item.UseOutline Then
                Using fmt As New StringFormat()
                    fmt.Alignment = item.Alignment
                    fmt.LineAlignment = StringAlignment.Near
                    fmt.FormatFlags = StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.NoWrap

                    Using path As New GraphicsPath()
                        ' The path uses the fitted size from step 2 and the same format, so it
                        ' lands on finalDrawRect.
                        path.AddString(item.Text, item.Font.FontFamily, CInt(item.Font.Style), calculatedFontSize, absItemRect, fmt)

                        ' The outline is stroked before the fill, so the fill covers the inner
                        ' half of the pen width.
                        If item.UseOutline Then
                            Using pen As New Pen(item.OutlineColor, item.OutlineWidth)
                                ' Round joins keep thick outlines from spiking at sharp glyph
                                ' corners.
                                pen.LineJoin = LineJoin.Round
                                g.DrawPath(pen, path)
                            End Using
                        End If

                        If item.UseGradient AndAlso finalDrawRect.Width > 0 AndAlso finalDrawRect.Height > 0 Then
                            ' The gradient spans the tight glyph bounds, so the two colours meet
                            ' the top and bottom of the actual letters rather than the item box.
                            ' Blank text has no glyph bounds, and the brush cannot take them.
                            Using brush As New LinearGradientBrush(finalDrawRect, item.Color, item.GradientColor2, LinearGradientMode.Vertical)
                                g.FillPath(brush, path)
                            End Using
                        Else
                            ' Outline-only items, and gradient items with no glyph bounds, are
                            ' filled in the single colour.
                            Using brush As New SolidBrush(item.Color)
                                g.FillPath(brush, path)
                            End Using
                        End If
                    End Using
                End Using
            Else
                Using format As New StringFormat()
                    format.Alignment = item.Alignment
                    format.LineAlignment = StringAlignment.Near
                    format.FormatFlags = StringFormatFlags.NoWrap
                    Using brush As New SolidBrush(item.Color)
                        ' Plain text keeps the item's own font size with no fitting. NoWrap keeps
                        ' it on one line, and DrawString clips it to the rect.
                        g.DrawString(item.Text, item.Font, brush, absItemRect, format)
                    End Using
                End Using
            End If
        End If

        ' 4. Draw selection handles
        If item.IsSelected AndAlso Not isPrinting Then
            ' Handles are drawn inside the rotated transform, so they turn with the text.
            Using selectionPen As New Pen(Color.Blue, 1) With {.DashStyle = DashStyle.Dash}
                g.DrawRectangle(selectionPen, drawRectPadded.X, drawRectPadded.Y, drawRectPadded.Width, drawRectPadded.Height)
            End Using

            ' Three corners get 10-unit blue squares centred on them; the bottom-right corner gets
            ' the white resize box below instead.
            Using brush As New SolidBrush(Color.Blue)
                ' Scale handles
                g.FillRectangle(brush, drawRectPadded.X - 5, drawRectPadded.Y - 5, 10, 10)
                g.FillRectangle(brush, drawRectPadded.Right - 5, drawRectPadded.Y - 5, 10, 10)
                g.FillRectangle(brush, drawRectPadded.X - 5, drawRectPadded.Bottom - 5, 10, 10)
                ' Rotation handle
                g.FillEllipse(Brushes.Green, drawRectPadded.X + drawRectPadded.Width / 2 - 5, drawRectPadded.Y - 20 - 5, 14, 14)
            End Using

            Using resizePen As New Pen(Color.Blue, 1.5F)
                Using whiteBrush As New SolidBrush(Color.White)
                    Dim handleSize As Single = 12
                    ' The 12-unit box is centred on the padded rect's bottom-right corner.
                    Dim handleX = drawRectPadded.Right - (handleSize / 2)
                    Dim handleY = drawRectPadded.Bottom - (handleSize / 2)
                    g.FillRectangle(whiteBrush, handleX, handleY, handleSize, handleSize)
                    g.DrawRectangle(resizePen, handleX, handleY, handleSize, handleSize)
                End Using
            End Using
        End If

        ' Restored only after the handles, so the text, its frame and its handles share one
        ' rotation.
        If savedState IsNot Nothing Then
            g.Restore(savedState)
        End If
    End Sub


    ''' <summary>
    ''' Draws one image item stretched into its rect, then its selection frame and handles unless
    ''' printing. Items with no image draw nothing at all, handles included.
    ''' </summary>
    Private Sub DrawSingleImageItem(g As Graphics, item As ImageItem, bounds As RectangleF, isPrinting As Boolean)
        If item Is Nothing OrElse item.Image Is Nothing Then
            Return
        End If

        Dim absItemRect = New RectangleF(bounds.X + (bounds.Width * item.RelX),
                                         bounds.Y + (bounds.Height * item.RelY),
                                         bounds.Width * item.RelWidth,
                                         bounds.Height * item.RelHeight)

        If absItemRect.Width <= 0 OrElse absItemRect.Height <= 0 Then
            Return
        End If

        Dim savedState As GraphicsState = Nothing
        ' The image turns about the centre of its own rect, not a padded one.
        If item.RotationAngle <> 0 Then
            savedState = g.Save()
            Dim center As New PointF(absItemRect.X + absItemRect.Width / 2, absItemRect.Y + absItemRect.Height / 2)
            g.TranslateTransform(center.X, center.Y)
            g.RotateTransform(item.RotationAngle)
            g.TranslateTransform(-center.X, -center.Y)
        End If

        ' Rounded to whole units, so the image edge may sit up to half a unit from the unrounded
        ' frame drawn below.
        Dim destRect As Rectangle = Rectangle.Round(absItemRect)
        Dim previousMode As InterpolationMode = g.InterpolationMode
        g.InterpolationMode = InterpolationMode.HighQualityBicubic
        g.DrawImage(item.Image, destRect)
        ' The previous interpolation mode is put back so later drawing on this Graphics is
        ' unaffected.
        g.InterpolationMode = previousMode

        ' The rotation is undone here and set up again for the handles only if the item is
        ' selected.
        If savedState IsNot Nothing Then
            g.Restore(savedState)
        End If

        If item.IsSelected AndAlso Not isPrinting Then
            If item.RotationAngle <> 0 Then
                savedState = g.Save()
                Dim center As New PointF(absItemRect.X + absItemRect.Width / 2, absItemRect.Y + absItemRect.Height / 2)
                g.TranslateTransform(center.X, center.Y)
                g.RotateTransform(item.RotationAngle)
                g.TranslateTransform(-center.X, -center.Y)
            End If

            Using selectionPen As New Pen(Color.Blue, 1) With {.DashStyle = DashStyle.Dash}
                g.DrawRectangle(selectionPen, absItemRect.X, absItemRect.Y, absItemRect.Width, absItemRect.Height)
            End Using

            Using brush As New SolidBrush(Color.Blue)
                ' Image handles are smaller than text ones: 6-unit corner squares and an 8-unit
                ' resize box.
                g.FillRectangle(brush, absItemRect.X - 3, absItemRect.Y - 3, 6, 6)
                g.FillRectangle(brush, absItemRect.Right - 3, absItemRect.Y - 3, 6, 6)
                g.FillRectangle(brush, absItemRect.X - 3, absItemRect.Bottom - 3, 6, 6)
                ' The 8-unit rotation dot is centred 24 units above the middle of the top edge.
                g.FillEllipse(Brushes.Green, absItemRect.X + absItemRect.Width / 2 - 4, absItemRect.Y - 24 - 4, 8, 8)
            End Using

            Using resizePen As New Pen(Color.Blue, 1.5F)
                Using whiteBrush As New SolidBrush(Color.White)
                    Dim handleSize As Single = 8
                    Dim handleX = absItemRect.Right - 4
                    Dim handleY = absItemRect.Bottom - 4
                    g.FillRectangle(whiteBrush, handleX, handleY, handleSize, handleSize)
                    g.DrawRectangle(resizePen, handleX, handleY, handleSize, handleSize)
                End Using
            End Using

            ' Only set when the second Save above ran, so this restore matches that Save.
            If savedState IsNot Nothing Then
                g.Restore(savedState)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Finds the largest size, stepping down by 0.5 from the base font's size, at which the
    ''' measured text height fits in 85% of the spine width. Example: base 12 and a 20 px spine
    ''' allow 17 px, so the first size whose MeasureString height is at most 17 is returned.
    ''' </summary>
    Private Function GetAutoFitSpineFont(g As Graphics, text As String, baseFont As Font, maxSpineWidthPx As Single) As Font
        Dim fontSize = baseFont.Size
        Dim fontStyle = baseFont.Style
        Dim fontFamilyName = baseFont.FontFamily.Name
        Dim availableHeight = maxSpineWidthPx * 0.85F

        If availableHeight <= 0 Then
            ' This returns the caller's own font object, while every other path returns a new
            ' Font, so disposing the result here would also dispose baseFont.
            Return baseFont
        End If

        ' Only height is tested; the text's length is not compared with anything.
        While fontSize > 5
            Using testFont As New Font(fontFamilyName, fontSize, fontStyle)
                Dim textSize = g.MeasureString(text, testFont)
                If textSize.Height <= availableHeight Then
                    Return New Font(fontFamilyName, fontSize, fontStyle)
                End If
            End Using
            fontSize -= 0.5F
        End While

        ' Reached when no tested size fits or the base size is 5 or less, so the result is never
        ' under 5 and can be larger than a small base font.
        Return New Font(fontFamilyName, 5, fontStyle)
    End Function
    ''' <summary>
    ''' Draws a 25-pixel ruler band along the top and left in screen pixels. The paint handler calls
    ''' it after restoring the pan and zoom transform, and pixelsPerMm already includes the zoom.
    ''' </summary>
    Private Sub DrawRulers(g As Graphics, canvasWidth As Integer, canvasHeight As Integer, pixelsPerMm As Single)
        Using rulerBgBrush As New SolidBrush(Color.FromArgb(240, 240, 240))
            g.FillRectangle(rulerBgBrush, 0, 0, canvasWidth, 25)
            g.FillRectangle(rulerBgBrush, 0, 0, 25, canvasHeight)
            g.FillRectangle(rulerBgBrush, 0, 0, 25, 25)
        End Using

        Using rulerTickPen As New Pen(Color.DarkGray, 1)
            Using rulerTextFont As New Font("Arial", 7)
                Using rulerTextBrush As New SolidBrush(Color.DimGray)

                    g.DrawLine(rulerTickPen, 0, 25, canvasWidth, 25)
                    g.DrawLine(rulerTickPen, 25, 0, 25, canvasHeight)

                    ' The visible millimetre range comes from the pan offset. Example: pixelsPerMm
                    ' 3, pan X -30 and width 600 give millimetres 10 to 210.
                    Dim startMmX = -panOffset.X / pixelsPerMm
                    Dim endMmX = startMmX + (canvasWidth / pixelsPerMm)
                    For mmX = CType(Math.Floor(startMmX), Integer) To CType(Math.Floor(endMmX), Integer)
                        ' Positions are shifted 25 pixels for the band, so a millimetre landing
                        ' under the vertical ruler is skipped.
                        Dim canvasPosX As Single = 25 + (mmX * pixelsPerMm) + panOffset.X
                        If canvasPosX < 25 OrElse canvasPosX > canvasWidth Then
                            Continue For
                        End If
                        ' Every 10 mm gets a long labelled tick, every 5 mm a medium tick, and
                        ' single millimetres only above zoom 1.5. VB's Mod gives 0 for -10 and -5
                        ' as well, so negative positions tick alike.
                        If mmX Mod 10 = 0 Then
                            g.DrawLine(rulerTickPen, canvasPosX, 15, canvasPosX, 25)
                            g.DrawString(mmX.ToString(), rulerTextFont, rulerTextBrush, canvasPosX - 6, 3)
                        ElseIf mmX Mod 5 = 0 Then
                            g.DrawLine(rulerTickPen, canvasPosX, 19, canvasPosX, 25)
                        ElseIf zoomFactor > 1.5F Then
                            g.DrawLine(rulerTickPen, canvasPosX, 22, canvasPosX, 25)
                        End If
                    Next

                    ' The vertical ruler repeats the same steps along Y, with labels set at x 2
                    ' beside each long tick.
                    Dim startMmY = -panOffset.Y / pixelsPerMm
                    Dim endMmY = startMmY + (canvasHeight / pixelsPerMm)
                    For mmY = CType(Math.Floor(startMmY), Integer) To CType(Math.Floor(endMmY), Integer)
                        Dim canvasPosY As Single = 25 + (mmY * pixelsPerMm) + panOffset.Y
                        If canvasPosY < 25 OrElse canvasPosY > canvasHeight Then
                            Continue For
                        End If
                        If mmY Mod 10 = 0 Then
                            g.DrawLine(rulerTickPen, 15, canvasPosY, 25, canvasPosY)
                            g.DrawString(mmY.ToString(), rulerTextFont, rulerTextBrush, 2, canvasPosY - 4)
                        ElseIf mmY Mod 5 = 0 Then
                            g.DrawLine(rulerTickPen, 19, canvasPosY, 25, canvasPosY)
                        ElseIf zoomFactor > 1.5F Then
                            g.DrawLine(rulerTickPen, 22, canvasPosY, 25, canvasPosY)
                        End If
                    Next
                End Using
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Draws translucent light-grey watermark text centred in rect, optionally turned 90 degrees
    ''' for narrow vertical strips. The Graphics state is saved and restored so the rotation does
    ''' not leak.
    ''' </summary>
    Private Sub DrawWatermark(g As Graphics, rect As RectangleF, text As String, Optional isVertical As Boolean = False)
        If rect.Width <= 0 OrElse rect.Height <= 0 Then
            Return
        End If

        Dim state = g.Save()
        Using brush As New SolidBrush(Color.FromArgb(180, 200, 200, 200)), font As New Font("Segoe UI", If(isVertical, 8, 16), FontStyle.Bold),
              format As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
            If isVertical Then
                ' For vertical text the origin moves to the rect's centre and the text is centred
                ' on it with no layout rect, so it is not clipped and may run past a short strip.
                g.TranslateTransform(rect.X + rect.Width / 2, rect.Y + rect.Height / 2)
                g.RotateTransform(90)
                g.DrawString(text, font, brush, 0, 0, format)
            Else
                g.DrawString(text, font, brush, rect, format)
            End If
        End Using
        g.Restore(state)
    End Sub


    ''' <summary>
    ''' Draws every entry of extraTexts relative to targetRect. Unlike DrawSingleTextItem, rotation
    ''' here moves the origin to the item centre and draws in a rect centred on zero, and there is
    ''' no outline, gradient or size fitting.
    ''' </summary>
    Private Sub DrawExtraTextItems(g As Graphics, targetRect As RectangleF, Optional isPrinting As Boolean = False)
        ' Only width is checked; a zero height still yields empty item rects, which the per-item
        ' check skips.
        If targetRect.Width <= 0 Then
            Return
        End If

        For Each item As CoverTextItem In extraTexts
            Dim absItemRect = New RectangleF(
            targetRect.X + (targetRect.Width * item.RelX),
            targetRect.Y + (targetRect.Height * item.RelY),
            targetRect.Width * item.RelWidth,
            targetRect.Height * item.RelHeight)

            If absItemRect.Width > 0 AndAlso absItemRect.Height > 0 Then
                Dim savedState As GraphicsState = Nothing
                ' Rotation is applied on screen and in print alike, so the print matches the design.
                If item.RotationAngle <> 0 Then
                    savedState = g.Save()
                    g.TranslateTransform(absItemRect.X + absItemRect.Width / 2, absItemRect.Y + absItemRect.Height / 2)
                    g.RotateTransform(item.RotationAngle)
                End If

                ' With rotation the origin is already the item centre, so the rect is shifted back
                ' by half its size to sit centred on it.
                Dim drawingRect = If(item.RotationAngle <> 0, New RectangleF(-absItemRect.Width / 2, -absItemRect.Height / 2, absItemRect.Width, absItemRect.Height), absItemRect)

                ' Rich text renders as in DrawSingleTextItem, with white keyed out, and is drawn
                ' at the top-left of drawingRect.
                If Not String.IsNullOrEmpty(item.RtfText) Then
                    Using rtb As New RichTextBox()
                        rtb.CreateControl()
                        rtb.Rtf = item.RtfText
                        rtb.Size = New Size(CInt(absItemRect.Width), CInt(absItemRect.Height))
                        rtb.BorderStyle = BorderStyle.None
                        rtb.BackColor = Color.White
                        Using bmp As New Bitmap(CInt(Math.Max(1.0F, absItemRect.Width)), CInt(Math.Max(1.0F, absItemRect.Height)))
                            rtb.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
                            bmp.MakeTransparent(Color.White)
                            g.DrawImage(bmp, drawingRect.Location)
                        End Using
                    End Using
                Else
                    Using brush As New SolidBrush(item.Color)
                        If item.RotationAngle <> 0 Then
                            Using sf As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                                ' Rotated text is centred in its box, while unrotated text below
                                ' uses the default format, which wraps and aligns to the top-left.
                                ' Turning rotation on or off therefore moves the text within its
                                ' box.
                                g.DrawString(item.Text, item.Font, brush, drawingRect, sf)
                            End Using
                        Else
                            g.DrawString(item.Text, item.Font, brush, absItemRect)
                        End If
                    End Using
                End If

                ' Restored before the handles, which set up their own rotation.
                If savedState IsNot Nothing Then
                    g.Restore(savedState)
                End If
            End If

            ' This check sits outside the size test, so a selected item with an empty rect still
            ' gets a frame and handles.
            If item.IsSelected AndAlso Not isPrinting Then
                If item.RotationAngle <> 0 Then
                    Dim stateBeforeHandles = g.Save()
                    g.TranslateTransform(absItemRect.X + absItemRect.Width / 2, absItemRect.Y + absItemRect.Height / 2)
                    g.RotateTransform(item.RotationAngle)
                    Using selectionPen As New Pen(Color.FromArgb(0, 122, 204), 1.5F) With {.DashStyle = DashStyle.Dash}
                        g.DrawRectangle(selectionPen, -absItemRect.Width / 2, -absItemRect.Height / 2, absItemRect.Width, absItemRect.Height)
                    End Using

                    ' Center handle
                    Dim centerHandleRect = New RectangleF(absItemRect.Width / 2 - 6, absItemRect.Height / 2 - 6, 12, 12)
                    ' In this frame the origin is the item centre, so a rect at half the width and
                    ' height minus 6 is centred on the item's bottom-right corner.
                    g.FillRectangle(Brushes.White, centerHandleRect)
                    Using pen = New Pen(Color.FromArgb(0, 122, 204), 1)
                        g.DrawRectangle(pen, centerHandleRect.X, centerHandleRect.Y, centerHandleRect.Width, centerHandleRect.Height)
                    End Using

                    ' Rotation handle
                    Dim rotationHandleRect = New RectangleF(-6, -absItemRect.Height / 2 - 18, 12, 12)
                    Using pen = New Pen(Color.FromArgb(0, 122, 204), 1)
                        ' A stem joins the top edge to the rotation dot. The dot spans from 18 to
                        ' 6 units above the edge.
                        g.DrawLine(pen, 0, -absItemRect.Height / 2, 0, rotationHandleRect.Bottom)
                    End Using
                    g.FillEllipse(Brushes.White, rotationHandleRect)
                    Using pen = New Pen(Color.FromArgb(0, 122, 204), 1)
                        g.DrawEllipse(pen, rotationHandleRect)
                    End Using

                    ' The rotated selection has no other corner handle; the box above sits where
                    ' the unrotated scale handle does.
                    g.Restore(stateBeforeHandles)
                Else
                    Using selectionPen As New Pen(Color.FromArgb(0, 122, 204), 1.5F) With {.DashStyle = DashStyle.Dash}
                        g.DrawRectangle(selectionPen, absItemRect.X, absItemRect.Y, absItemRect.Width, absItemRect.Height)
                    End Using

                    ' Scale handle
                    Dim scaleHandleRect = New RectangleF(absItemRect.Right - 6, absItemRect.Bottom - 6, 12, 12)
                    ' Unrotated, the 12-unit scale box is centred on the bottom-right corner, and
                    ' the rotation dot sits centred above the top edge with the same 18-unit
                    ' spacing as the rotated case.
                    g.FillRectangle(Brushes.White, scaleHandleRect)
                    Using pen = New Pen(Color.FromArgb(0, 122, 204), 1)
                        g.DrawRectangle(pen, scaleHandleRect.X, scaleHandleRect.Y, scaleHandleRect.Width, scaleHandleRect.Height)
                    End Using

                    ' Rotation handle
                    Dim rotationHandleRect = New RectangleF(absItemRect.X + absItemRect.Width / 2 - 6, absItemRect.Y - 18, 12, 12)
                    Using pen = New Pen(Color.FromArgb(0, 122, 204), 1)
                        g.DrawLine(pen, absItemRect.X + absItemRect.Width / 2, absItemRect.Y, absItemRect.X + absItemRect.Width / 2, rotationHandleRect.Bottom)
                    End Using
                    g.FillEllipse(Brushes.White, rotationHandleRect)
                    Using pen = New Pen(Color.FromArgb(0, 122, 204), 1)
                        g.DrawEllipse(pen, rotationHandleRect)
                    End Using
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draws every entry of extraImages stretched to its rect, without rotation or a change of
    ''' interpolation mode. Entries with no image still draw their selection frame.
    ''' </summary>
    Private Sub DrawExtraImageItems(g As Graphics, targetRect As RectangleF, Optional isPrinting As Boolean = False)
        If targetRect.Width <= 0 OrElse targetRect.Height <= 0 Then
            Return
        End If

        For Each item As ImageItem In extraImages
            Dim absItemRect = New RectangleF(targetRect.X + (targetRect.Width * item.RelX),
                                             targetRect.Y + (targetRect.Height * item.RelY),
                                             targetRect.Width * item.RelWidth,
                                             targetRect.Height * item.RelHeight)

            If item.Image IsNot Nothing Then
                g.DrawImage(item.Image, absItemRect)
            End If

            If item.IsSelected AndAlso Not isPrinting Then
                Using selectionPen As New Pen(Color.DodgerBlue, 1.5F) With {.DashStyle = DashStyle.Dash}
                    g.DrawRectangle(selectionPen, absItemRect.X, absItemRect.Y, absItemRect.Width, absItemRect.Height)
                End Using
                Dim handleSize As Single = 8
                ' The 8-unit resize handle is centred on the bottom-right corner.
                Dim resizeHandleRect = New RectangleF(absItemRect.Right - handleSize / 2, absItemRect.Bottom - handleSize / 2, handleSize, handleSize)
                g.FillRectangle(Brushes.White, resizeHandleRect)
                g.DrawRectangle(Pens.DodgerBlue, resizeHandleRect.X, resizeHandleRect.Y, resizeHandleRect.Width, resizeHandleRect.Height)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Paints the whole canvas on each Paint event. The order is: clear, the transformed cover,
    ''' restore, then the rulers in screen pixels on top.
    ''' </summary>
    Private Sub picCanvas_Paint(sender As Object, e As PaintEventArgs) Handles picCanvas.Paint
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        g.Clear(Color.White)

        Dim savedState = g.Save()
        g.TranslateTransform(panOffset.X, panOffset.Y)
        ' Translating and then scaling means a point p in cover space lands at p * zoom + pan on
        ' screen, the mapping GetUnzoomedMousePoint inverts.
        g.ScaleTransform(zoomFactor, zoomFactor)

        Dim dims = CoverDimensions.GetDimensions(currentCoverType)
        Dim aspectRatio As Single = dims.TotalWidthMM / dims.HeightMM

        Dim canvasWidth As Single = picCanvas.ClientSize.Width
        Dim canvasHeight As Single = picCanvas.ClientSize.Height

        Dim margin As Single = 20
        Dim availableWidth As Single = Math.Max(10, canvasWidth - margin * 2)
        ' A 20-pixel margin on each side, never leaving less than 10 pixels, so tiny windows still
        ' get a positive rect.
        Dim availableHeight As Single = Math.Max(10, canvasHeight - margin * 2)

        Dim previewWidth As Single
        Dim previewHeight As Single

        ' A canvas wider than the cover fits by height, otherwise by width. Example: 800 by 600
        ' leaves 760 by 560, a ratio of 1.36. A cover of aspect 1.5 is therefore width-bound,
        ' giving 760 by about 506.7 at (20, 46.7).
        If availableWidth / availableHeight > aspectRatio Then
            previewHeight = availableHeight
            previewWidth = previewHeight * aspectRatio
        Else
            previewWidth = availableWidth
            previewHeight = previewWidth / aspectRatio
        End If

        Dim posX = (canvasWidth - previewWidth) / 2
        Dim posY = (canvasHeight - previewHeight) / 2

        Dim canvasRect = New RectangleF(posX, posY, previewWidth, previewHeight)
        ' The preview rect is in unzoomed canvas units, and the transform above maps it to the
        ' screen.
        DrawCover(g, canvasRect, False)

        g.Restore(savedState)

        ' Millimetres are scaled by the preview width and the zoom, so the ruler matches the
        ' zoomed cover. Example: a 760-pixel preview of a 300 mm cover at zoom 2 gives about 5.07
        ' px per mm.
        Dim pixelsPerMm = (previewWidth / dims.TotalWidthMM) * zoomFactor

        DrawRulers(g, picCanvas.ClientSize.Width, picCanvas.ClientSize.Height, pixelsPerMm)

    End Sub


    ''' <summary>
    ''' Converts a mouse point in control pixels to the unzoomed canvas units used for the cover
    ''' rects. Example: pan (100, 50), zoom 2 and mouse (300, 250) give (100, 100).
    ''' </summary>
    Public Function GetUnzoomedMousePoint(p As PointF) As PointF
        Dim unzoomedX = (p.X - panOffset.X) / zoomFactor
        Dim unzoomedY = (p.Y - panOffset.Y) / zoomFactor
        Return New PointF(unzoomedX, unzoomedY)
    End Function

    ''' <summary>
    ''' This returns the rect used around a text item, padded by 4 on each side. For outline and
    ''' gradient text it is the glyph bounds, fitted at 90% with the item's alignment, as
    ''' DrawSingleTextItem draws them. For other items it is the item rect. A zero or negative rect
    ''' is returned unpadded.
    ''' </summary>
    Private Function GetItemPaddedRect(item As CoverTextItem, totalCoverRect As RectangleF) As RectangleF
        ' Builds the same absolute rect as DrawSingleTextItem from the relative fractions.
        Dim absRect As New RectangleF(
            totalCoverRect.X + (totalCoverRect.Width * item.RelX),
            totalCoverRect.Y + (totalCoverRect.Height * item.RelY),
            totalCoverRect.Width * item.RelWidth,
            totalCoverRect.Height * item.RelHeight)

        If absRect.Width <= 0 OrElse absRect.Height <= 0 Then
            Return absRect ' Return as is
        End If

        Dim finalDrawRect As RectangleF = absRect
        Dim calculatedFontSize As Single = 10
        ' The fitting steps below mirror DrawSingleTextItem's step 2, so a change to one must be
        ' made in both or the returned rect and the drawn selection frame will disagree.
        If String.IsNullOrEmpty(item.RtfText) Then
            If item.UseGradient OrElse item.UseOutline Then
                Using fmt As New StringFormat()
                    fmt.Alignment = item.Alignment
                    fmt.LineAlignment = StringAlignment.Near
                    fmt.FormatFlags = StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.NoWrap

                    Using basePath As New GraphicsPath()
                        basePath.AddString(item.Text, item.Font.FontFamily, item.Font.Style, 10, New RectangleF(0, 0, 10000, 10000), fmt)
                        Dim pathBounds = basePath.GetBounds()
                        If pathBounds.Width > 0 AndAlso pathBounds.Height > 0 Then
                            Dim scaleX = (absRect.Width * 0.9F) / pathBounds.Width
                            Dim scaleY = (absRect.Height * 0.9F) / pathBounds.Height
                            Dim finalScale = Math.Min(scaleX, scaleY)
                            calculatedFontSize = Math.Max(6, 10 * finalScale)
                        Else
                            calculatedFontSize = Math.Max(6, absRect.Height * 0.75F)
                        End If
                    End Using

                    Using path As New GraphicsPath()
                        path.AddString(item.Text, item.Font.FontFamily, item.Font.Style, calculatedFontSize, absRect, fmt)
                        finalDrawRect = path.GetBounds()
                    End Using
                End Using
            End If
        End If
        Dim paddedRect = finalDrawRect
        paddedRect.Inflate(4, 4)
        Return paddedRect
    End Function
End Class
