' Shared helpers for dive calculations and for converting settings between text and enum values.
' Oxygen partial pressure, equivalent air depth and depth/pressure conversions all take one
' bar-to-depth factor chosen per depth unit, so feet-based and metre-based units stay consistent.
' The string helpers map table family, workload and thermal comfort values to and from names, and
' build the bracketed unit labels shown beside depths, speeds and lengths.
Imports System.Globalization
Public Class DecoConversionUtilities
    ''' <summary>
    ''' Calculates Partial Pressure of Oxygen (PpO2)
    ''' </summary>
    ''' <param name="depth"></param>
    ''' <param name="oxygenlevel"></param>
    ''' <param name="unit"></param>
    ''' <returns></returns>
    Public Shared Function GetPartialPressureOxygen(depth As Double, oxygenlevel As Double, unit As DepthUnit) As Double
        ' Depth divided by the unit's factor, plus one, gives absolute pressure in bar with the
        ' surface taken as one bar. Multiplying by the oxygen fraction gives PpO2, so depth 0 with
        ' 21 gives 0.21.
        Dim dtp As Double = BarToDepthConverter(unit)
        Return Math.Round((depth / (dtp) + 1) * (oxygenlevel / 100), 5)
    End Function

    ''' <summary>
    ''' EAD = (100-O2%)*(depth + 10msw)/79 - 10msw
    ''' </summary>
    ''' <param name="depth"></param>
    ''' <param name="oxygenlevel"></param>
    ''' <param name="unit"></param>
    ''' <returns></returns>
    Public Shared Function GetEquivalentAirDepth(depth As Double, oxygenlevel As Double, unit As DepthUnit) As Double
        Dim dtp As Double = BarToDepthConverter(unit)
        ' With oxygenlevel 100 the product is zero and the result is minus the factor, which the
        ' next line clamps to 0, so a rich mix at shallow depth never reports a negative depth.
        Dim ead = ((100 - oxygenlevel) * (depth + dtp)) / 79 - dtp
        If ead < 0 Then ead = 0
        Return Math.Round(ead, 3)
        'p. 66
    End Function

    ''' <summary>
    ''' Pressure Root Time = [EAD/Bar to Depth Converter + 1] * SQRT(BT)
    ''' </summary>
    ''' <param name="ead">Equivalent Air Depth</param>
    ''' <param name="bt">Bottom Time</param>
    ''' <param name="bartodepthconverter"></param>
    ''' <returns></returns>
    Public Shared Function GetPressureRootTime(ead As Double, bt As Double, bartodepthconverter As Double) As Double
        ' The factor is passed in rather than looked up, so it must match the unit that ead is in.
        ' For example, ead equal to the factor with bt 16 gives (1+1)*4 = 8.
        Return Math.Round((ead / bartodepthconverter + 1) * Math.Sqrt(bt), 5)
    End Function

    ''' <summary>
    ''' GetBartoDepthConverter
    ''' </summary>
    ''' <param name="unit"></param>
    ''' <returns></returns>
    Public Shared Function BarToDepthConverter(unit As DepthUnit) As Double
        Dim dtp As Double
        ' Every feet-based unit, fresh water included, takes the FSW factor. MSW, MFW, M and any
        ' other value fall through to the MSW factor.
        If unit = DepthUnit.FFW Or unit = DepthUnit.FSW Or unit = DepthUnit.Ft Then
            dtp = Core.BarToFSWConverter
        Else
            dtp = Core.BarToMSWConverter
        End If
        Return dtp
    End Function

    ''' <summary>
    ''' BarToDepth and DepthToBar are inverses for the same unit; both scale by the unit's factor
    ''' and add no surface bar.
    ''' </summary>
    Public Shared Function BarToDepth(pressure As Double, du As DepthUnit) As Double

        Return pressure * BarToDepthConverter(du)
    End Function

    Public Shared Function DepthToBar(depth As Double, du As DepthUnit) As Double

        Return depth / BarToDepthConverter(du)

    End Function


End Class

