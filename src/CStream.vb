' Holds a sample line group and named reaches over it. AddReach accepts a name only once, and only
' when CReachRegion.SetValue accepts its PI numbers; assigning a new sample line group drops every
' reach.
Imports Autodesk.AECC.Interop.Land

Friend Class CStream
    Private m_SampleLineGroup As AeccSampleLineGroup
    Public m_Reaches As New Dictionary(Of String, CReachRegion)
    Public Function AddReach(ByVal sReachName As String, ByVal lBegin As Long, ByVal lEnd As Long) As Boolean
        AddReach = False
        If Not m_Reaches.ContainsKey(sReachName) Then
            Dim oReachRegion As New CReachRegion
            If oReachRegion.SetValue(lBegin, lEnd) Then
                m_Reaches.Add(sReachName, oReachRegion)
                AddReach = True
            End If
        End If
    End Function

    Public Function RemoveReach(ByVal sReachName As String) As Boolean
        RemoveReach = m_Reaches.Remove(sReachName)
    End Function

    Public Property SampleLineGroup() As AeccSampleLineGroup
        Get
            Return m_SampleLineGroup
        End Get
        Set(ByVal Value As AeccSampleLineGroup)
            m_SampleLineGroup = Value
            ' Reaches refer to PI numbers of the old group's alignment, so they are discarded.
            m_Reaches.Clear()
        End Set
    End Property

End Class
