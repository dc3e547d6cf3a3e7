''' <summary>Cover types, their panels and the artwork loaded into them.</summary>
Public Class CoverTests

    Private Shared Function Panel(main As Form1, name As String) As RectangleF
        ' Reads the private RectangleF named from the panel, such as currentBackRect, which holds
        ' that panel's area in the canvas coordinates that Render uses.
        Return CType(Field(main, "current" & name & "Rect"), RectangleF)
    End Function

    ''' <summary>Each entry of the list selects its size, and the canvas takes the cover's shape.</summary>
    <Theory>
    <InlineData(0, 272, 183)>
    <InlineData(1, 265, 183)>
    <InlineData(2, 270, 149)>
    <InlineData(3, 150, 118)>
    <InlineData(4, 120, 120)>
    <InlineData(5, 240, 120)>
    <InlineData(6, 120, 120)>
    Sub CoverListSelectsTheSizeAndTheCanvasFollows(index As Integer, widthMM As Single, heightMM As Single)
        Using main = StartMain()
            ' Setting the index runs the same change handling as a user's pick, and the dimensions
            ' are looked up from the cover type the form then stores.
            main.cmbCoverType.SelectedIndex = index
            Dim dims = CoverDimensions.GetDimensions(CType(Field(main, "currentCoverType"), Form1.CoverType))
            Assert.Equal(widthMM, dims.TotalWidthMM)
            Assert.Equal(heightMM, dims.HeightMM)
            Dim c = Cover(main)
            ' Only the ratio is compared, to two decimals, since the canvas scales the cover; for
            ' example, 272 by 183 gives about 1.49.
            Assert.Equal(widthMM / heightMM, c.Width / c.Height, 2)
        End Using
    End Sub

    ''' <summary>DrawCover splits the cover into back, spine and front as each case is built.</summary>
    <Theory>
    <InlineData(0, 129 / 272, 14 / 272, 129 / 272)>
    <InlineData(2, 129 / 270, 12 / 270, 129 / 270)>
    <InlineData(3, 138 / 150, 6 / 150, 6 / 150)>
    <InlineData(4, 0, 0, 1)>
    <InlineData(5, 0.5, 0, 0.5)>
    Sub PanelsSplitTheCover(index As Integer, back As Double, spine As Double, front As Double)
        Using main = StartMain()
            main.cmbCoverType.SelectedIndex = index
            Dim width = Cover(main).Width
            ' Each panel width is a share of the cover width. For entry 0, 129 + 14 + 129 makes
            ' 272 mm; entry 3 has a 6 mm front out of 150; entry 4 is all front.
            Assert.Equal(back, Panel(main, "Back").Width / width, 3)
            Assert.Equal(spine, Panel(main, "Spine").Width / width, 3)
            Assert.Equal(front, Panel(main, "Front").Width / width, 3)
        End Using
    End Sub

    <Fact>
    Sub PanelButtonsAndToolbarLoadArtIntoTheirPanels()
        Using main = StartMain()
            Answer(ChooseFile(ImageFile(Color.Red)))
            main.btnLoadBack.PerformClick()
            Answer(ChooseFile(ImageFile(Color.Lime)))
            main.tsSpine.PerformClick()
            Answer(ChooseFile(ImageFile(Color.Blue)))
            main.btnLoadFront.PerformClick()
            Dim shown = Render(main)
            ' Row 300 has to cross all three panels, so each panel's middle column shows only its
            ' own image.
            Assert.Equal(Color.Red.ToArgb(), shown.GetPixel(Centre(Panel(main, "Back")).X, 300).ToArgb())
            Assert.Equal(Color.Lime.ToArgb(), shown.GetPixel(Centre(Panel(main, "Spine")).X, 300).ToArgb())
            Assert.Equal(Color.Blue.ToArgb(), shown.GetPixel(Centre(Panel(main, "Front")).X, 300).ToArgb())
        End Using
    End Sub

    <Fact>
    Sub FullCoverCoversThePanelsUntilAPanelIsLoadedAgain()
        Using main = StartMain()
            Answer(ChooseFile(ImageFile(Color.Red)))
            main.tsBack.PerformClick()
            Answer(ChooseFile(ImageFile(Color.Blue)))
            main.btnLoadFull.PerformClick()
            ' The full cover, loaded after the back image, covers the back panel with blue.
            Dim back = Centre(Panel(main, "Back"))
            Assert.Equal(Color.Blue.ToArgb(), Render(main).GetPixel(back.X, back.Y).ToArgb())
            Answer(ChooseFile(ImageFile(Color.Lime)))
            main.tsFront.PerformClick()
            Dim shown = Render(main)
            ' Loading the front again brings the red back image back, so the full cover is dropped
            ' while the earlier panel image is kept.
            Assert.Equal(Color.Red.ToArgb(), shown.GetPixel(back.X, back.Y).ToArgb())
            Dim front = Centre(Panel(main, "Front"))
            Assert.Equal(Color.Lime.ToArgb(), shown.GetPixel(front.X, front.Y).ToArgb())
        End Using
    End Sub
End Class
