Imports System.Globalization
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AutoCAD.Interop

''' <summary>
''' What the reports share: the Civil 3D drawing they read, messages, number and station texts, and
''' help.
''' </summary>
Public Module ReportUtilities
    ''' <summary>
    ''' The Civil 3D application, asked of the AutoCAD application by its class name.
    ''' </summary>
    Private Const CivilApplicationName As String = "Autodesk.AECC.Interop.UiLand.AeccApplication"
    Private Const HelpFile As String = "Report.chm"

    ''' <summary>
    ''' The active drawing and its database, set by InitCivil3D.
    ''' </summary>
    Public AeccDoc As AeccDocument
    Public AeccDb As AeccDatabase

    ''' <summary>
    ''' Reaches the running host and keeps its active drawing. False when any step fails or no
    ''' drawing is open.
    ''' </summary>
    Public Function InitCivil3D() As Boolean
        AeccDoc = Nothing
        AeccDb = Nothing
        Try
            Dim acadApp As AcadApplication = CreateObject("AutoCAD.Application")
            Dim civilApp As AeccApplication = acadApp.GetInterfaceObject(CivilApplicationName)
            AeccDoc = civilApp.ActiveDocument
            If AeccDoc Is Nothing Then Return False
            AeccDb = AeccDoc.Database
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The title may be Nothing.
    ''' </summary>
    Public Sub ACADMsgBox(ByVal message As String, Optional ByVal title As String = Nothing)
        MessageBox.Show(message, title)
    End Sub

    ''' <summary>
    ''' The value rounded to precision decimals, as invariant text: normal rounding takes halves away
    ''' from zero, up goes to the next larger value, truncate drops the rest.
    ''' </summary>
    Public Function RoundVal(ByVal value As Double, ByVal precision As Integer, ByVal rounding As AeccRoundingType) As String
        Dim scale As Decimal = CDec(10 ^ precision)
        Dim scaled As Decimal = CDec(value) * scale
        Select Case rounding
            Case AeccRoundingType.aeccRoundingUp
                scaled = Decimal.Ceiling(scaled)
            Case AeccRoundingType.aeccRoundingTruncate
                scaled = Decimal.Truncate(scaled)
            Case Else
                scaled = Decimal.Round(scaled, MidpointRounding.AwayFromZero)
        End Select
        Return (scaled / scale).ToString("F" & precision, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' A distance as a report writes it: RoundVal's text, with a negative value written by the sign
    ''' rule. Distances stay in drawing units, so the unit and the flag change nothing.
    ''' </summary>
    Public Function FormatDistance(ByVal value As Double, ByVal unit As AeccDrawingUnitType, ByVal precision As Integer, ByVal rounding As AeccRoundingType, ByVal sign As AeccSignType, ByVal flag As Boolean) As String
        Dim text As String = RoundVal(value, precision, rounding)
        If sign = AeccSignType.aeccSignParentheses AndAlso text.StartsWith("-") Then
            Return "(" & text.Substring(1) & ")"
        End If
        Return text
    End Function

    ''' <summary>
    ''' Station text back to a number: "1+23.45" with an increment of 100 gives 123.45, "0+123.45"
    ''' with 1000 gives 123.45. Station equations are not read back, so the third argument is not
    ''' used. Text that is no station throws.
    ''' </summary>
    Public Function GetRawStation(ByVal station As String, ByVal increment As Double, ByVal equations As Object) As Double
        Dim text As String = station.Trim()
        Dim negative As Boolean = text.StartsWith("-")
        If negative Then text = text.Substring(1)
        Dim parts() As String = text.Split("+"c)
        If parts.Length > 2 Then Throw New FormatException(station)
        Dim value As Double = Double.Parse(parts(parts.Length - 1), NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture)
        If parts.Length = 2 Then
            value += Double.Parse(parts(0), NumberStyles.None, CultureInfo.InvariantCulture) * increment
        End If
        Return If(negative, -value, value)
    End Function

    Public Sub OpenHelp(ByVal topic As String)
        Help.ShowHelp(Nothing, HelpFile, HelpNavigator.Topic, topic)
    End Sub
End Module
