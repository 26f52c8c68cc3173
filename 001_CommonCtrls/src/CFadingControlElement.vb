''' <summary>
''' Draws a collapsible panel with a colored header band, tiled border images and a toggle button,
''' and can host one UserControl inside an inner panel. CreateImages builds the border and arrow
''' bitmaps from resources, baking in BackColor and ForeColor. ReDraw then composes them into a full
''' layout through GetControlLayout and paints it straight onto the control. The expanded state
''' lives in m_Expanded and the expanded height in m_Height; SetExpandedState applies that height,
''' redraws and raises ExpandedChanged. The Resize, LocationChanged and SizeChanged handlers pull
''' the size, the panel location and the hosted children back to the stored values whenever they
''' drift.
''' </summary>
Public Class CFadingControlElement

#Region "Member Variables"
    ''' <summary>
    ''' Height the element is forced to while collapsed; the Resize handler also uses it as the
    ''' lower bound while expanded.
    ''' </summary>
    Private Const MINIMIZED_HEIGHT As Integer = 40
    ''' <summary>
    ''' Fill color of the header band and the background of the label and toggle button, applied by
    ''' SetControlsColor.
    ''' </summary>
    Private m_PanelColor As Color = Color.FromArgb(0, 93, 168)

    ''' <summary>
    ''' CreateImages builds the border strips and corners on a BackColor background and makes their
    ''' black pixels transparent; GetControlLayout tiles them around the edge.
    ''' </summary>
    Private m_LeftBorder As Bitmap
    Private m_RightBorder As Bitmap
    Private m_TopBorder As Bitmap
    Private m_BottomBorder As Bitmap
    Private m_TopLeftCorner As Bitmap
    Private m_BottomLeftCorner As Bitmap
    Private m_BottomRightCorner As Bitmap
    Private m_TopRightCorner As Bitmap
    ''' <summary>
    ''' Toggle button images: fade-in is shown while collapsed, fade-out while expanded.
    ''' </summary>
    Private m_ArrowFadeIn As Bitmap
    Private m_ArrowFadeOut As Bitmap

    ''' <summary>
    ''' Guards ReDraw: while it is False, ReDraw builds the images first.
    ''' </summary>
    Private m_ImagesCreated As Boolean = False

    Private m_Expanded As Boolean = True
    ''' <summary>
    ''' Expanded height, restored by SetExpandedState. Without a hosted control it follows the
    ''' user's resizing; with one it is the control's height plus 49 for the header and frame.
    ''' </summary>
    Private m_Height As Integer
    ''' <summary>
    ''' Makes the first Paint rebuild the images, so they use the colors in effect by then.
    ''' </summary>
    Private m_FirstPaintCall As Boolean = True

    Private m_Control As UserControl
    ''' <summary>
    ''' Holds the locations of the hosted control's children, in enumeration order. AddControl fills
    ''' this anew with one entry per child, and pnl_Ctrl_LocationChanged restores the locations by
    ''' index, so the child count and order must stay unchanged.
    ''' </summary>
    Private m_ControlPositions() As Point = New Point() {}
#End Region

