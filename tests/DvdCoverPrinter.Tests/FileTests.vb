''' <summary>Projects saved and opened as JSON, and the cover exported as an image.</summary>
Public Class FileTests

    <Fact>
    Sub SaveThenOpenBringsBackTheDesign()
        ' Both sessions below share this project file, so the second form starts from the saved
        ' JSON alone.
        Dim project = TempFile("design.json")
        Dim back = ImageFile(Color.Red)
        Dim picture = ImageFile(Color.Lime, 200, 100, "picture.png")
        Dim saved As CoverTextItem
        Using main = StartMain()
            ' A list position other than the first is picked, so that reopening has to restore it.
            main.cmbCoverType.SelectedIndex = 2
            ' The full cover that the back image drops stays dropped once the project is opened.
            Answer(ChooseFile(ImageFile(Color.Blue)))
            main.btnLoadFull.PerformClick()
            Answer(ChooseFile(back))
            main.btnLoadBack.PerformClick()
            Answer(Sub(dlg)
                       Dim form = CType(dlg, TextPropertiesForm)
                       form.txtContent.Text = "TITLE"
                       form.chkItalic.Checked = True
                       ' A half transparent colour, so the round trip has to keep alpha as well as
                       ' RGB.
                       form.PrimaryColor = Color.FromArgb(128, 10, 20, 30)
                       Press(dlg, "OK")
                   End Sub)
            main.tsBtnFancyText.PerformClick()
            saved = CType(Items(main).Single(), CoverTextItem)
            Answer(ChooseFile(picture))
            main.btnAddImage.PerformClick()
            Answer(AddressOf Ok)
            main.btnBackground.PerformClick()
            ' The save dialog gets the project path, and the message that follows is accepted.
            Answer(ChooseFile(project), AddressOf Ok)
            main.btnSave.PerformClick()
        End Using
        Using main = StartMain()
            Dim titles As New List(Of String)
            ' The titles of the message boxes shown while opening are recorded, and exactly one is
            ' expected.
            Answer(ChooseFile(project), OkNoting(titles))
            main.btnOpen.PerformClick()
            Assert.Equal({"Openen"}, titles)
            Assert.Equal(2, main.cmbCoverType.SelectedIndex)
            Dim text = Items(main).OfType(Of CoverTextItem)().Single()
            Assert.Equal("TITLE", text.Text)
            ' Colours are compared with the ARGB values the item held before saving, so whatever
            ' the dialog set must survive the file.
            Assert.Equal(saved.Color.ToArgb(), text.Color.ToArgb())
            Assert.Equal(saved.GradientColor2.ToArgb(), text.GradientColor2.ToArgb())
            Assert.Equal(saved.OutlineColor.ToArgb(), text.OutlineColor.ToArgb())
            Assert.Equal(saved.Font.Name, text.Font.Name)
            Assert.Equal(saved.Font.Style, text.Font.Style)
            Assert.True(text.Font.Italic)
            Assert.Equal(saved.RelX, text.RelX)
            Dim image = Items(main).OfType(Of ImageItem)().Single()
            ' The image item keeps its source path and has the picture loaded again, as its 200
            ' pixel width shows.
            Assert.Equal(picture, image.ImagePath)
            Assert.Equal(200, image.Image.Width)
            Dim shape = Items(main).OfType(Of CoverShapeItem)().Single()
            Assert.Equal(Color.LightGray.ToArgb(), shape.FillColor.ToArgb())
            Dim backPanel = Centre(CType(Field(main, "currentBackRect"), RectangleF))
            Assert.Equal(Color.Red.ToArgb(), Render(main).GetPixel(backPanel.X, backPanel.Y).ToArgb())
        End Using
    End Sub

    ''' <summary>
    ''' Exports through File > Export as Image; a JPEG goes through the quality dialog at this quality.
    ''' Mono's encoders store no resolution in the file, so the pixel size shows the 300 DPI.
    ''' </summary>
    Private Shared Function Export(main As Form1, name As String, Optional quality As Integer = 0) As String
        Dim target = TempFile(name)
        ' A quality of 0 means PNG, and only the closing message is answered. Any other value also
        ' answers the JPEG dialog by setting its single slider and pressing Save.
        If quality = 0 Then
            Answer(ChooseFile(target), AddressOf Ok)
        Else
            Answer(ChooseFile(target), Sub(dlg)
                                           Controls(dlg).OfType(Of TrackBar)().Single().Value = quality
                                           Press(dlg, "Save")
                                       End Sub, AddressOf Ok)
        End If
        main.btnExport.PerformClick()
        Return target
    End Function

    <Fact>
    Sub ExportWritesPngOrJpegAt300Dpi()
        Using main = StartMain()
            Dim png = Export(main, "cover.png")
            Using written = Image.FromFile(png)
                Assert.Equal(Imaging.ImageFormat.Png, written.RawFormat)
                ' 272 mm and 183 mm at 300 DPI come to about 3212.6 and 2161.4 pixels, so both
                ' sides are these values rounded up.
                Assert.Equal(New Size(3213, 2162), written.Size)
            End Using
            Dim jpeg = Export(main, "cover.jpg", 12)
            Using written = Image.FromFile(jpeg)
                Assert.Equal(Imaging.ImageFormat.Jpeg, written.RawFormat)
                Assert.Equal(New Size(3213, 2162), written.Size)
            End Using
        End Using
    End Sub

    ''' <summary>The 1 to 12 slider maps onto the encoder's 0 to 100, so a low setting gives a much smaller file.</summary>
    <Fact>
    Sub JpegQualityFollowsTheSlider()
        Using main = StartMain()
            Dim noise = TempFile("noise.png")
            ' A fixed seed makes the noise the same on every run, and random pixels compress
            ' poorly, so the file size follows the quality closely.
            Dim random As New Random(1)
            Using bmp As New Bitmap(300, 300)
                For x = 0 To 299
                    For y = 0 To 299
                        bmp.SetPixel(x, y, Color.FromArgb(random.Next(256), random.Next(256), random.Next(256)))
                    Next
                Next
                bmp.Save(noise, Imaging.ImageFormat.Png)
            End Using
            Answer(ChooseFile(noise))
            main.btnLoadFull.PerformClick()
            Dim low = New FileInfo(Export(main, "low.jpg", 1)).Length
            Dim high = New FileInfo(Export(main, "high.jpg", 12)).Length
            ' The message carries both sizes, so a failure shows how far apart they were.
            Assert.True(high > 3 * low, $"{low} and {high}")
        End Using
    End Sub

    ''' <summary>A cancelled dialog changes nothing and writes nothing.</summary>
    <Fact>
    Sub CancelledDialogsLeaveTheDesignAsItWas()
        Using main = StartMain()
            Dim before = Render(main)
            ' Each dialog is dismissed without accepting; the background dialog is closed through
            ' its x button rather than Cancel.
            Answer(Sub(dlg) Press(dlg, "Cancel"))
            main.btnLoadFront.PerformClick()
            Answer(Sub(dlg) Press(dlg, "Cancel"))
            main.tsBtnFancyText.PerformClick()
            Answer(Sub(dlg) Press(dlg, "x"))
            main.btnBackground.PerformClick()
            Assert.Empty(Items(main))
            Dim target = TempFile("cancelled.jpg")
            ' The file chooser accepts the path but the next dialog is cancelled, so no file may
            ' appear there.
            Answer(ChooseFile(target), Sub(dlg) Press(dlg, "Cancel"))
            main.btnExport.PerformClick()
            Assert.False(File.Exists(target))
            Dim after = Render(main)
            Dim middle = At(main, 0.75, 0.5)
            ' One sample pixel must be the same before and after the cancelled dialogs.
            Assert.Equal(before.GetPixel(middle.X, middle.Y), after.GetPixel(middle.X, middle.Y))
        End Using
    End Sub

    <Fact>
    Sub AnUnreadableImageIsReportedAndNotAdded()
        Using main = StartMain()
            Dim broken = TempFile("broken.png")
            ' Plain text under a .png name makes loading the image fail.
            File.WriteAllText(broken, "not an image")
            Dim titles As New List(Of String)
            Answer(ChooseFile(broken), OkNoting(titles))
            main.btnAddImage.PerformClick()
            Assert.Equal({"Error"}, titles)
            Assert.Empty(Items(main))
            Answer(ChooseFile(broken), OkNoting(titles))
            main.btnLoadBack.PerformClick()
            ' The back panel button reports an Error message too, and the back panel's path stays
            ' empty.
            Assert.Equal({"Error", "Error"}, titles)
            Assert.Equal("", CStr(Field(main, "backImagePath")))
        End Using
    End Sub

    <Fact>
    Sub BlankFancyTextIsStillAddedAndDrawn()
        Using main = StartMain()
            Answer(FancyText(""))
            main.tsBtnFancyText.PerformClick()
            Assert.Equal("", CType(Items(main).Single(), CoverTextItem).Text)
            ' Rendering with an empty text item must complete without throwing; the bitmap is only
            ' disposed.
            Render(main).Dispose()
        End Using
    End Sub
End Class
