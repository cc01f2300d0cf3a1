' Shows every design profile in the drawing, from both siteless and site alignments, as checkable
' rows of a details list view, and maps each row back to its profile object. Initialize hands the
' controls to the base class and then fills the list. While filling, each row's profile is stored
' in m_oProfileArr at the same index as the row, which is how the Selected* members find the
' profile behind the first selected row. Station values can be read raw, rounded through the
' alignment's equation formatting, or as the row's column text. GetProfileCount is a shared helper
' that counts profiles and can tell the user when none exist.
Imports System.Windows.Forms
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Public Class CtrlProfileListDesignView
    Inherits CtrlListViewWithStation

    ''' <summary>
    ''' Column order here must match the INDEX_* constants: Include is column 0 and holds only the
    ''' check box, and the five data columns follow at indexes 1 to 5.
    ''' </summary>
    Protected Overrides Sub setupListView()
        WinListView.View = View.Details
        WinListView.Columns.Add(My.Resources.LocalizedStrings.ProfileListView_ColumnTitle_Include, 50, HorizontalAlignment.Left)
        WinListView.Columns.Add(My.Resources.LocalizedStrings.ProfileListView_ColumnTitle_Name, 120, HorizontalAlignment.Left)
        WinListView.Columns.Add(My.Resources.LocalizedStrings.ProfileListView_ColumnTitle_Description, 100, HorizontalAlignment.Left)
        WinListView.Columns.Add(My.Resources.LocalizedStrings.ProfileListView_ColumnTitle_StationStart, 80, HorizontalAlignment.Left)
        WinListView.Columns.Add(My.Resources.LocalizedStrings.ProfileListView_ColumnTitle_StationEnd, 80, HorizontalAlignment.Left)
        WinListView.Columns.Add(My.Resources.LocalizedStrings.ProfileListView_ColumnTitle_Alignment, 120, HorizontalAlignment.Left)
    End Sub
    ''' <summary>
    ''' Counts profiles on the siteless alignments and on the alignments of every site. With the
    ''' default type every profile counts; otherwise only profiles of that type count, and the rest
    ''' are tallied separately so the right message can be chosen.
    ''' </summary>
    Public Shared Function GetProfileCount(Optional ByVal type As AeccProfileType = AeccProfileType.aeccProfileNone, Optional ByVal openMsg As Boolean = True) As Integer
        Dim lCount As Integer = 0
        Dim oanotherTypeCount As Integer

        For Each oAlignment As AeccAlignment In AeccDoc.AlignmentsSiteless
            ' With no type filter, the alignment's whole profile count is added without looking at
            ' each profile, so oanotherTypeCount stays 0 and any message will be the
            ' NoProfileInDrawing text.
            If type = AeccProfileType.aeccProfileNone Then
                lCount = lCount + oAlignment.Profiles.Count
            Else
                For Each oProfile As AeccProfile In oAlignment.Profiles
                    If oProfile.Type = type Then
                        lCount = lCount + 1
                    Else
                        oanotherTypeCount += 1
                    End If
                Next
            End If
        Next
        For Each oSite As AeccSite In AeccDb.Sites
            For Each oAlignment As AeccAlignment In oSite.Alignments
                If type = AeccProfileType.aeccProfileNone Then
                    lCount = lCount + oAlignment.Profiles.Count
                Else
                    For Each oProfile As AeccProfile In oAlignment.Profiles
                        If oProfile.Type = type Then
                            lCount = lCount + 1
                        Else
                            oanotherTypeCount += 1
                        End If
                    Next
                End If
            Next
        Next

        ' The message appears only when openMsg is set and nothing matched. Example: asked for
        ' design profiles in a drawing holding two profiles of another type, lCount is 0 and
        ' oanotherTypeCount is 2, so the NoProfile text is shown; with no profiles at all, the
        ' NoProfileInDrawing text is shown.
        If openMsg And lCount = 0 Then
            Dim show As String
            If oanotherTypeCount = 0 Then
                show = My.Resources.LocalizedStrings.ProfileListView_NoProfileInDrawing
            Else
                If type = AeccProfileType.aeccProfileDesign Then
                    show = My.Resources.LocalizedStrings.ProfileListView_NoProfile
                Else
                    show = My.Resources.LocalizedStrings.ProfileListView_NoProfileInDrawing
                End If
            End If

            ' The &DrawingName& placeholder in the localized text is replaced by the document
            ' name.
            ACADMsgBox(show.Replace("&DrawingName&", AeccDoc.Name), Nothing)
        End If

        Return lCount
    End Function

    ''' <summary>
    ''' Adds one row per design profile, siteless alignments first and then site alignments, and
    ''' records each profile at its row's index in m_oProfileArr. This assumes the list starts
    ''' empty, because row indexes and array indexes are both counted from zero.
    ''' </summary>
    Private Sub FillListView_Profile()
        ' A failing statement is skipped and filling carries on, so an error on one profile does
        ' not stop the remaining profiles from being listed.
        On Error Resume Next
        Dim bFirst As Boolean = True
        Dim item As ListViewItem
        Dim lProfileCount As Long
        Dim lCurProfile As Long = 0
        For Each oAlignment As AeccAlignment In AeccDoc.AlignmentsSiteless
            If AeccDoc.AlignmentsSiteless.Count = 0 Then
                Exit For
            End If
            lProfileCount = lProfileCount + oAlignment.Profiles.Count
            ' The array grows by the alignment's full profile count although only design profiles
            ' are stored, so there is always room. Slots after the last stored profile stay
            ' Nothing, and an upper bound of n gives n+1 slots.
            ReDim Preserve m_oProfileArr(lProfileCount)
            For Each oProfile As AeccProfile In oAlignment.Profiles
                If oAlignment.Profiles.Count = 0 Then
                    Exit For
                End If
                If oProfile.Type = AeccProfileType.aeccProfileDesign Then
                    ' A new item's own text is column 0 (Include, left empty), so the SubItems
                    ' added next land at indexes 1 to 5.
                    item = New ListViewItem()
                    item.SubItems.Add(oProfile.Name)
                    item.SubItems.Add(oProfile.Description)
                    ' Siteless rows show the profile's station range, formatted with station
                    ' equations.
                    item.SubItems.Add(oAlignment.GetStationStringWithEquations(oProfile.StartingStation))
                    item.SubItems.Add(oAlignment.GetStationStringWithEquations(oProfile.EndingStation))
                    item.SubItems.Add(oProfile.Alignment.Name)
                    ' Only the first design profile found starts checked; every later row starts
                    ' unchecked.
                    item.Checked = bFirst
                    bFirst = False
                    ' lCurProfile counts only the rows that were added, so it equals this row's
                    ' index in the list view.
                    m_oProfileArr(lCurProfile) = oProfile
                    lCurProfile = lCurProfile + 1
                    WinListView.Items.Add(item)
                End If
            Next
        Next
        For Each oSite As AeccSite In AeccDb.Sites
            If AeccDb.Sites.Count = 0 Then
                Exit For
            End If
            For Each oAlignment As AeccAlignment In oSite.Alignments
                If oSite.Alignments.Count = 0 Then
                    Exit For
                End If
                lProfileCount = lProfileCount + oAlignment.Profiles.Count
                ReDim Preserve m_oProfileArr(lProfileCount)
                For Each oSiteProfile As AeccProfile In oAlignment.Profiles
                    If oAlignment.Profiles.Count = 0 Then
                        Exit For
                    End If
                    If oSiteProfile.Type = AeccProfileType.aeccProfileDesign Then
                        item = New ListViewItem()
                        item.SubItems.Add(oSiteProfile.Name)
                        item.SubItems.Add(oSiteProfile.Description)
                        ' Site rows put the raw station numbers in the station columns, without
                        ' equation formatting.
                        item.SubItems.Add(oSiteProfile.StartingStation)
                        item.SubItems.Add(oSiteProfile.EndingStation)
                        item.SubItems.Add(oSiteProfile.Alignment.Name)
                        item.Checked = bFirst
                        bFirst = False
                        m_oProfileArr(lCurProfile) = oSiteProfile
                        lCurProfile = lCurProfile + 1
                        WinListView.Items.Add(item)
                    End If
                Next
            Next
        Next
    End Sub

