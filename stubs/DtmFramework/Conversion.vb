' Stand-in for the DTM framework's unit conversion (JALDETO.Conversion).
Imports System.Globalization
Imports IKS.DTM.PrivateFunctions

Namespace JALDETO.Conversion

    Public NotInheritable Class CUnitConversion

        ''' <summary>
        ''' Factors of the flow unit codes to the base unit of their quantity: m³/s for volume and
        ''' norm volume flow, kg/s for mass flow, W for power.
        ''' </summary>
        Private Shared ReadOnly s_Factors As New Dictionary(Of Integer, Double) From {
            {15, 0.028316846592 / 60}, {16, 0.003785411784 / 60}, {17, 0.001 / 60}, {19, 1 / 3600.0},
            {24, 0.001}, {28, 1}, {130, 0.028316846592 / 3600}, {131, 1 / 60.0}, {138, 0.001 / 3600},
            {121, 1 / 3600.0}, {122, 0.001 / 3600}, {123, 0.028316846592 / 60},
            {70, 0.001}, {71, 0.001 / 60}, {72, 0.001 / 3600}, {73, 1}, {74, 1 / 60.0}, {75, 1 / 3600.0},
            {77, 1000 / 60.0}, {78, 1000 / 3600.0}, {80, 0.45359237}, {81, 0.45359237 / 60}, {82, 0.45359237 / 3600},
            {127, 1000}, {128, 745.69987158}}

        ''' <summary>
        ''' a_args: table, new unit, previous unit, then the values to convert (limits and range values).
        ''' Converts them from the previous unit to the new one and makes the new unit the previous.
        ''' An unknown code leaves the values as they are.
        ''' </summary>
        Public Shared Sub DoUnitConversion(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
            Dim l_New, l_Previous As Double
            If s_Factors.TryGetValue(a_args(1).IntValue, l_New) AndAlso s_Factors.TryGetValue(a_args(2).IntValue, l_Previous) Then
                For i As Integer = 3 To a_args.Length - 1
                    Dim l_Value As Double
                    If a_args(i) IsNot Nothing AndAlso ToNumber(a_args(i).Value, l_Value) Then
                        a_args(i).Value = Math.Round(l_Value * l_Previous / l_New, 6).ToString(CultureInfo.InvariantCulture)
                    End If
                Next
            End If
            a_args(2).Value = a_args(1).Value
        End Sub

        ''' <summary>Reads a device value as a number, with a point or a comma before the decimals.</summary>
        Friend Shared Function ToNumber(ByVal a_Text As String, ByRef a_Number As Double) As Boolean
            Return Double.TryParse(a_Text.Replace(","c, "."c), NumberStyles.Float, CultureInfo.InvariantCulture, a_Number)
        End Function

    End Class

End Namespace
