Imports System.Reflection
Imports Autodesk.AutoCAD.Interop

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the plug-in as the host does, on a drawing opened in the stand-in. A timer works each
''' modal window while it is shown: a message box is closed and its text kept, a save dialog saves
''' to SaveAs, and the report dialog is handed to the test's scenario, then closed.
''' </summary>
Module Ui
    Private Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
    Public SaveAs As String

    Public Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    Public Function Text(ByVal key As String) As String
        Return New Resources.ResourceManager("Report.LocalizedStrings", GetType(ReportForm_HECRAS).Assembly).GetString(key)
    End Function

    Public Sub Open(ByVal drawing As String)
        If drawing Is Nothing Then
            AcadApplication.CloseDrawing()
        Else
            AcadApplication.OpenDrawing(drawing)
        End If
    End Sub

    ''' <summary>
    ''' Leaves the box, as a user tabbing out of it does.
    ''' </summary>
    Public Sub Leave(ByVal box As TextBox)
        GetType(Control).GetMethod("OnValidated", Hidden).Invoke(box, {EventArgs.Empty})
    End Sub

    Public Function Messages(ByVal action As Action, Optional ByVal scenario As Action(Of Form) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim failure As Exception = Nothing
        Dim started As Boolean = False
        Dim dialogTicks As Integer = 0
        Dim onError As Threading.ThreadExceptionEventHandler = Sub(sender, e) failure = e.Exception
        ' Two timers: one works the message boxes and save dialogs that the scenario, run by the
        ' other, opens, since a timer does not tick again while its own handler runs.
        Dim closer As New Timer With {.Interval = 20}
        Dim driver As New Timer With {.Interval = 20}
        AddHandler closer.Tick,
            Sub()
                For Each window As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    Select Case window.GetType().Name
                        Case "MessageBoxForm"
                            texts.Add(CStr(window.GetType().GetField("msgbox_text", Hidden).GetValue(window)))
                            window.Close()
                        Case "DialogForm"
                            ' The dialog lists its folder in the background and hangs when
                            ' clicked before that is done.
                            dialogTicks += 1
                            If dialogTicks < 50 Then Continue For
                            Dim dialog As Object = window.GetType().GetField("owner", Hidden).GetValue(window)
                            CType(GetType(FileDialog).GetField("fileNameComboBox", Hidden).GetValue(dialog), ComboBox).Text = SaveAs
                            CType(GetType(FileDialog).GetField("openSaveButton", Hidden).GetValue(dialog), Button).PerformClick()
                    End Select
                Next
            End Sub
        AddHandler driver.Tick,
            Sub()
                Dim window As Form = Application.OpenForms.OfType(Of ReportForm_HECRAS)().FirstOrDefault()
                If window Is Nothing OrElse started Then Exit Sub
                started = True
                Try
                    scenario(window)
                Catch ex As Exception
                    failure = ex
                End Try
                window.Close()
            End Sub
        AddHandler Application.ThreadException, onError
        closer.Start()
        driver.Start()
        Try
            action()
        Finally
            closer.Dispose()
            driver.Dispose()
            RemoveHandler Application.ThreadException, onError
        End Try
        If failure IsNot Nothing Then Throw New Exception("Failed in the dialog", failure)
        Return texts
    End Function

    ''' <summary>
    ''' The report command on the drawing (Nothing: none open); the scenario works its dialog.
    ''' </summary>
    Public Function RunReport(ByVal drawing As String, Optional ByVal scenario As Action(Of Form) = Nothing) As List(Of String)
        Open(drawing)
        Return Messages(AddressOf ReportForm_HECRAS.HECRAS_RunReport, scenario)
    End Function
End Module
