Imports Autodesk.AECC.Interop.Land

''' <summary>
''' Wires an existing text box into a station entry of an alignment. A station typed inside the
''' alignment is shown in the alignment's station format and raises StationChanged; any other text
''' is replaced by the last good one when the box is left.
''' </summary>
Public Class CtrlStationTextBox

    Private WithEvents textBox_ As TextBox
    Private alignment_ As IAeccAlignment
    Private lastText_ As String = ""

    Public Event StationChanged As EventHandler

    Public Sub Initialize(ByVal textBox As TextBox)
        textBox_ = textBox
    End Sub

    Public ReadOnly Property Text() As String
        Get
            Return textBox_.Text
        End Get
    End Property

    ''' <summary>
    ''' Shows a station of the alignment that typed stations are then checked against.
    ''' </summary>
    Public Sub SetStation(ByVal alignment As IAeccAlignment, ByVal stationText As String)
        alignment_ = alignment
        lastText_ = stationText
        textBox_.Text = stationText
    End Sub

    Private Sub OnValidated(ByVal sender As Object, ByVal e As EventArgs) Handles textBox_.Validated
        If textBox_.Text = lastText_ Then Exit Sub
        Try
            Dim station As Double = GetRawStation(textBox_.Text, alignment_.StationIndexIncrement, Nothing)
            If station >= alignment_.StartingStation AndAlso station <= alignment_.EndingStation Then
                lastText_ = alignment_.GetStationStringWithEquations(station)
                textBox_.Text = lastText_
                RaiseEvent StationChanged(Me, EventArgs.Empty)
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        textBox_.Text = lastText_
    End Sub
End Class
