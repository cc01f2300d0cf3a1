' Caches the PI stations of an alignment, numbered from 1 in the order GetStations returns them,
' so callers can fetch a PI's station by its number.
Imports Autodesk.AECC.Interop.Land

Public Class CAlignmentPIs
    Dim mObject As AeccAlignment
    Dim mPIs As New Dictionary(Of Long, Double)

    Friend Property Alignment() As AeccAlignment
        Get
            Return mObject
        End Get
        Set(ByVal Value As AeccAlignment)
            mObject = Value
            ' Assigning Nothing stores it but keeps the previous PI list.
            If Value Is Nothing Then Exit Property
            mPIs.Clear()
            Dim oStations As AeccAlignmentStations = mObject.GetStations(AeccStationType.aeccPiStation)
            Dim oStation As AeccAlignmentStation
            Dim oIndice As Long = 0
            For Each oStation In oStations
                oIndice += 1
                mPIs.Add(oIndice, oStation.Station)
            Next
        End Set
    End Property
    Friend ReadOnly Property PICounts() As Long
        Get
            Return mPIs.Count
        End Get
    End Property

    Friend Function GetStationByNum(ByVal num As Long) As Double
        If mPIs.ContainsKey(num) Then
            ' An unknown number leaves the function's default return value, 0.
            GetStationByNum = mPIs(num)
        End If
    End Function

End Class
