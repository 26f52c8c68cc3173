Imports C1.Win.C1Chart

Public Class CMicrowaveCharacteristicDisplay

#Region "Definitionen"

    Public Structure TMicrowaveCharacteristic
        Public vcoFieldCounter As Integer  '  Anzahl gesendeter VCOFIeld-Pakete
        Public vcoField() As Integer       '  32 Byte VCOFieldData (0,1 System-Status, 2..31 = reserve) + 480 Byte Daten per Paket

        '  14.03.2013: Update:
        ' Microwave Messages geändert von  128 Byte auf  512 Byte per Paket - daher kein UINT16[] sondern UINT32[]
    End Structure

#End Region

#Region "Variables"

    Private DEFAULT_BACKCOLOR As Color = Color.White

#End Region

#Region "Public Properties"

    Public Property AutoSizeChart As Boolean = True
    ''' <summary>
    ''' Used only when AutoSizeChart is False, and read again on every DrawMicrowaveCharacteristic
    ''' call.
    ''' </summary>
    Public Property YMax As Integer = 4

#End Region

#Region "Constructor"

    Public Sub New()

        'VERÄNDERT _(APR/14/2010)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'VERÄNDERT _(APR/14/2010)
        ' Add any initialization after the InitializeComponent() call.
        MyInitialize()

    End Sub

#End Region

#Region "Private Methods"

    'WURDE IN SUBKLASSE VERÄNDERT: HinzuGEFÜGT _(OKT/15/2009)
    Private Sub MyInitialize()

        '  1. Hinzugefuegt _(APR/14/2010)
        'Set default properties for the chart
        InitializeChart()

    End Sub

    'VERÄNDERT _(APR/14/2010)
    'Set default properties for the chart, and also clear the chart
    Private Sub InitializeChart()
        Dim dat As C1.Win.C1Chart.ChartDataSeries

        'Clear all trends
        Chart1.ChartGroups(0).ChartData.SeriesList.Clear()

        'Set chart background color to white
        Chart1.BackColor = DEFAULT_BACKCOLOR

        'Set chart area background color to white
        Chart1.ChartArea.Style.BackColor = DEFAULT_BACKCOLOR

        'Set chart panel borderstyle to none
        Chart1.BorderStyle = BorderStyle.None

        'Set chart borderstyle to none
        Chart1.Style.Border.BorderStyle = BorderStyleEnum.None

        'Set chartarea borderstyle to none
        Chart1.ChartArea.Style.Border.BorderStyle = BorderStyleEnum.None

        'Set ChartArea border rounding to 0
        Chart1.ChartArea.Style.Border.Rounding.LeftTop = 0
        Chart1.ChartArea.Style.Border.Rounding.RightTop = 0
        Chart1.ChartArea.Style.Border.Rounding.RightBottom = 0
        Chart1.ChartArea.Style.Border.Rounding.LeftBottom = 0

        'Label for X axis
        Chart1.ChartArea.AxisX.Text = "X-Axis"

        'Move label for X axis to end of axis
        Chart1.ChartArea.AxisX.Alignment = StringAlignment.Far

        'Set X axis minimum
        Chart1.ChartArea.AxisX.Min = 0

        'Set X axis maximum
        Chart1.ChartArea.AxisX.Max = 512

        'Label for Y axis
        Chart1.ChartArea.AxisY.Text = "Y-Axis"

        'Move label for Y axis to end of axis
        Chart1.ChartArea.AxisY.Alignment = StringAlignment.Far

        'Display label vertically for Y axis
        Chart1.ChartArea.AxisY.VerticalText = True

        'Set Y axis minimum
        Chart1.ChartArea.AxisY.Min = 0

        'Set Y axis maximum
        Chart1.ChartArea.AxisY.Max = 12

        ' One point at the origin gives the cleared chart a series with the same line style that
        ' DrawMicrowaveCharacteristic uses.
        dat = Chart1.ChartGroups(0).ChartData.SeriesList.AddNewSeries
        dat.LineStyle.Color = Color.Blue
        dat.SymbolStyle.Shape = SymbolShapeEnum.None
        dat.X.Add(0)
        dat.Y.Add(0)

    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' vcoField must not be Nothing, because its Length is read. An empty array leaves the series
    ''' without points and sets the X maximum to 0, and also the Y maximum when AutoSizeChart is on.
    ''' </summary>
    Public Sub DrawMicrowaveCharacteristic(ByVal a_MicrowaveCharacterstic As TMicrowaveCharacteristic)

        Dim dat As C1.Win.C1Chart.ChartDataSeries
        Dim Counter As Integer
        Dim MaxYValue As Double = 0.0

        'Clear all trends
        Chart1.ChartGroups(0).ChartData.SeriesList.Clear()

        dat = Chart1.ChartGroups(0).ChartData.SeriesList.AddNewSeries
        dat.LineStyle.Color = Color.Blue
        dat.SymbolStyle.Shape = SymbolShapeEnum.None

        '  Update for (APR/14/2010)
        For Counter = 0 To a_MicrowaveCharacterstic.vcoField.Length - 1
            dat.X.Add(Counter)
            ' The VB "/" operator returns a Double, so the scaled value keeps its fraction, e.g.
            ' 2500 becomes 2.5.
            dat.Y.Add(a_MicrowaveCharacterstic.vcoField(Counter) / 1000)

            If (a_MicrowaveCharacterstic.vcoField(Counter) / 1000) > MaxYValue Then
                MaxYValue = (a_MicrowaveCharacterstic.vcoField(Counter) / 1000)
            End If
        Next Counter

        ' Points run from 0 to Length - 1, so the axis ends one step past the last point, e.g. 480
        ' values end at 480.
        Chart1.ChartArea.AxisX.Max = a_MicrowaveCharacterstic.vcoField.Length
        If AutoSizeChart Then
            ' MaxYValue starts at 0, so negative values never lower the scale and the maximum is
            ' at least 0.
            Chart1.ChartArea.AxisY.Max = MaxYValue
        Else
            Chart1.ChartArea.AxisY.Max = YMax
        End If

    End Sub

    'Clear chart
    Public Sub Clear()
        ' This also resets the axis ranges to 0..512 and 0..12 and the axis labels to "X-Axis" and
        ' "Y-Axis", replacing any XAxisText or YAxisText set earlier.
        InitializeChart()
    End Sub

#End Region

#Region "Properties"

    Public Property XAxisText() As String
        Get
            Return Chart1.ChartArea.AxisX.Text
        End Get
        Set(ByVal Value As String)
            Chart1.ChartArea.AxisX.Text = Value
        End Set
    End Property

    'YAxisText As string
    Public Property YAxisText() As String
        Get
            Return Chart1.ChartArea.AxisY.Text
        End Get
        Set(ByVal Value As String)
            Chart1.ChartArea.AxisY.Text = Value
        End Set
    End Property

#End Region

End Class
