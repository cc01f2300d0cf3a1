''' <summary>
''' One cross section: stream, reach, station text and cut-line coordinate arrays.
''' </summary>
Friend Class DataSection
    Public StreamID As String
    Public ReachID As String
    Public Station As String
    Public CutLines As New Collection
End Class
