' Turns a read-only text box and a button into a save-path picker: the button opens a save file
' dialog, and the chosen file name becomes the text box's contents, which SavePath reads and
' writes. Initialize must run first, because it binds the controls whose Click event the handler
' listens to and sets the default path, filter and title. The dialog settings can then be changed
' through their properties before the button is clicked.
Imports System.Windows.Forms
Imports System.Drawing
Public Class CtrlSaveFileEx

    Private WithEvents textBoxFilePath_ As TextBox
    Private WithEvents buttonSelectFile_ As Button
    Private saveDialogTitle_ As String
    Private saveDialogFilter_ As String
    Private saveDialogDefaultExt_ As String

    Public Sub Initialize(ByVal textBoxFilePath As TextBox, ByVal buttonOpen As Button)
        textBoxFilePath_ = textBoxFilePath
        textBoxFilePath_.ReadOnly = True
        ' The default path is a file named civilreport in the folder named by the TEMP environment
        ' variable.
        textBoxFilePath_.Text = Environ("temp") + "\civilreport"
        buttonSelectFile_ = buttonOpen

        ' A failure to load or prepare the button image is ignored, and the button keeps its own
        ' look.
        Try
            Dim img As Bitmap = My.Resources.FileSelectionBmp
            img.MakeTransparent(Color.White)
            buttonSelectFile_.Image = img
            buttonSelectFile_.ImageAlign = ContentAlignment.MiddleCenter
        Catch ex As Exception
        End Try

        saveDialogDefaultExt_ = ""
        saveDialogFilter_ = My.Resources.LocalizedStrings.FileDialog_Filter_All
        saveDialogTitle_ = My.Resources.LocalizedStrings.FileDialog_Title_ReportFile
    End Sub

    Public Property SavePath() As String
        Get
            Return textBoxFilePath_.Text
        End Get
        Set(ByVal value As String)
            textBoxFilePath_.Text = value
        End Set
    End Property
    Public Property SaveDialogDefaultExt() As String
        Get
            Return saveDialogDefaultExt_
        End Get
        Set(ByVal value As String)
            saveDialogDefaultExt_ = value
        End Set
    End Property

    Public Property SaveDialogTitle() As String
        Get
            Return saveDialogTitle_
        End Get
        Set(ByVal value As String)
            saveDialogTitle_ = value
        End Set
    End Property

    Public Property SaveDialogFilter() As String
        Get
            Return saveDialogFilter_
        End Get
        Set(ByVal value As String)
            saveDialogFilter_ = value
        End Set
    End Property
    Private Sub OnSelectSaveFile(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonSelectFile_.Click
        ' Show Save File Dialog
        Using saveDialog As New SaveFileDialog()
            With saveDialog
                .DefaultExt = SaveDialogDefaultExt
                .Title = SaveDialogTitle
                .Filter = SaveDialogFilter
                .FilterIndex = 1
                .ValidateNames = True
                ' The current path seeds the dialog and is replaced only when the user confirms
                ' with OK; cancelling leaves it unchanged.
                .FileName = SavePath
                If (.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                    SavePath = saveDialog.FileName
                End If
            End With
        End Using
    End Sub
End Class
