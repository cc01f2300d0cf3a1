Imports System.IO
Imports Autodesk.AECC.Interop.Land

Public Class ProfileListTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test and calls Dispose after it, so each test gets a
    ''' fresh form, list and pair of boxes.
    ''' </summary>
    Private ReadOnly form_ As New Form()
    Private ReadOnly list_ As New ListView With {.CheckBoxes = True}
    Private ReadOnly startBox_ As New TextBox()
    Private ReadOnly endBox_ As New TextBox()

    ''' <summary>
    ''' The control on a shown form, over the drawing, as a report form joins it.
    ''' </summary>
    Private Function Show(ByVal drawing As String) As CtrlProfileListDesignView
        Open(drawing)
        Assert.True(InitCivil3D())
        form_.Controls.AddRange({list_, startBox_, endBox_})
        ' The form is shown before the wiring, so the list and boxes already exist as created
        ' controls when the tests select rows and leave boxes.
        form_.Show()
        Dim startStation As New CtrlStationTextBox()
        Dim endStation As New CtrlStationTextBox()
        startStation.Initialize(startBox_)
        endStation.Initialize(endBox_)
        Dim profiles As New CtrlProfileListDesignView()
        profiles.Initialize(list_, startStation, endStation)
        Return profiles
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        form_.Dispose()
    End Sub

    Private Function Row(ByVal index As Integer) As String
        ' The first sub-item is the item's own text, which is empty in these rows, so each
        ' expected row begins with " | ".
        Return String.Join(" | ", list_.Items(index).SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))
    End Function

    <Fact>
    Public Sub ListsTheDesignProfilesOfSitelessAndSiteAlignmentsFirstChecked()
        Dim profiles As CtrlProfileListDesignView = Show("Creek.xml")
        Assert.Equal(2, list_.Items.Count)
        Assert.Equal(" | FG Main | finished grade | 0+50.00 | 7+21.70 | Main Creek", Row(0))
        Assert.Equal(" | FG Trib | channel bottom | 1000 | 1328.01 | Tributary", Row(1))
        Assert.Equal(1, profiles.CheckedCount)
        Assert.True(list_.Items(0).Checked)
    End Sub

    <Fact>
    Public Sub GetProfileCountCountsByTypeAndNamesTheDrawingWhenNothingMatches()
        Open("Creek.xml")
        InitCivil3D()
        Assert.Empty(Messages(Sub()
                                  Assert.Equal(2, CtrlProfileListDesignView.GetProfileCount(AeccProfileType.aeccProfileDesign))
                                  ' With no argument, every profile type is counted: the drawing
                                  ' has three profiles, two of them design profiles.
                                  Assert.Equal(3, CtrlProfileListDesignView.GetProfileCount())
                              End Sub))
        Open("NoGroups.xml")
        InitCivil3D()
        Assert.Equal({"The drawing Pond.dwg has profiles, but none of them is a design profile."},
                     Messages(Sub() Assert.Equal(0, CtrlProfileListDesignView.GetProfileCount(AeccProfileType.aeccProfileDesign))))
        Dim empty As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".xml")
        ' This drawing has no alignments and so no profiles. Units and both rounding attributes
        ' are still written because the database reads them with Enum.Parse, which throws on an
        ' empty value, while the precisions, read through Val, fall back to 0.
        File.WriteAllText(empty, "<Drawing Name=""Empty.dwg"" Units=""Metric"" CoordinateRounding=""Normal"" StationRounding=""Normal""/>")
        Open(empty)
        InitCivil3D()
        Assert.Equal({"There is no profile in the drawing Empty.dwg."},
                     Messages(Sub() Assert.Equal(0, CtrlProfileListDesignView.GetProfileCount(AeccProfileType.aeccProfileDesign))))
    End Sub

    <Fact>
    Public Sub SelectingARowFillsTheStationBoxesAndTheSelectedValues()
        Dim profiles As CtrlProfileListDesignView = Show("Creek.xml")
        ' Before any row is selected, the values are zero, the text is empty and the station
        ' string is Nothing.
        Assert.Equal(0, profiles.SelectedStationEndValue)
        Assert.Equal(0, profiles.SelectedStationEndRoundedValue)
        Assert.Equal("", profiles.SelectedStationStartText)
        Assert.Null(profiles.SelectedStationStringWithEquations(50))
        list_.Items(0).Selected = True
        Assert.Equal("0+50.00", startBox_.Text)
        Assert.Equal("7+21.70", endBox_.Text)
        ' At two decimals, 721.699 rounds to 721.70. With an increment of 100, the whole part is 7
        ' and the rest is 21.70, which gives 7+21.70.
        Assert.Equal(721.699, profiles.SelectedStationEndValue)
        Assert.Equal(721.7, profiles.SelectedStationEndRoundedValue, 6)
        Assert.Equal("7+21.70", profiles.SelectedStationEndText)
        Assert.Equal("1+50.00", profiles.SelectedStationStringWithEquations(150))
    End Sub

    <Fact>
    Public Sub AStationTypedInsideTheAlignmentGoesIntoTheRowAnythingElseIsUndone()
        Show("Creek.xml")
        list_.Items(1).Selected = True
        ' GetRawStation reads 11+00 as 11 × 100 = 1100, which lies inside this alignment, so the
        ' box rewrites it as 11+00.00 before the row takes it.
        startBox_.Text = "11+00"
        Leave(startBox_)
        Assert.Equal("11+00.00", startBox_.Text)
        Assert.Equal("11+00.00", list_.Items(1).SubItems(CtrlProfileListDesignView.INDEX_STASTART).Text)
        ' 14+00 is 1400, past the alignment's end, and "ten" does not parse, so both are replaced
        ' by the last good text and the row keeps 11+00.00.
        For Each typed As String In {"14+00", "ten"}
            startBox_.Text = typed
            Leave(startBox_)
            Assert.Equal("11+00.00", startBox_.Text)
        Next
        Assert.Equal("11+00.00", list_.Items(1).SubItems(CtrlProfileListDesignView.INDEX_STASTART).Text)
    End Sub
End Class
