Imports System.Reflection

''' <summary>
''' Drives the program as its user does: starts the main form as My.Application does, and answers
''' the modal dialogs that its handlers open.
''' </summary>
Friend Module Ui

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>Creates the main form through My.Application's own start-up call and shows it.</summary>
    Function StartMain() As Form1
        Dim app As New DvdCoverPrinter.My.MyApplication()
        GetType(DvdCoverPrinter.My.MyApplication).GetMethod("OnCreateMainForm", Flags).Invoke(app, Nothing)
        Dim main = CType(GetType(DvdCoverPrinter.My.MyApplication).GetProperty("MainForm", Flags).GetValue(app), Form1)
        main.Show()
        Application.DoEvents()
        Return main
    End Function

    ''' <summary>A path for name in a new empty folder.</summary>
    Function TempFile(name As String) As String
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Return Path.Combine(folder, name)
    End Function

    Function Field(target As Object, name As String) As Object
        Return target.GetType().GetField(name, Flags).GetValue(target)
    End Function

    Function Items(main As Form1) As List(Of CoverItem)
        Return CType(Field(main, "coverItems"), List(Of CoverItem))
    End Function

    ''' <summary>Writes a PNG of one colour, for the program to load.</summary>
    Function ImageFile(colour As Color, Optional width As Integer = 40, Optional height As Integer = 40, Optional name As String = "art.png") As String
        Dim file = TempFile(name)
        Using bmp As New Bitmap(width, height), g = Graphics.FromImage(bmp)
            g.Clear(colour)
            bmp.Save(file, Imaging.ImageFormat.Png)
        End Using
        Return file
    End Function

    ''' <summary>What the canvas shows now.</summary>
    Function Render(main As Form1) As Bitmap
        Dim canvas = main.picCanvas
        Dim bmp As New Bitmap(canvas.Width, canvas.Height)
        canvas.DrawToBitmap(bmp, New Rectangle(0, 0, canvas.Width, canvas.Height))
        Return bmp
    End Function

    ''' <summary>The smallest rectangle around the pixels of the area that pass the test.</summary>
    Function Bounds(shown As Bitmap, test As Func(Of Color, Boolean), Optional area As Rectangle = Nothing) As Rectangle
        If area.IsEmpty Then area = New Rectangle(Point.Empty, shown.Size)
        Dim hits = (From x In Enumerable.Range(area.X, area.Width) From y In Enumerable.Range(area.Y, area.Height)
                    Where test(shown.GetPixel(x, y)) Select New Point(x, y)).ToList()
        If hits.Count = 0 Then Return Rectangle.Empty
        Return Rectangle.FromLTRB(hits.Min(Function(p) p.X), hits.Min(Function(p) p.Y), hits.Max(Function(p) p.X) + 1, hits.Max(Function(p) p.Y) + 1)
    End Function

    Function Centre(r As RectangleF) As Point
        Return Point.Round(New PointF(r.X + r.Width / 2, r.Y + r.Height / 2))
    End Function

    ''' <summary>The whole cover on the canvas, as the last paint laid it out.</summary>
    Function Cover(main As Form1) As RectangleF
        Render(main).Dispose()
        Dim first = CType(Field(main, "currentBackRect"), RectangleF)
        If first.Width = 0 Then first = CType(Field(main, "currentFrontRect"), RectangleF)
        Dim spine = CType(Field(main, "currentSpineRect"), RectangleF)
        If spine.Width > 0 AndAlso spine.X < first.X Then first = spine
        Dim last = CType(Field(main, "currentFrontRect"), RectangleF)
        Return RectangleF.FromLTRB(first.Left, first.Top, last.Right, last.Bottom)
    End Function

    ''' <summary>The canvas point at a fraction of the cover's width and height.</summary>
    Function At(main As Form1, relX As Single, relY As Single) As Point
        Dim c = Cover(main)
        Return Point.Round(New PointF(c.X + c.Width * relX, c.Y + c.Height * relY))
    End Function

    ''' <summary>The canvas area between two fractions of the cover.</summary>
    Function Area(main As Form1, left As Single, top As Single, right As Single, bottom As Single) As Rectangle
        Dim a = At(main, left, top), b = At(main, right, bottom)
        Return Rectangle.FromLTRB(a.X, a.Y, b.X, b.Y)
    End Function

    ''' <summary>Raises the control's event through its own On method, as the windowing system does.</summary>
    Sub Raise(target As Control, kind As String, args As EventArgs)
        GetType(Control).GetMethod("On" & kind, Flags).Invoke(target, {args})
    End Sub

    ''' <summary>Raises a mouse event (Down, Move, Up, Wheel, DoubleClick) on the control.</summary>
    Sub Mouse(target As Control, kind As String, button As MouseButtons, p As Point, Optional delta As Integer = 0)
        Raise(target, kind, New MouseEventArgs(button, If(kind = "MouseDoubleClick", 2, 1), p.X, p.Y, delta))
    End Sub

    ''' <summary>Runs the message loop for a while, so the window manager and X server catch up.</summary>
    Sub Settle(milliseconds As Integer)
        Dim waited = Stopwatch.StartNew()
        While waited.ElapsedMilliseconds < milliseconds
            Application.DoEvents()
        End While
    End Sub

    ''' <summary>
    ''' Answers the modal forms that open next, each with the next handler, from a timer that the
    ''' dialog's own message loop runs. A timer does not tick again while its handler runs, so the
    ''' later handlers get a timer of their own before this one runs. While the dialog is not ready
    ''' the handler throws, and it is tried again on later ticks; past a few seconds the dialog is
    ''' closed and the test fails with its title.
    ''' </summary>
    Sub Answer(ParamArray handlers As Action(Of Form)())
        Dim handled = Application.OpenForms.Cast(Of Form)().ToList()
        Dim t As New Timer With {.Interval = 50}
        Dim dlg As Form = Nothing
        Dim seen As Stopwatch = Nothing
        AddHandler t.Tick, Sub()
                               If dlg Is Nothing Then
                                   dlg = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso Not handled.Contains(f))
                                   If dlg Is Nothing Then Return
                                   seen = Stopwatch.StartNew()
                                   If handlers.Length > 1 Then Answer(handlers.Skip(1).ToArray())
                               End If
                               t.Stop()
                               Try
                                   StopThumbnails(dlg)
                                   handlers(0)(dlg)
                               Catch When seen.ElapsedMilliseconds < 5000
                                   t.Start()
                               Catch failed As Exception
                                   dlg.Close()
                                   Throw New Sdk.XunitException($"The dialog ""{dlg.Text}"" was not answered: {failed.Message}")
                               End Try
                           End Sub
        t.Start()
    End Sub

    ''' <summary>
    ''' Mono's file view is filled later, and then a thread draws thumbnails of the folder's images,
    ''' holding a lock while it waits for this thread; closing the dialog meanwhile takes that lock
    ''' and deadlocks. So the thumbnails are stopped first, and this throws, for Answer to try again
    ''' on a later tick, until the lock is free. Other dialogs pass at once.
    ''' </summary>
    Private Sub StopThumbnails(dlg As Form)
        Dim view = Controls(dlg).SingleOrDefault(Function(c) c.GetType().Name = "MWFFileView")
        If view Is Nothing Then Return
        Dim thumbnails = Field(view, "thumbCreator")
        If thumbnails Is Nothing Then Throw New InvalidOperationException("The file view is not filled yet.")
        Dim stopped = thumbnails.GetType().GetField("stopped", Flags)
        If Not CBool(stopped.GetValue(thumbnails)) Then
            stopped.SetValue(thumbnails, True)
            Throw New InvalidOperationException("The thumbnails are being stopped.")
        End If
        Dim busy = Field(thumbnails, "lockobject")
        If Not Threading.Monitor.TryEnter(busy) Then Throw New InvalidOperationException("A thumbnail is still being drawn.")
        Threading.Monitor.Exit(busy)
    End Sub

    ''' <summary>Clicks the button that shows this text.</summary>
    Sub Press(dlg As Form, text As String)
        Controls(dlg).OfType(Of Button)().First(Function(b) b.Text = text).PerformClick()
    End Sub

    ''' <summary>Types a path into Mono's file dialog and confirms it.</summary>
    Function ChooseFile(path As String) As Action(Of Form)
        Return Sub(dlg)
                   ' The dialog holds two plain combo boxes: the file types, then the file name.
                   Controls(dlg).Where(Function(c) c.GetType() Is GetType(ComboBox)).ElementAt(1).Text = path
                   CType(dlg.AcceptButton, Button).PerformClick()
               End Sub
    End Function

    Sub Ok(dlg As Form)
        Press(dlg, "OK")
    End Sub

    ''' <summary>Confirms a message box and keeps its title.</summary>
    Function OkNoting(titles As List(Of String)) As Action(Of Form)
        Return Sub(box)
                   titles.Add(box.Text)
                   Ok(box)
               End Sub
    End Function

    ''' <summary>Types the text into the fancy text form and confirms it.</summary>
    Function FancyText(text As String) As Action(Of Form)
        Return Sub(dlg)
                   CType(dlg, TextPropertiesForm).txtContent.Text = text
                   Press(dlg, "OK")
               End Sub
    End Function

    Function Controls(root As Control) As IEnumerable(Of Control)
        Return root.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Controls(c)))
    End Function
End Module
