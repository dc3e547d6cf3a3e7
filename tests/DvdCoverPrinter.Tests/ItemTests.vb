''' <summary>Text, fancy text, images, logos and background shapes placed on the cover.</summary>
Public Class ItemTests

    ''' <summary>
    ''' Counts a pixel as ink when its brightness is under 0.3, so Bounds can box the dark text
    ''' while pale cover backgrounds stay out.
    ''' </summary>
    Private Shared Function Dark(c As Color) As Boolean
        Return c.GetBrightness() < 0.3
    End Function

    <Fact>
    Sub AddTextPlacesTextThatTheRichEditorRewritesOnOkOnly()
        Using main = StartMain()
            main.btnAddText.PerformClick()
            Dim item = CType(Items(main).Single(), CoverTextItem)
            ' The search is held to the cover from 11% to 89% across and 11% to 69% down, so ink
            ' at the cover's edges never widens the text's box.
            Dim inside = Area(main, 0.11, 0.11, 0.89, 0.69)
            Dim plain = Bounds(Render(main), AddressOf Dark, inside)
            ' The answer is set before the double-click because the editor opens modally; its
            ' handler runs from a timer in the dialog's own message loop, where it types, selects
            ' and formats the text.
            Answer(Sub(dlg)
                       Dim box = Controls(dlg).OfType(Of RichTextBox)().Single()
                       box.Text = "Hello"
                       box.SelectAll()
                       Press(dlg, "B")
                       Press(dlg, "I")
                       Press(dlg, "U")
                       Press(dlg, "OK")
                   End Sub)
            ' A double-click at 50% across and 40% down lands on the new text item and opens its
            ' rich editor.
            Mouse(main.picCanvas, "MouseDoubleClick", MouseButtons.Left, At(main, 0.5, 0.4))
            Assert.Equal("Hello", item.Text)
            Assert.Contains("\b", item.RtfText)
            Assert.Contains("\i", item.RtfText)
            Assert.Contains("\ul", item.RtfText)
            ' The rich text replaces the two plain lines with one shorter word.
            Dim rich = Bounds(Render(main), AddressOf Dark, inside)
            Assert.False(rich.IsEmpty)
            Assert.True(rich.Width < plain.Width AndAlso rich.Height < plain.Height)
            ' A second line is drawn under the first, so the ink is over twice as tall.
            Answer(Sub(dlg)
                       Controls(dlg).OfType(Of RichTextBox)().Single().Text = "Hello" & vbLf & "Hello"
                       Press(dlg, "OK")
                   End Sub)
            Mouse(main.picCanvas, "MouseDoubleClick", MouseButtons.Left, At(main, 0.5, 0.4))
            ' The lower bound is twice the one-line height; the upper is the whole search area, so
            ' the second line must still fall inside it.
            Assert.InRange(Bounds(Render(main), AddressOf Dark, inside).Height, 2 * rich.Height, inside.Height)
            ' Painting the rich text puts no control on the form and starts no further paint.
            Dim added = 0, paints = 0
            AddHandler main.ControlAdded, Sub() added += 1
            ' Invalidate followed by Update paints the canvas at once, so the ControlAdded count
            ' above is checked after a real paint.
            main.picCanvas.Invalidate()
            main.picCanvas.Update()
            Assert.Equal(0, added)
            ' Paints are counted only from here; over a second of message pumping at most three
            ' may arrive, so a paint that kept invalidating itself would fail.
            AddHandler main.picCanvas.Paint, Sub() paints += 1
            Settle(1000)
            Assert.InRange(paints, 0, 3)
            Answer(Sub(dlg)
                       Controls(dlg).OfType(Of RichTextBox)().Single().Text = "Changed"
                       Press(dlg, "Cancel")
                   End Sub)
            Mouse(main.picCanvas, "MouseDoubleClick", MouseButtons.Left, At(main, 0.5, 0.4))
            Assert.Equal("Hello" & vbLf & "Hello", item.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Accepts strong red with little blue; green is allowed up to 200 so orange shades of the
    ''' gradient also count.
    ''' </summary>
    Private Shared Function Reddish(c As Color) As Boolean
        Return c.R > 200 AndAlso c.B < 80 AndAlso c.G < 200
    End Function

    <Fact>
    Sub FancyTextAddsGradientOutlinedTextThatADoubleClickEdits()
        Using main = StartMain()
            Answer(FancyText("FANCY"))
            main.tsBtnFancyText.PerformClick()
            Dim item = CType(Items(main).Single(), CoverTextItem)
            Assert.True(item.UseGradient AndAlso item.UseOutline)
            ' The reddish letters are boxed only in the band from 25% to 75% across and 25% to 40%
            ' down, and their centre is the double-click target below.
            Dim letters = Bounds(Render(main), AddressOf Reddish, Area(main, 0.25, 0.25, 0.75, 0.4))
            Assert.False(letters.IsEmpty)
            ' Records what the form shows on opening, proving the edit starts from the item's
            ' current text.
            Dim seen As String = Nothing
            Answer(Sub(dlg)
                       Dim form = CType(dlg, TextPropertiesForm)
                       seen = form.txtContent.Text
                       form.txtContent.Text = "EDITED"
                       Press(dlg, "OK")
                   End Sub)
            Mouse(main.picCanvas, "MouseDoubleClick", MouseButtons.Left, Centre(letters))
            Assert.Equal("FANCY", seen)
            Assert.Equal("EDITED", item.Text)
            Assert.True(item.UseGradient AndAlso item.UseOutline)
        End Using
    End Sub

    <Fact>
    Sub AddImagePlacesThePictureCentredKeepingItsShape()
        Using main = StartMain()
            ' A 200 by 100 lime picture, so a picture that keeps its shape has a width to height
            ' ratio of 2.
            Answer(ChooseFile(ImageFile(Color.Lime, 200, 100)))
            main.tsImage.PerformClick()
            Dim picture = Bounds(Render(main), Function(c) c.ToArgb() = Color.Lime.ToArgb())
            Dim middle = At(main, 0.5, 0.5)
            Assert.InRange(Centre(picture).X, middle.X - 2, middle.X + 2)
            Assert.InRange(Centre(picture).Y, middle.Y - 2, middle.Y + 2)
            ' Precision 1 compares to one decimal place, so a ratio of 2.04 from pixel rounding
            ' still passes.
            Assert.Equal(2.0, picture.Width / picture.Height, 1)
        End Using
    End Sub

    <Fact>
    Sub PresetLogosBesideTheProgramAreAddedNearTheBottomLeft()
        ' The logos folder beside the executable is filled before the form starts, since the
        ' drop-down is built from it.
        Dim logos = Path.Combine(Application.StartupPath, "logos")
        Directory.CreateDirectory(logos)
        File.Copy(ImageFile(Color.Magenta, 30, 30), Path.Combine(logos, "star.png"), True)
        File.WriteAllText(Path.Combine(logos, "notes.txt"), "not a logo")
        ' A file that is no image gets no entry, whose click would fail.
        File.WriteAllText(Path.Combine(logos, "broken.png"), "not an image")
        Try
            Using main = StartMain()
                ' Single proves star.png is the only entry: neither the text file nor the broken
                ' PNG is listed.
                Dim entry = main.ddbLogos.DropDownItems.Cast(Of ToolStripItem)().Single()
                Assert.Equal("star", entry.Text)
                Assert.NotNull(entry.Image)
                entry.PerformClick()
                Dim logo = Bounds(Render(main), Function(c) c.ToArgb() = Color.Magenta.ToArgb())
                ' The logo's left edge must sit at 5% across and its bottom at 85% down the cover,
                ' within two pixels.
                Dim corner = At(main, 0.05, 0.85)
                Assert.InRange(logo.Left, corner.X - 2, corner.X + 2)
                Assert.InRange(logo.Bottom, corner.Y - 2, corner.Y + 2)
            End Using
        Finally
            Directory.Delete(logos, True)
        End Try
    End Sub

    <Fact>
    Sub BackgroundShapeLiesUnderImagesAndADoubleClickEditsIt()
        Using main = StartMain()
            Answer(ChooseFile(ImageFile(Color.Lime, 200, 100)))
            ' The picture is added first, so the shape added next comes later in the list yet must
            ' be drawn beneath it.
            main.btnAddImage.PerformClick()
            Answer(AddressOf Ok)
            main.btnBackground.PerformClick()
            Dim shape = CType(Items(main).Last(), CoverShapeItem)
            Dim shown = Render(main)
            Dim middle = At(main, 0.5, 0.5)
            Assert.Equal(Color.Lime.ToArgb(), shown.GetPixel(middle.X, middle.Y).ToArgb())
            Dim edge = At(main, 0.32, 0.42)
            ' The gradient starts light grey at the top of the shape.
            Assert.InRange(shown.GetPixel(edge.X, edge.Y).R, 205, 235)
            Dim preview As Color
            Answer(Sub(dlg)
                       Dim form = CType(dlg, ShapePropertiesForm)
                       form.nudCornerRadius.Value = 40
                       form.nudBorderWidth.Value = 5
                       Using bmp As New Bitmap(form.picPreview.Width, form.picPreview.Height)
                           form.picPreview.DrawToBitmap(bmp, New Rectangle(Point.Empty, bmp.Size))
                           preview = bmp.GetPixel(bmp.Width \ 2, 20)
                       End Using
                       ' The fill button opens a colour dialog modally; the second handler answers
                       ' it, setting blue on the ColorDialog held in that form's owner field.
                       Raise(form.btnFillColor, "Click", EventArgs.Empty)
                       Press(dlg, "OK")
                   End Sub, Sub(colours)
                                CType(Field(colours, "owner"), ColorDialog).Color = Color.Blue
                                Ok(colours)
                            End Sub)
            ' The handler casts the dialog to ShapePropertiesForm, so this point must hit the
            ' shape and not the picture.
            Mouse(main.picCanvas, "MouseDoubleClick", MouseButtons.Left, At(main, 0.35, 0.47))
            Assert.InRange(preview.R, 205, 235)
            Assert.Equal(40, shape.CornerRadius)
            Assert.Equal(5.0F, shape.BorderWidth)
            ' A new fill colour brings the lighter gradient colour that the preview shows.
            Assert.Equal(Color.Blue.ToArgb(), shape.FillColor.ToArgb())
            Assert.Equal(ControlPaint.Light(Color.Blue, 0.8F).ToArgb(), shape.GradientColor2.ToArgb())
        End Using
    End Sub

    <Fact>
    Sub ShapePipettePicksTheColourUnderThePointer()
        Using main = StartMain()
            Answer(ChooseFile(ImageFile(Color.Red)))
            main.btnLoadBack.PerformClick()
            ' The back image's centre, read from the last paint's layout, is turned into screen
            ' coordinates because Cursor.Position uses them.
            Dim red = main.picCanvas.PointToScreen(Centre(CType(Field(main, "currentBackRect"), RectangleF)))
            ' The first handler answers the shape dialog; the pipette click opens an overlay form
            ' that the second handler answers before OK is pressed.
            Answer(Sub(dlg)
                       Dim pipette = CType(dlg, ShapePropertiesForm).btnFillPipet
                       Raise(pipette, "Click", EventArgs.Empty)
                       Press(dlg, "OK")
                   End Sub, Sub(overlay)
                                Cursor.Position = red
                                Mouse(overlay, "MouseDown", MouseButtons.Left, overlay.PointToClient(red))
                            End Sub)
            main.btnBackground.PerformClick()
            ' The nearly clear overlay that takes the click darkens the red a little.
            Dim fill = CType(Items(main).Single(), CoverShapeItem).FillColor
            Assert.True(fill.R > 200 AndAlso fill.G < 30 AndAlso fill.B < 30, fill.ToString())
        End Using
    End Sub
End Class
