' The host's part and no more: opens the drawing named on the command line in the Civil 3D
' stand-in, then runs the HEC-RAS report as the host's command does. With a second word
' "profiles" it shows the design-profile list on a plain form instead.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.Interop
Imports Report

Module Program
    Sub Main(ByVal args() As String)
        AcadApplication.OpenDrawing(args(0))
        If args.Length > 1 AndAlso args(1) = "profiles" Then
            ShowProfiles()
        Else
            ReportForm_HECRAS.HECRAS_RunReport()
        End If
    End Sub

    Private Sub ShowProfiles()
        If Not InitCivil3D() OrElse CtrlProfileListDesignView.GetProfileCount(AeccProfileType.aeccProfileDesign) = 0 Then Exit Sub
        Dim form As New Form With {.Text = "Design profiles", .ClientSize = New Size(600, 300)}
        Dim list As New ListView With {.CheckBoxes = True, .FullRowSelect = True, .HideSelection = False, .Bounds = New Rectangle(10, 10, 580, 240)}
        Dim startBox As New TextBox With {.Bounds = New Rectangle(10, 264, 120, 20)}
        Dim endBox As New TextBox With {.Bounds = New Rectangle(140, 264, 120, 20)}
        form.Controls.AddRange({list, startBox, endBox})
        Dim startStation As New CtrlStationTextBox()
        Dim endStation As New CtrlStationTextBox()
        startStation.Initialize(startBox)
        endStation.Initialize(endBox)
        Dim profiles As New CtrlProfileListDesignView()
        profiles.Initialize(list, startStation, endStation)
        Application.Run(form)
    End Sub
End Module
