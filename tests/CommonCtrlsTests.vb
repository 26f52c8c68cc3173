Imports CommonCtrls

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class CTankTests
    Private Shared Function Pixel(ByVal a_Tank As CTank, ByVal a_X As Integer, ByVal a_Y As Integer) As Color
        Return DirectCast(DirectCast(a_Tank.Controls(0), PictureBox).Image, Bitmap).GetPixel(a_X, a_Y)
    End Function

    <Fact>
    Public Sub PercentValueFillsWhiteDownToTheMappedRow()
        Dim l_Tank As New CTank()
        l_Tank.PercentValueDistance = 50
        ' 50 % of the way from row 95 to row 348 is row 222: white above it, untouched below.
        Assert.Equal(Color.White.ToArgb(), Pixel(l_Tank, 10, 221).ToArgb())
        Assert.NotEqual(Color.White.ToArgb(), Pixel(l_Tank, 10, 222).ToArgb())
    End Sub
End Class
