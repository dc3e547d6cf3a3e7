' Defines the saved data model for a cover designer: text, shape and image items, the project
' object that lists them, and millimetre sizes for each cover type. It also defines two WinForms
' visuals, a dark color table for tool strips and a rounded button that changes color on hover. On
' the item classes, each Color lives in a property marked JsonIgnore. A paired Integer property
' reads and writes that same Color as an ARGB number, so System.Text.Json saves colors as plain
' numbers. A Font is likewise rebuilt from family, size and style flags, and an image is loaded
' lazily from its stored path.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.ComponentModel
Imports System.Text.Json.Serialization

' Afgeleide klasse voor tekstvelden
Public Class CoverTextItem
    Inherits CoverItem

    Public Property UseGradient As Boolean = False
    Public Property UseOutline As Boolean = False
    Public Property OutlineWidth As Single = 2.0F


    ''' <summary>
    ''' Text and RtfText are stored independently as assigned; nothing in this class derives one
    ''' from the other or keeps them in step.
    ''' </summary>
    Public Property Text As String = ""
    Public Property RtfText As String = ""
    Public Property Alignment As StringAlignment = StringAlignment.Near

    ' 1. Houd de kleuren in geheugen (niet voor serialisatie)
    <System.Text.Json.Serialization.JsonIgnore()>
    Public Property Color As Color = Drawing.Color.Black

    ''' <summary>
    ''' Only the ARGB Integer twins below reach the JSON; these Color properties exist so drawing
    ''' code can work with Color values directly.
    ''' </summary>
    <System.Text.Json.Serialization.JsonIgnore()>
    Public Property GradientColor2 As Color = Drawing.Color.White

    <System.Text.Json.Serialization.JsonIgnore()>
    Public Property OutlineColor As Color = Drawing.Color.Black

    ' 2. Getal-eigenschappen (Serialisatie van de kleuren ArgB)
    Public Property TextColorArgb As Integer
        Get
            ' ToArgb packs alpha, red, green and blue into one Integer, so opaque colors are
            ' negative numbers (Black gives -16777216). A named color comes back after a round
            ' trip as an unnamed color with the same components.
            Return Color.ToArgb()
        End Get
        Set(value As Integer)
            ' During deserialization this setter overwrites the default in Color, so the JSON
            ' value wins over the Black initializer.
            Color = Drawing.Color.FromArgb(value)
        End Set
    End Property

    Public Property GradientColor2Argb As Integer
        Get
            Return GradientColor2.ToArgb()
        End Get
        Set(value As Integer)
            GradientColor2 = Drawing.Color.FromArgb(value)
        End Set
    End Property

    Public Property OutlineColorArgb As Integer
        Get
            Return OutlineColor.ToArgb()
        End Get
        Set(value As Integer)
            OutlineColor = Drawing.Color.FromArgb(value)
        End Set
    End Property


    ' 3. Font-eigenschappen voor serialisatie en Designer interactie
    <System.Text.Json.Serialization.JsonIgnore()>
    Public Property Font As Font
        Get
            ' Bouwt het Font object op uit de opgeslagen eigenschappen
            Dim style As FontStyle = FontStyle.Regular
            ' Flags are OR-ed together, so both set gives Bold Or Italic; underline and strikeout
            ' are not stored and are lost on the next read.
            If IsBold Then style = style Or FontStyle.Bold
            If IsItalic Then style = style Or FontStyle.Italic

            ' Every read builds a new Font object, so two reads never return the same instance and
            ' each caller owns the one it gets.
            Return New Font(FontFamilyName, FontSize, style)
        End Get
        Set(value As Font)
            ' Haalt de waarden uit het Font object voor opslag
            If value IsNot Nothing Then
                ' Only the values are copied out, so the assigned Font is not kept; assigning
                ' Nothing leaves the previous font settings untouched.
                FontFamilyName = value.FontFamily.Name
                FontSize = value.Size
                IsBold = value.Bold
                IsItalic = value.Italic
            End If
        End Set
    End Property

    ''' <summary>
    ''' These four properties are the saved form of Font; with the defaults, a new item reads back
    ''' as Arial 12 regular.
    ''' </summary>
    Public Property FontFamilyName As String = "Arial"
    Public Property FontSize As Single = 12.0F
    Public Property IsBold As Boolean = False
    Public Property IsItalic As Boolean = False

