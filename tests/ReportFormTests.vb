Imports System.IO

''' <summary>
''' Each test opens a drawing and runs the report command through RunReport, which hands the report
''' dialog to a scenario and returns the texts of the message boxes closed along the way, in order.
''' </summary>
Public Class ReportFormTests

    ''' <summary>
    ''' Sets the name, picks the begin and end PIs by their position in the station combos, then
    ''' clicks Add as a user would, so the dialog's own checks run. An index beyond the combo's
    ''' items makes SelectedIndex throw.
    ''' </summary>
    Private Shared Sub AddReach(ByVal form As Form, ByVal name As String, ByVal beginIndex As Integer, ByVal endIndex As Integer)
        Find(Of TextBox)(form, "TextBox_Name").Text = name
        Find(Of ComboBox)(form, "Combo_BeginPt").SelectedIndex = beginIndex
        Find(Of ComboBox)(form, "Combo_EndPt").SelectedIndex = endIndex
        Find(Of Button)(form, "Button_AddLink").PerformClick()
    End Sub

    ''' <summary>
    ''' Joins each row's subitems with single spaces, so a reach reads as name, begin and end
    ''' station, as in "R1 0+00.00 7+21.70".
    ''' </summary>
    Private Shared Function Rows(ByVal form As Form) As String()
        Return Find(Of ListView)(form, "ListView_Reachs").Items.Cast(Of ListViewItem)().Select(
            Function(item) String.Join(" ", item.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
    End Function

    ''' <summary>
    ''' The sample drawing with one text of it replaced.
    ''' </summary>
    Private Shared Function Drawing(ByVal text As String, ByVal replacement As String) As String
        ' A new name per call keeps tests from sharing files. Replace changes every occurrence of
        ' the text, and a text not found leaves the copy equal to Creek.xml.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".xml")
        File.WriteAllText(path, File.ReadAllText("Creek.xml").Replace(text, replacement))
        Return path
    End Function

    ''' <summary>
    ''' Creates the report of reach R1 over every PI of the drawing's first alignment; afterCreate
    ''' then works the dialog. Returns the report's path, and the messages shown.
    ''' </summary>
    Private Shared Function Report(ByVal drawing As String, Optional ByVal afterCreate As Action(Of Form) = Nothing, Optional ByRef messages As List(Of String) = Nothing) As String
        ' The path is new per call, so a file there can only have come from this report.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".geo")
        messages = RunReport(drawing,
            Sub(form)
                ' Positions 0 and 4 span the reach from 0+00.00 to 7+21.70 on Creek's first group.
                AddReach(form, "R1", 0, 4)
                Find(Of TextBox)(form, "TextBox_SaveReport").Text = path
                Find(Of Button)(form, "Button_CreateReport").PerformClick()
                ' Runs after the click, so it sees the dialog as creating left it.
                If afterCreate IsNot Nothing Then afterCreate(form)
            End Sub)
        Return path
    End Function

    <Fact>
    Public Sub ChoosingAnAlignmentRefillsTheGroupAndStationCombos()
        ' Each alignment holds a group named SL-Main; each group keeps its own reaches.
        RunReport(Drawing("SL-Trib", "SL-Main"),
            Sub(form)
                AddReach(form, "R1", 0, 4)
                ' Reaches belong to the group they were added in, so the new alignment's group
                ' starts with no rows.
                Find(Of ComboBox)(form, "Combo_Align").SelectedItem = "Tributary"
                Assert.Equal({"SL-Main"}, Find(Of ComboBox)(form, "Combo_LineGroup").Items.Cast(Of String)())
                Assert.Empty(Rows(form))
                Dim begins As ComboBox = Find(Of ComboBox)(form, "Combo_BeginPt")
                Assert.Equal({"10+00.00", "11+11.80", "12+23.61", "13+28.01"}, begins.Items.Cast(Of String)())
                Assert.Equal(0, begins.SelectedIndex)
                ' The end combo defaults to the last PI, index 3 of the four stations.
                Assert.Equal(3, Find(Of ComboBox)(form, "Combo_EndPt").SelectedIndex)
            End Sub)
    End Sub

    <Fact>
    Public Sub AReachKeepsItsPIStationsAfterSwitchingGroupsAndBack()
        RunReport("Creek.xml",
            Sub(form)
                ' Positions 1 and 3 give the stations 2+00.00 and 5+41.42 checked below.
                AddReach(form, "Upper", 1, 3)
                Dim groups As ComboBox = Find(Of ComboBox)(form, "Combo_LineGroup")
                groups.SelectedItem = "SL-Upper"
                Assert.Empty(Rows(form))
                ' The reach comes back with the stations it was added with.
                groups.SelectedItem = "SL-Main"
                Assert.Equal({"Upper 2+00.00 5+41.42"}, Rows(form))
            End Sub)
    End Sub

    <Fact>
    Public Sub AReachNeedsANameAUniqueNameAndTwoDifferentPIs()
        Dim messages As List(Of String) = RunReport("Creek.xml",
            Sub(form)
                ' Add stays disabled until a name is given.
                Assert.False(Find(Of Button)(form, "Button_AddLink").Enabled)
                AddReach(form, "R1", 0, 4)
                ' A name already in the list is refused with an error message.
                AddReach(form, "R1", 1, 2)
                ' Begin and end at the same PI are refused too, so the two failed adds give two
                ' messages and only the first row remains.
                AddReach(form, "R2", 2, 2)
                Assert.Equal({"R1 0+00.00 7+21.70"}, Rows(form))
            End Sub)
        Assert.Equal({Text("HECRAS_Msg_AddErr"), Text("HECRAS_Msg_AddErr")}, messages)
    End Sub

    <Fact>
    Public Sub DeletingTheSelectedReachesLeavesNoneToReport()
        Dim messages As List(Of String) = RunReport("Creek.xml",
            Sub(form)
                AddReach(form, "R1", 0, 1)
                AddReach(form, "R2", 1, 2)
                Dim list As ListView = Find(Of ListView)(form, "ListView_Reachs")
                ' Delete acts on the selected rows only.
                list.Items(0).Selected = True
                Find(Of Button)(form, "Button_Delete").PerformClick()
                Assert.Equal({"R2 2+00.00 3+41.42"}, Rows(form))
                list.Items(0).Selected = True
                Find(Of Button)(form, "Button_Delete").PerformClick()
                ' With the list empty, Delete is disabled.
                Assert.False(Find(Of Button)(form, "Button_Delete").Enabled)
                ' Creating with no reach shows the no-reach message and writes nothing.
                Find(Of Button)(form, "Button_CreateReport").PerformClick()
            End Sub)
        Assert.Equal({Text("HECRAS_Msg_NoReach")}, messages)
    End Sub

    <Fact>
    Public Sub TheSaveButtonSetsWhereTheReportIsWritten()
        ' An empty folder, so that the save dialog has little to list.
        Dim folder As String = Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
        ' The closer timer types SaveAs into any save dialog, so it must be set before the command
        ' runs.
        SaveAs = IO.Path.Combine(folder, "creek.geo")
        RunReport("Creek.xml",
            Sub(form)
                ' This text is replaced by what the save dialog returns.
                Find(Of TextBox)(form, "TextBox_SaveReport").Text = IO.Path.Combine(folder, "first.geo")
                Find(Of Button)(form, "Button_Save").PerformClick()
                Assert.Equal(SaveAs, Find(Of TextBox)(form, "TextBox_SaveReport").Text)
                AddReach(form, "R1", 0, 1)
                Find(Of Button)(form, "Button_CreateReport").PerformClick()
            End Sub)
        ' The report goes to the path chosen in the dialog, not the one first typed.
        Assert.Contains("REACH ID: R1", File.ReadAllText(SaveAs))
    End Sub

    <Fact>
    Public Sub CreateWritesTheGeometryFileAndFillsTheProgressBar()
        Dim path As String = Report("Creek.xml",
            Sub(form)
                Dim bar As ProgressBar = Find(Of ProgressBar)(form, "ProgressBar_Creating")
                ' A bar at its Maximum shows that creating ran to the end.
                Assert.Equal(bar.Maximum, bar.Value)
                Find(Of Button)(form, "Button_Done").PerformClick()
                Assert.False(form.Visible)
            End Sub)
        ' Lines are trimmed so that the file's indentation does not affect the matches.
        Dim lines As String() = File.ReadAllLines(path).Select(Function(line) line.Trim()).ToArray()
        For Each line As String In {"UNITS: ENGLISH", "DTM TYPE: TIN", "DTM: EG", "NUMBER OF REACHES: 1.00",
                                    "NUMBER OF CROSS-SECTIONS: 6.00", "MAP PROJECTION: UTM83-17", "DATUM: NAD83",
                                    "ENDPOINT: 100.000, 100.000, 97.667, 1.00", "ENDPOINT: 700.000, 350.000, 88.417, 5.00",
                                    "STREAM ID: Main Creek", "FROM POINT: 1.00", "TO POINT: 5.00",
                                    "400.000, 200.000, 89.333, 3+41.42"}
            Assert.Contains(line, lines)
        Next
        ' After station 0+50.00 come seven lines: the cut line header, five points at x 150
        ' stepping y down by 15 from 130 to 70, and a blank line.
        Dim station As Integer = Array.IndexOf(lines, "STATION: 0+50.00")
        Assert.Equal({"CUT LINE:", "150.000, 130.000", "150.000, 115.000", "150.000, 100.000", "150.000, 85.000", "150.000, 70.000", ""},
                     lines.Skip(station + 1).Take(7))
        ' Station 1+50.00 is written only once.
        Assert.DoesNotContain("STATION: 1+50.00", lines.Skip(Array.IndexOf(lines, "STATION: 1+50.00") + 1))
    End Sub

    <Fact>
    Public Sub CoordinatesFollowTheDrawingsPrecisionAndRounding()
        ' With 1 place and truncation, 97.667 becomes 97.6 rather than 97.7, and 100.000 becomes
        ' 100.0.
        Dim path As String = Report(Drawing("CoordinatePrecision=""3"" CoordinateRounding=""Normal""", "CoordinatePrecision=""1"" CoordinateRounding=""Truncate"""))
        Assert.Contains("ENDPOINT: 100.0, 100.0, 97.6, 1.00", File.ReadAllText(path))
    End Sub

    <Fact>
    Public Sub WithoutATinSampledOnlyTheElevationsAndTheSurfaceStayEmpty()
        ' A report over the TIN first, of which the next report keeps nothing.
        Report("Creek.xml")
        ' With the group listing no surface, elevations are left blank between the commas, and the
        ' DTM lines have no value.
        Dim path As String = Report(Drawing("<SampleLineGroup Name=""SL-Main"" Surfaces=""EG"">", "<SampleLineGroup Name=""SL-Main"" Surfaces="""">"))
        Dim lines As String() = File.ReadAllLines(path).Select(Function(line) line.Trim()).ToArray()
        For Each line As String In {"DTM TYPE:", "DTM:", "NUMBER OF REACHES: 1.00", "NUMBER OF CROSS-SECTIONS: 6.00", "MAP PROJECTION: UTM83-17",
                                    "DATUM: NAD83", "ENDPOINT: 100.000, 100.000, , 1.00", "REACH ID: R1", "400.000, 200.000, , 3+41.42"}
            Assert.Contains(line, lines)
        Next
    End Sub

    <Fact>
    Public Sub APointOffTheSurfaceWritesNoReportAndSaysSo()
        Dim messages As List(Of String) = Nothing
        ' This moves the PI at 700, 350, the reach's end, to y 650.
        Dim path As String = Report(Drawing("<PI X=""700"" Y=""350""/>", "<PI X=""700"" Y=""650""/>"), messages:=messages)
        Assert.Equal({Text("HECRAS_Msg_ExtractErr")}, messages)
        ' A failed extraction leaves no file at the new path.
        Assert.False(File.Exists(path))
    End Sub

    <Fact>
    Public Sub ADrawingWithoutSampleLineGroupsOpensNoDialog()
        ' If a dialog did open, the driver timer would call the absent scenario, and the resulting
        ' error would be rethrown from RunReport.
        Assert.Equal({Text("HECRAS_Msg_NoAlignment")}, RunReport("NoGroups.xml"))
    End Sub

    <Fact>
    Public Sub WithNoDrawingOpenTheReportShowsTheInitError()
        ' Nothing makes Open close the drawing before the command runs.
        Assert.Equal({Text("AlignSta_Msg_InitErr")}, RunReport(Nothing))
    End Sub
End Class
