Friend Class DataStreamNetwork

    Public header As New DataHeader
    Public EndPoints As New Collection
    Public Reaches As New Collection
    Public CrossSections As New Collection


    ''' <summary>
    ''' The header and the three collections are replaced with empty ones.
    ''' </summary>
    Public Sub Clear()
        header = New DataHeader
        EndPoints = New Collection
        Reaches = New Collection
        CrossSections = New Collection
    End Sub
End Class