End Class


''' <summary>
''' Describes a filled, bordered shape; its colors use the same JsonIgnore Color plus Integer ARGB
''' pairing as CoverTextItem, so only the numbers are saved.
''' </summary>
Public Class CoverShapeItem
    Inherits CoverItem

    ''' <summary>
    ''' No range check is applied here, so any integer, including a negative one, is stored and
    ''' saved as given.
    ''' </summary>
    Public Property CornerRadius As Integer = 15 ' Radius in pixels
    Public Property BorderWidth As Single = 2.0F
    Public Property UseGradient As Boolean = False

    ' 1. Houd de kleuren in geheugen (niet voor serialisatie)
    <System.Text.Json.Serialization.JsonIgnore()>
    Public Property FillColor As Color = Drawing.Color.White

    ''' <summary>
    ''' The default second color is LightGray, unlike the White default of the text item, so a new
    ''' shape with gradient on starts with a white-to-grey pair.
    ''' </summary>
    <System.Text.Json.Serialization.JsonIgnore()>
    Public Property GradientColor2 As Color = Drawing.Color.LightGray
    <System.Text.Json.Serialization.JsonIgnore()>
    Public Property BorderColor As Color = Drawing.Color.Black


    ' 2. Getal-eigenschappen (Serialisatie)
    Public Property FillColorArgb As Integer
        Get
            Return FillColor.ToArgb()
        End Get
        Set(value As Integer)
            FillColor = Drawing.Color.FromArgb(value)
        End Set
    End Property

    Public Property GradientColor2Argb As Integer
        Get
            Return GradientColor2.ToArgb()
        End Get
        Set(value As Integer)
            GradientColor2 = Drawing.Color.FromArgb(value)
        End Set
    End Property

    Public Property BorderColorArgb As Integer
        Get
            Return BorderColor.ToArgb()
        End Get
        Set(value As Integer)
            BorderColor = Drawing.Color.FromArgb(value)
        End Set
    End Property


End Class


' Afgeleide klasse voor afbeeldingen
Public Class ImageItem
    Inherits CoverItem

    ''' <summary>
    ''' The Dim field is private to the class and caches the loaded or assigned bitmap; ImagePath is
    ''' what gets saved.
    ''' </summary>
    Dim _image As Image ' De afbeelding (wordt niet opgeslagen in de JSON, laden we apart)
    ''' <summary>
    ''' JsonIgnore keeps the bitmap out of the JSON; after loading a project, the first read of
    ''' Image rebuilds it from ImagePath.
    ''' </summary>
    <JsonIgnore()>
    Public Property Image As Image
        Get
            ' Loading happens only when nothing is cached and a path is set; a failed load leaves
            ' _image Nothing, so each later read tries the file again.
            If _image Is Nothing AndAlso Not String.IsNullOrEmpty(ImagePath) Then
                If System.IO.File.Exists(ImagePath) Then
                    Try
                        ' Image.FromFile keeps the file locked while that image lives, so the
                        ' picture is copied and the temporary object is disposed at End Using.
                        Using tempBmp = Drawing.Image.FromFile(ImagePath) ' Laad de afbeelding in een tijdelijk Bitmap-object
                            ' The copy holds no file handle, so the file on disk can be replaced
                            ' or deleted while the item still shows its picture.
                            _image = New Bitmap(tempBmp) ' Kopieer het in een apart object om de bestandshandle vrij te geven
                        End Using
                    Catch
                        ' Fout bij laden van afbeelding, laat _image Nothing
                    End Try
                End If
            End If
            ' Returns Nothing when the path is empty, the file is missing or it cannot be read as
            ' an image, so callers must handle Nothing.
            Return _image
        End Get
        Set(value As Image)
            ' Setting stores the image as given and leaves ImagePath unchanged; setting Nothing
            ' makes the next read load from ImagePath again.
            _image = value
        End Set
    End Property
    ' Het pad wordt bewaard voor opslaan en laden
    Public Property ImagePath As String = ""

    ''' <summary>
    ''' A public parameterless constructor lets System.Text.Json create the object and then fill in
    ''' its properties.
    ''' </summary>
    Public Sub New()
    End Sub

    ' Constructor
    Public Sub New(img As Image, rx As Single, ry As Single, rw As Single, rh As Single, Optional imagePath As String = "")
        ' The image is assigned before the path, so a passed image wins; if img is Nothing, the
        ' getter later loads from imagePath instead.
        Me.Image = img
        Me.ImagePath = imagePath
        ' Position and size go unchecked into the base class properties RelX, RelY, RelWidth and
        ' RelHeight exactly as passed.
        Me.RelX = rx
        Me.RelY = ry
        Me.RelWidth = rw
        Me.RelHeight = rh
        ' A newly created image item always starts unselected.
        Me.IsSelected = False
    End Sub