#Region " Properties & Interface"
    ''' <summary>
    ''' Subitem indexes of the columns created in setupListView.
    ''' </summary>
    Public Const INDEX_INCLUDE As Integer = 0
    Public Const INDEX_NAME As Integer = 1
    Public Const INDEX_DESC As Integer = 2
    Public Const INDEX_STASTART As Integer = 3
    Public Const INDEX_STAEND As Integer = 4
    Public Const INDEX_ALIGNMENT As Integer = 5
    Public Const INDEX_COL_SUM As Integer = 5

    Public ReadOnly Property CheckedCount() As Integer
        Get
            Return WinListView.CheckedItems.Count
        End Get
    End Property

    Public ReadOnly Property CheckedItems() As ListView.CheckedListViewItemCollection
        Get
            Return WinListView.CheckedItems
        End Get
    End Property

    Public ReadOnly Property HasSelectedItem() As Boolean
        Get
            If WinListView.SelectedItems.Count = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property


    ''' <summary>
    ''' Formats the selected profile's end station with station equations and converts that text
    ''' back to a raw station. The result therefore matches the displayed precision rather than the
    ''' exact stored value. Any failure, including having no selection, gives 0.
    ''' </summary>
    Public ReadOnly Property SelectedStationEndRoundedValue() As Double
        Get
            Try
                Return GetRawStation(SelectedProfile.Alignment.GetStationStringWithEquations(SelectedProfile.EndingStation), SelectedProfile.Alignment.StationIndexIncrement, Nothing)
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Reads or writes the end-station column of the first selected row. With no selection, the
    ''' getter returns an empty string and the setter does nothing.
    ''' </summary>
    Public Property SelectedStationEndText() As String
        Get
            Return GetSelectedColumnText(INDEX_STAEND)
        End Get
        Set(ByVal value As String)
            SetSelectedColumnText(INDEX_STAEND, value)
        End Set
    End Property

    ''' <summary>
    ''' Unrounded ending station of the selected profile, or 0 when no row is selected.
    ''' </summary>
    Public ReadOnly Property SelectedStationEndValue() As Double
        Get
            Try
                Return SelectedProfile.EndingStation
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Same round trip as SelectedStationEndRoundedValue, applied to the starting station.
    ''' </summary>
    Public ReadOnly Property SelectedStationStartRoundedValue() As Double
        Get
            Try
                Return GetRawStation(SelectedProfile.Alignment.GetStationStringWithEquations(SelectedProfile.StartingStation), SelectedProfile.Alignment.StationIndexIncrement, Nothing)
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    Public Property SelectedStationStartText() As String
        Get
            Return GetSelectedColumnText(INDEX_STASTART)
        End Get
        Set(ByVal value As String)
            SetSelectedColumnText(INDEX_STASTART, value)
        End Set
    End Property

    Public ReadOnly Property SelectedStationStartValue() As Double
        Get
            Try
                Return SelectedProfile.StartingStation
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Formats a raw station using the selected profile's alignment, and returns Nothing when no
    ''' row is selected or formatting fails.
    ''' </summary>
    Public Function SelectedStationStringWithEquations(ByVal rawStation As Double) As String
        Dim strStation As String
        Try
            strStation = SelectedProfile.Alignment.GetStationStringWithEquations(rawStation)
        Catch ex As Exception
            Return Nothing
        End Try
        Return strStation
    End Function
    Private Sub SetSelectedColumnText(ByVal colIndex As Integer, ByVal s As String)
        If WinListView.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim item As ListViewItem = WinListView.SelectedItems(0)
        If (item Is Nothing) Then
            Exit Sub
        End If
        item.SubItems(colIndex).Text = s
    End Sub
    Private Function GetSelectedColumnText(ByVal colIndex As Integer) As String
        Dim res As String = ""
        If WinListView.SelectedItems.Count = 0 Then
            Return res
        End If
        Dim item As ListViewItem = WinListView.SelectedItems(0)
        If (item Is Nothing) Then
            Return res
        End If
        res = item.SubItems(colIndex).Text
        Return res
    End Function
    ''' <summary>
    ''' Finds the profile by the first selected row's index, which relies on rows keeping the order
    ''' in which FillListView_Profile added them.
    ''' </summary>
    Private ReadOnly Property SelectedProfile() As AeccProfile
        Get
            If Me.HasSelectedItem Then
                Return m_oProfileArr(WinListView.SelectedItems(0).Index)
            Else
                Return Nothing
            End If
        End Get
    End Property
