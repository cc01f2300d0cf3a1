Imports Autodesk.AECC.Interop.Land

''' <summary>
''' Wires an existing list view, whose rows each carry a start and an end station of an alignment,
''' to two station boxes: selecting a row shows its stations in the boxes, and a station changed in
''' a box goes back into the selected row.
''' </summary>
Public MustInherit Class CtrlListViewWithStation

    Private WithEvents listView_ As ListView
    Private WithEvents startStationTextBox_ As CtrlStationTextBox
    Private WithEvents endStationTextBox_ As CtrlStationTextBox

    Protected ReadOnly Property WinListView() As ListView
        Get
            Return listView_
        End Get
    End Property

    Public Overridable Sub Initialize(ByVal oListView As ListView, ByVal startStationTextBox As CtrlStationTextBox, ByVal endStationTextBox As CtrlStationTextBox)
        listView_ = oListView
        startStationTextBox_ = startStationTextBox
        endStationTextBox_ = endStationTextBox
        setupListView()
    End Sub

    Protected MustOverride Sub setupListView()
    Protected MustOverride Function getAssociateAlignment(ByVal item As ListViewItem) As IAeccAlignment
    Default Protected MustOverride Property startStationText(ByVal item As ListViewItem) As String
    Protected MustOverride Property endStationText(ByVal item As ListViewItem) As String

    Private Sub OnSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles listView_.SelectedIndexChanged
        If listView_.SelectedItems.Count = 0 Then Exit Sub
        Dim item As ListViewItem = listView_.SelectedItems(0)
        Dim alignment As IAeccAlignment = getAssociateAlignment(item)
        startStationTextBox_.SetStation(alignment, startStationText(item))
        endStationTextBox_.SetStation(alignment, endStationText(item))
    End Sub

    Private Sub OnStartStationChanged(ByVal sender As Object, ByVal e As EventArgs) Handles startStationTextBox_.StationChanged
        If listView_.SelectedItems.Count > 0 Then
            startStationText(listView_.SelectedItems(0)) = startStationTextBox_.Text
        End If
    End Sub

    Private Sub OnEndStationChanged(ByVal sender As Object, ByVal e As EventArgs) Handles endStationTextBox_.StationChanged
        If listView_.SelectedItems.Count > 0 Then
            endStationText(listView_.SelectedItems(0)) = endStationTextBox_.Text
        End If
    End Sub
End Class