End Class

' --- Meet-structuur ---
Public Class CoverDimensions
    Public Property FrontWidthMM As Single
    Public Property HeightMM As Single
    Public Property SpineWidthMM As Single
    Public Property BackWidthMM As Single

    Public ReadOnly Property TotalWidthMM As Single
        Get
            ' Back, spine and front widths are summed left to right; for DVD_Standard that is 129
            ' + 14 + 129 = 272.
            Return BackWidthMM + SpineWidthMM + FrontWidthMM
        End Get
    End Property

    ''' <summary>
    ''' Arguments come in the order front, height, spine, back, which differs from the summing
    ''' order, so the fourth number at each call site is the back width.
    ''' </summary>
    Public Sub New(frontW As Single, h As Single, spineW As Single, backW As Single)
        FrontWidthMM = frontW
        HeightMM = h
        SpineWidthMM = spineW
        BackWidthMM = backW
    End Sub

    ''' <summary>
    ''' Maps a cover type to its sizes, creating a new instance on each call, so callers may change
    ''' the result freely.
    ''' </summary>
    Public Shared Function GetDimensions([type] As Form1.CoverType) As CoverDimensions
        Select Case [type]
            Case Form1.CoverType.DVD_Standard
                ' Standaard A4 of Letter opvormaat DVD
                Return New CoverDimensions(129.0F, 183.0F, 14.0F, 129.0F)
            Case Form1.CoverType.DVD_Slim
                Return New CoverDimensions(129.0F, 183.0F, 7.0F, 129.0F)
            Case Form1.CoverType.BluRay
                Return New CoverDimensions(129.0F, 149.0F, 12.0F, 129.0F)
            Case Form1.CoverType.CD_SlimLine
                ' Spine and back are 0, so TotalWidthMM equals the front width of 120 and the
                ' cover is a single 120 by 120 panel.
                Return New CoverDimensions(120.0F, 120.0F, 0.0F, 0.0F) ' 4 Pers slim.
            Case Form1.CoverType.CD_JewelCase_Front_Double
                ' Front plus back with no spine gives a total width of 240.
                Return New CoverDimensions(120.0F, 120.0F, 0.0F, 120.0F)
            Case Form1.CoverType.CD_JewelCase_Front
                Return New CoverDimensions(120.0F, 120.0F, 0.0F, 0.0F)
            Case Form1.CoverType.CD_JewelCase_Back
                ' Here the front and spine are 6 each and the back is 138, giving 6 + 6 + 138 =
                ' 150 wide and 118 high.
                Return New CoverDimensions(6.0F, 118.0F, 6.0F, 138.0F)
            ' Any type not listed, including a newly added one, silently gets the DVD_Standard
            ' sizes.
            Case Else
                Return New CoverDimensions(129.0F, 183.0F, 14.0F, 129.0F)
        End Select
    End Function

