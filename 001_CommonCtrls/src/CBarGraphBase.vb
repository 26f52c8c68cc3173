''' <summary>
''' Base of the bar graph controls (CSimTank, CTempCtrl). Draws into one bitmap kept in a picture box
''' the way CTank does: white first, then the bar from the 0 % row up to the row of Value, then Image
''' over it. Y0Percent and Y100Percent are the image rows of 0 % and 100 %.
''' </summary>
Public Class CBarGraphBase
    Inherits UserControl

    Private ReadOnly m_Picture As New PictureBox With {.Dock = DockStyle.Fill}
    Private m_Value As Double = 0

    Public Property Image As Image
    Public Property Y0Percent As Integer
    Public Property Y100Percent As Integer

    Public Sub New()
        Controls.Add(m_Picture)
    End Sub

    ''' <summary>The shown value in percent; not clamped.</summary>
    Public Property Value() As Double
        Get
            Return m_Value
        End Get
        Set(ByVal value As Double)
            m_Value = value
            UpdateCtrl()
        End Set
    End Property

    ''' <summary>Redraws the bar for the current value, sizing the control to the image.</summary>
    Public Sub UpdateCtrl()
        If Image Is Nothing Then Exit Sub
        Dim l_Bmp As New Bitmap(Image.Width, Image.Height)
        Dim l_Y As Integer = CInt(Y0Percent + (Y100Percent - Y0Percent) * m_Value / 100)
        Using g As Graphics = Graphics.FromImage(l_Bmp)
            g.Clear(Color.White)
            g.FillRectangle(Brushes.Blue, 0, Math.Min(l_Y, Y0Percent), l_Bmp.Width, Math.Abs(Y0Percent - l_Y))
            g.DrawImage(Image, New Point(0, 0))
        End Using
        ' The picture of the previous value is released, so a value fed on a timer holds one bitmap.
        Dim l_Previous As Image = m_Picture.Image
        m_Picture.Image = l_Bmp
        If l_Previous IsNot Nothing Then l_Previous.Dispose()
        Size = l_Bmp.Size
    End Sub
End Class
