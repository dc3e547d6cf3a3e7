''' <summary>Selecting, moving, resizing, rotating, layering and deleting items; zoom and pan.</summary>
Public Class ArrangeTests

    ''' <summary>Adds a 2:1 picture of the colour in the middle of the cover.</summary>
    Private Shared Function AddPicture(main As Form1, colour As Color) As ImageItem
        ' The 200 by 100 file gives the 2:1 shape that the resize and rotation checks rely on. The
        ' chooser answer is set up before the click that opens the dialog.
        Answer(ChooseFile(ImageFile(colour, 200, 100)))
        main.btnAddImage.PerformClick()
        ' The new picture is taken as the last entry of the item list, so this relies on additions
        ' being appended.
        Return CType(Items(main).Last(), ImageItem)
    End Function

    Private Shared Function Box(main As Form1, item As CoverItem) As RectangleF
        Dim c = Cover(main)
        ' Turns the item's cover-relative fractions into canvas pixels of its unturned box. For
        ' example, a cover at X 30 and 600 wide, with RelX 0.25 and RelWidth 0.5, gives X 180 and
        ' width 300.
        Return New RectangleF(c.X + c.Width * item.RelX, c.Y + c.Height * item.RelY, c.Width * item.RelWidth, c.Height * item.RelHeight)
    End Function

    Private Shared Function Shows(main As Form1, colour As Color) As Rectangle
        ' Only pixels whose ARGB equals the colour exactly are counted, so blended edge pixels are
        ' left out, and an empty rectangle means the colour is not drawn at all.
        Return Bounds(Render(main), Function(c) c.ToArgb() = colour.ToArgb())
    End Function

    Private Shared Sub Drag(main As Form1, from As Point, [to] As Point)
        ' A press, a single move and a release, so the handlers get the whole distance in one
        ' MouseMove.
        Mouse(main.picCanvas, "MouseDown", MouseButtons.Left, from)
        Mouse(main.picCanvas, "MouseMove", MouseButtons.Left, [to])
        Mouse(main.picCanvas, "MouseUp", MouseButtons.Left, [to])
    End Sub

    ''' <summary>
    ''' Drags the green rotation dot shown above the selected, unturned item to the pointer angle,
    ''' clockwise from straight up.
    ''' </summary>
    Private Shared Sub Rotate(main As Form1, item As CoverItem, degrees As Double)
        Dim r = Box(main, item)
        ' The dot is looked for only in a 40 pixel strip above the unturned box, so this works
        ' only while the item has no rotation yet.
        Dim dot = Bounds(Render(main), Function(c) c.ToArgb() = Color.Green.ToArgb(), Rectangle.FromLTRB(CInt(r.Left), CInt(r.Top) - 40, CInt(r.Right), CInt(r.Top)))
        Assert.False(dot.IsEmpty)
        Dim centre = New PointF(r.X + r.Width / 2, r.Y + r.Height / 2)
        ' Subtracting 90 puts 0 degrees straight up on a screen whose y grows downward. At 0,
        ' theta is -90 degrees, with cosine 0 and sine -1, which gives a point 150 pixels above
        ' the centre; at 90 the point is 150 pixels to its right.
        Dim theta = (degrees - 90) * Math.PI / 180
        Drag(main, Ui.Centre(dot), Point.Round(New PointF(centre.X + CSng(150 * Math.Cos(theta)), centre.Y + CSng(150 * Math.Sin(theta)))))
    End Sub

    <Fact>
    Sub MouseSelectsMovesResizesRotatesAndDeleteRemoves()
        Using main = StartMain()
            Dim item = AddPicture(main, Color.Lime)
            ' A left click away from the picture must leave it unselected, so the selection seen
            ' later comes from the drag.
            Mouse(main.picCanvas, "MouseDown", MouseButtons.Left, At(main, 0.9, 0.9))
            Assert.False(item.IsSelected)
            Dim start = Shows(main, Color.Lime)
            ' Dragging from the picture's centre both selects and moves it, and the 1 pixel slack
            ' below allows for rounding of the relative position.
            Drag(main, Centre(start), Centre(start) + New Size(40, 20))
            Assert.True(item.IsSelected)
            Dim moved = Shows(main, Color.Lime)
            Assert.InRange(moved.X - start.X, 39, 41)
            Assert.InRange(moved.Y - start.Y, 19, 21)
            Dim r = Box(main, item)
            ' Presses 4 pixels outside the bottom right corner and pulls 60 pixels right with no
            ' vertical movement. The asserts show that the width follows the pointer while the
            ' height keeps the 2:1 ratio.
            Drag(main, Point.Round(New PointF(r.Right + 4, r.Bottom + 4)), Point.Round(New PointF(r.Right + 64, r.Bottom)))
            Dim resized = Shows(main, Color.Lime)
            Assert.Equal(start.Width + 60, resized.Width, 2.0)
            Assert.Equal(2.0, resized.Width / resized.Height, 1)
            ' 91 is within the 5 degree snap of a quarter turn, so the angle lands on exactly 90,
            ' and the turned 2:1 picture is drawn twice as tall as it is wide.
            Rotate(main, item, 91)
            Assert.Equal(90.0F, item.RotationAngle)
            Dim turned = Shows(main, Color.Lime)
            Assert.Equal(0.5, turned.Width / turned.Height, 1)
            ' Delete reaches the still-selected item through the form's KeyDown, and removes it
            ' from both the item list and the drawing.
            Raise(main, "KeyDown", New KeyEventArgs(Keys.Delete))
            Assert.Empty(Items(main))
            Assert.True(Shows(main, Color.Lime).IsEmpty)
        End Using
    End Sub

    ''' <summary>Within 5 degrees of a quarter turn the angle snaps to it; elsewhere it follows the pointer.</summary>
    <Theory>
    <InlineData(93, 90)>
    <InlineData(184, 180)>
    <InlineData(357, 0)>
    <InlineData(97, 97)>
    Sub RotationSnapsNearQuarterTurns(pointer As Double, expected As Double)
        Using main = StartMain()
            Dim item = AddPicture(main, Color.Lime)
            ' 93 is 3 degrees from 90 and 357 is 3 short of 360, so both snap, the latter to 0. 97
            ' is 7 degrees away and is kept as it is.
            Rotate(main, item, pointer)
            Assert.Equal(expected, item.RotationAngle, 0)
        End Using
    End Sub

    <Fact>
    Sub BackgroundShapeTurnsFromItsDot()
        Using main = StartMain()
            ' The background dialog is accepted as it comes, which gives a single shape item.
            Answer(AddressOf Ok)
            main.btnBackground.PerformClick()
            Dim shape = Items(main).Single()
            Dim middle = Centre(Box(main, shape))
            ' Dragging onto the same point selects the shape without moving it, which brings up
            ' its rotation dot.
            Drag(main, middle, middle)
            Rotate(main, shape, 91)
            Assert.Equal(90.0F, shape.RotationAngle)
        End Using
    End Sub

    <Fact>
    Sub ShiftTurnsInStepsOf15Degrees()
        Using main = StartMain()
            Dim item = AddPicture(main, Color.Lime)
            ' Activated so that the form has focus when the key events are sent.
            main.Activate()
            Dim key = Sub(action As String)
                          ' A real key event through the X server, so the program reads the modifier as it does for a user.
                          Process.Start("xdotool", action & " shift").WaitForExit()
                          Settle(300)
                      End Sub
            key("keydown")
            ' The key is released in Finally so that a failed assertion does not leave Shift held
            ' down for later tests.
            Try
                Assert.Equal(Keys.Shift, Control.ModifierKeys)
                Rotate(main, item, 37)
            Finally
                key("keyup")
            End Try
            ' 37 lies between the steps 30 and 45 and is outside the quarter turn snap, so only
            ' the Shift rule can put the angle at 30.
            Assert.Equal(30.0F, item.RotationAngle)
        End Using
    End Sub

    <Fact>
    Sub ClicksHitARotatedItemWhereItIsDrawn()
        Using main = StartMain()
            Dim item = AddPicture(main, Color.Lime)
            Rotate(main, item, 90)
            ' r is the unturned box. For a 2:1 picture of width w, the turned picture reaches w/4
            ' either side of the centre across and w/2 up and down, so an offset of w/2 - 5 falls
            ' inside the box one way and inside the picture only the other way.
            Dim r = Box(main, item)
            Dim middle = Centre(r)
            ' This click clears the selection left by the rotation drag, so the next click can
            ' show a miss.
            Mouse(main.picCanvas, "MouseDown", MouseButtons.Left, At(main, 0.9, 0.9))
            ' Beside the centre the unturned box would be hit, but the turned picture is not there.
            Mouse(main.picCanvas, "MouseDown", MouseButtons.Left, middle + New Size(CInt(r.Width / 2) - 5, 0))
            Assert.False(item.IsSelected)
            ' Above the centre only the turned picture lies.
            Mouse(main.picCanvas, "MouseDown", MouseButtons.Left, middle - New Size(0, CInt(r.Width / 2) - 5))
            Assert.True(item.IsSelected)
        End Using
    End Sub

    <Fact>
    Sub LayerMenuReordersCopiesAndDeletes()
        Using main = StartMain()
            ' Red's box is taken before anything moves, and the lime picture added next lands on
            ' top of it in the same place.
            Dim red = Box(main, AddPicture(main, Color.Red))
            AddPicture(main, Color.Lime)
            Dim y = CInt(red.Y + red.Height / 2)
            ' The drag starts on the shared centre, where lime is on top, so it is lime that moves
            ' 60 pixels right.
            Drag(main, Centre(red), Centre(red) + New Size(60, 0))
            ' With lime shifted 60 pixels right, only red lies 20 pixels in from red's left edge,
            ' only lime lies 40 pixels past red's right edge, and the two overlap 20 pixels inside
            ' red's right edge.
            Dim redOnly As New Point(CInt(red.Left) + 20, y), limeOnly As New Point(CInt(red.Right) + 40, y), both As New Point(CInt(red.Right) - 20, y)
            Dim menu = CType(Field(main, "_cmsLayerMenu"), ContextMenuStrip)
            Dim choose = Sub(target As Point, entry As String)
                             ' The right click picks the item under the pointer, and the chosen
                             ' entry then acts on that item.
                             Mouse(main.picCanvas, "MouseDown", MouseButtons.Right, target)
                             menu.Items.Cast(Of ToolStripItem)().Single(Function(i) i.Text = entry).PerformClick()
                             menu.Close()
                         End Sub
            ' The colour at the overlap point shows which of the two pictures is stacked above the
            ' other.
            Dim top = Function() Render(main).GetPixel(both.X, both.Y).ToArgb()
            Assert.Equal(Color.Lime.ToArgb(), top())
            choose(limeOnly, "Send to Back")
            Assert.Equal(Color.Red.ToArgb(), top())
            choose(limeOnly, "Bring Forward")
            Assert.Equal(Color.Lime.ToArgb(), top())
            choose(redOnly, "Bring to Front")
            Assert.Equal(Color.Red.ToArgb(), top())
            choose(redOnly, "Send Backward")
            Assert.Equal(Color.Lime.ToArgb(), top())
            Dim before = Shows(main, Color.Lime)
            choose(limeOnly, "Copy")
            Assert.Equal(3, Items(main).Count)
            ' The copy is placed further right than the original, so the lime extent grows.
            Assert.True(Shows(main, Color.Lime).Right > before.Right)
            ' Only the copy can be under a point 5 pixels past the original's right edge, so
            ' Delete removes the copy and the lime extent returns to what it was.
            choose(New Point(before.Right + 5, y + 20), "Delete")
            Assert.Equal(before, Shows(main, Color.Lime))
        End Using
    End Sub

    <Fact>
    Sub LayerMenuLeavesShapesUnderTextAndImages()
        Using main = StartMain()
            Answer(AddressOf Ok)
            main.btnBackground.PerformClick()
            Dim menu = CType(Field(main, "_cmsLayerMenu"), ContextMenuStrip)
            ' The right click lands on the background shape, which is the only item.
            Mouse(main.picCanvas, "MouseDown", MouseButtons.Right, At(main, 0.5, 0.47))
            Dim enabled = menu.Items.OfType(Of ToolStripMenuItem)().ToDictionary(Function(i) i.Text, Function(i) i.Enabled)
            menu.Close()
            ' Restacking entries are disabled for a shape, so it stays beneath text and images,
            ' while Copy and Delete stay available.
            Assert.False(enabled("Bring to Front") OrElse enabled("Bring Forward") OrElse enabled("Send Backward") OrElse enabled("Send to Back"))
            Assert.True(enabled("Copy") AndAlso enabled("Delete"))
        End Using
    End Sub

    ''' <summary>The cover's black border as the canvas shows it, right of and below the rulers.</summary>
    Private Shared Function Border(main As Form1) As Rectangle
        Dim canvas = main.picCanvas.ClientSize
        ' Pixels with brightness under 0.2 count as border, and the search starts at 26,26 so that
        ' the rulers are not included.
        Return Bounds(Render(main), Function(c) c.GetBrightness() < 0.2, Rectangle.FromLTRB(26, 26, canvas.Width, canvas.Height))
    End Function

    <Fact>
    Sub WheelZoomsAboutThePointerMiddleButtonPansAndDoubleClickResets()
        Using main = StartMain()
            Dim canvas = main.picCanvas
            Dim original = Border(main)
            ' A middle-button drag of 30 across and 10 down pans the view, and the border's right
            ' and bottom edges must move by exactly that.
            Mouse(canvas, "MouseDown", MouseButtons.Middle, New Point(100, 100))
            Mouse(canvas, "MouseMove", MouseButtons.Middle, New Point(130, 110))
            Mouse(canvas, "MouseUp", MouseButtons.Middle, New Point(130, 110))
            Dim panned = Border(main)
            Assert.Equal(New Point(original.Right + 30, original.Bottom + 10), New Point(panned.Right, panned.Bottom))
            Dim pointer As New Point(300, 200)
            ' The cover point under the pointer is taken before zooming, so the checks after can
            ' show that the zoom is anchored there.
            Dim under = main.GetUnzoomedMousePoint(pointer)
            ' One notch of 120 must leave the zoom at 1.15.
            Mouse(canvas, "MouseWheel", MouseButtons.None, pointer, 120)
            Assert.Equal(1.15F, CSng(Field(main, "zoomFactor")), 3)
            Assert.Equal(under.X, main.GetUnzoomedMousePoint(pointer).X, 2)
            Assert.Equal(under.Y, main.GetUnzoomedMousePoint(pointer).Y, 2)
            ' A left double-click resets both the zoom and the pan, so the border is back where it
            ' started.
            Mouse(canvas, "MouseDoubleClick", MouseButtons.Left, New Point(40, 40))
            Assert.Equal(original, Border(main))
        End Using
    End Sub

    <Fact>
    Sub ZoomStaysBetweenHalfAndFourTimes()
        Using main = StartMain()
            Dim pointer As New Point(300, 200)
            For i = 1 To 15
                ' Fifteen notches are expected to reach the top, and exactly 4.0 is required, so
                ' the zoom must be capped rather than left at whatever the notches add up to.
                Mouse(main.picCanvas, "MouseWheel", MouseButtons.None, pointer, 120)
            Next
            Assert.Equal(4.0F, CSng(Field(main, "zoomFactor")))
            For i = 1 To 20
                ' Twenty notches down are then expected to bottom out at exactly 0.5.
                Mouse(main.picCanvas, "MouseWheel", MouseButtons.None, pointer, -120)
            Next
            Assert.Equal(0.5F, CSng(Field(main, "zoomFactor")))
            ' Zoomed out, the cover shrinks towards the canvas origin, as the pan is dropped.
            Assert.Equal(PointF.Empty, CType(Field(main, "panOffset"), PointF))
        End Using
    End Sub
End Class
