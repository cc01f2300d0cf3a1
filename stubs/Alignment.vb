' Stand-in for the host's COM interop (AutoCAD Civil 3D), which cannot be had here: alignments as
' polylines through their PIs, their profiles and sample line groups, and TIN surfaces, as read
' from the drawing's XML. Only the members that the plug-in calls are here.
Imports System.Globalization
Imports System.Xml

Namespace Autodesk.AECC.Interop.Land
    Public Enum AeccStationType
        aeccPiStation
    End Enum

    Public Enum AeccProfileType
        aeccProfileNone
        aeccProfileDesign
        aeccProfileExisting
    End Enum

    Public Enum AeccSurfaceType
        aeccTin
        aeccGrid
        aeccTinVolume
        aeccGridVolume
    End Enum

    Public Interface IAeccAlignment
        ReadOnly Property StartingStation As Double
        ReadOnly Property EndingStation As Double
        ReadOnly Property StationIndexIncrement As Double
        Function GetStationStringWithEquations(ByVal station As Double) As String
    End Interface

    Public Class AeccAlignmentStation
        Public ReadOnly Property Station As Double

        Friend Sub New(ByVal station As Double)
            Me.Station = station
        End Sub
    End Class

    Public Class AeccAlignmentStations
        Inherits List(Of AeccAlignmentStation)
    End Class

    ''' <summary>
    ''' The centerline is the polyline through the PIs, stationed from the Start attribute.
    ''' </summary>
    Public Class AeccAlignment
        Implements IAeccAlignment
        Private Const Tolerance As Double = 0.000001
        Private ReadOnly database_ As AeccDatabase
        Private ReadOnly xs_ As New List(Of Double)
        Private ReadOnly ys_ As New List(Of Double)
        Private ReadOnly stations_ As New List(Of Double)

        Public ReadOnly Property Name As String
        Public ReadOnly Property Profiles As New List(Of AeccProfile)
        Public ReadOnly Property SampleLineGroups As New List(Of AeccSampleLineGroup)

        Friend Sub New(ByVal element As XmlElement, ByVal database As AeccDatabase)
            database_ = database
            Name = element.GetAttribute("Name")
            Dim station As Double = Val(element.GetAttribute("Start"))
            For Each pi As XmlElement In element.SelectNodes("PI")
                Dim x As Double = Val(pi.GetAttribute("X"))
                Dim y As Double = Val(pi.GetAttribute("Y"))
                If xs_.Count > 0 Then
                    ' Stations grow only by the straight-line distance between PIs, so this stub
                    ' has no curves or spirals, unlike Civil 3D alignments, which can hold both.
                    station += Math.Sqrt((x - xs_.Last()) ^ 2 + (y - ys_.Last()) ^ 2)
                End If
                xs_.Add(x)
                ys_.Add(y)
                stations_.Add(station)
            Next
            For Each profile As XmlElement In element.SelectNodes("Profile")
                Profiles.Add(New AeccProfile(profile, Me))
            Next
            For Each group As XmlElement In element.SelectNodes("SampleLineGroup")
                SampleLineGroups.Add(New AeccSampleLineGroup(group, Me, database))
            Next
        End Sub

        Public ReadOnly Property StartingStation As Double Implements IAeccAlignment.StartingStation
            Get
                Return stations_.First()
            End Get
        End Property

        Public ReadOnly Property EndingStation As Double Implements IAeccAlignment.EndingStation
            Get
                Return stations_.Last()
            End Get
        End Property

        Public ReadOnly Property StationIndexIncrement As Double Implements IAeccAlignment.StationIndexIncrement
            Get
                ' The increment here follows the drawing units: 100 for imperial and 1000
                ' otherwise. In Civil 3D it is a property of each alignment.
                Return If(database_.Settings.DrawingSettings.UnitZoneSettings.DrawingUnits = AeccDrawingUnitType.aeccImperial, 100, 1000)
            End Get
        End Property

        ''' <summary>
        ''' The station of every PI, start and end included, in order.
        ''' </summary>
        Public Function GetStations(ByVal type As AeccStationType) As AeccAlignmentStations
            ' The type argument is ignored here, and only the PI stations are returned. Civil 3D's
            ' GetStations takes the station type together with major and minor intervals and
            ' returns the stations of that type.
            Dim result As New AeccAlignmentStations()
            For Each station As Double In stations_
                result.Add(New AeccAlignmentStation(station))
            Next
            Return result
        End Function

        ''' <summary>
        ''' The point at the station, moved by the offset to the right of the centerline.
        ''' </summary>
        Public Sub PointLocation(ByVal station As Double, ByVal offset As Double, ByRef easting As Double, ByRef northing As Double)
            If station < StartingStation - Tolerance OrElse station > EndingStation + Tolerance Then
                Throw New ArgumentOutOfRangeException("station")
            End If
            Dim i As Integer = 1
            While i < stations_.Count - 1 AndAlso station > stations_(i)
                i += 1
            End While
            Dim length As Double = stations_(i) - stations_(i - 1)
            Dim dx As Double = (xs_(i) - xs_(i - 1)) / length
            Dim dy As Double = (ys_(i) - ys_(i - 1)) / length
            Dim along As Double = station - stations_(i - 1)
            easting = xs_(i - 1) + dx * along + dy * offset
            northing = ys_(i - 1) + dy * along - dx * offset
        End Sub

        ''' <summary>
        ''' "1+23.45" with an increment of 100, "0+123.45" with 1000, at the station precision.
        ''' </summary>
        Public Function GetStationStringWithEquations(ByVal station As Double) As String Implements IAeccAlignment.GetStationStringWithEquations
            ' This stub has no station equations, so the text is always the plain station, unlike
            ' Civil 3D, which applies the alignment's equations.
            Dim precision As Integer = database_.Settings.AlignmentSettings.AmbientSettings.StationSettings.Precision.Value
            Dim increment As Decimal = CDec(StationIndexIncrement)
            Dim rounded As Decimal = Math.Round(CDec(Math.Abs(station)), precision, MidpointRounding.AwayFromZero)
            Dim whole As Decimal = Decimal.Floor(rounded / increment)
            Dim pattern As String = New String("0"c, increment.ToString().Length - 1)
            If precision > 0 Then pattern &= "." & New String("0"c, precision)
            Dim text As String = whole.ToString(CultureInfo.InvariantCulture) & "+" & (rounded - whole * increment).ToString(pattern, CultureInfo.InvariantCulture)
            Return If(station < 0, "-" & text, text)
        End Function
    End Class

    Public Class AeccProfile
        Public ReadOnly Property Name As String
        Public ReadOnly Property Description As String
        Public ReadOnly Property Type As AeccProfileType
        Public ReadOnly Property Alignment As AeccAlignment
        Public ReadOnly Property StartingStation As Double
        Public ReadOnly Property EndingStation As Double

        Friend Sub New(ByVal element As XmlElement, ByVal alignment As AeccAlignment)
            Name = element.GetAttribute("Name")
            Description = element.GetAttribute("Description")
            Type = AeccDatabase.ParseEnum(Of AeccProfileType)("aeccProfile", element.GetAttribute("Type"))
            Me.Alignment = alignment
            StartingStation = Val(element.GetAttribute("Start"))
            EndingStation = Val(element.GetAttribute("End"))
        End Sub
    End Class

    Public Class AeccSampledSurface
        Public ReadOnly Property Surface As AeccSurface

        Friend Sub New(ByVal surface As AeccSurface)
            Me.Surface = surface
        End Sub
    End Class

    Public Class AeccSampleLineGroup
        Public ReadOnly Property Name As String
        Public ReadOnly Property Parent As AeccAlignment
        Public ReadOnly Property SampleLines As New List(Of AeccSampleLine)
        Public ReadOnly Property SampledSurfaces As New List(Of AeccSampledSurface)

        Friend Sub New(ByVal element As XmlElement, ByVal parent As AeccAlignment, ByVal database As AeccDatabase)
            Name = element.GetAttribute("Name")
            Me.Parent = parent
            For Each surfaceName As String In element.GetAttribute("Surfaces").Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                SampledSurfaces.Add(New AeccSampledSurface(database.Surface(surfaceName)))
            Next
            For Each line As XmlElement In element.SelectNodes("SampleLine")
                SampleLines.Add(New AeccSampleLine(line, Me))
            Next
        End Sub
    End Class

    Public Class AeccSampleLineVertex
        Public ReadOnly Property StationOffset As Double
        ''' <summary>
        ''' Easting, northing, elevation.
        ''' </summary>
        Public ReadOnly Property Location As Double()

        Friend Sub New(ByVal stationOffset As Double, ByVal location As Double())
            Me.StationOffset = stationOffset
            Me.Location = location
        End Sub
    End Class

    ''' <summary>
    ''' The vertices in the drawing's order; negative offsets lie left of the centerline.
    ''' </summary>
    Public Class AeccSampleLineVertices
        Inherits List(Of AeccSampleLineVertex)

        Public ReadOnly Property CountLeft As Integer
            Get
                Return Me.Where(Function(vertex) vertex.StationOffset < 0).Count()
            End Get
        End Property

        Public ReadOnly Property CountRight As Integer
            Get
                Return Count - CountLeft
            End Get
        End Property
    End Class

    Public Class AeccSampleLine
        Private ReadOnly group_ As AeccSampleLineGroup
        Private ReadOnly offsets_ As New List(Of Double)
        Public ReadOnly Property Station As Double

        Friend Sub New(ByVal element As XmlElement, ByVal group As AeccSampleLineGroup)
            group_ = group
            Station = Val(element.GetAttribute("Station"))
            For Each offset As String In element.GetAttribute("Offsets").Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                offsets_.Add(Val(offset))
            Next
        End Sub

        ''' <summary>
        ''' Each vertex lies at its offset from the centerline, on the group's first sampled surface.
        ''' </summary>
        Public Function Vertices() As AeccSampleLineVertices
            Dim result As New AeccSampleLineVertices()
            For Each offset As Double In offsets_
                Dim easting, northing As Double
                group_.Parent.PointLocation(Station, offset, easting, northing)
                Dim elevation As Double = 0
                If group_.SampledSurfaces.Count > 0 Then
                    elevation = group_.SampledSurfaces(0).Surface.FindElevationAtXY(easting, northing)
                End If
                result.Add(New AeccSampleLineVertex(offset, {easting, northing, elevation}))
            Next
            Return result
        End Function
    End Class

    Public Class AeccSurface
        Private Const Tolerance As Double = 0.000000001
        ''' <summary>
        ''' Each triangle is x, y, z of its three corners.
        ''' </summary>
        Private ReadOnly triangles_ As New List(Of Double())
        Public ReadOnly Property Name As String
        Public ReadOnly Property Type As AeccSurfaceType

        Friend Sub New(ByVal element As XmlElement)
            Name = element.GetAttribute("Name")
            Type = AeccDatabase.ParseEnum(Of AeccSurfaceType)("aecc", element.GetAttribute("Type"))
            For Each triangle As XmlElement In element.SelectNodes("Triangle")
                triangles_.Add(triangle.InnerText.Split({" "c, ControlChars.Tab, ControlChars.Lf, ControlChars.Cr}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) Val(s)).ToArray())
            Next
        End Sub

        ''' <summary>
        ''' Interpolates on the first triangle that holds the point; an error outside every one.
        ''' </summary>
        Public Function FindElevationAtXY(ByVal x As Double, ByVal y As Double) As Double
            For Each t As Double() In triangles_
                Dim d As Double = (t(4) - t(7)) * (t(0) - t(6)) + (t(6) - t(3)) * (t(1) - t(7))
                Dim a As Double = ((t(4) - t(7)) * (x - t(6)) + (t(6) - t(3)) * (y - t(7))) / d
                Dim b As Double = ((t(7) - t(1)) * (x - t(6)) + (t(0) - t(6)) * (y - t(7))) / d
                Dim c As Double = 1 - a - b
                If a >= -Tolerance AndAlso b >= -Tolerance AndAlso c >= -Tolerance Then
                    Return a * t(2) + b * t(5) + c * t(8)
                End If
            Next
            Throw New ArgumentException("The point lies outside the surface.")
        End Function
    End Class
End Namespace
