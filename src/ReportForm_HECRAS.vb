' Builds a HEC-RAS geometry text report from the drawing's sample line groups. On load, every
' alignment that has sample line groups is cached by name in a sorted shared dictionary, and each
' of its groups is cached as a CStream under a key made from the alignment and group names. The
' user picks an alignment and a group, then defines named reaches between two PI stations; each
' reach is stored on that group's CStream and shown in the list. Creating the report runs
' HECRAS_ExtractData on the selected stream and writes the header, the stream network and the
' cross sections to a text file through the shared writer field, then opens that file in Notepad.
' HECRAS_RunReport is the entry point: it initializes Civil 3D and shows the dialog only when at
' least one sample line group exists.
Imports acgi = Autodesk.AutoCAD.Interop.Common
Imports acge = Autodesk.AutoCAD.Interop
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC
Imports Autodesk.AutoCAD.Interop
Imports IO = System.IO


''' <summary>
''' Form used to setup report.
''' </summary>
Partial Public Class ReportForm_HECRAS

    ' m_Alignments uses as a cache to store alignments within current drawing.
    Private Shared m_Alignments As New SortedDictionary(Of String, CAlignmentPIs)

    'Dictionary of streams, keyed by StreamKey. Using the dictionary as a cache
    Private m_Streams As New Dictionary(Of String, CStream)

    ' FileWriter is used to write report
    Private m_FileWriter As IO.StreamWriter

    ''' <summary>
    ''' Column positions that match the order InitListView adds the list columns: name, then begin
    ''' station, then end station. The last index equals the end index.
    ''' </summary>
    Private Const nNameIndex As Integer = 0
    Private Const nBeginPtIndex As Integer = 1
    Private Const nEndPtIndex As Integer = 2
    Private Const nLastIndex As Integer = 2

    Private ctlProgressBar As CtrlProgressBar
    Private ctlSavePath As CtrlSaveFileEx

    ''' <summary>
    ''' Reading a key that is not in the cache raises an exception inside the dictionary. That
    ''' exception is caught here, so callers get Nothing instead.
    ''' </summary>
    Public Shared ReadOnly Property Alignment(ByVal key As String) As CAlignmentPIs
        Get
            'try to retrieve the specified alignment from the collection,
            'which may not be there
            Try
                Alignment = m_Alignments(key)
            Catch ex As Exception
                Alignment = Nothing
            End Try
        End Get
    End Property

    Public Shared Sub HECRAS_RunReport()
        On Error Resume Next
        ' When Civil 3D cannot be initialized, the user sees an init error and no form is created.
        If InitCivil3D() = False Then
            ACADMsgBox(My.Resources.LocalizedStrings.AlignSta_Msg_InitErr, My.Resources.LocalizedStrings.Report_InitError)
            Exit Sub
        End If

        On Error Resume Next
        Err.Clear()
        Dim frmReport As New ReportForm_HECRAS
        ' If constructing the form raised an error, On Error Resume Next has recorded it in Err,
        ' and the sub returns quietly without showing anything.
        If Err.Number Then Exit Sub

        ' The dialog is shown modally only when ReadyToOpen has found at least one sample line
        ' group. Otherwise the user has already been told, and the form is closed unshown.
        If frmReport.ReadyToOpen() Then
            frmReport.ShowDialog()
        Else
            frmReport.Close()
        End If
        frmReport = Nothing
    End Sub

    ''' <summary>
    ''' Check to see if there are enough data to open form.
    ''' </summary>
    ''' <returns>True if data is ready to open form.</returns>
    ''' <remarks>Otherwise show information message to user</remarks>
    Private Function ReadyToOpen() As Boolean
        ' Counts sample line groups across siteless alignments and across the alignments in every
        ' site. For example, siteless alignments with 0 and 3 groups give a count of 3, so the
        ' form is ready. Any exception while walking the drawing counts as not ready, and the
        ' message is shown once at the end.
        ReadyToOpen = True
        Try
            Dim alignment As AeccAlignment
            Dim site As AeccSite
            Dim align As AeccAlignment
            Dim count As Long = 0
            For Each alignment In AeccDoc.AlignmentsSiteless
                count += alignment.SampleLineGroups.Count
            Next

            For Each site In AeccDb.Sites
                For Each align In site.Alignments
                    count += align.SampleLineGroups.Count
                Next
            Next

            If count < 1 Then
                ReadyToOpen = False
            End If
        Catch ex As Exception
            ReadyToOpen = False
        End Try

        If ReadyToOpen = False Then
            ACADMsgBox(My.Resources.LocalizedStrings.HECRAS_Msg_NoAlignment)
        End If
    End Function

    Private Sub ReportForm_HECRAS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Both caches are rebuilt from the drawing each time the form loads, so stale entries from
        ' an earlier dialog do not survive in the shared alignment cache.
        m_Alignments.Clear()
        m_Streams.Clear()

        Dim alignment As AeccAlignment
        Dim site As AeccSite
        Dim align As AeccAlignment
        Dim sdata As CAlignmentPIs
        Dim sline As AeccSampleLineGroup
        Dim stream As CStream

        'Load all alignments for displaying to the combo box
        For Each alignment In AeccDoc.AlignmentsSiteless
            ' Only alignments with at least one group are cached. Siteless alignments are read
            ' first, so if a site alignment has the same name, it is skipped by the ContainsKey
            ' check in the next loop.
            If (alignment.SampleLineGroups.Count > 0) AndAlso (m_Alignments.ContainsKey(alignment.Name) = False) Then
                sdata = New CAlignmentPIs()
                sdata.Alignment = alignment
                m_Alignments.Add(alignment.Name, sdata)
                'Get sample lines within alignment and add to m_Streams
                For Each sline In alignment.SampleLineGroups
                    stream = New CStream
                    stream.SampleLineGroup = sline
                    ' Groups are keyed by alignment and group name, since another alignment
                    ' may hold a group of the same name.
                    m_Streams.Add(StreamKey(alignment.Name, sline.Name), stream)
                Next
            End If
        Next

        ' Site alignments follow the same rules. Group names must be unique within one alignment,
        ' because Dictionary.Add raises on a repeated StreamKey.
        For Each site In AeccDb.Sites
            For Each align In site.Alignments
                If (align.SampleLineGroups.Count > 0) AndAlso (m_Alignments.ContainsKey(align.Name) = False) Then
                    sdata = New CAlignmentPIs()
                    sdata.Alignment = align
                    m_Alignments.Add(align.Name, sdata)
                    For Each sline In align.SampleLineGroups
                        stream = New CStream
                        stream.SampleLineGroup = sline
                        m_Streams.Add(StreamKey(align.Name, sline.Name), stream)
                    Next
                End If
            Next
        Next

        Dim name As String
        For Each name In m_Alignments.Keys
            Combo_Align.Items.Add(name)
        Next

        ' Selecting the first alignment raises Combo_Align_SelectedIndexChanged, which fills the
        ' group and PI station combos. This relies on ReadyToOpen having found at least one group,
        ' so that the combo is not empty.
        Combo_Align.SelectedIndex = 0

        'disable the point combo boxes and the add button
        Combo_BeginPt.Enabled = False
        Combo_EndPt.Enabled = False
        Button_AddLink.Enabled = False

        Dim img As Bitmap
        img = My.Resources.AddButton
        ' White pixels of the button bitmaps are made transparent so the button background shows
        ' through.
        img.MakeTransparent(Color.White)
        Button_AddLink.Image = img
        Button_AddLink.ImageAlign = ContentAlignment.MiddleCenter

        img = My.Resources.Delete
        img.MakeTransparent(Color.White)
        Button_Delete.Image = img
        Button_Delete.ImageAlign = ContentAlignment.MiddleCenter

        InitListView()
        InitReportSettings()
        'Create a new progress bar object
        ctlProgressBar = New CtrlProgressBar()
        ' The progress bar wraps the form's bar and group box. It is started and stepped later by
        ' WriteReportContent.
        ctlProgressBar.Initialize(ProgressBar_Creating, GroupBox_Progress)
    End Sub

    Private Sub InitReportSettings()
        ctlSavePath = New CtrlSaveFileEx()
        ctlSavePath.Initialize(TextBox_SaveReport, Button_Save)
        ' The default output is HEC-RAS.geo in the folder named by the TEMP environment variable,
        ' and the user can change it through the save control.
        ctlSavePath.SavePath = Environ("temp") & "\HEC-RAS.geo"
        ctlSavePath.SaveDialogDefaultExt = "geo"
        ctlSavePath.SaveDialogTitle = My.Resources.LocalizedStrings.HECRAS_Form_SelectFile
    End Sub

    ''' <summary>
    ''' Initial List View used to show reaches
    ''' </summary>
    ''' 
    Private Sub InitListView()
        Button_Delete.Enabled = False
        ListView_Reachs.View = Windows.Forms.View.Details
        ListView_Reachs.Columns.Add(My.Resources.LocalizedStrings.HECRAS_Form_ColumnTitle_Name, 100, HorizontalAlignment.Left)
        ListView_Reachs.Columns.Add(My.Resources.LocalizedStrings.HECRAS_Form_ColumnTitle_BeginPt, 140, HorizontalAlignment.Left)
        ListView_Reachs.Columns.Add(My.Resources.LocalizedStrings.HECRAS_Form_ColumnTitle_EndPt, 140, HorizontalAlignment.Left)
    End Sub

    ''' <summary>
    ''' Works on the group currently selected in the two combos. Each selected row's first-column
    ''' text is the reach name that RemoveReach receives.
    ''' </summary>
    Private Sub Button_Delete_Click() Handles Button_Delete.Click
        If m_Streams.ContainsKey(StreamKey(Combo_Align.Text, Combo_LineGroup.Text)) = False Then
            Exit Sub
        End If
        Dim stream As CStream = m_Streams.Item(StreamKey(Combo_Align.Text, Combo_LineGroup.Text))
        Dim item As ListViewItem
        For Each item In ListView_Reachs.SelectedItems
            stream.RemoveReach(item.Text)
            item.Remove()
        Next

        ' Delete is only enabled while the list holds reaches.
        If ListView_Reachs.Items.Count = 0 Then
            Button_Delete.Enabled = False
        End If
    End Sub

    Private Sub Button_AddLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_AddLink.Click
        If m_Streams.ContainsKey(StreamKey(Combo_Align.Text, Combo_LineGroup.Text)) = False Then
            Exit Sub
        End If
        Dim stream As CStream = m_Streams.Item(StreamKey(Combo_Align.Text, Combo_LineGroup.Text))
        ' The PI combos list PIs 1 to PICounts in order, so a combo index plus one is the PI
        ' number. For example, selecting the third station gives index 2 and point 3.
        Dim fromPoint As Long = Combo_BeginPt.SelectedIndex + 1
        Dim toPoint As Long = Combo_EndPt.SelectedIndex + 1
        ' A row is added to the list only when the stream accepts the reach. The row shows station
        ' strings, while the stream keeps the PI numbers.
        Dim ret As Boolean = stream.AddReach(TextBox_Name.Text, fromPoint, toPoint)

        If ret = True Then
            Dim item As ListViewItem = ListView_Reachs.Items.Add(TextBox_Name.Text)
            item.SubItems.Add(Combo_BeginPt.Text)
            item.SubItems.Add(Combo_EndPt.Text)
            Button_Delete.Enabled = True
        Else
            ACADMsgBox(My.Resources.LocalizedStrings.HECRAS_Msg_AddErr)
        End If

    End Sub

    Private Sub Combo_LineGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Combo_LineGroup.SelectedIndexChanged
        ' Clearing the name also disables the point combos and the add button through
        ' TextBox_Name_TextChanged.
        TextBox_Name.Text = ""
        If m_Streams.ContainsKey(StreamKey(Combo_Align.Text, Combo_LineGroup.Text)) = False Then
            Exit Sub
        End If
        Dim stream As CStream = m_Streams.Item(StreamKey(Combo_Align.Text, Combo_LineGroup.Text))

        ' The group's parent alignment formats the stations of the reach's PIs, including station
        ' equations.
        Dim alignment As AeccAlignment = stream.SampleLineGroup.Parent

        ' The list is rebuilt from the newly selected group's stored reaches, so switching groups
        ' shows that group's own reaches. Each reach's PI numbers are turned back into station
        ' strings through the parent alignment's cached CAlignmentPIs.
        ListView_Reachs.Items.Clear()

        For Each reachName As String In stream.m_Reaches.Keys
            Dim reach As CReachRegion = stream.m_Reaches.Item(reachName)
            Dim item As ListViewItem = ListView_Reachs.Items.Add(reachName)
            item.SubItems.Add(alignment.GetStationStringWithEquations(m_Alignments(alignment.Name).GetStationByNum(reach.BeginPt)))
            item.SubItems.Add(alignment.GetStationStringWithEquations(m_Alignments(alignment.Name).GetStationByNum(reach.EndPt)))
        Next
    End Sub

    Private Sub Combo_Align_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Combo_Align.SelectedIndexChanged
        ' Combo_Align only holds names taken from m_Alignments, so this lookup finds its entry.
        Dim alignment As AeccAlignment = m_Alignments.Item(Combo_Align.Text).Alignment

        Combo_LineGroup.Items.Clear()
        ' A sorted dictionary lists group names alphabetically. A repeated group name would make
        ' Add raise here.
        Dim sLines As New SortedDictionary(Of String, String)
        Dim sline As AeccSampleLineGroup
        For Each sline In alignment.SampleLineGroups
            sLines.Add(sline.Name, sline.Name)
        Next
        Dim name As String
        For Each name In sLines.Values
            Combo_LineGroup.Items.Add(name)
        Next

        If Combo_LineGroup.Items.Count > 0 Then
            ' Selecting the first group raises Combo_LineGroup_SelectedIndexChanged, which resets
            ' the name box and reloads the reach list for the new alignment and group.
            Combo_LineGroup.SelectedIndex = 0
        End If

        Combo_BeginPt.Items.Clear()
        Combo_EndPt.Items.Clear()

        Dim sdata As CAlignmentPIs = m_Alignments.Item(Combo_Align.Text)
        Dim i As Long

        ' Both combos get the same stations for PIs 1 to PICounts. Begin defaults to the first PI
        ' and end to the last; for example, with 4 PIs, begin is index 0 (PI 1) and end is index 3
        ' (PI 4).
        For i = 1 To sdata.PICounts
            Combo_BeginPt.Items.Add(alignment.GetStationStringWithEquations(sdata.GetStationByNum(i)))
            Combo_EndPt.Items.Add(alignment.GetStationStringWithEquations(sdata.GetStationByNum(i)))
        Next
        If Combo_BeginPt.Items.Count > 0 Then
            Combo_BeginPt.SelectedIndex = 0
        End If
        If Combo_EndPt.Items.Count > 0 Then
            Combo_EndPt.SelectedIndex = Combo_EndPt.Items.Count - 1
        End If

    End Sub

    Private Sub Button_Done_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Done.Click
        Me.Close()
    End Sub

    Private Sub Button_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Help.Click
        openHelp()
    End Sub

    Private Sub ReportForm_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        openHelp()
    End Sub

    ''' <summary>
    ''' A reach can only be added once it has a non-empty name.
    ''' </summary>
    Private Sub TextBox_Name_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Name.TextChanged
        If TextBox_Name.Text <> "" Then
            Combo_BeginPt.Enabled = True
            Combo_EndPt.Enabled = True
            Button_AddLink.Enabled = True
        Else
            Combo_BeginPt.Enabled = False
            Combo_EndPt.Enabled = False
            Button_AddLink.Enabled = False
        End If
    End Sub

    Private Sub Button_CreateReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_CreateReport.Click
        ' The list shows the selected group's reaches, so a report needs at least one reach on
        ' that group.
        If ListView_Reachs.Items.Count = 0 Then
            ACADMsgBox(My.Resources.LocalizedStrings.HECRAS_Msg_NoReach)
            Exit Sub
        End If
        If WriteReport() = False Then
            ACADMsgBox(My.Resources.LocalizedStrings.HECRAS_Msg_ExtractErr)
            Exit Sub
        End If
        ' The path is wrapped in quotes so Notepad opens it even when it contains spaces.
        Shell("notepad.exe """ & ctlSavePath.SavePath & """", AppWinStyle.NormalFocus)
    End Sub

    ''' <summary>
    ''' Runs the extract through WriteReportContent, between a title and date line and a completion
    ''' line. False when the data could not be read; the file is then deleted.
    ''' </summary>
    Private Function WriteReport() As Boolean
        ' Passing False overwrites any existing file. ASCII encoding turns characters outside
        ' ASCII into question marks.
        m_FileWriter = My.Computer.FileSystem.OpenTextFileWriter(ctlSavePath.SavePath, False, System.Text.Encoding.ASCII)
        m_FileWriter.WriteLine(My.Resources.LocalizedStrings.HECRAS_Txt_Report)
        m_FileWriter.WriteLine(String.Format(My.Resources.LocalizedStrings.Common_Html_Date, Date.Now.ToShortDateString))

        ' The completion line is written and the file closed even when extraction fails; only
        ' after that is the failed file deleted.
        WriteReport = WriteReportContent()

        m_FileWriter.WriteLine(My.Resources.LocalizedStrings.HECRAS_Txt_Complete & Date.Now.ToString)
        m_FileWriter.Close()
        If WriteReport = False Then IO.File.Delete(ctlSavePath.SavePath)
    End Function

    ''' <summary>
    ''' Writes the header, the stream network with end points and reaches, and then the cross
    ''' sections, stepping the progress bar per written point. False, with nothing written, when
    ''' the selected group is not in the cache or its data could not be read.
    ''' </summary>
    Private Function WriteReportContent() As Boolean
        ' With On Error Resume Next, a runtime error while writing moves on to the next statement.
        ' False is returned only through the two explicit checks below.
        On Error Resume Next

        If m_Streams.ContainsKey(StreamKey(Combo_Align.Text, Combo_LineGroup.Text)) = False Then Return False
        Dim stream As CStream = m_Streams.Item(StreamKey(Combo_Align.Text, Combo_LineGroup.Text))

        ' The extra step covers the PerformStep that follows. For example, a StepCount of 50 gives
        ' CInt(50 * 1.2 + 1) = 61 steps.
        ctlProgressBar.ProgressBegin(CInt(HECRAS_ExtractData.StepCount(stream) * 1.2 + 1))
        ctlProgressBar.PerformStep()

        ' ExtractData fills HECRAS_ExtractData.DataToReport, which everything below reads, and it
        ' receives the progress bar.
        If HECRAS_ExtractData.ExtractData(stream, ctlProgressBar.ProgressBar) = False Then Return False

        WriteBlankLine(2)

        m_FileWriter.WriteLine(My.Resources.LocalizedStrings.HECRAS_Txt_BeginHeader)

        WriteBlankLine(1)

        ' These are three indent levels. WriteLineWithSpaces adds one more space than it is given,
        ' so lines start after 8, 14 or 20 spaces.
        Dim l0 As Integer = 7
        Dim l1 As Integer = l0 + 6
        Dim l2 As Integer = l1 + 6

        Dim header As DataHeader = HECRAS_ExtractData.DataToReport.header

        WriteLineWithSpaces(l0, My.Resources.LocalizedStrings.HECRAS_Txt_Units & " " & header.Units)
        WriteLineWithSpaces(l0, My.Resources.LocalizedStrings.HECRAS_Txt_DtmType & " " & header.DTMType)
        WriteLineWithSpaces(l0, My.Resources.LocalizedStrings.HECRAS_Txt_Dtm & " " & header.DTM)

        ' "N" formats with group separators and the culture's default decimals; for example, 3
        ' becomes 3.00 under en-US.
        WriteLineWithSpaces(l0, My.Resources.LocalizedStrings.HECRAS_Txt_ReachNum & " " & header.NumberOfReaches.ToString("N"))
        WriteLineWithSpaces(l0, My.Resources.LocalizedStrings.HECRAS_Txt_SectionNum & " " & header.NumberOfCrossSection.ToString("N"))

        WriteLineWithSpaces(l0, My.Resources.LocalizedStrings.HECRAS_Txt_MapProj & " " & header.MapProjection)
        WriteLineWithSpaces(l0, My.Resources.LocalizedStrings.HECRAS_Txt_Datum & " " & header.Datum)

        WriteBlankLine(1)

        m_FileWriter.WriteLine(My.Resources.LocalizedStrings.HECRAS_Txt_EndHeader)

        WriteBlankLine(2)

        m_FileWriter.WriteLine(My.Resources.LocalizedStrings.HECRAS_Txt_BeginStream)

        WriteBlankLine(1)

        ' These VB Collections are 1-based. Each point element is indexed by the
        ' HECRAS_ExtractData field constants for easting, northing, elevation, ID and station.
        Dim endPts As Collection = HECRAS_ExtractData.DataToReport.EndPoints

        Dim endP As Object
        Dim index As Long
        Dim endStr As String
        Dim reaches As Collection = HECRAS_ExtractData.DataToReport.Reaches

        ' One progress step is taken per end point here, and likewise per centre line point and
        ' per cut line point below.
        For index = 1 To endPts.Count
            endP = endPts(index)
            endStr = String.Format(My.Resources.LocalizedStrings.HECRAS_Txt_EndPoint, endP(HECRAS_ExtractData.nEasting), _
                endP(HECRAS_ExtractData.nNorthing), endP(HECRAS_ExtractData.nElevation), endP(HECRAS_ExtractData.nID))
            WriteLineWithSpaces(l0, endStr)
            ctlProgressBar.PerformStep()

        Next


        Dim reachIndex As Long
        Dim reach As DataReach

        ' Each reach block writes its IDs and end point numbers, then its centre line points at
        ' the deepest indent, and closes with an End line at the middle indent.
        For reachIndex = 1 To reaches.Count
            reach = reaches(reachIndex)
            WriteBlankLine(1)
            WriteLineWithSpaces(l0, My.Resources.LocalizedStrings.HECRAS_Txt_Reach)
            WriteLineWithSpaces(l1, My.Resources.LocalizedStrings.HECRAS_Txt_StreamID & " " & reach.StreamID)
            WriteLineWithSpaces(l1, My.Resources.LocalizedStrings.HECRAS_Txt_ReachID & " " & reach.ReachID)
            WriteLineWithSpaces(l1, My.Resources.LocalizedStrings.HECRAS_Txt_FromPt & " " & reach.FromPoint.ToString("N"))
            WriteLineWithSpaces(l1, My.Resources.LocalizedStrings.HECRAS_Txt_ToPt & " " & reach.ToPoint.ToString("N"))
            WriteLineWithSpaces(l1, My.Resources.LocalizedStrings.HECRAS_Txt_CenterLine)

            Dim ctlPtsIndex As Long
            Dim ctlPt As Object
            Dim ctlPtStr As String
            For ctlPtsIndex = 1 To reach.EndPoints.Count
                ctlPt = reach.EndPoints(ctlPtsIndex)
                ctlPtStr = String.Format(My.Resources.LocalizedStrings.HECRAS_Txt_CenterLine_Value, ctlPt(HECRAS_ExtractData.nEasting), _
                    ctlPt(HECRAS_ExtractData.nNorthing), ctlPt(HECRAS_ExtractData.nElevation), ctlPt(HECRAS_ExtractData.nStation))
                WriteLineWithSpaces(l2, ctlPtStr)
                ctlProgressBar.PerformStep()

            Next

            WriteLineWithSpaces(l1, My.Resources.LocalizedStrings.HECRAS_Txt_End)
        Next

        WriteBlankLine(1)

        m_FileWriter.WriteLine(My.Resources.LocalizedStrings.HECRAS_Txt_EndStream)

        WriteBlankLine(2)

        m_FileWriter.WriteLine(My.Resources.LocalizedStrings.HECRAS_Txt_BeginCross)

        Dim crossSecs As Collection = HECRAS_ExtractData.DataToReport.CrossSections
        Dim crossSecIndex As Integer
        Dim crossSec As DataSection

        ' Each cross section writes its stream and reach IDs and its station, then its cut line
        ' points as easting and northing only.
        For crossSecIndex = 1 To crossSecs.Count
            crossSec = crossSecs(crossSecIndex)

            WriteBlankLine(1)
            WriteLineWithSpaces(l0, My.Resources.LocalizedStrings.HECRAS_Txt_CrossSection)
            WriteLineWithSpaces(l1, My.Resources.LocalizedStrings.HECRAS_Txt_StreamID & " " & crossSec.StreamID)
            WriteLineWithSpaces(l1, My.Resources.LocalizedStrings.HECRAS_Txt_ReachID & " " & crossSec.ReachID)
            WriteLineWithSpaces(l1, My.Resources.LocalizedStrings.HECRAS_Txt_Station & " " & crossSec.Station)
            WriteLineWithSpaces(l1, My.Resources.LocalizedStrings.HECRAS_Txt_CutLine)

            Dim ctlItemIndex As Integer
            Dim ctlItem As Object
            Dim ctlItemStr As String
            For ctlItemIndex = 1 To crossSec.CutLines.Count
                ctlItem = crossSec.CutLines(ctlItemIndex)
                ctlItemStr = String.Format(My.Resources.LocalizedStrings.HECRAS_Txt_CutLine_Value, ctlItem(HECRAS_ExtractData.nEasting), _
                    ctlItem(HECRAS_ExtractData.nNorthing))
                WriteLineWithSpaces(l2, ctlItemStr)
                ctlProgressBar.PerformStep()

            Next


        Next

        WriteBlankLine(1)

        m_FileWriter.WriteLine(My.Resources.LocalizedStrings.HECRAS_Txt_EndCross)

        WriteBlankLine(1)

        ' The bar is closed here on the success path; the early False returns leave it as it is.
        ctlProgressBar.ProgressEnd()
        Return True
    End Function

    ''' <summary>
    ''' Writes num newlines in a row; a num of zero or less writes nothing.
    ''' </summary>
    Private Sub WriteBlankLine(ByVal num As Long)
        Dim index As Long
        For index = 1 To num
            m_FileWriter.Write(m_FileWriter.NewLine)
        Next
    End Sub

    ''' <summary>
    ''' The loop runs numberOfSpaces + 1 times, so an argument of 7 prefixes 8 spaces.
    ''' </summary>
    Private Sub WriteLineWithSpaces(ByVal numberOfSpaces As Integer, ByVal str As String)
        Dim index As Integer
        For index = 0 To numberOfSpaces
            str = " " & str
        Next
        m_FileWriter.WriteLine(str)
    End Sub

    Private Sub openHelp()
        ReportUtilities.OpenHelp("IDH_AECC_REPORTS_CREATE_HEC_RAS_REPORT")
    End Sub

    ''' <summary>
    ''' The key of a sample line group's stream in m_Streams.
    ''' </summary>
    Private Shared Function StreamKey(ByVal alignmentName As String, ByVal groupName As String) As String
        ' A tab separates the two names; for example, "Main" and "SLG-1" give "Main", a tab, then
        ' "SLG-1". Different pairs can only share a key when a name itself contains a tab.
        Return alignmentName & ControlChars.Tab & groupName
    End Function

End Class
