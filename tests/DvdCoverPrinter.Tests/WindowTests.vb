''' <summary>Reset, and the borderless window's own buttons and title bar.</summary>
Public Class WindowTests

    <Fact>
    Sub ResetAsksThenClearsOnYesAndKeepsOnNo()
        Using main = StartMain()
            Answer(ChooseFile(ImageFile(Color.Red)))
            main.btnLoadBack.PerformClick()
            main.btnAddText.PerformClick()
            ' A point at 25% across and 90% down shows the red back image, away from the added
            ' text.
            Dim back = At(main, 0.25, 0.9)
            Answer(Sub(box) Press(box, "No"))
            main.btnReset.PerformClick()
            ' No keeps everything: the text item stays and the back image still paints red.
            Assert.Single(Items(main))
            Assert.Equal(Color.Red.ToArgb(), Render(main).GetPixel(back.X, back.Y).ToArgb())
            Answer(Sub(box) Press(box, "Yes"))
            main.btnReset.PerformClick()
            Assert.Empty(Items(main))
            Assert.Equal(Color.White.ToArgb(), Render(main).GetPixel(back.X, back.Y).ToArgb())
            ' A project saved after the reset holds none of the cleared artwork.
            Dim project = TempFile("reset.json")
            ' The file dialog is answered first, then the message box that follows the save.
            Answer(ChooseFile(project), AddressOf Ok)
            main.btnSave.PerformClick()
            Assert.Contains("""BackImagePath"": """"", File.ReadAllText(project))
        End Using
    End Sub

    <Fact>
    Sub TitleBarMovesTheWindowAndSnapsItToTheTop()
        Using main = StartMain()
            Dim start = main.Location
            ' The cursor is placed in screen coordinates because the drag follows it: the form
            ' moves by the cursor's change of 40 and 30, not by the move event's point.
            Cursor.Position = start + New Size(300, 20)
            Mouse(main.pnlTitleBar, "MouseDown", MouseButtons.Left, New Point(300, 20))
            Cursor.Position = start + New Size(340, 50)
            ' The move goes to the title label, so a drag over the label must still move the
            ' window.
            Mouse(main.lblFormTitle, "MouseMove", MouseButtons.Left, New Point(10, 10))
            Settle(500)
            Assert.Equal(start + New Size(40, 30), main.Location)
            Dim screen = Windows.Forms.Screen.GetWorkingArea(main)
            ' Releasing two pixels below the working area's top snaps the window to fill that
            ' area.
            Cursor.Position = New Point(400, screen.Top + 2)
            Mouse(main.pnlTitleBar, "MouseUp", MouseButtons.Left, New Point(300, 20))
            Settle(500)
            Assert.Equal(screen, main.Bounds)
        End Using
    End Sub

    <Fact>
    Sub TitleBarDoubleClickMaximises()
        Using main = StartMain()
            Raise(main.pnlTitleBar, "DoubleClick", EventArgs.Empty)
            Settle(500)
            ' A double-click on the title bar fills the working area, as the maximise button does.
            Assert.Equal(Windows.Forms.Screen.GetWorkingArea(main), main.Bounds)
        End Using
    End Sub

    <Fact>
    Sub WindowButtonsMaximiseMinimiseAndClose()
        Using main = StartMain()
            ' A click on a button's middle reaches the control that the title bar shows on top there.
            Dim click = Sub(button As Button)
                            Assert.Same(button, main.pnlTitleBar.GetChildAtPoint(Centre(button.Bounds)))
                            button.PerformClick()
                        End Sub
            click(main.btnMaximize)
            Settle(500)
            Assert.Equal(Windows.Forms.Screen.GetWorkingArea(main), main.Bounds)
            ' The maximise button now shows the restore glyph.
            Assert.Equal("🗗", main.btnMaximize.Text)
            click(main.btnMinimize)
            Settle(500)
            Assert.Equal(FormWindowState.Minimized, main.WindowState)
            click(main.btnClose)
            ' Closing disposes the form at once, before the Using block ends.
            Assert.True(main.IsDisposed)
        End Using
    End Sub
End Class
