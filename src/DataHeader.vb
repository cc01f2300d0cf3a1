''' <summary>
''' Report header: units, surface name and type, reach and section counts, coordinate system.
''' </summary>
Public Class DataHeader
    Public Units As String
    Public DTMType As String
    Public DTM As String
    Public NumberOfReaches As Integer
    Public NumberOfCrossSection As Integer
    Public MapProjection As String
    Public Datum As String
End Class
