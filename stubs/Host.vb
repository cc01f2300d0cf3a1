' Stand-in for the host's COM interop (AutoCAD Civil 3D), which cannot be had here: the running
' application, its active document and the document's database and settings, read from a drawing
' written as XML (see README). Only the members that the plug-in calls are here.
Imports System.Xml
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand

Namespace Autodesk.AutoCAD.Interop
    ''' <summary>
    ''' The one running host. Every instance that CreateObject makes shares the open drawing.
    ''' </summary>
    <Runtime.InteropServices.ProgId("AutoCAD.Application")>
    Public Class AcadApplication
        Private Shared activeDocument_ As AeccDocument

        ''' <summary>
        ''' Opens the drawing file, which becomes the active document.
        ''' </summary>
        Public Shared Sub OpenDrawing(ByVal path As String)
            ' Only one drawing is open at a time here, and opening another replaces it, while
            ' AutoCAD keeps many drawings in its Documents collection.
            activeDocument_ = New AeccDocument(path)
        End Sub

        Public Shared Sub CloseDrawing()
            activeDocument_ = Nothing
        End Sub

        ''' <summary>
        ''' Gives the Civil 3D application, asked for by its class's full name.
        ''' </summary>
        Public Function GetInterfaceObject(ByVal progId As String) As Object
            ' Only the full name of this stub's AeccApplication class is accepted, and any other
            ' name throws ArgumentException. AutoCAD's GetInterfaceObject takes a registered
            ' ProgID.
            If progId <> GetType(AeccApplication).FullName Then
                Throw New ArgumentException("No interface object " & progId)
            End If
            Return New AeccApplication(activeDocument_)
        End Function
    End Class
End Namespace

Namespace Autodesk.AECC.Interop.UiLand
    Public Class AeccApplication
        Public ReadOnly Property ActiveDocument As AeccDocument

        Friend Sub New(ByVal document As AeccDocument)
            ActiveDocument = document
        End Sub
    End Class

    Public Class AeccDocument
        Public ReadOnly Property Name As String
        Public ReadOnly Property Database As AeccDatabase
        Public ReadOnly Property AlignmentsSiteless As New List(Of AeccAlignment)

        Friend Sub New(ByVal path As String)
            Dim xml As New XmlDocument()
            xml.Load(path)
            Name = xml.DocumentElement.GetAttribute("Name")
            Database = New AeccDatabase(xml.DocumentElement)
            For Each element As XmlElement In xml.DocumentElement.SelectNodes("Alignment")
                AlignmentsSiteless.Add(New AeccAlignment(element, Database))
            Next
        End Sub
    End Class
End Namespace

Namespace Autodesk.AECC.Interop.Land
    Public Class AeccDatabase
        Private ReadOnly surfaces_ As New Dictionary(Of String, AeccSurface)
        Public ReadOnly Property Settings As New AeccSettingsRoot
        Public ReadOnly Property Sites As New List(Of AeccSite)

        Friend Sub New(ByVal drawing As XmlElement)
            Dim units As AeccDrawingUnitType = ParseEnum(Of AeccDrawingUnitType)("aecc", drawing.GetAttribute("Units"))
            With Settings.AlignmentSettings.AmbientSettings
                .CoordinateSettings.Unit.Value = units
                .CoordinateSettings.Precision.Value = CInt(Val(drawing.GetAttribute("CoordinatePrecision")))
                .CoordinateSettings.Rounding.Value = ParseEnum(Of AeccRoundingType)("aeccRounding", drawing.GetAttribute("CoordinateRounding"))
                If drawing.HasAttribute("CoordinateSign") Then
                    .CoordinateSettings.Sign.Value = ParseEnum(Of AeccSignType)("aeccSign", drawing.GetAttribute("CoordinateSign"))
                End If
                .StationSettings.Precision.Value = CInt(Val(drawing.GetAttribute("StationPrecision")))
                .StationSettings.Rounding.Value = ParseEnum(Of AeccRoundingType)("aeccRounding", drawing.GetAttribute("StationRounding"))
            End With
            With Settings.DrawingSettings.UnitZoneSettings
                .DrawingUnits = units
                .CoordinateSystem.Projection = drawing.GetAttribute("Projection")
                .CoordinateSystem.Datum = drawing.GetAttribute("Datum")
            End With
            For Each element As XmlElement In drawing.SelectNodes("Surface")
                surfaces_.Add(element.GetAttribute("Name"), New AeccSurface(element))
            Next
            For Each element As XmlElement In drawing.SelectNodes("Site")
                Dim site As New AeccSite()
                For Each alignment As XmlElement In element.SelectNodes("Alignment")
                    site.Alignments.Add(New AeccAlignment(alignment, Me))
                Next
                Sites.Add(site)
            Next
        End Sub

        Friend Function Surface(ByVal name As String) As AeccSurface
            Return surfaces_(name)
        End Function

        ''' <summary>
        ''' Reads an enum member written in the drawing without its prefix: "Tin" for aeccTin.
        ''' </summary>
        Friend Shared Function ParseEnum(Of T)(ByVal prefix As String, ByVal text As String) As T
            Return CType([Enum].Parse(GetType(T), prefix & text, True), T)
        End Function
    End Class

    Public Class AeccSite
        Public ReadOnly Property Alignments As New List(Of AeccAlignment)
    End Class

    Public Enum AeccDrawingUnitType
        aeccImperial
        aeccMetric
    End Enum

    Public Enum AeccRoundingType
        aeccRoundingNormal
        aeccRoundingUp
        aeccRoundingTruncate
    End Enum

    ''' <summary>
    ''' How a negative value is written: -1.5 or (1.5).
    ''' </summary>
    Public Enum AeccSignType
        aeccSignMinus
        aeccSignParentheses
    End Enum

    Public Class AeccSetting(Of T)
        Public Property Value As T
    End Class

    Public Class AeccSettingsCoordinate
        Public ReadOnly Property Unit As New AeccSetting(Of AeccDrawingUnitType)
        Public ReadOnly Property Precision As New AeccSetting(Of Integer)
        Public ReadOnly Property Rounding As New AeccSetting(Of AeccRoundingType)
        Public ReadOnly Property Sign As New AeccSetting(Of AeccSignType)
    End Class

    Public Class AeccSettingsStation
        Public ReadOnly Property Precision As New AeccSetting(Of Integer)
        Public ReadOnly Property Rounding As New AeccSetting(Of AeccRoundingType)
    End Class

    Public Class AeccSettingsAmbient
        Public ReadOnly Property CoordinateSettings As New AeccSettingsCoordinate
        Public ReadOnly Property StationSettings As New AeccSettingsStation
    End Class

    Public Class AeccSettingsAlignment
        Public ReadOnly Property AmbientSettings As New AeccSettingsAmbient
    End Class

    Public Class AeccCoordinateSystem
        Public Property Projection As String
        Public Property Datum As String
    End Class

    Public Class AeccSettingsUnitZone
        Public Property DrawingUnits As AeccDrawingUnitType
        Public ReadOnly Property CoordinateSystem As New AeccCoordinateSystem
    End Class

    Public Class AeccSettingsDrawing
        Public ReadOnly Property UnitZoneSettings As New AeccSettingsUnitZone
    End Class

    Public Class AeccSettingsRoot
        Public ReadOnly Property AlignmentSettings As New AeccSettingsAlignment
        Public ReadOnly Property DrawingSettings As New AeccSettingsDrawing
    End Class
End Namespace