#Region "Constructors"
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        MyInitialize()
    End Sub

    ''' <summary>
    ''' Hosts a_UserCtrl at once, so the element's height comes from that control rather than from
    ''' the designer layout.
    ''' </summary>
    Public Sub New(ByVal a_UserCtrl As UserControl)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        MyInitialize(a_UserCtrl)
    End Sub

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Without a control, the current designer height becomes the expanded height; with one,
    ''' AddControl derives it.
    ''' </summary>
    Private Sub MyInitialize(Optional ByVal a_Control As UserControl = Nothing)
        'Wert für M_Control setzen
        m_Control = a_Control

        ' Farbschema setzen
        SetControlsColor()

        ' Komponenten hinzufügen
        If m_Control Is Nothing Then
            m_Height = Height
        Else
            AddControl(a_Control)
        End If
    End Sub

    Private Sub SetControlsColor()
        lbl_Text.BackColor = m_PanelColor
        btn_FadeInOut.BackColor = m_PanelColor
    End Sub

    Private Sub CreateImages()
        ' Linker Rand
        m_LeftBorder = New Bitmap(My.Resources.LeftBorder.Width, 100)
        Dim l_LeftBorderGraphics As Graphics = Graphics.FromImage(m_LeftBorder)
        ' Background first, then the resource strip repeated at every row. Black pixels become
        ' transparent afterwards, so a black BackColor turns transparent too.
        l_LeftBorderGraphics.FillRegion(New SolidBrush(BackColor), New Region(New Rectangle(0, 0, m_LeftBorder.Width, m_LeftBorder.Height)))
        For i As Integer = 0 To m_LeftBorder.Height - 1
            l_LeftBorderGraphics.DrawImage(My.Resources.LeftBorder, New Point(0, i))
        Next
        m_LeftBorder.MakeTransparent(Color.Black)

        ' Rechter Rand
        m_RightBorder = New Bitmap(My.Resources.RightBorder.Width, 100)
        Dim l_RightBorderGraphics As Graphics = Graphics.FromImage(m_RightBorder)
        l_RightBorderGraphics.FillRegion(New SolidBrush(BackColor), New Region(New Rectangle(0, 0, m_RightBorder.Width, m_RightBorder.Height)))
        For i As Integer = 0 To m_RightBorder.Height - 1
            l_RightBorderGraphics.DrawImage(My.Resources.RightBorder, New Point(0, i))
        Next
        m_RightBorder.MakeTransparent(Color.Black)

        ' Oberer Rand
        m_TopBorder = New Bitmap(100, My.Resources.TopBorder.Height)
        Dim l_TopBorderGraphics As Graphics = Graphics.FromImage(m_TopBorder)
        l_TopBorderGraphics.FillRegion(New SolidBrush(BackColor), New Region(New Rectangle(0, 0, m_TopBorder.Width, m_TopBorder.Height)))
        For i As Integer = 0 To m_TopBorder.Width - 1
            l_TopBorderGraphics.DrawImage(My.Resources.TopBorder, New Point(i, 0))
        Next
        m_TopBorder.MakeTransparent(Color.Black)

        ' Unterer Rand
        m_BottomBorder = New Bitmap(100, My.Resources.LowerBorder.Height)
        Dim l_BottomBorderGraphics As Graphics = Graphics.FromImage(m_BottomBorder)
        l_BottomBorderGraphics.FillRegion(New SolidBrush(BackColor), New Region(New Rectangle(0, 0, m_BottomBorder.Width, m_BottomBorder.Height)))
        For i As Integer = 0 To m_BottomBorder.Width - 1
            l_BottomBorderGraphics.DrawImage(My.Resources.LowerBorder, New Point(i, 0))
        Next
        m_BottomBorder.MakeTransparent(Color.Black)

        ' Oben links
        m_TopLeftCorner = New Bitmap(My.Resources.UpperLeftCorner.Width, My.Resources.UpperLeftCorner.Height)
        Dim l_TopLeftCornerGraphics As Graphics = Graphics.FromImage(m_TopLeftCorner)
        l_TopLeftCornerGraphics.FillRegion(New SolidBrush(BackColor), New Region(New Rectangle(0, 0, m_TopLeftCorner.Width, m_TopLeftCorner.Height)))
        l_TopLeftCornerGraphics.DrawImage(My.Resources.UpperLeftCorner, New Point(0, 0))
        m_TopLeftCorner.MakeTransparent(Color.Black)

        ' Unten links
        m_BottomLeftCorner = New Bitmap(My.Resources.LowerLeftCorner.Width, My.Resources.LowerLeftCorner.Height)
        Dim l_BottomLeftCornerGraphics As Graphics = Graphics.FromImage(m_BottomLeftCorner)
        l_BottomLeftCornerGraphics.FillRegion(New SolidBrush(BackColor), New Region(New Rectangle(0, 0, m_BottomLeftCorner.Width, m_BottomLeftCorner.Height)))
        l_BottomLeftCornerGraphics.DrawImage(My.Resources.LowerLeftCorner, New Point(0, 0))
        m_BottomLeftCorner.MakeTransparent(Color.Black)

        ' Unten rechts
        m_BottomRightCorner = New Bitmap(My.Resources.LowerRightCorner.Width, My.Resources.LowerRightCorner.Height)
        Dim l_BottomRightCornerGraphics As Graphics = Graphics.FromImage(m_BottomRightCorner)
        l_BottomRightCornerGraphics.FillRegion(New SolidBrush(BackColor), New Region(New Rectangle(0, 0, m_BottomRightCorner.Width, m_BottomRightCorner.Height)))
        l_BottomRightCornerGraphics.DrawImage(My.Resources.LowerRightCorner, New Point(0, 0))
        m_BottomRightCorner.MakeTransparent(Color.Black)

        ' Oben rechts
        m_TopRightCorner = New Bitmap(My.Resources.UpperRightCorner.Width, My.Resources.UpperRightCorner.Height)
        Dim l_TopRightCornerGraphics As Graphics = Graphics.FromImage(m_TopRightCorner)
        l_TopRightCornerGraphics.FillRegion(New SolidBrush(BackColor), New Region(New Rectangle(0, 0, m_TopRightCorner.Width, m_TopRightCorner.Height)))
        l_TopRightCornerGraphics.DrawImage(My.Resources.UpperRightCorner, New Point(0, 0))
        m_TopRightCorner.MakeTransparent(Color.Black)

        m_ImagesCreated = True


        ' Pfeile
        m_ArrowFadeIn = New Bitmap(20, 20)
        Dim l_ArrowFadeInGraphics As Graphics = Graphics.FromImage(m_ArrowFadeIn)

        Dim l_BmpTuning As Bitmap = New Bitmap(20, 20)
        Dim l_TuningGraphics As Graphics = Graphics.FromImage(l_BmpTuning)

        'Farbe ist im Original schwarz
        'das Bild färben in Abhängikeit von forecolor
        Dim l_Arrows As Bitmap
        l_Arrows = My.Resources.FadingArrows
        ' Recolors every pixel that is not fully transparent black to ForeColor, writing into
        ' l_Arrows in place.
        For x As Integer = 0 To l_Arrows.Width - 1
            For y As Integer = 0 To l_Arrows.Height - 1
                If l_Arrows.GetPixel(x, y) <> Color.FromArgb(0, 0, 0, 0) Then
                    l_Arrows.SetPixel(x, y, ForeColor)
                End If
            Next
        Next

        'Das Bild rotieren
        l_TuningGraphics.RotateTransform(-45)
        l_TuningGraphics.DrawImage(l_Arrows, New Point(-6, 2))
        l_TuningGraphics.DrawImage(l_Arrows, New Point(-10, 6))

        l_ArrowFadeInGraphics.DrawImage(l_BmpTuning, New Point(0, 0))

        m_ArrowFadeOut = New Bitmap(20, 20)
        Dim l_ArrowFadeOutGraphics As Graphics = Graphics.FromImage(m_ArrowFadeOut)
        ' Rotating 180 degrees about the origin and drawing at (-19, -19) flips the image into the
        ' same 20x20 area. A pixel at (px, py) of the fade-in arrow lands at (19-px, 19-py), so
        ' (0, 0) ends up at (19, 19).
        l_ArrowFadeOutGraphics.RotateTransform(180)
        l_ArrowFadeOutGraphics.DrawImage(m_ArrowFadeIn, New Point(-19, -19))
    End Sub

    ''' <summary>
    ''' Returns a new bitmap that the caller disposes. It fills the image with a_BackColor and
    ''' paints a 35-pixel header band in a_HeadAreaColor. It then tiles the borders and draws the
    ''' corners last, so the corners cover the strip ends.
    ''' </summary>
    Private Function GetControlLayout(ByVal a_Width As Integer, ByVal a_Height As Integer, ByVal a_BackColor As Color, ByVal a_HeadAreaColor As Color) As Bitmap
        Dim l_Bmp As New Bitmap(a_Width, a_Height)
        Dim l_Grafik As Graphics = Graphics.FromImage(l_Bmp)
        Using l_Brush As New SolidBrush(a_BackColor), l_Region As New Region(New Rectangle(0, 0, l_Bmp.Width, l_Bmp.Height))
            l_Grafik.FillRegion(l_Brush, l_Region)
        End Using
        Using l_Brush As New SolidBrush(a_HeadAreaColor), l_Region As New Region(New Rectangle(0, 0, Width, 35))
            l_Grafik.FillRegion(l_Brush, l_Region)
        End Using

        Dim i As Integer
        'Linken und rechten Rand zeichnen
        i = 0
        ' Do...Loop runs at least once. With 100-pixel strips and a height of 249, the side strips
        ' go at y = 0, 100 and 200, and the last one is clipped at the bottom edge.
        Do
            l_Grafik.DrawImage(m_LeftBorder, New Point(0, i))
            l_Grafik.DrawImage(m_RightBorder, New Point(Width - m_RightBorder.Width, i))
            i = i + m_LeftBorder.Height
        Loop While i < Height

        'Oberen und unteren Rand zeichnen
        i = 0
        Do
            l_Grafik.DrawImage(m_TopBorder, New Point(i, 0))
            l_Grafik.DrawImage(m_BottomBorder, New Point(i, Height - m_BottomBorder.Height))
            i = i + m_TopBorder.Width
        Loop Until i >= Width

        'Ecken zeichnen
        l_Grafik.DrawImage(m_TopLeftCorner, New Point(0, 0))
        l_Grafik.DrawImage(m_BottomLeftCorner, New Point(0, Height - m_BottomLeftCorner.Height))
        l_Grafik.DrawImage(m_BottomRightCorner, New Point(Width - m_BottomRightCorner.Width, Height - m_BottomRightCorner.Height))
        l_Grafik.DrawImage(m_TopRightCorner, New Point(Width - m_TopRightCorner.Width, 0))
        l_Grafik.Dispose()

        Return l_Bmp
    End Function

    ''' <summary>
    ''' Paints directly through CreateGraphics instead of the Paint event's Graphics, which lets the
    ''' setters and Resize repaint immediately. If the images were never built, it calls itself once
    ''' with True. It also sets the button image to match m_Expanded.
    ''' </summary>
    Private Overloads Sub ReDraw(Optional ByVal a_CreateImages As Boolean = False)
        If a_CreateImages Then
            CreateImages()
        End If

        If m_ImagesCreated Then
            Dim l_Bmp As Bitmap = GetControlLayout(Width, Height, BackColor, m_PanelColor)

            Dim l_Graphics As Graphics = CreateGraphics()
            l_Graphics.DrawImage(l_Bmp, New Point(0, 0))
            l_Graphics.Dispose()
            l_Bmp.Dispose()

            If m_Expanded Then
                btn_FadeInOut.Image = m_ArrowFadeOut
            Else
                btn_FadeInOut.Image = m_ArrowFadeIn
            End If
        Else
            Call ReDraw(True)
        End If
    End Sub

    ''' <summary>
    ''' Pins the panel at (8, 42) inside the frame; a width of 300 gives the panel a width of 284.
    ''' Its height is m_Height - 49 without a hosted control, or the control's own height with one.
    ''' </summary>
    Private Sub SetPanelPosition()
        'Die Position setzen
        pnl_Ctrl.Location = New Point(8, 42)

        'Die Größe setzen
        If m_Control Is Nothing Then
            pnl_Ctrl.Size = New Size(Width - 16, m_Height - 49)
        Else
            pnl_Ctrl.Size = New Size(Width - 16, m_Control.Height)
        End If
    End Sub

    ''' <summary>
    ''' Setting Size raises Resize, whose handler enforces the same heights before ReDraw runs here.
    ''' ExpandedChanged is raised on every call, even when the state did not change.
    ''' </summary>
    Private Sub SetExpandedState(ByVal a_Expanded As Boolean)
        If a_Expanded Then
            Size = New Size(Size.Width, m_Height)
        Else
            Size = New Size(Size.Width, MINIMIZED_HEIGHT)
        End If

        ReDraw()

        RaiseEvent ExpandedChanged(Me, New CFadingControlElementEventArgs(a_Expanded))
    End Sub

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Replaces any control hosted before. It records the children's positions before docking, so
    ''' LocationChanged can restore them. Example: a control 200 high gives m_Height 249, leaving
    ''' 200 pixels below the header and frame.
    ''' </summary>
    Public Sub AddControl(ByVal a_Control As UserControl)
        If m_Control IsNot Nothing Then pnl_Ctrl.Controls.Remove(m_Control)
        m_Control = a_Control
        m_ControlPositions = New Point() {}
        Dim l_Ctrl As Control
        For Each l_Ctrl In m_Control.Controls
            ' Grows the array by one slot per child.
            ReDim Preserve m_ControlPositions(m_ControlPositions.Length)
            m_ControlPositions(m_ControlPositions.Length - 1) = l_Ctrl.Location
        Next

        'Berechnen der neuen Höhe
        m_Height = m_Control.Size.Height + 49

        'Das Control hinzufügen
        pnl_Ctrl.Controls.Add(m_Control)
        ' Docking to Fill makes the control take the inner panel's size.
        m_Control.Dock = DockStyle.Fill

        'Größe setzen
        Size = New Size(Size.Width, m_Height)
    End Sub
#End Region

#Region "Properties"
    Public Property PanelColor() As Color
        Get
            Return m_PanelColor
        End Get
        Set(ByVal value As Color)
            m_PanelColor = value
            SetControlsColor()

            ' Panel color affects only the header band and the two colored children, so a plain
            ' redraw is enough and no image rebuild is needed.
            ReDraw()
        End Set
    End Property

    ''' <summary>
    ''' Forwards to the header label; Browsable shows it in the designer property grid.
    ''' </summary>
    <ComponentModel.Browsable(True)> Public Overrides Property Text() As String
        Get
            Return lbl_Text.Text
        End Get
        Set(ByVal value As String)
            lbl_Text.Text = value
        End Set
    End Property

    Public Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Color)
            MyBase.BackColor = value

            ' Border and arrow bitmaps bake in BackColor, so they are rebuilt.
            ReDraw(True)
        End Set
    End Property

    Public Overrides Property ForeColor() As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(ByVal value As Color)
            MyBase.ForeColor = value

            ' ForeColor tints the arrows, so the images are rebuilt.
            ReDraw(True)
        End Set
    End Property

    ''' <summary>
    ''' Setting the property always applies the height and raises ExpandedChanged, even when the
    ''' value is the current one.
    ''' </summary>
    Public Property Expanded() As Boolean
        Get
            Return m_Expanded
        End Get
        Set(ByVal value As Boolean)
            'Wert setzen
            m_Expanded = value

            'Den Status setzen
            SetExpandedState(m_Expanded)
        End Set
    End Property

