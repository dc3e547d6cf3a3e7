' Turns mouse input on the cover canvas into panning, selection, layer-menu access, moving,
' resizing and rotating of cover items and the main title, and prints the cover at its physical
' size. MouseDown reads the button and what lies under the pointer, then records the outcome in
' shared fields: activeItem, currentDragTarget, lastMousePos, and isPanning with panStartPos.
' MouseMove then pans, updates the cursor over the active item's handles, or applies the pointer
' movement since the last event to the chosen target. MouseUp clears the target or ends the pan,
' so a press must come before any drag takes effect. Item positions and sizes are fractions of a
' reference rectangle built from the front, back and spine rectangles, and every hit test rebuilds
' the same padded box around an item. The menu handlers reorder coverItems, whose order sets both
' drawing order and which item a click finds first.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' The pressed button decides what the press starts: middle begins a pan, right selects the
    ''' topmost item under the pointer and opens the layer menu, and left chooses a handle, an item,
    ''' the main title or nothing. The left branch stores its choice in activeItem and
    ''' currentDragTarget for MouseMove to act on. The middle and right branches always return, so
    ''' only one branch runs per press.
    ''' </summary>
    Private Sub picCanvas_MouseDown(sender As Object, e As MouseEventArgs) Handles picCanvas.MouseDown

        If e.Button = MouseButtons.Middle Then
            ' Begin panning
            isPanning = True
            panStartPos = e.Location  ' Use the canvas coordinates for panning
            picCanvas.Cursor = Cursors.Hand
            Return
        End If

        If e.Button = MouseButtons.Right Then
            ' Check for hits on extra items in reverse order (topmost first)
            Dim posR = GetUnzoomedMousePoint(e.Location)
            ' Use group bounds (combined frontRect and backRect) instead of just front
            Dim groupBounds As RectangleF
            ' Item rectangles here span from the back cover's left edge to the front cover's right
            ' edge, using the back rect's top and the front rect's height. For example, back X =
            ' 100 and front Right = 700 give a width of 600, so an item with RelX 0.25 starts at
            ' 100 + 150 = 250. If either rect has zero width, the front rect alone is used.
            If currentBackRect.Width > 0 AndAlso currentFrontRect.Width > 0 Then
                groupBounds = New RectangleF(currentBackRect.X, currentBackRect.Y,
                                             currentFrontRect.Right - currentBackRect.Left, currentFrontRect.Height)
            Else
                groupBounds = currentFrontRect
            End If
            Dim hitItem As CoverItem = Nothing
            ' The walk starts at the end of coverItems because later items are drawn over earlier
            ' ones, so the first hit is the item the user sees on top.
            For i = coverItems.Count - 1 To 0 Step -1
                Dim item = coverItems(i)
                Dim itemRectScreen As New RectangleF(groupBounds.X + groupBounds.Width * item.RelX,
                                                     groupBounds.Y + groupBounds.Height * item.RelY,
                                                     groupBounds.Width * item.RelWidth,
                                                     groupBounds.Height * item.RelHeight)
                Dim hitRect As RectangleF = itemRectScreen
                ' Only plain text with a gradient or an outline gets a measured hit box; RTF text,
                ' other text and non-text items keep their full item rectangle.
                If TypeOf item Is CoverTextItem Then
                    Dim textItem As CoverTextItem = CType(item, CoverTextItem)
                    If Not String.IsNullOrEmpty(textItem.RtfText) Then
                        ' Skip measuring RTF overlay rect - auto size only refers to the main overlay
                    ElseIf textItem.UseGradient OrElse textItem.UseOutline Then
                        Using sf As New StringFormat()
                            sf.Alignment = textItem.Alignment
                            sf.LineAlignment = StringAlignment.Near
                            sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.NoWrap
                            ' The text is laid out once at 10 pt on a large unwrapped area to get
                            ' its natural size, then scaled so it fills 90% of the item rect on
                            ' the tighter axis. For example, text measuring 50 by 12 at 10 pt in a
                            ' 200 by 40 rect gives scaleX 180 / 50 = 3.6 and scaleY 36 / 12 = 3,
                            ' so 30 pt. Results below 6 pt are raised to 6, and empty bounds fall
                            ' back to three quarters of the rect height.
                            Dim desiredFontSize As Single = 10.0F
                            Using tempPath As New GraphicsPath()
                                tempPath.AddString(textItem.Text,
                                        textItem.Font.FontFamily,
                                        CInt(textItem.Font.Style),
                                        10.0F,
                                        New RectangleF(0, 0, 10000, 10000),
                                        sf)
                                Dim bounds As RectangleF = tempPath.GetBounds()
                                If bounds.Width > 0 AndAlso bounds.Height > 0 Then
                                    Dim scaleX As Single = (itemRectScreen.Width * 0.9F) / bounds.Width
                                    Dim scaleY As Single = (itemRectScreen.Height * 0.9F) / bounds.Height
                                    Dim scale As Single = Math.Min(scaleX, scaleY)
                                    desiredFontSize = Math.Max(6.0F, 10.0F * scale)
                                Else
                                    desiredFontSize = Math.Max(6.0F, itemRectScreen.Height * 0.75F)
                                End If
                            End Using
                            ' A second layout at the fitted size inside the item rect gives the
                            ' bounds of the glyphs themselves, which replace the whole item rect
                            ' as the hit box.
                            Using tempPath As New GraphicsPath()
                                tempPath.AddString(textItem.Text,
                                        textItem.Font.FontFamily,
                                        CInt(textItem.Font.Style),
                                        desiredFontSize,
                                        itemRectScreen,
                                        sf)
                                hitRect = tempPath.GetBounds()
                            End Using
                        End Using
                    End If
                End If
                Dim paddedRect = hitRect
                ' The box grows by 4 units on each side, and the pointer is then measured from the
                ' centre of that padded box, not from the item's corner.
                paddedRect.Inflate(4, 4)
                Dim cx = paddedRect.X + paddedRect.Width / 2
                Dim cy = paddedRect.Y + paddedRect.Height / 2
                Dim relX = posR.X - cx
                Dim relY = posR.Y - cy
                ' The pointer offset is turned by the negative of the item's angle, which brings
                ' it into the item's unrotated frame so a plain axis-aligned box test works. For
                ' example, at 90 degrees an offset of (0, 10) becomes (10, 0).
                If item.RotationAngle <> 0 Then
                    Dim radAngle As Double = -item.RotationAngle * (Math.PI / 180.0)
                    Dim cosA As Single = CSng(Math.Cos(radAngle))
                    Dim sinA As Single = CSng(Math.Sin(radAngle))
                    Dim oldX = relX
                    Dim oldY = relY
                    relX = oldX * cosA - oldY * sinA
                    relY = oldX * sinA + oldY * cosA
                End If
                Dim localRect As New RectangleF(-paddedRect.Width / 2, -paddedRect.Height / 2, paddedRect.Width, paddedRect.Height)
                ' These 3 units add to the earlier 4, giving a 7 unit margin around the measured
                ' bounds.
                localRect.Inflate(3, 3)
                If localRect.Contains(relX, relY) Then
                    hitItem = item
                    Exit For
                End If
            Next
            ' A hit makes this item the only selected one and sets activeItem, which is the item
            ' the layer-menu commands act on.
            If hitItem IsNot Nothing Then
                For Each it In coverItems
                    it.IsSelected = False
                Next
                hitItem.IsSelected = True
                activeItem = hitItem
                picCanvas.Invalidate()
                cmsLayerMenu.Show(picCanvas, e.Location)
                Return
            Else
                ' Do nothing if right-click missed any item.
                Return

            End If
        End If

        If e.Button = MouseButtons.Left Then
            picCanvas.Focus()
            Dim pos = GetUnzoomedMousePoint(e.Location)
            ' Drag deltas are measured from this point. It keeps its fractions, so a drag while
            ' zoomed does not drift from the pointer.
            lastMousePos = pos

            Dim groupRect As RectangleF
            ' The reference rect depends on the cover type. Front and slim covers use the front
            ' rect alone, and a jewel-case back runs from the spine's left edge to the front's
            ' right edge. Other types use back plus front, or whichever of the two has width.
            ' MouseMove repeats this choice, and both must agree so an item found here moves by
            ' the right fraction there.
            If currentCoverType = CoverType.CD_JewelCase_Front OrElse
               currentCoverType = CoverType.CD_SlimLine Then
                groupRect = currentFrontRect
            ElseIf currentCoverType = CoverType.CD_JewelCase_Back Then
                ' Use back cover dimensions: from spine to front rect right edge.
                groupRect = New RectangleF(currentSpineRect.X, currentSpineRect.Y,
                                           currentFrontRect.Right - currentSpineRect.Left, currentFrontRect.Height)
            Else
                If currentBackRect.Width > 0 AndAlso currentFrontRect.Width > 0 Then
                    groupRect = New RectangleF(currentBackRect.X, currentBackRect.Y,
                                               currentFrontRect.Right - currentBackRect.Left, currentFrontRect.Height)
                Else
                    groupRect = If(currentFrontRect.Width > 0, currentFrontRect, currentBackRect)
                End If
            End If

            ' First, check extra items in reverse order.
            For i = coverItems.Count - 1 To 0 Step -1
                Dim item = coverItems(i)
                Dim itemRectScreen As New RectangleF(groupRect.X + groupRect.Width * item.RelX,
                                                     groupRect.Y + groupRect.Height * item.RelY,
                                                     groupRect.Width * item.RelWidth,
                                                     groupRect.Height * item.RelHeight)
                Dim hitRect As RectangleF = itemRectScreen
                ' This is the same measured hit box as in the right-click path, so handles sit on
                ' the glyph bounds rather than on the full item rect.
                If TypeOf item Is CoverTextItem Then
                    Dim textItem As CoverTextItem = CType(item, CoverTextItem)
                    If Not String.IsNullOrEmpty(textItem.RtfText) Then
                        ' Skip measuring RTF overlay rect - rotation handle only refers to the main overlay
                    ElseIf textItem.UseGradient OrElse textItem.UseOutline Then
                        Using sf As New StringFormat()
                            sf.Alignment = textItem.Alignment
                            sf.LineAlignment = StringAlignment.Near
                            sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.NoWrap
                            Dim desiredFontSize As Single = 10.0F
                            Using tempPath As New GraphicsPath()
                                tempPath.AddString(textItem.Text,
                                        textItem.Font.FontFamily,
                                        CInt(textItem.Font.Style),
                                        10.0F,
                                        New RectangleF(0, 0, 10000, 10000),
                                        sf)
                                Dim bounds As RectangleF = tempPath.GetBounds()
                                If bounds.Width > 0 AndAlso bounds.Height > 0 Then
                                    Dim scaleX As Single = (itemRectScreen.Width * 0.9F) / bounds.Width
                                    Dim scaleY As Single = (itemRectScreen.Height * 0.9F) / bounds.Height
                                    Dim scale As Single = Math.Min(scaleX, scaleY)
                                    desiredFontSize = Math.Max(6.0F, 10.0F * scale)
                                Else
                                    desiredFontSize = Math.Max(6.0F, itemRectScreen.Height * 0.75F)
                                End If
                            End Using
                            Using tempPath As New GraphicsPath()
                                tempPath.AddString(textItem.Text,
                                        textItem.Font.FontFamily,
                                        CInt(textItem.Font.Style),
                                        desiredFontSize,
                                        itemRectScreen,
                                        sf)
                                hitRect = tempPath.GetBounds()
                            End Using
                        End Using
                    End If
                End If
                Dim paddedRect = hitRect
                paddedRect.Inflate(4, 4)
                Dim cx = paddedRect.X + paddedRect.Width / 2
                Dim cy = paddedRect.Y + paddedRect.Height / 2
                Dim relX = pos.X - cx
                Dim relY = pos.Y - cy
                If item.RotationAngle <> 0 Then
                    Dim radAngle As Double = -item.RotationAngle * (Math.PI / 180.0)
                    Dim cosA As Single = CSng(Math.Cos(radAngle))
                    Dim sinA As Single = CSng(Math.Sin(radAngle))
                    Dim oldX = relX
                    Dim oldY = relY
                    relX = oldX * cosA - oldY * sinA
                    relY = oldX * sinA + oldY * cosA
                End If
                ' Define the handle for rotation and resizing based on the items pointRect.
                Dim rotUnrot As New RectangleF(-7, -paddedRect.Height / 2 - 20 - 7, 14, 14)
                ' In the unrotated frame, the rotation handle is a 14 unit square centred 20 units
                ' above the padded box's top edge. The resize handle is a 12 unit square centred
                ' on its bottom-right corner.
                Dim handleUnrot As New RectangleF(paddedRect.Width / 2 - 6, paddedRect.Height / 2 - 6, 12, 12)
                Dim shapeLocalRect As New RectangleF(-paddedRect.Width / 2, -paddedRect.Height / 2, paddedRect.Width, paddedRect.Height)
                ' Handles are tested before the body, and only on the selected item, so grabbing a
                ' corner of the selected item resizes it rather than moving it. Items are checked
                ' one at a time from the top, so the body of a higher item wins over a handle of a
                ' lower one.
                If item.IsSelected Then
                    ' Rotation is offered only for text, image and shape items. In the resize
                    ' branch below, any type that is neither text nor image falls to the shape
                    ' target.
                    If TypeOf item Is CoverTextItem OrElse TypeOf item Is ImageItem OrElse TypeOf item Is CoverShapeItem Then
                        If rotUnrot.Contains(relX, relY) Then
                            activeItem = item
                            currentDragTarget = DragTarget.RotateItem
                            picCanvas.Cursor = Cursors.Hand
                            Exit Sub
                        End If
                    End If
                End If
                If item.IsSelected AndAlso handleUnrot.Contains(relX, relY) Then
                    activeItem = item
                    If TypeOf item Is CoverTextItem Then
                        currentDragTarget = DragTarget.ResizeTextItem
                    ElseIf TypeOf item Is ImageItem Then
                        currentDragTarget = DragTarget.ResizeImageItem
                    Else
                        currentDragTarget = DragTarget.ResizeShapeItem
                    End If
                    picCanvas.Cursor = Cursors.SizeNWSE
                    Exit Sub
                End If
                ' If not, check if the item was clicked.
                shapeLocalRect.Inflate(3, 3)
                ' A body hit selects this item alone and picks the move target by type; the
                ' movement itself is applied in MouseMove.
                If shapeLocalRect.Contains(relX, relY) Then
                    For Each it In coverItems
                        it.IsSelected = False
                    Next
                    item.IsSelected = True
                    activeItem = item
                    If TypeOf item Is CoverTextItem Then
                        currentDragTarget = DragTarget.ExtraTextItem
                    ElseIf TypeOf item Is ImageItem Then
                        currentDragTarget = DragTarget.ExtraImageItem
                    Else
                        currentDragTarget = DragTarget.ExtraShapeItem
                    End If
                    picCanvas.Cursor = Cursors.SizeAll
                    picCanvas.Invalidate()
                    Exit Sub
                End If
            Next

            ' Next, check if the click is on the main title overlay.
            ' Only check if there is an actual front cover rect (width > 0).
            If currentFrontRect.Width > 0 Then
                ' This test runs only when no item was hit, so an item lying over the title takes
                ' the click.
                Dim titleRect As RectangleF = New RectangleF(
                    currentFrontRect.X + currentFrontRect.Width * titleRelX, ' titleRelX holds the saved relative X
                    currentFrontRect.Y + currentFrontRect.Height * titleRelY, ' titleRelY holds the saved relative Y
                    200, ' A rough estimated width for the title textbox
                    60 ' A rough estimated height for the title textbox
                )
                If titleRect.Contains(pos) Then
                    ' Deselect extra items.
                    For Each it In coverItems
                        it.IsSelected = False
                    Next
                    ' With activeItem cleared, MouseMove shows no item handle cursors while the
                    ' title is the drag target.
                    activeItem = Nothing
                    currentDragTarget = DragTarget.MainTitle
                    picCanvas.Cursor = Cursors.SizeAll
                    picCanvas.Invalidate()
                    Exit Sub
                End If
            End If

            ' If no extra item or main title was hit, deselect everything.
            For Each it In coverItems
                it.IsSelected = False
            Next
            ' A miss clears the selection, and DragTarget.None makes MouseMove ignore motion until
            ' the next press.
            activeItem = Nothing
            currentDragTarget = DragTarget.None
            picCanvas.Cursor = Cursors.Default
            picCanvas.Invalidate()
        End If
    End Sub


    ''' <summary>
    ''' Three modes are checked in order. Panning comes first, then hover with no button held, which
    ''' only sets the cursor. Last is dragging, where the change in the unzoomed pointer position
    ''' since the previous event is applied to whatever MouseDown chose.
    ''' </summary>
    Private Sub picCanvas_MouseMove(sender As Object, e As MouseEventArgs) Handles picCanvas.MouseMove

        If isPanning Then
            ' Compute the delta directly from canvas coordinates.
            Dim dx As Single = e.X - panStartPos.X
            Dim dy As Single = e.Y - panStartPos.Y
            ' Panning works in control pixels, not unzoomed units, and panStartPos is reset on
            ' each event so every call adds only the movement since the last one. For example,
            ' moving from x = 100 to x = 112 adds 12 to panOffset.X.
            panOffset.X += dx
            panOffset.Y += dy
            panStartPos = e.Location  ' Update pan start position
            picCanvas.Invalidate()    ' Redraw so the pan offset is applied.
            Return
        End If

        ' The later branches use unzoomed points, so item rects, hit tests and drag deltas all
        ' share one unit.
        Dim currentPos = GetUnzoomedMousePoint(e.Location)

        Dim groupRect As RectangleF
        If currentCoverType = CoverType.CD_JewelCase_Front OrElse
           currentCoverType = CoverType.CD_SlimLine Then
            groupRect = currentFrontRect
        ElseIf currentCoverType = CoverType.CD_JewelCase_Back Then
            ' Combine back cover area: from currentSpineRect.X to currentFrontRect.Right
            groupRect = New RectangleF(currentSpineRect.X, currentSpineRect.Y,
                                       currentFrontRect.Right - currentSpineRect.Left, currentFrontRect.Height)
        Else
            If currentBackRect.Width > 0 AndAlso currentFrontRect.Width > 0 Then
                groupRect = New RectangleF(currentBackRect.X, currentBackRect.Y,
                                           currentFrontRect.Right - currentBackRect.Left, currentFrontRect.Height)
            Else
                groupRect = If(currentFrontRect.Width > 0, currentFrontRect, currentBackRect)
            End If
        End If

        If e.Button = MouseButtons.None Then
            Dim onRotationHandle As Boolean = False
            Dim isResizeHandle As Boolean = False
            ' On hover only the active item's handles are checked, with the pointer mapped into
            ' that item's frame exactly as MouseDown does. A zero-width reference rect skips the
            ' check and leaves the default cursor.
            If activeItem IsNot Nothing AndAlso groupRect.Width > 0 Then
                Dim itemRectScreen As New RectangleF(
                    groupRect.X + groupRect.Width * activeItem.RelX,
                    groupRect.Y + groupRect.Height * activeItem.RelY,
                    groupRect.Width * activeItem.RelWidth,
                    groupRect.Height * activeItem.RelHeight)
                Dim hitRect As RectangleF = itemRectScreen

                If TypeOf activeItem Is CoverTextItem Then
                    Dim textItem As CoverTextItem = CType(activeItem, CoverTextItem)
                    If Not String.IsNullOrEmpty(textItem.RtfText) Then
                        ' Skip measuring RTF overlay rect - rotation handle only refers to the main overlay
                    ElseIf textItem.UseGradient OrElse textItem.UseOutline Then
                        Using sf As New StringFormat()
                            sf.Alignment = textItem.Alignment
                            sf.LineAlignment = StringAlignment.Near
                            sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.NoWrap

                            ' Compute desired font size based on the visible region.
                            Dim desiredFontSize As Single = 10.0F
                            Using tempPath As New GraphicsPath()
                                tempPath.AddString(textItem.Text,
                                                 textItem.Font.FontFamily,
                                                 CInt(textItem.Font.Style),
                                                 10.0F,
                                                 New RectangleF(0, 0, 10000, 10000),
                                                 sf)
                                Dim bounds As RectangleF = tempPath.GetBounds()
                                If bounds.Width > 0 AndAlso bounds.Height > 0 Then
                                    Dim scaleX As Single = (itemRectScreen.Width * 0.9F) / bounds.Width
                                    Dim scaleY As Single = (itemRectScreen.Height * 0.9F) / bounds.Height
                                    Dim scale As Single = Math.Min(scaleX, scaleY)
                                    desiredFontSize = Math.Max(6.0F, 10.0F * scale)
                                Else
                                    desiredFontSize = Math.Max(6.0F, itemRectScreen.Height * 0.75F)
                                End If
                            End Using

                            ' Measure the text path laid out in itemRectScreen.
                            Using textPath As New GraphicsPath()
                                textPath.AddString(textItem.Text,
                                                   textItem.Font.FontFamily,
                                                   CInt(textItem.Font.Style),
                                                   desiredFontSize,
                                                   itemRectScreen,
                                                   sf)
                                hitRect = textPath.GetBounds()
                            End Using

                        End Using
                    End If
                End If

                Dim paddedRect = hitRect
                paddedRect.Inflate(4, 4)
                Dim cx = paddedRect.X + paddedRect.Width / 2
                Dim cy = paddedRect.Y + paddedRect.Height / 2
                Dim relX = currentPos.X - cx
                Dim relY = currentPos.Y - cy
                If activeItem.RotationAngle <> 0 Then
                    Dim radAngle As Double = -activeItem.RotationAngle * (Math.PI / 180.0)
                    Dim cosA As Single = CSng(Math.Cos(radAngle))
                    Dim sinA As Single = CSng(Math.Sin(radAngle))
                    Dim oldX = relX
                    Dim oldY = relY
                    relX = oldX * cosA - oldY * sinA
                    relY = oldX * sinA + oldY * cosA
                End If
                Dim rotUnrot As New RectangleF(-7, -paddedRect.Height / 2 - 20 - 7, 14, 14)
                Dim handleUnrot As New RectangleF(paddedRect.Width / 2 - 6, paddedRect.Height / 2 - 6, 12, 12)
                ' The bottom-right square shows the resize cursor and the square above the item
                ' shows the hand. These match the cursors MouseDown sets when those drags start.
                If handleUnrot.Contains(relX, relY) Then isResizeHandle = True
                If rotUnrot.Contains(relX, relY) Then onRotationHandle = True
            End If
            ' The resize handle is checked before the rotation handle when choosing the cursor.
            If isResizeHandle Then
                picCanvas.Cursor = Cursors.SizeNWSE
            ElseIf onRotationHandle Then
                picCanvas.Cursor = Cursors.Hand
            Else
                picCanvas.Cursor = Cursors.Default
            End If
            Exit Sub
        End If

        ' Without a drag in progress, a held button does nothing and lastMousePos is left
        ' unchanged.
        If currentDragTarget = DragTarget.None Then Exit Sub

        ' These deltas are divided by the reference rect's size below to become changes in
        ' relative position. For example, moving 30 units across a 600-wide group adds 0.05 to
        ' RelX.
        Dim deltaX = currentPos.X - lastMousePos.X
        Dim deltaY = currentPos.Y - lastMousePos.Y

        Select Case currentDragTarget
            Case DragTarget.MainTitle
                ' Update relative title position based on deltaX/deltaY.
                If currentFrontRect.Width > 0 AndAlso currentFrontRect.Height > 0 Then
                    ' The title moves relative to the front rect only, not the reference rect the
                    ' items use.
                    titleRelX += deltaX / currentFrontRect.Width
                    titleRelY += deltaY / currentFrontRect.Height
                    ' Clamp values between 0.05 and 0.95 so the title always remains visible.
                    titleRelX = Math.Max(0.05F, Math.Min(0.95F, titleRelX))
                    titleRelY = Math.Max(0.05F, Math.Min(0.95F, titleRelY))
                    picCanvas.Invalidate()
                End If

            Case DragTarget.ExtraTextItem
                If TypeOf activeItem Is CoverTextItem AndAlso groupRect.Width > 0 AndAlso groupRect.Height > 0 Then
                    Dim textItem As CoverTextItem = CType(activeItem, CoverTextItem)
                    ' Moves are not clamped, so an item's relative position can go below 0 or
                    ' above 1.
                    textItem.RelX += deltaX / groupRect.Width
                    textItem.RelY += deltaY / groupRect.Height
                    picCanvas.Invalidate()
                End If

            Case DragTarget.ResizeTextItem
                If TypeOf activeItem Is CoverTextItem AndAlso groupRect.Width > 0 AndAlso groupRect.Height > 0 Then
                    Dim textItem As CoverTextItem = CType(activeItem, CoverTextItem)
                    ' The top-left corner stays put because RelX and RelY are untouched, and
                    ' neither size may fall below 0.05 of the group.
                    Dim newRelWidth As Single = textItem.RelWidth + deltaX / groupRect.Width
                    Dim newRelHeight As Single = textItem.RelHeight + deltaY / groupRect.Height
                    textItem.RelWidth = Math.Max(0.05F, newRelWidth)
                    textItem.RelHeight = Math.Max(0.05F, newRelHeight)
                    picCanvas.Invalidate()
                End If

            Case DragTarget.ExtraShapeItem
                If TypeOf activeItem Is CoverShapeItem AndAlso groupRect.Width > 0 AndAlso groupRect.Height > 0 Then
                    Dim shapeItem As CoverShapeItem = CType(activeItem, CoverShapeItem)
                    shapeItem.RelX += deltaX / groupRect.Width
                    shapeItem.RelY += deltaY / groupRect.Height
                    picCanvas.Invalidate()
                End If

            Case DragTarget.ResizeShapeItem
                If TypeOf activeItem Is CoverShapeItem AndAlso groupRect.Width > 0 AndAlso groupRect.Height > 0 Then
                    Dim shapeItem As CoverShapeItem = CType(activeItem, CoverShapeItem)
                    Dim newRelWidth As Single = shapeItem.RelWidth + deltaX / groupRect.Width
                    Dim newRelHeight As Single = shapeItem.RelHeight + deltaY / groupRect.Height
                    shapeItem.RelWidth = Math.Max(0.05F, newRelWidth)
                    shapeItem.RelHeight = Math.Max(0.05F, newRelHeight)
                    picCanvas.Invalidate()
                End If

            Case DragTarget.RotateItem
                If activeItem IsNot Nothing AndAlso groupRect.Width > 0 AndAlso groupRect.Height > 0 Then
                    ' The centre is rebuilt the same way as in the hit tests, so the item turns
                    ' about the point its handles were measured from.
                    Dim itemRectScreen As New RectangleF(
                        groupRect.X + groupRect.Width * activeItem.RelX,
                        groupRect.Y + groupRect.Height * activeItem.RelY,
                        groupRect.Width * activeItem.RelWidth,
                        groupRect.Height * activeItem.RelHeight)
                    Dim hitRect As RectangleF = itemRectScreen
                    If TypeOf activeItem Is CoverTextItem Then
                        Dim textItem As CoverTextItem = CType(activeItem, CoverTextItem)
                        If Not String.IsNullOrEmpty(textItem.RtfText) Then
                            ' Skip measuring RTF overlay rect - auto size only refers to the main overlay
                        ElseIf textItem.UseGradient OrElse textItem.UseOutline Then
                            Using sf As New StringFormat()
                                sf.Alignment = textItem.Alignment
                                ' Lines are laid out from the top, as the drawing and the click
                                ' tests do, so the text turns about the centre they use.
                                sf.LineAlignment = StringAlignment.Near
                                sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.NoWrap
                                Dim desiredFontSize As Single = 10.0F
                                Using tempPath As New GraphicsPath()
                                    tempPath.AddString(textItem.Text,
                                                   textItem.Font.FontFamily,
                                                   CInt(textItem.Font.Style),
                                                   10.0F,
                                                   New RectangleF(0, 0, 10000, 10000),
                                                   sf)
                                    Dim bounds As RectangleF = tempPath.GetBounds()
                                    If bounds.Width > 0 AndAlso bounds.Height > 0 Then
                                        Dim scaleX As Single = (itemRectScreen.Width * 0.9F) / bounds.Width
                                        Dim scaleY As Single = (itemRectScreen.Height * 0.9F) / bounds.Height
                                        Dim scale As Single = Math.Min(scaleX, scaleY)
                                        desiredFontSize = Math.Max(6.0F, 10.0F * scale)
                                    Else
                                        desiredFontSize = Math.Max(6.0F, itemRectScreen.Height * 0.75F)
                                    End If
                                End Using

                                Using tempPath As New GraphicsPath()
                                    tempPath.AddString(textItem.Text,
                                                   textItem.Font.FontFamily,
                                                   CInt(textItem.Font.Style),
                                                   desiredFontSize,
                                                   itemRectScreen,
                                                   sf)
                                    hitRect = tempPath.GetBounds()
                                End Using
                            End Using
                        End If
                    End If
                    Dim padded As RectangleF = hitRect
                    padded.Inflate(4, 4)
                    Dim centerX As Single = padded.X + padded.Width / 2
                    Dim centerY As Single = padded.Y + padded.Height / 2
                    Dim diffX As Single = currentPos.X - centerX
                    Dim diffY As Single = currentPos.Y - centerY
                    ' Atan2 measures from the positive x axis, and adding 90 makes a pointer
                    ' straight above the centre read 0. For example, diffX = 0 and diffY = -50
                    ' give -90, which becomes 0. Negative results gain 360 so the angle lands in 0
                    ' to 360.
                    Dim angle As Single = CSng(Math.Atan2(diffY, diffX) * (180.0 / Math.PI))
                    angle += 90.0F
                    If angle < 0 Then
                        angle += 360
                    End If
                    angle = angle Mod 360
                    Dim snapTolerance As Single = 5
                    ' Angles within 5 degrees of a right angle snap to it, and 360 is stored as 0.
                    ' For example, 357 snaps to 0, 93 snaps to 90, and 96 stays as it is.
                    Dim targets As Single() = {0, 90, 180, 270, 360}
                    For Each target As Single In targets
                        If Math.Abs(angle - target) <= snapTolerance Then
                            angle = If(target = 360, 0, target)
                            Exit For
                        End If
                    Next
                    ' The equality test means Shift must be the only modifier held. Rounding runs
                    ' after snapping, and Math.Round sends halves to the even neighbour, so 22.5 /
                    ' 15 = 1.5 rounds to 2, giving 30.
                    If Control.ModifierKeys = Keys.Shift Then
                        ' Holding Shift rounds to multiples of 15. For example, 37 / 15 = 2.47
                        ' rounds to 2, giving 30.
                        angle = Math.Round(angle / 15) * 15
                    End If
                    activeItem.RotationAngle = angle
                    picCanvas.Invalidate()
                End If

            Case DragTarget.ExtraImageItem
                If TypeOf activeItem Is ImageItem AndAlso groupRect.Width > 0 AndAlso groupRect.Height > 0 Then
                    Dim imgItem As ImageItem = CType(activeItem, ImageItem)
                    imgItem.RelX += deltaX / groupRect.Width
                    imgItem.RelY += deltaY / groupRect.Height
                    picCanvas.Invalidate()
                End If

            Case DragTarget.ResizeImageItem
                If TypeOf activeItem Is ImageItem AndAlso groupRect.Width > 0 AndAlso groupRect.Height > 0 Then
                    Dim imgItem As ImageItem = CType(activeItem, ImageItem)
                    Dim newRelWidth As Single = imgItem.RelWidth + deltaX / groupRect.Width
                    newRelWidth = Math.Max(0.05F, newRelWidth)
                    If imgItem.Image IsNot Nothing Then
                        ' Only horizontal motion counts: the height follows from the width so the
                        ' image keeps its own aspect ratio inside the group. For example, with a
                        ' group of 600 by 300 and an image of 400 by 200, RelWidth 0.25 gives
                        ' RelHeight 0.25, which is 150 by 75 units. With no image loaded, the size
                        ' does not change.
                        Dim groupAspect As Single = groupRect.Width / groupRect.Height
                        Dim imageAspect As Single = CSng(imgItem.Image.Width) / CSng(imgItem.Image.Height)
                        imgItem.RelWidth = newRelWidth
                        imgItem.RelHeight = newRelWidth * (groupAspect / imageAspect)
                    End If
                    picCanvas.Invalidate()
                End If
        End Select

        ' The position is saved after every applied drag step, so the next event's delta covers
        ' only new motion. Hover and panning return before reaching this point.
        lastMousePos = currentPos
    End Sub

    ''' <summary>
    ''' coverItems order is drawing order with the last item on top, which is also why the hit tests
    ''' walk the list backwards.
    ''' </summary>
    Private Sub mnuBringToFront_Click(sender As Object, e As EventArgs)
        ' Bring the active item to the front (drawn last)
        If activeItem IsNot Nothing Then
            coverItems.Remove(activeItem)
            coverItems.Add(activeItem)
            picCanvas.Invalidate()
        End If
    End Sub

    Private Sub mnuBringForward_Click(sender As Object, e As EventArgs)
        If activeItem IsNot Nothing Then
            Dim index = coverItems.IndexOf(activeItem)
            ' This moves the item one place up by swapping it with its upper neighbour; an item
            ' already on top is left where it is.
            If index < coverItems.Count - 1 Then
                coverItems.RemoveAt(index)
                coverItems.Insert(index + 1, activeItem)
                picCanvas.Invalidate()
            End If
        End If
    End Sub

    Private Sub mnuSendBackward_Click(sender As Object, e As EventArgs)
        If activeItem IsNot Nothing Then
            Dim index = coverItems.IndexOf(activeItem)
            ' This moves the item one place down; an item already at index 0 is left where it is.
            If index > 0 Then
                coverItems.RemoveAt(index)
                coverItems.Insert(index - 1, activeItem)
                picCanvas.Invalidate()
            End If
        End If
    End Sub

    Private Sub mnuSendToBack_Click(sender As Object, e As EventArgs)
        If activeItem IsNot Nothing Then
            coverItems.Remove(activeItem)
            coverItems.Insert(0, activeItem)
            picCanvas.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' A middle release only ends a pan and leaves any drag target as it is. Any other release ends
    ''' the drag, so MouseMove stops applying deltas.
    ''' </summary>
    Private Sub picCanvas_MouseUp(sender As Object, e As MouseEventArgs) Handles picCanvas.MouseUp
        If e.Button = MouseButtons.Middle Then
            isPanning = False
            picCanvas.Cursor = Cursors.Default
            Return
        End If

        currentDragTarget = DragTarget.None
        picCanvas.Cursor = Cursors.Default
    End Sub

    Private Sub picCanvas_Resize(sender As Object, e As EventArgs) Handles picCanvas.Resize
        ' Every size change repaints the whole canvas.
        picCanvas.Invalidate()
    End Sub


    ''' <summary>
    ''' Builds a one-off print job with zero margins and prints only when the dialog returns OK. The
    ''' page is drawn by the handler attached to PrintPage.
    ''' </summary>
    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Dim doc As New PrintDocument
        AddHandler doc.PrintPage, AddressOf PrintPageHandler

        Dim dims = CoverDimensions.GetDimensions(currentCoverType)

        ' Before printing, deselect all extra items so they do not show selection on the print:
        For Each textItem In extraTexts
            textItem.IsSelected = False
        Next
        For Each imageItem In extraImages
            imageItem.IsSelected = False
        Next

        ' Orientation follows the cover's shape. For example, a cover 240 mm wide and 120 mm high
        ' prints in landscape, and a square one prints in portrait.
        doc.DefaultPageSettings.Landscape = (dims.TotalWidthMM > dims.HeightMM)
        doc.DefaultPageSettings.Margins = New Printing.Margins(0, 0, 0, 0)
        Dim dialog As New PrintDialog With {.Document = doc}
        If dialog.ShowDialog() = DialogResult.OK Then
            doc.Print()
        End If
    End Sub

    ''' <summary>
    ''' Draws the cover at its true physical size centred on the page, adds crop and fold marks
    ''' around it, and ends the job after this one page.
    ''' </summary>
    Private Sub PrintDoc_PrintPage(sender As Object, e As PrintPageEventArgs)
        Dim g = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        Dim dims = CoverDimensions.GetDimensions(currentCoverType)

        ' Compute drawing area (in printer units) corresponding to the physical cover size (in mm)
        ' Printer units are hundredths of an inch, with 25.4 mm per inch:
        Dim drawingWidth As Single = dims.TotalWidthMM * 3.937008F  ' mm * 3.937 = hundredths of an inch
        Dim drawingHeight As Single = dims.HeightMM * 3.937008F ' same for height

        ' Center the drawing area on the page:
        Dim dx As Single = (e.PageBounds.Width - drawingWidth) / 2
        Dim dy As Single = (e.PageBounds.Height - drawingHeight) / 2
        ' The factor is 100 / 25.4. For example, a cover 120 mm wide becomes about 472.4
        ' hundredths of an inch, and on a page 850 wide it starts at (850 - 472.4) / 2 = 188.8.
        Dim drawingRect As New RectangleF(dx, dy, drawingWidth, drawingHeight)

        ' Draw the cover using the same drawing routines
        DrawCover(g, drawingRect, False)

        ' The marks are drawn after the cover so they lie on top of it, using the same rectangle
        ' and the cover's millimetre widths.
        DrawCropAndFoldMarks(g, drawingRect, dims.SpineWidthMM, dims.TotalWidthMM)

        ' Mark as no more pages when done
        e.HasMorePages = False
    End Sub


End Class
