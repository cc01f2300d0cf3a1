' Builds the shared report for one stream. ExtractData clears the DataStreamNetwork, records an
' end point for every PI of the stream's alignment, then the points of each reach, then the cross
' sections cut by sample lines inside each reach. It fills the header last because the header
' copies the reach and section counts. The alignment's PI list comes from
' ReportForm_HECRAS.Alignment, looked up by the name of the sample line group's parent. StepCount
' sizes a progress bar that the extraction steps after each point and section.
Imports Autodesk.AECC.Interop.Land

Friend Class HECRAS_ExtractData
    ''' <summary>
    ''' Slots of the point arrays. Index 3 holds the PI number in end points and the station text in
    ''' reach points, so nID and nStation share it.
    ''' </summary>
    Public Const nEasting As Integer = 0
    Public Const nNorthing As Integer = 1
    Public Const nElevation As Integer = 2
    Public Const nID As Integer = 3
    Public Const nStation As Integer = 3
    ''' <summary>
    ''' Shared by every call; each ExtractData empties and refills it, and DataToReport returns this
    ''' same instance.
    ''' </summary>
    Private Shared m_oDataToReport As New DataStreamNetwork

    Public Shared ReadOnly Property DataToReport() As DataStreamNetwork
        Get
            Return m_oDataToReport
        End Get
    End Property

    ''' <summary>
    ''' Formats a coordinate or distance with the unit, precision, rounding and sign from the
    ''' alignment ambient coordinate settings.
    ''' </summary>
    Private Shared Function FormatCoordSettings(ByVal dDis As Double) As String
        Dim oAmbSet As AeccSettingsCoordinate
        oAmbSet = AeccDb.Settings.AlignmentSettings.AmbientSettings.CoordinateSettings
        FormatCoordSettings = _
           FormatDistance(dDis, _
             oAmbSet.Unit.Value, _
             oAmbSet.Precision.Value, _
             oAmbSet.Rounding.Value, _
             oAmbSet.Sign.Value, False)
    End Function

    ''' <summary>
    ''' Counts progress steps: one per PI, plus the absolute value of BeginPt minus EndPt for each
    ''' reach, plus one per sample line for each reach. Example: 5 PIs, one reach from 2 to 5 and 4
    ''' sample lines give 5 + 3 + 4 = 12.
    ''' </summary>
    Public Shared Function StepCount(ByVal oStream As CStream) As Integer
        Dim oAlignment As CAlignmentPIs = ReportForm_HECRAS.Alignment(oStream.SampleLineGroup.Parent.Name)
        Dim nPtCount As Integer = oAlignment.PICounts
        Dim oReach As CReachRegion
        For Each oReach In oStream.m_Reaches.Values

            nPtCount += Math.Abs(oReach.BeginPt - oReach.EndPt)
        Next
        Dim oSectionLine As AeccSampleLine
        For Each oReach In oStream.m_Reaches.Values
            For Each oSectionLine In oStream.SampleLineGroup.SampleLines
                nPtCount += 1

            Next
        Next
        Return nPtCount
    End Function
    Public Shared Function ExtractData(ByVal oStream As CStream, _
                                       ByVal ProgBar As System.Windows.Forms.ProgressBar) As Boolean
        ' A failing statement is skipped and execution continues, so a failed call leaves its
        ' field empty; the result is then False.
        On Error Resume Next
        ' Results from a previous stream are discarded first.
        m_oDataToReport.Clear()

        Dim othisAlignment As CAlignmentPIs = ReportForm_HECRAS.Alignment(oStream.SampleLineGroup.Parent.Name)
        Dim oAlignment As AeccAlignment
        oAlignment = othisAlignment.Alignment
        ' PI numbers run from 1, matching the keys that CAlignmentPIs assigns.
        For oIndex As Long = 1 To othisAlignment.PICounts
            Dim sData(3) As String

            Dim dEasting As Double
            Dim dNorthing As Double, dStationAt As Double
            dStationAt = othisAlignment.GetStationByNum(oIndex)
            ' Offset 0 places the point on the alignment itself at the PI's station.
            oAlignment.PointLocation(dStationAt, 0, dEasting, dNorthing)
            sData(nEasting) = FormatCoordSettings(dEasting)
            sData(nNorthing) = FormatCoordSettings(dNorthing)


            ' With no TIN sampled surface this is Nothing, and the elevation slot stays empty.
            Dim oSurface As AeccSurface = GetSampledSurface(oStream.SampleLineGroup)

            If oSurface IsNot Nothing Then sData(nElevation) = FormatCoordSettings(oSurface.FindElevationAtXY(dEasting, dNorthing))
            ' Format "N" adds group separators and decimals from the current culture; for example,
            ' 3 becomes "3.00" under en-US.
            sData(nID) = oIndex.ToString("N")
            m_oDataToReport.EndPoints.Add(sData)
            ProgBar.PerformStep()
        Next

        GetReachesData(oStream, ProgBar)
        GetSectionsData(oStream, ProgBar)

        ' Runs after the reaches and sections so that their counts are final.
        GetHeaderData(oStream)
        Return Err.Number = 0
    End Function

    Private Shared Sub GetHeaderData(ByVal oStream As CStream)
        Dim oUnitType As AeccDrawingUnitType
        oUnitType = AeccDb.Settings.DrawingSettings.UnitZoneSettings.DrawingUnits
        With m_oDataToReport.header
            ' Any drawing unit type other than imperial is reported as metric.
            If oUnitType = AeccDrawingUnitType.aeccImperial Then
                .Units = My.Resources.LocalizedStrings.HECRAS_Txt_English
            Else : .Units = My.Resources.LocalizedStrings.HECRAS_Txt_Metric
            End If
            ' With no TIN sampled surface, the surface's name and type stay empty.
            Dim oSurface As AeccSurface = GetSampledSurface(oStream.SampleLineGroup)
            If oSurface IsNot Nothing Then
                .DTM = oSurface.Name
                Select Case oSurface.Type
                    Case AeccSurfaceType.aeccGrid
                        .DTMType = My.Resources.LocalizedStrings.HECRAS_Txt_Grid
                    Case AeccSurfaceType.aeccGridVolume
                        .DTMType = My.Resources.LocalizedStrings.HECRAS_Txt_GridVolume
                    Case AeccSurfaceType.aeccTin
                        .DTMType = My.Resources.LocalizedStrings.HECRAS_Txt_Tin
                    ' Every surface type not named above is labeled as a TIN volume.
                    Case Else
                        .DTMType = My.Resources.LocalizedStrings.HECRAS_Txt_TinVolume
                End Select
            End If
            .NumberOfReaches = m_oDataToReport.Reaches.Count
            .NumberOfCrossSection = m_oDataToReport.CrossSections.Count
            .MapProjection = AeccDb.Settings.DrawingSettings.UnitZoneSettings.CoordinateSystem.Projection
            .Datum = AeccDb.Settings.DrawingSettings.UnitZoneSettings.CoordinateSystem.Datum
        End With
    End Sub

    Private Shared Sub GetReachesData(ByVal oStream As CStream, _
                                      ByVal ProgBar As System.Windows.Forms.ProgressBar)
        Dim oAlignment As CAlignmentPIs = ReportForm_HECRAS.Alignment(oStream.SampleLineGroup.Parent.Name)
        Dim oAeccAlignment As AeccAlignment
        oAeccAlignment = oAlignment.Alignment
        Dim sReachName As String
        Dim oReach As DataReach
        Dim oStreamReach As CReachRegion
        ' Reaches are written in dictionary key order, each into its own DataReach.
        For Each sReachName In oStream.m_Reaches.Keys
            oReach = New DataReach
            oStreamReach = oStream.m_Reaches(sReachName)

            oReach.StreamID = oStream.SampleLineGroup.Parent.Name
            oReach.ReachID = sReachName
            oReach.FromPoint = oStreamReach.BeginPt
            oReach.ToPoint = oStreamReach.EndPt

            Dim nStep As Long
            ' The step follows the reach direction, so the loop visits PIs from BeginPt to EndPt
            ' inclusive. For a reach from 5 to 2 it visits 5, 4, 3, 2.
            If oStreamReach.BeginPt < oStreamReach.EndPt Then
                nStep = 1
            Else : nStep = -1
            End If
            Dim lindex As Long
            For lindex = oStreamReach.BeginPt To oStreamReach.EndPt Step nStep
                Dim sData(3) As String
                Dim dStationAt As Double
                Dim dEasting As Double
                Dim dNorthing As Double

                ' A PI number absent from the list gives station 0.
                dStationAt = oAlignment.GetStationByNum(lindex)
                oAeccAlignment.PointLocation(dStationAt, 0, dEasting, dNorthing)
                sData(nEasting) = FormatCoordSettings(dEasting)
                sData(nNorthing) = FormatCoordSettings(dNorthing)
                ' With no TIN sampled surface the elevation stays empty, as for the end points.
                Dim oSurface As AeccSurface = GetSampledSurface(oStream.SampleLineGroup)

                If oSurface IsNot Nothing Then sData(nElevation) = FormatCoordSettings( _
                    oSurface.FindElevationAtXY(dEasting, dNorthing))
                ' Unlike end points, slot 3 here holds the station text, with station equations
                ' applied.
                sData(nStation) = oAeccAlignment.GetStationStringWithEquations(dStationAt)

                oReach.EndPoints.Add(sData)
                ProgBar.PerformStep()
            Next
            m_oDataToReport.Reaches.Add(oReach)
        Next
    End Sub

    Private Shared Sub GetSectionsData(ByVal oStream As CStream, _
                                       ByVal ProgBar As System.Windows.Forms.ProgressBar)
        Dim oAlignment As CAlignmentPIs = ReportForm_HECRAS.Alignment(oStream.SampleLineGroup.Parent.Name)
        Dim sReachName As String
        Dim dStationStart As Double, dStationEnd As Double
        Dim oStreamReach As CReachRegion
        Dim nPrecision As Integer
        Dim nRounding As AeccRoundingType
        Dim oStationSettings As AeccSettingsStation
        ' Station precision and rounding decide when two sample lines count as the same station.
        oStationSettings = AeccDb.Settings. _
           AlignmentSettings.AmbientSettings.StationSettings
        nPrecision = oStationSettings.Precision.Value
        nRounding = oStationSettings.Rounding.Value

        Dim dNewStation, dEasting, dNorthing As Double
        Dim oSampLine As AeccSampleLine, dLastStationValue, dNewStationValue As Double

        Dim i, j As Integer

        Dim oSection As DataSection
        Dim oVertexNew As AeccSampleLineVertex, oVertexCurrent As AeccSampleLineVertex, Vertices As Collection, oSampleLineVertices As AeccSampleLineVertices
        For Each sReachName In oStream.m_Reaches.Keys
            oStreamReach = oStream.m_Reaches(sReachName)
            ' Reach limits become stations, and BeginPt may lie after EndPt.
            dStationStart = oAlignment.GetStationByNum(oStreamReach.BeginPt)
            dStationEnd = oAlignment.GetStationByNum(oStreamReach.EndPt)


            ' A line is skipped only when its rounded station equals the one kept just before it;
            ' this starting value is what the first line is compared against.
            dLastStationValue = -999999.999999
            For Each oSampLine In oStream.SampleLineGroup.SampleLines
                dNewStation = oSampLine.Station
                ' RoundVal returns text, which Val turns back into a number for the comparison.
                dNewStationValue = Val(RoundVal(dNewStation, nPrecision, nRounding))
                ' Consecutive sample lines whose stations round alike are treated as one section,
                ' and only the first is kept. Lines are compared in group order, so equal stations
                ' that are not adjacent are not merged.
                If dNewStationValue = dLastStationValue Then
                    Continue For
                End If
                dLastStationValue = dNewStationValue

                ' The inclusive range test is written both ways, so a reach whose begin station
                ' exceeds its end station still captures the lines between them.
                If (dNewStation >= dStationStart And dNewStation <= dStationEnd) _
                Or (dNewStation <= dStationStart And dNewStation >= dStationEnd) Then
                    oSection = New DataSection
                    oSection.StreamID = oStream.SampleLineGroup.Parent.Name
                    oSection.ReachID = sReachName
                    oSection.Station = oStream.SampleLineGroup.Parent.GetStationStringWithEquations(dNewStation)


                    ' Insertion sort of the sample line's vertices by StationOffset into a 1-based
                    ' Collection. A new vertex goes before the first one with a larger offset, so
                    ' equal offsets keep their original order. For example, offsets -10, 5, -3 end
                    ' up as -10, -3, 5.
                    Vertices = New Collection
                    oSampleLineVertices = oSampLine.Vertices()
                    Vertices.Add(oSampleLineVertices.Item(0))
                    For i = 1 To oSampleLineVertices.Count - 1
                        oVertexNew = oSampleLineVertices.Item(i)
                        For j = 1 To Vertices.Count
                            oVertexCurrent = Vertices.Item(j)
                            If oVertexNew.StationOffset < oVertexCurrent.StationOffset Then
                                Exit For
                            End If
                        Next j
                        ' No larger offset was found, so the vertex goes to the end.
                        If j > Vertices.Count Then
                            Vertices.Add(oVertexNew, after:=Vertices.Count)
                        Else
                            Vertices.Add(oVertexNew, Before:=j)
                        End If
                    Next i


                    ' The first CountLeft sorted vertices form the left part of the cut line;
                    ' Collection indices start at 1, hence i + 1.
                    For i = 0 To oSampleLineVertices.CountLeft - 1
                        Dim sTempData(1) As String

                        oVertexCurrent = Vertices.Item(i + 1)
                        ' Location is indexed with the same 0 and 1 slots as the point arrays.
                        sTempData(nEasting) = FormatCoordSettings(oVertexCurrent.Location(nEasting))
                        sTempData(nNorthing) = FormatCoordSettings(oVertexCurrent.Location(nNorthing))
                        oSection.CutLines.Add(sTempData)
                    Next i

                    ' The centerline point at the sample line's station, between the left and right
                    ' parts.
                    oStream.SampleLineGroup.Parent.PointLocation(dNewStation, 0, dEasting, dNorthing)
                    Dim sData(1) As String
                    sData(nEasting) = FormatCoordSettings(dEasting)
                    sData(nNorthing) = FormatCoordSettings(dNorthing)
                    oSection.CutLines.Add(sData)


                    ' The next CountRight sorted vertices follow the centerline point, continuing
                    ' after the left ones.
                    For i = 0 To oSampleLineVertices.CountRight - 1
                        Dim sTempData(1) As String

                        oVertexCurrent = Vertices.Item(oSampleLineVertices.CountLeft + i + 1)
                        sTempData(nEasting) = FormatCoordSettings(oVertexCurrent.Location(nEasting))
                        sTempData(nNorthing) = FormatCoordSettings(oVertexCurrent.Location(nNorthing))
                        oSection.CutLines.Add(sTempData)
                    Next i

                    m_oDataToReport.CrossSections.Add(oSection)
                    ' One progress step for each written section.
                    ProgBar.PerformStep()
                End If
            Next

        Next
    End Sub

    'Get the first sampled surface that is a TIN surface.
    Private Shared Function GetSampledSurface(ByVal oSampleLineGroup As AeccSampleLineGroup) As AeccSurface

        Dim bFound As Boolean
        GetSampledSurface = Nothing
        bFound = False
        Dim i As Integer = 0
        ' Surfaces are checked from index 0, and the loop stops at the first TIN; if no TIN is
        ' found, the result stays Nothing.
        While Not bFound And i < oSampleLineGroup.SampledSurfaces.Count
            ' A surface that throws while being read is skipped, and the search moves on to the
            ' next one.
            Try
                Dim oSurface As AeccSurface = _
                    oSampleLineGroup.SampledSurfaces.Item(i).Surface
                If oSurface.Type = AeccSurfaceType.aeccTin Then

                    GetSampledSurface = oSurface
                    bFound = True

                End If
            Catch ex As Exception
            End Try
            i += 1
        End While

    End Function
End Class