End Class

' --- Deze klasse verzorgt het menu ---
Public Class DarkToolStripColorTable
    Inherits ProfessionalColorTable

    ' Deze eigenschappen bepalen de kleur van balk en submenu's
    Public Overrides ReadOnly Property ToolStripGradientBegin As Color
        Get
            ' Begin, middle and end all return the same color, so the toolbar gradient renders as
            ' a flat fill; the table takes effect once passed to a ToolStripProfessionalRenderer.
            Return Color.FromArgb(45, 45, 48) ' Donkergrijs voor de menubalk
        End Get
    End Property
    Public Overrides ReadOnly Property ToolStripGradientMiddle As Color
        Get
            Return Color.FromArgb(45, 45, 48) ' Donkergrijs voor de menubalk
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientEnd As Color
        Get
            Return Color.FromArgb(45, 45, 48) ' Donkergrijs voor de menubalk
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripDropDownBackground As Color
        Get
            ' The drop-down background is a separate, darker value than the bar's flat gradient.
            Return Color.FromArgb(30, 30, 30) ' Nog donkerder voor uitklapmenu's
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripBorder As Color
        Get
            Return Color.FromArgb(60, 60, 60) ' Subtiele rand
        End Get
    End Property

    '--- GESELECTEERDE ITEMS (Meest belangrijk voor de highlight) ---

    ' Kleur bij Hover (Muisaanwijzer erop)
    Public Overrides ReadOnly Property MenuItemPressedGradientBegin As Color
        Get
            ' All three pressed values use the same blue as the MenuItemSelected values below, so
            ' pressed and selected menu items look identical.
            Return Color.FromArgb(0, 122, 204) ' Actieve blauwe kleur
        End Get
    End Property
    Public Overrides ReadOnly Property MenuItemPressedGradientMiddle As Color
        Get
            Return Color.FromArgb(0, 122, 204) ' Actieve blauwe kleur
        End Get
    End Property
    Public Overrides ReadOnly Property MenuItemPressedGradientEnd As Color
        Get
            Return Color.FromArgb(0, 122, 204) ' Actieve blauwe kleur
        End Get
    End Property
    'Buttons
    '        --- GESELECTEERDE KNOP (De knop staat ingedrukt) ---

    Public Overrides ReadOnly Property ButtonSelectedGradientBegin As Color
        Get
            ' The four ButtonSelected color values return the same grey, while
            ' ButtonSelectedBorder uses a slightly lighter one, so the border stands out faintly.
            Return Color.FromArgb(60, 60, 65)
        End Get
    End Property


    Public Overrides ReadOnly Property ButtonSelectedGradientMiddle As Color
        Get
            Return Color.FromArgb(60, 60, 65)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedGradientEnd As Color
        Get
            Return Color.FromArgb(60, 60, 65)
        End Get
    End Property

    ' Randkleur van de ingedrukte knop
    Public Overrides ReadOnly Property ButtonSelectedHighlight As Color
        Get
            Return Color.FromArgb(60, 60, 65)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedBorder As Color
        Get
            ' Ook een subtiel randje om de ingedrukte knop
            Return Color.FromArgb(80, 80, 85)
        End Get
    End Property

    ' --- GEKLIKTE KNOP (Optioneel, voor als de knop tijdelijk is ingedrukt) ---

    Public Overrides ReadOnly Property ButtonPressedGradientBegin As Color
        Get
            ' Pressed begin, middle, end, highlight and border all share one blue, so the border
            ' blends into the fill.
            Return Color.FromArgb(0, 122, 204) ' Actieve kleur bij klikken
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedGradientMiddle As Color
        Get
            Return Color.FromArgb(0, 122, 204) ' Actieve kleur bij klikken
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedGradientEnd As Color
        Get
            Return Color.FromArgb(0, 122, 204) ' Actieve kleur bij klikken
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedHighlight As Color
        Get
            Return Color.FromArgb(0, 122, 204) ' Bovencomponent kleur
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedBorder As Color
        Get
            Return Color.FromArgb(0, 122, 204) ' Randkleur bij klikken
        End Get
    End Property

    ' --- VINKJES ---
    ' (Is nagenoeg zelfde als ButtonPressed, maar je kunt apart kleuren)
    Public Overrides ReadOnly Property CheckPressedBackground As Color
        Get
            ' Both check backgrounds use the pressed blue, so a checked item looks like a pressed
            ' one.
            Return Color.FromArgb(0, 122, 204) ' Actieve kleur bij klikken
        End Get
    End Property

    Public Overrides ReadOnly Property CheckBackground As Color
        Get
            Return Color.FromArgb(0, 122, 204) ' Actieve kleur bij klikken
        End Get
    End Property

    ' Kleur bij Geselecteerde itemen (Bijvoorbeeld open submenu)
    Public Overrides ReadOnly Property MenuItemSelected As Color
        Get
            Return Color.FromArgb(0, 122, 204) ' Actieve blauwe kleur
        End Get
    End Property
    Public Overrides ReadOnly Property MenuItemSelectedGradientBegin As Color
        Get
            Return Color.FromArgb(0, 122, 204) ' Actieve blauwe kleur
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemSelectedGradientEnd As Color
        Get
            Return Color.FromArgb(0, 122, 204) ' Actieve blauwe kleur
        End Get
    End Property

    ' Subitems en borders
    Public Overrides ReadOnly Property MenuItemBorder As Color
        Get
            ' A transparent border means selected menu items show only their blue fill, with no
            ' outline.
            Return Color.Transparent ' Geen rand om de items
        End Get
    End Property


    Public Overrides ReadOnly Property MenuBorder As Color
        Get
            Return Color.FromArgb(60, 60, 60)
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientBegin As Color
        Get
            ' The image margin is flat as well, using a value between the bar color and the
            ' drop-down color.
            Return Color.FromArgb(35, 35, 38)
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientMiddle As Color
        Get
            Return Color.FromArgb(35, 35, 38)
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientEnd As Color
        Get
            Return Color.FromArgb(35, 35, 38)
        End Get
    End Property

