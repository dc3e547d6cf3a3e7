' Holds the state of a form for laying out a printed cover made of back, spine and front panels:
' the panel images and their file paths, a movable title text, extra text and image items, zoom
' and pan settings, and drag and layer-menu state. The constructor only runs InitializeComponent,
' and Dispose releases the designer component container before the base form. Win32 imports and
' hit-test constants are declared for moving and resizing the window through the system.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' === declarations for window dragging/resizing ===
    <DllImport("user32.dll")> Private Shared Function ReleaseCapture() As Boolean
    End Function

    ''' <summary>
    ''' Calling ReleaseCapture and then sending WM_NCLBUTTONDOWN with HT_CAPTION makes Windows start
    ''' a title-bar style move from an ordinary mouse press on the client area.
    ''' </summary>
    <DllImport("user32.dll")> Private Shared Function SendMessage(hWnd As IntPtr, wMsg As Integer, wParam As Integer, lParam As Integer) As Integer
    End Function

    Private Const WM_NCLBUTTONDOWN As Integer = &HA1
    Private Const HT_CAPTION As Integer = 2
    ''' <summary>
    ''' Returning one of these HT codes in reply to WM_NCHITTEST tells Windows which edge or corner
    ''' the cursor is on, so it resizes the window from that side.
    ''' </summary>
    Private Const WM_NCHITTEST As Integer = &H84
    Private Const HTBORDER As Integer = 18
    Private Const HTBOTTOM As Integer = 15
    Private Const HTBOTTOMLEFT As Integer = 16
    Private Const HTBOTTOMRIGHT As Integer = 17
    Private Const HTLEFT As Integer = 10
    Private Const HTRIGHT As Integer = 11
    Private Const HTTOP As Integer = 12
    Private Const HTTOPLEFT As Integer = 13
    Private Const HTTOPRIGHT As Integer = 14

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnBackground As System.Windows.Forms.ToolStripButton

    ' Afbeeldingen en bestandspaden voor achterzijde, rug, voorzijde en volledige cover.
    Private imgFront, imgSpine, imgBack, imgFullCover As Image
    Private backImagePath As String = ""
    Private spineImagePath As String = ""
    Private frontImagePath As String = ""
    Private fullCoverImagePath As String = ""

    ' Variabelen voor tekstlaag op de voorzijde.
    Private titleFont As New Font("Arial", 16, FontStyle.Bold)
    Private titleColor As Color = Color.White
    Private titleRelX As Single = 0.5F
    Private titleRelY As Single = 0.1F
    Private isDraggingText As Boolean = False
    Private dragOffset As PointF
    Private currentFrontRect As RectangleF

    ' Fysieke dimensies in mm.
    Private Const TOTAL_WIDTH_MM As Single = 273
    ''' <summary>
    ''' Panel widths add up to the total: 129 + 15 + 129 = 273 mm, so changing one panel width also
    ''' means changing TOTAL_WIDTH_MM.
    ''' </summary>
    Private Const TOTAL_HEIGHT_MM As Single = 184
    Private Const FRONT_WIDTH_MM As Single = 129
    Private Const SPINE_WIDTH_MM As Single = 15
    Private Const BACK_WIDTH_MM As Single = 129

    ' Lijsten voor extra tekst- en afbeelding‑items.
    Private extraTexts As New List(Of CoverTextItem)
    Private activeTextItem As CoverTextItem = Nothing
    Private extraImages As New List(Of ImageItem)
    Private activeImageItem As ImageItem = Nothing

    ' Huidige rechthoek voor de rug.
    Private currentSpineRect As RectangleF

    ' Zoom en pan.
    Private zoomFactor As Single = 1.0F
    ''' <summary>
    ''' Bounds for zoomFactor, from half to four times its starting value of 1.0.
    ''' </summary>
    Private Const MIN_ZOOM As Single = 0.5F
    Private Const MAX_ZOOM As Single = 4.0F
    Private panOffset As New PointF(0, 0)
    Private isPanning As Boolean = False
    Private panStartPos As Point

    ' Algemene lijst voor objecten op de canvas.
    Private coverItems As New List(Of CoverItem)
    Private activeItem As CoverItem = Nothing

    Private WithEvents cmsLayerMenu As New ContextMenuStrip()

    Private normalBounds As Rectangle
    Private isSnapped As Boolean = False
    Private isDragging As Boolean = False
    Private dragCursorPoint As Point
    Private currentDragTarget As DragTarget = DragTarget.None
    Private lastMousePos As PointF

    ' Huidige rechthoek voor de achterzijde.
    Private currentBackRect As RectangleF

    ' Menu‑items voor laagbeheer
    Private mnuFront, mnuForward, mnuBackward, mnuBack As ToolStripMenuItem

    Private currentCoverType As CoverType = CoverType.DVD_Standard

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components stays Nothing when the designer added no container-owned components, and
            ' the Finally ensures the base form is still disposed if this call throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
