''' <summary>
'''   Represents a CTank instance. It visualizes a value in a tank with the help of a bitmap bar.
''' </summary>
''' <remarks>
'''   <lec-document docname="CTank Classes">
'''     <lec-element idref="CTANK_CLASSES_OVERVIEW"></lec-element>    
'''   </lec-document>
''' </remarks>
''' <summary>
''' Draws into one bitmap kept in PictureBox1: background first, then white over rows 0 to the
''' computed Y, then the foreground image. The designer fixes the control at 304 x 434, so that
''' bitmap size never changes.
''' </summary>
Public Class CTank
    ''' <summary>
    ''' Offset for advanced information on screen.
    ''' </summary>
    ''' <remarks></remarks>
    Private Const ARROW_OFFSET As Integer = 50

    ''' <summary>
    ''' Holds the shown value of the tank.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Value As Integer = 100

    ''' <summary>
    ''' Holds the current state whether or not the distance arrow should be shown.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ShowDistance As Boolean = False

    ''' <summary>
    ''' Holds the current state whether or not the level arrow should be shown.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ShowLevel As Boolean = False

    ''' <summary>
    ''' Holds the used height of the pipe.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_PipeHeight As Double = 8

    ''' <summary>
    ''' Holds the value for the absolute distance value that results in a tank value of 100%.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Height100PercentDistance As Integer = 348

    ''' <summary>
    ''' Holds the value for the absolute distance value that results in a tank value of 0%.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Height0PercentDistance As Integer = 95

    ''' <summary>
    ''' Holds the shown image as foreground.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Image As Image

    ''' <summary>
    ''' Constructor for CTank class instances. Initializes a new instance of the CTank class.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Initialisierungen nach dem InitializeComponent() Aufruf hinzufügen.
        MyInitialize()

    End Sub

    ''' <summary>
    ''' Initializes the control. This includes setting the bar image.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MyInitialize()
        ' m_Image must be set before the first UpdateControl, which draws it unconditionally.
        m_Image = My.Resources.SkizzeTank
        UpdateControl(m_Value)
    End Sub

    ''' <summary>
    ''' Updates the control based on a given height value.
    ''' </summary>
    ''' <param name="a_Value">height value in mm</param>
    ''' <remarks></remarks>
    Private Sub UpdateControl(ByVal a_Value As Integer)
        ' g is local and starts as Nothing, so every call takes a new Graphics from the image.
        Dim g As Graphics = Nothing
        ' l_Y maps 0..100 linearly from Height0PercentDistance to Height100PercentDistance. With
        ' 95 and 348, value 0 gives 95, 100 gives 348, and 50 gives 221.5, which CInt rounds to
        ' 222.
        Dim l_Y As Integer

        'if control does not contain an image, create one
        If PictureBox1.Image Is Nothing Then
            PictureBox1.Image = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        End If

        'get graphics object from image (if not already done)
        If g Is Nothing Then
            g = Graphics.FromImage(PictureBox1.Image)
        End If

        'draw background image
        g.DrawImage(My.Resources.TankBackground, New Point(0, 0))

        ' Calculate point in droveway on mm-scale
        l_Y = CInt(((m_Height100PercentDistance - m_Height0PercentDistance) / 100) * a_Value + m_Height0PercentDistance)

        'blank-out area
        g.FillRectangle(Brushes.White, 0, 0, PictureBox1.Width, l_Y)

        ' The foreground goes on after the white fill; drawn earlier, its part above l_Y would be
        ' painted over.
        g.DrawImage(m_Image, New Point(0, 0))

        ' The two computed arguments add up to l_Y. With the defaults and value 50 they are 45 and
        ' 177.
        If m_ShowDistance Then
            DrawArrow(g, 177, m_Height0PercentDistance - ARROW_OFFSET, l_Y - m_Height0PercentDistance + ARROW_OFFSET, 20, Brushes.Blue)
        End If

        If m_ShowLevel Then
            ' The computed arguments again add up to l_Y. The second is negative whenever l_Y is
            ' below Height100PercentDistance + ARROW_OFFSET, e.g. 398 and -176 for value 50.
            DrawArrow(g, 177, m_Height100PercentDistance + ARROW_OFFSET, l_Y - m_Height100PercentDistance - ARROW_OFFSET, 20, Brushes.White)
        End If

        g.Dispose()
        'repaint control
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Draws a vertical arrow at column a_X from row a_Y over a_Length rows (negative upwards), a_Width
    ''' wide, with its head at the end.
    ''' </summary>
    Private Sub DrawArrow(ByVal g As Graphics, ByVal a_X As Integer, ByVal a_Y As Integer, ByVal a_Length As Integer, ByVal a_Width As Integer, ByVal a_Brush As Brush)
        Dim l_End As Integer = a_Y + a_Length
        Dim l_HeadStart As Integer = l_End - Math.Sign(a_Length) * Math.Min(Math.Abs(a_Length), a_Width \ 2)
        Dim l_Shaft As Integer = Math.Max(1, a_Width \ 4)
        g.FillRectangle(a_Brush, a_X - l_Shaft \ 2, Math.Min(a_Y, l_HeadStart), l_Shaft, Math.Abs(l_HeadStart - a_Y))
        g.FillPolygon(a_Brush, New Point() {New Point(a_X - a_Width \ 2, l_HeadStart), New Point(a_X + a_Width \ 2, l_HeadStart), New Point(a_X, l_End)})
    End Sub

    ''' <summary>
    ''' This sets the distance value. The distance value is necessary to visualize the level of the
    ''' container.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    Public WriteOnly Property DistanceValue() As Double
        Set(ByVal value As Double)
            ' Percent of PipeHeight, not clamped: with 8, a value of 2 gives 25 and 10 gives 125.
            ' A PipeHeight of 0 makes the conversion to Integer throw.
            m_Value = CType((100 * value) / m_PipeHeight, Integer)
            UpdateControl(m_Value)
        End Set
    End Property


    ''' <summary>
    ''' This sets the level value. The level value is necessary to visualize the level of the
    ''' container.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    Public WriteOnly Property LevelValue() As Double
        Set(ByVal value As Double)
            ' Inverse of DistanceValue: with 8, a level of 2 stores 100 - 25 = 75.
            m_Value = 100 - CType((100 * value) / m_PipeHeight, Integer)
            UpdateControl(m_Value)
        End Set
    End Property

    ''' <summary>
    ''' This sets the value to percent.
    ''' </summary>
    ''' <value>An integer value in the range between 0 and 100.</value>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    Public Property PercentValueDistance() As Integer
        Get
            Return m_Value
        End Get
        Set(ByVal value As Integer)
            ' No range check; values outside 0..100 put l_Y beyond the two distance limits.
            m_Value = value
            UpdateControl(m_Value)
        End Set
    End Property

    ''' <summary>
    ''' Sets whether or not the distance arrow should be shown on the screen or not.
    ''' </summary>
    ''' <value>State whether or not the distance arrow should be shown on the screen or not.</value>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    Public Property ShowDistanceArrow() As Boolean
        Get
            Return m_ShowDistance
        End Get
        Set(ByVal value As Boolean)
            m_ShowDistance = value
            UpdateControl(m_Value)
        End Set
    End Property

    ''' <summary>
    ''' Sets whether or not the level arrow should be shown on the screen or not.
    ''' </summary>
    ''' <value>State whether or not the level arrow should be shown on the screen or not.</value>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    Public Property ShowLevelArrow() As Boolean
        Get
            Return m_ShowLevel
        End Get
        Set(ByVal value As Boolean)
            m_ShowLevel = value
            UpdateControl(m_Value)
        End Set
    End Property

    ''' <summary>
    ''' Sets a new value for the pipe height.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property PipeHeight() As Double
        Get
            Return m_PipeHeight
        End Get
        Set(ByVal value As Double)
            ' Does not redraw; only the next DistanceValue or LevelValue set uses the new height.
            m_PipeHeight = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the value of the absolute distance which represents
    ''' a fill level of 100 percent.
    ''' </summary>
    ''' <value>The distance which represents 100% in mm.</value>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    Public Property Height100PercentDistance() As Integer
        Get
            Return m_Height100PercentDistance
        End Get
        Set(ByVal value As Integer)
            m_Height100PercentDistance = value
            UpdateControl(m_Value)
        End Set
    End Property

    ''' <summary>
    ''' Sets the value of the absolute distance which represents
    ''' a fill level of 0 percent.
    ''' </summary>
    ''' <value>The distance which represents 0% in mm.</value>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    Public Property Height0PercentDistance() As Integer
        Get
            Return m_Height0PercentDistance
        End Get
        Set(ByVal value As Integer)
            m_Height0PercentDistance = value
            UpdateControl(m_Value)
        End Set
    End Property

    ''' <summary>
    ''' Sets an image that is used foreground image of the control.
    ''' </summary>
    ''' <value>A reference to the image.</value>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    Public Property CtrlImage() As Image
        Get
            Return m_Image
        End Get
        Set(ByVal value As Image)
            ' Does not redraw; the new image appears at the next update, and Nothing here makes
            ' that DrawImage throw.
            m_Image = value
        End Set
    End Property
End Class