End Class

' Het projectbestand dat we gaan opslaan
Public Class CoverProject
    ''' <summary>
    ''' The cover type is saved as a plain Integer rather than as the enum type.
    ''' </summary>
    Public Property CoverType As Integer
    ''' <summary>
    ''' TextItems and ImageItems have no initializer, so they stay Nothing on a new project or when
    ''' absent from the JSON, unlike ShapeItems.
    ''' </summary>
    Public Property TextItems As List(Of CoverTextItem)
    Public Property ImageItems As List(Of ImageItem)

    ' We slaan alleen de PATH op, niet de Images zelf
    Public Property BackImagePath As String = ""
    ''' <summary>
    ''' Only paths are kept for the background images, in the same way ImageItem keeps only
    ''' ImagePath.
    ''' </summary>
    Public Property SpineImagePath As String = ""
    Public Property FrontImagePath As String = ""
    Public Property FullCoverImagePath As String = ""
    ''' <summary>
    ''' As New gives an empty list, so a project JSON without ShapeItems still deserializes to an
    ''' empty list rather than Nothing.
    ''' </summary>
    Public Property ShapeItems As New List(Of CoverShapeItem)
End Class

' Button met rounded corners en kleurveranderingen bij hover/disabled
Public Class RoundedButton
    Inherits Button

    '"Backing variables" die als opslagplaats moeten dienen voor de properties
    Private _cornerRadius As Integer = 15
    ' Default waarden voor interne kleuren (als backing variable)
    Private _normalColor As Color = Color.FromArgb(34, 197, 94) ' Groen
    Private _hoverColor As Color = Color.FromArgb(22, 163, 74)  ' Donkerder groen
    Private _disabledColor As Color = Color.FromArgb(200, 200, 200) ' Grijs
    Private _normalTextColor As Color = Color.White
    Private _hoverTextColor As Color = Color.FromArgb(255, 255, 150)
    Private _disabledTextColor As Color = Color.FromArgb(120, 120, 120) ' Lichtgrijs
    ''' <summary>
    ''' Set by OnMouseEnter and OnMouseLeave and read only by OnPaint to choose hover colors.
    ''' </summary>
    Private _isHovered As Boolean = False


    ' --- DESIGNER EIGENSCHAPPEN ---

    <Category("Appearance")>
    <Description("De hoekafroonding van de knop in pixels.")>
    Public Property CornerRadius As Integer
        Get
            Return _cornerRadius
        End Get
        Set(value As Integer)
            ' Negative values are clamped to 0; OnPaint draws a plain rectangle for any radius of
            ' 2 or less.
            _cornerRadius = Math.Max(0, value)
            Invalidate()
        End Set
    End Property

    <Category("Appearance")>
    <Description("De normale achtergrondkleur van de knop.")>
    Public Property NormalColor As Color
        Get
            Return _normalColor
        End Get
        Set(value As Color)
            _normalColor = value
            ' Only NormalColor and NormalTextColor mirror into BackColor and ForeColor; OnPaint
            ' always fills from the backing fields, not from BackColor.
            Me.BackColor = value ' Zorg dat de standaard BackColor ook bijwerkt
            Invalidate()
        End Set
    End Property

    <Category("Appearance")>
    <Description("De achtergrondkleur wanneer de muis over de knop beweegt.")>
    Public Property HoverColor As Color
        Get
            Return _hoverColor
        End Get
        Set(value As Color)
            _hoverColor = value
            ' Each setter calls Invalidate, so a change made in the designer or at run time
            ' repaints at once.
            Invalidate()
        End Set
    End Property

    <Category("Appearance")>
    <Description("De achtergrondkleur als de knop is uitgeschakeld (Enabled = False).")>
    Public Property DisabledColor As Color
        Get
            Return _disabledColor
        End Get
        Set(value As Color)
            _disabledColor = value
            Invalidate()
        End Set
    End Property

    <Category("Appearance")>
    <Description("De normale tekstkleur van de knop.")>
    Public Property NormalTextColor As Color
        Get
            Return _normalTextColor
        End Get
        Set(value As Color)
            _normalTextColor = value
            Me.ForeColor = value ' Zorg dat de standaard ForeColor ook bijwerkt
            Invalidate()
        End Set
    End Property

    <Category("Appearance")>
    <Description("De tekstkleur wanneer de muis over de knop beweegt.")>
    Public Property HoverTextColor As Color
        Get
            Return _hoverTextColor
        End Get
        Set(value As Color)
            _hoverTextColor = value
            Invalidate()
        End Set
    End Property

    <Category("Appearance")>
    <Description("De tekstkleur als de knop is uitgeschakeld (Enabled = False).")>
    Public Property DisabledTextColor As Color
        Get
            Return _disabledTextColor
        End Get
        Set(value As Color)
            _disabledTextColor = value
            Invalidate()
        End Set
    End Property


    Sub New()
        ' Flat style with zero border removes the standard button chrome around the custom-drawn
        ' shape.
        FlatStyle = FlatStyle.Flat
        FlatAppearance.BorderSize = 0
        ' BackColor is set directly, not through NormalColor, so _normalColor keeps its default
        ' green while BackColor stays transparent.
        BackColor = Color.Transparent
        Size = New Size(140, 40)
        Font = New Font("Segoe UI Emoji", 10, FontStyle.Bold)
        Cursor = Cursors.Hand

        ' De interne kleurvariabelen worden gebruikt voor de initiële tekleur
        ForeColor = _normalTextColor
    End Sub

    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        MyBase.OnMouseEnter(e)
        ' The base handler runs first so MouseEnter subscribers fire. Hover is tracked even when
        ' disabled, so re-enabling the button under the cursor shows hover colors.
        _isHovered = True
        If Enabled Then Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        _isHovered = False
        If Enabled Then Invalidate()
    End Sub

    Protected Overrides Sub OnEnabledChanged(e As EventArgs)
        MyBase.OnEnabledChanged(e)
        ' Repaints regardless of state, because disabled colors take priority over both hover and
        ' normal colors.
        Cursor = If(Enabled, Cursors.Hand, Cursors.Default)
        Invalidate()
    End Sub

    ''' <summary>
    ''' MyBase.OnPaint is never called, so the standard button drawing and the Paint event are
    ''' replaced entirely by this method.
    ''' </summary>
    Protected Overrides Sub OnPaint(pevent As PaintEventArgs)
        Dim g As Graphics = pevent.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.TextRenderingHint = TextRenderingHint.ClearTypeGridFit

        Dim actualBackColor As Color
        Dim actualTextColor As Color

        ' LOGICA OM KLEUR TE BEPALEN MET AANGEPASTE EIGENSCHAPPEN
        If Not Enabled Then
            ' Priority is disabled, then hovered, then normal; hover is ignored while disabled.
            actualBackColor = _disabledColor
            actualTextColor = _disabledTextColor
        ElseIf _isHovered Then
            actualBackColor = _hoverColor
            actualTextColor = _hoverTextColor
        Else
            actualBackColor = _normalColor
            actualTextColor = _normalTextColor
        End If

        ' The visible rectangle inset by one pixel on each side is used for the outline, so its
        ' stroke stays inside the clipping region.
        Dim rect As Rectangle = ClientRectangle
        ' De backing variable _cornerRadius wordt nu gebruikt
        Dim visibleRect As Rectangle = Rectangle.Inflate(rect, -1, -1)

        ' Only radii above 2 get the rounded path and outline; smaller radii take the rectangular
        ' branch.
        If _cornerRadius > 2 Then
            Using path As GraphicsPath = GetFigurePath(rect, _cornerRadius)
                ' Clipping the control to the path lets the parent show through the corners; it is
                ' rebuilt on every paint, following any radius change.
                Region = New Region(path)
                Using brush As New SolidBrush(actualBackColor)
                    g.FillPath(brush, path)
                End Using

                ' The outline is black at alpha 20, and its radius is reduced by one to follow the
                ' inset rectangle.
                Using pen As New Pen(Color.FromArgb(20, Color.Black), 1), outline As GraphicsPath = GetFigurePath(visibleRect, _cornerRadius - 1)
                    g.DrawPath(pen, outline)
                End Using
            End Using
        Else
            ' Resetting Region to the full rectangle clears any rounded clip left from an earlier
            ' paint with a larger radius.
            Region = New Region(rect)
            Using brush As New SolidBrush(actualBackColor)
                g.FillRectangle(brush, rect)
            End Using
        End If

        ' Text is centred in the full client rectangle; PreserveGraphicsClipping keeps it within
        ' the rounded region clip.
        TextRenderer.DrawText(g, Text, Font, rect, actualTextColor,
                             TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.PreserveGraphicsClipping)
    End Sub

    ''' <summary>
    ''' Builds the shape from four quarter arcs, clockwise from top-left: 180, 270, 0 and 90
    ''' degrees. CloseFigure joins them with straight edges. For a 140 by 40 button with radius 15,
    ''' the diameter is 30 and the right-hand arcs start at x 110. A radius over half the height
    ''' makes the top and bottom arcs overlap.
    ''' </summary>
    Private Function GetFigurePath(rect As Rectangle, radius As Integer) As GraphicsPath
        Dim path As New GraphicsPath()
        Dim diameter As Single = radius * 2.0F

        path.StartFigure()
        path.AddArc(CSng(rect.X), CSng(rect.Y), diameter, diameter, 180, 90)
        path.AddArc(rect.Right - diameter, CSng(rect.Y), diameter, diameter, 270, 90)
        path.AddArc(rect.Right - diameter, rect.Bottom - diameter, diameter, diameter, 0, 90)
        path.AddArc(CSng(rect.X), rect.Bottom - diameter, diameter, diameter, 90, 90)
        path.CloseFigure()

        Return path
    End Function
End Class
