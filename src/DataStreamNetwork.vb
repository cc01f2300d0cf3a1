Friend Class DataStreamNetwork

    Public header As New DataHeader
    Public EndPoints As New Collection
    Public Reaches As New Collection
    Public CrossSections As New Collection


    ''' <summary>
    ''' Header is kept; only the three collections are replaced with empty ones.
    ''' </summary>
    Public Sub Clear()
        EndPoints = New Collection
        Reaches = New Collection
        CrossSections = New Collection
    End Sub
End Class