#End Region

#Region " Member Variables "
    'Array of profile objects. Used to keep a correspondence with profile list
    Private m_oProfileArr() As Object

#End Region
    ''' <summary>
    ''' Exposes the row-to-profile array itself: element i is the profile of row i, and trailing
    ''' slots may be Nothing.
    ''' </summary>
    Public ReadOnly Property ProfileArr() As Object
        Get
            Return m_oProfileArr
        End Get
    End Property

    ''' <summary>
    ''' The base class is initialized before filling because FillListView_Profile adds its rows to
    ''' WinListView.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal oListView As System.Windows.Forms.ListView, ByVal startStationTextBox As CtrlStationTextBox, ByVal endStationTextBox As CtrlStationTextBox)
        MyBase.Initialize(oListView, startStationTextBox, endStationTextBox)
        FillListView_Profile()
    End Sub

    ''' <summary>
    ''' Ignores the item argument and returns the alignment of the currently selected row's profile,
    ''' or Nothing when no row is selected.
    ''' </summary>
    Protected Overrides Function getAssociateAlignment(ByVal item As System.Windows.Forms.ListViewItem) As Autodesk.AECC.Interop.Land.IAeccAlignment
        Try
            Return SelectedProfile.Alignment
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Start-station text of the given row. A missing item or column reads as an empty string, and
    ''' writes to it are silently dropped.
    ''' </summary>
    Default Protected Overrides Property startStationText(ByVal item As System.Windows.Forms.ListViewItem) As String
        Get
            Try
                Return item.SubItems(INDEX_STASTART).Text
            Catch ex As Exception
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                item.SubItems(INDEX_STASTART).Text = value
            Catch
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Works like startStationText, but for the end-station column.
    ''' </summary>
    Protected Overrides Property endStationText(ByVal item As System.Windows.Forms.ListViewItem) As String
        Get
            Try
                Return item.SubItems(INDEX_STAEND).Text
            Catch
                Return ""
            End Try

        End Get
        Set(ByVal value As String)
            Try
                item.SubItems(INDEX_STAEND).Text = value
            Catch
            End Try

        End Set
    End Property
End Class
