''' <summary>
''' One reach: stream and reach names, PI range, and point arrays.
''' </summary>
Friend Class DataReach
    Public StreamID As String
    Public ReachID As String
    Public FromPoint As Long
    Public ToPoint As Long
    Public EndPoints As New Collection
End Class