Public Class DecoStringUtilities

    ''' <summary>
    ''' Convert string into double handling comma or dot cases.
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    Friend Shared Function StringToDouble(ByVal value As String) As Double
        Dim parsedValue As Double
        ' Commas become dots so that either decimal mark parses under the invariant culture. A
        ' comma used as a thousands separator breaks this: 1,234.5 becomes 1.234.5 and fails.
        ' value must not be Nothing, because Replace is called on it directly.
        Dim text As String = value.Replace(",", ".")
        ' A failed parse returns NaN instead of throwing, so callers must test the result with
        ' Double.IsNaN.
        If Not Double.TryParse(text, NumberStyles.Any, CultureInfo.InvariantCulture, parsedValue) Then
            parsedValue = Double.NaN
        End If
        Return parsedValue
    End Function

    ''' <summary>
    ''' Matching is exact and case-sensitive, and any unknown name maps to TableFamily.None. Names
    ''' from GetTableFamilyStr map back to the same member for the six listed families and None.
    ''' </summary>
    Public Shared Function GetTableFamily(value As String) As TableFamily
        Select Case value
            Case "DCIEM_ft"
                Return TableFamily.DCIEM_Ft
            Case "DCIEM_m"
                Return TableFamily.DCIEM_M
            Case "TelriNex"
                Return TableFamily.TelriNex
            Case "MT92"
                Return TableFamily.MT92
            Case "Norwegian"
                Return TableFamily.Norwegian
            Case "USN"
                Return TableFamily.USN
            Case Else
                Return TableFamily.None
        End Select
    End Function

    Public Shared Function GetTableFamilyStr(TableFamily As TableFamily) As String

        Select Case TableFamily
            Case TableFamily.DCIEM_Ft
                Return "DCIEM_ft"
            Case TableFamily.DCIEM_M
                Return "DCIEM_m"
            Case TableFamily.TelriNex
                Return "TelriNex"
            Case TableFamily.MT92
                Return "MT92"
            Case TableFamily.Norwegian
                Return "Norwegian"
            Case TableFamily.USN
                Return "USN"
            Case Else
                Return "None"
        End Select
    End Function

    Public Shared Function GetWorkload(value As String) As Workloads
        If value Is Nothing Then Return Workloads.Low
        ' These are case-sensitive substring checks with Medium tested first, so text containing
        ' both words gives Medium. Nothing, or text with neither word, gives Low, which is the
        ' same default that GetWorkloadStr uses.
        If value.Contains("Medium") Then
            Return Workloads.Medium
        ElseIf value.Contains("High") Then
            Return Workloads.High
        Else
            Return Workloads.Low
        End If
    End Function

    Public Shared Function GetWorkloadStr(Workload As Workloads) As String
        Select Case Workload
            Case Workloads.Medium
                Return "Medium"
            Case Workloads.High
                Return "High"
            Case Else
                Return "Low"
        End Select
    End Function

    Public Shared Function GetThermalComfort(value As String) As ThermalComforts
        If value Is Nothing Then Return ThermalComforts.Neutral_Warm
        ' Any text containing Cold maps to Cold; Nothing and all other text fall back to
        ' Neutral_Warm.
        If value.Contains("Cold") Then
            Return ThermalComforts.Cold
        Else
            Return ThermalComforts.Neutral_Warm
        End If
    End Function

    Public Shared Function GetThermalComfortStr(ThermalComfort As ThermalComforts) As String
        Select Case ThermalComfort
            Case ThermalComforts.Cold
                Return "Cold"
            Case Else
                Return "Neutral_Warm"
        End Select
    End Function

    Public Shared Function GetDepthUnitStr(depthunit As DepthUnit) As String
        Select Case depthunit
            Case DepthUnit.FSW
                Return "(FSW)"
            Case DepthUnit.FFW
                Return "(FFW)"
            Case DepthUnit.MSW
                Return "(MSW)"
            Case DepthUnit.MFW
                Return "(MFW)"
            Case DepthUnit.Ft
                Return "(ft)"
            Case DepthUnit.M
                Return "(m)"
            Case Else
                Return "(m)"
        End Select
    End Function

    Public Shared Function GetSpeedUnitStr(unit As DepthUnit) As String
        Select Case unit
            Case DepthUnit.FSW
                Return "(FSW/Min)"
            Case DepthUnit.FFW
                Return "(FFW/Min)"
            Case DepthUnit.MSW
                Return "(MSW/Min)"
            Case DepthUnit.MFW
                Return "(MFW/Min)"
            Case DepthUnit.Ft
                Return "(ft/Min)"
            Case DepthUnit.M
                Return "(m/Min)"
            Case Else
                Return "(m/Min)"
        End Select
    End Function

    ''' <summary>
    ''' Unlike GetDepthUnitStr, this drops the sea or fresh water distinction and keeps only feet or
    ''' metres.
    ''' </summary>
    Public Shared Function GetLengthUnitStr(unit As DepthUnit) As String
        Select Case unit
            Case DepthUnit.FSW
                Return "(ft)"
            Case DepthUnit.FFW
                Return "(ft)"
            Case DepthUnit.MSW
                Return "(m)"
            Case DepthUnit.MFW
                Return "(m)"
            Case DepthUnit.Ft
                Return "(ft)"
            Case DepthUnit.M
                Return "(m)"
            Case Else
                Return "(m)"
        End Select
    End Function

End Class
