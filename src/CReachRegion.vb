''' <summary>
''' Holds a reach as a begin and end PI number. SetValue accepts them only when they differ and
''' begin is at least 1; otherwise it keeps the prior values and returns False.
''' </summary>
Friend Class CReachRegion
    Private mBeginPt As Long
    Private mEndPt As Long

    Public ReadOnly Property BeginPt() As Long
        Get
            Return mBeginPt
        End Get
    End Property

    Public ReadOnly Property EndPt() As Long
        Get
            Return mEndPt
        End Get
    End Property


    Public Function SetValue(ByVal lBeginPt As Long, ByVal lEndPt As Long) As Boolean
        If lBeginPt <> lEndPt And lBeginPt >= 1 Then
            mBeginPt = lBeginPt
            mEndPt = lEndPt
            Return True
        Else : Return False
        End If
    End Function
End Class