#End Region

#Region "Events"
    Public Event ExpandedChanged(ByVal sender As Object, ByVal e As CFadingControlElementEventArgs)

    ''' <summary>
    ''' Carries the state that SetExpandedState was called with.
    ''' </summary>
    Public Class CFadingControlElementEventArgs
        Inherits EventArgs

        Private m_Expanded As Boolean

        Public Sub New(ByVal a_ExpandedState As Boolean)
            m_Expanded = a_ExpandedState
        End Sub

        Public ReadOnly Property Expanded() As Boolean
            Get
                Return m_Expanded
            End Get
        End Property
    End Class

#End Region

#Region "Controls Events"

    ''' <summary>
    ''' Only the first paint forces an image rebuild.
    ''' </summary>
    Private Sub CFadingControlElement_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ReDraw(m_FirstPaintCall)
        m_FirstPaintCall = False
    End Sub

    ''' <summary>
    ''' Setting Size inside the handler raises Resize again; the nested call sees the corrected size
    ''' and sets the same value, which ends the chain. With a hosted control and m_Height 249, a
    ''' drag to 300 is forced back to 249; without one, 300 becomes the new expanded height.
    ''' </summary>
    Private Sub CFadingControlElement_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Not m_Expanded Then
            'Geminimizt => Höhe in jedem Fall gleich wie MINIMIZED_HEIGHT
            Size = New Size(Size.Width, MINIMIZED_HEIGHT)
        Else
            'Ist die Größe nicht mehr viablel => Größen reparieren
            If Size.Height < MINIMIZED_HEIGHT Then
                Size = New Size(Size.Width, MINIMIZED_HEIGHT)
            End If

            'Ohne eingebettetes Control übernehmen wir die neue Höhe,
            'sonst zwingen wir die Höhe auf m_Height
            If m_Control Is Nothing Then
                m_Height = Me.Height
            Else
                Size = New Size(Size.Width, m_Height)
            End If
        End If

        ReDraw()
    End Sub

    ''' <summary>
    ''' Toggles the state and applies it; the Expanded setter follows the same path.
    ''' </summary>
    Private Sub btn_FadeInOut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_FadeInOut.Click
        'Status aktualisieren
        m_Expanded = Not m_Expanded

        'Status aktivieren
        SetExpandedState(m_Expanded)
    End Sub

    ''' <summary>
    ''' Keeps the panel at (8, 42), then puts each hosted child back at its recorded location by
    ''' index.
    ''' </summary>
    Private Sub pnl_Ctrl_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnl_Ctrl.LocationChanged
        pnl_Ctrl.Location = New Point(8, 42)

        If Not m_Control Is Nothing Then
            Dim l_Ctrl As Control
            Dim i As Integer = 0
            For Each l_Ctrl In m_Control.Controls
                l_Ctrl.Location = m_ControlPositions(i)
                i = i + 1
            Next
        End If
    End Sub


    ''' <summary>
    ''' Keeps the panel height at m_Height - 49, for example 249 - 49 = 200 for a hosted control 200
    ''' pixels high.
    ''' </summary>
    Private Sub pnl_Ctrl_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnl_Ctrl.SizeChanged
        pnl_Ctrl.Height = m_Height - 49
    End Sub

#End Region
End Class
