<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportForm_HECRAS
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportForm_HECRAS))
        Me.GroupBox_SampleLine = New System.Windows.Forms.GroupBox
        Me.Combo_LineGroup = New System.Windows.Forms.ComboBox
        Me.Combo_Align = New System.Windows.Forms.ComboBox
        Me.Label_SelectSampleLine = New System.Windows.Forms.Label
        Me.Label_SelectAlign = New System.Windows.Forms.Label
        Me.GroupBox_Reach = New System.Windows.Forms.GroupBox
        Me.Combo_EndPt = New System.Windows.Forms.ComboBox
        Me.Combo_BeginPt = New System.Windows.Forms.ComboBox
        Me.TextBox_Name = New System.Windows.Forms.TextBox
        Me.Button_AddLink = New System.Windows.Forms.Button
        Me.Label_ReachEndPt = New System.Windows.Forms.Label
        Me.Label_ReachBeginPt = New System.Windows.Forms.Label
        Me.Label_Name = New System.Windows.Forms.Label
        Me.GroupBox_Settings = New System.Windows.Forms.GroupBox
        Me.Button_Save = New System.Windows.Forms.Button
        Me.TextBox_SaveReport = New System.Windows.Forms.TextBox
        Me.Label_SaveTo = New System.Windows.Forms.Label
        Me.GroupBox_Progress = New System.Windows.Forms.GroupBox
        Me.ProgressBar_Creating = New System.Windows.Forms.ProgressBar
        Me.Button_CreateReport = New System.Windows.Forms.Button
        Me.Button_Help = New System.Windows.Forms.Button
        Me.Button_Done = New System.Windows.Forms.Button
        Me.GroupBox_ReportDesc = New System.Windows.Forms.GroupBox
        Me.Label_ReportDesc = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Button_Delete = New System.Windows.Forms.Button
        Me.ListView_Reachs = New System.Windows.Forms.ListView
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.GroupBox_SampleLine.SuspendLayout()
        Me.GroupBox_Reach.SuspendLayout()
        Me.GroupBox_Settings.SuspendLayout()
        Me.GroupBox_Progress.SuspendLayout()
        Me.GroupBox_ReportDesc.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox_SampleLine
        '
        resources.ApplyResources(Me.GroupBox_SampleLine, "GroupBox_SampleLine")
        Me.GroupBox_SampleLine.Controls.Add(Me.Combo_LineGroup)
        Me.GroupBox_SampleLine.Controls.Add(Me.Combo_Align)
        Me.GroupBox_SampleLine.Controls.Add(Me.Label_SelectSampleLine)
        Me.GroupBox_SampleLine.Controls.Add(Me.Label_SelectAlign)
        Me.GroupBox_SampleLine.Name = "GroupBox_SampleLine"
        Me.GroupBox_SampleLine.TabStop = False
        '
        'Combo_LineGroup
        '
        resources.ApplyResources(Me.Combo_LineGroup, "Combo_LineGroup")
        Me.Combo_LineGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_LineGroup.FormattingEnabled = True
        Me.Combo_LineGroup.Name = "Combo_LineGroup"
        '
        'Combo_Align
        '
        resources.ApplyResources(Me.Combo_Align, "Combo_Align")
        Me.Combo_Align.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Align.FormattingEnabled = True
        Me.Combo_Align.Name = "Combo_Align"
        '
        'Label_SelectSampleLine
        '
        resources.ApplyResources(Me.Label_SelectSampleLine, "Label_SelectSampleLine")
        Me.Label_SelectSampleLine.Name = "Label_SelectSampleLine"
        '
        'Label_SelectAlign
        '
        resources.ApplyResources(Me.Label_SelectAlign, "Label_SelectAlign")
        Me.Label_SelectAlign.Name = "Label_SelectAlign"
        '
        'GroupBox_Reach
        '
        resources.ApplyResources(Me.GroupBox_Reach, "GroupBox_Reach")
        Me.GroupBox_Reach.Controls.Add(Me.Combo_EndPt)
        Me.GroupBox_Reach.Controls.Add(Me.Combo_BeginPt)
        Me.GroupBox_Reach.Controls.Add(Me.TextBox_Name)
        Me.GroupBox_Reach.Controls.Add(Me.Button_AddLink)
        Me.GroupBox_Reach.Controls.Add(Me.Label_ReachEndPt)
        Me.GroupBox_Reach.Controls.Add(Me.Label_ReachBeginPt)
        Me.GroupBox_Reach.Controls.Add(Me.Label_Name)
        Me.GroupBox_Reach.Name = "GroupBox_Reach"
        Me.GroupBox_Reach.TabStop = False
        '
        'Combo_EndPt
        '
        resources.ApplyResources(Me.Combo_EndPt, "Combo_EndPt")
        Me.Combo_EndPt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_EndPt.FormattingEnabled = True
        Me.Combo_EndPt.Name = "Combo_EndPt"
        '
        'Combo_BeginPt
        '
        resources.ApplyResources(Me.Combo_BeginPt, "Combo_BeginPt")
        Me.Combo_BeginPt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_BeginPt.FormattingEnabled = True
        Me.Combo_BeginPt.Name = "Combo_BeginPt"
        '
        'TextBox_Name
        '
        resources.ApplyResources(Me.TextBox_Name, "TextBox_Name")
        Me.TextBox_Name.Name = "TextBox_Name"
        '
        'Button_AddLink
        '
        resources.ApplyResources(Me.Button_AddLink, "Button_AddLink")
        Me.Button_AddLink.Name = "Button_AddLink"
        Me.Button_AddLink.UseVisualStyleBackColor = True
        '
        'Label_ReachEndPt
        '
        resources.ApplyResources(Me.Label_ReachEndPt, "Label_ReachEndPt")
        Me.Label_ReachEndPt.Name = "Label_ReachEndPt"
        '
        'Label_ReachBeginPt
        '
        resources.ApplyResources(Me.Label_ReachBeginPt, "Label_ReachBeginPt")
        Me.Label_ReachBeginPt.Name = "Label_ReachBeginPt"
        '
        'Label_Name
        '
        resources.ApplyResources(Me.Label_Name, "Label_Name")
        Me.Label_Name.Name = "Label_Name"
        '
        'GroupBox_Settings
        '
        resources.ApplyResources(Me.GroupBox_Settings, "GroupBox_Settings")
        Me.GroupBox_Settings.Controls.Add(Me.Button_Save)
        Me.GroupBox_Settings.Controls.Add(Me.TextBox_SaveReport)
        Me.GroupBox_Settings.Controls.Add(Me.Label_SaveTo)
        Me.GroupBox_Settings.Name = "GroupBox_Settings"
        Me.GroupBox_Settings.TabStop = False
        '
        'Button_Save
        '
        resources.ApplyResources(Me.Button_Save, "Button_Save")
        Me.Button_Save.Name = "Button_Save"
        Me.Button_Save.UseVisualStyleBackColor = True
        '
        'TextBox_SaveReport
        '
        resources.ApplyResources(Me.TextBox_SaveReport, "TextBox_SaveReport")
        Me.TextBox_SaveReport.Name = "TextBox_SaveReport"
        '
        'Label_SaveTo
        '
        resources.ApplyResources(Me.Label_SaveTo, "Label_SaveTo")
        Me.Label_SaveTo.Name = "Label_SaveTo"
        '
        'GroupBox_Progress
        '
        resources.ApplyResources(Me.GroupBox_Progress, "GroupBox_Progress")
        Me.GroupBox_Progress.Controls.Add(Me.ProgressBar_Creating)
        Me.GroupBox_Progress.Name = "GroupBox_Progress"
        Me.GroupBox_Progress.TabStop = False
        '
        'ProgressBar_Creating
        '
        resources.ApplyResources(Me.ProgressBar_Creating, "ProgressBar_Creating")
        Me.ProgressBar_Creating.Name = "ProgressBar_Creating"
        Me.ProgressBar_Creating.Step = 1
        '
        'Button_CreateReport
        '
        resources.ApplyResources(Me.Button_CreateReport, "Button_CreateReport")
        Me.Button_CreateReport.Name = "Button_CreateReport"
        Me.Button_CreateReport.UseVisualStyleBackColor = True
        '
        'Button_Help
        '
        resources.ApplyResources(Me.Button_Help, "Button_Help")
        Me.Button_Help.Name = "Button_Help"
        Me.Button_Help.UseVisualStyleBackColor = True
        '
        'Button_Done
        '
        resources.ApplyResources(Me.Button_Done, "Button_Done")
        Me.Button_Done.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_Done.Name = "Button_Done"
        Me.Button_Done.UseVisualStyleBackColor = True
        '
        'GroupBox_ReportDesc
        '
        resources.ApplyResources(Me.GroupBox_ReportDesc, "GroupBox_ReportDesc")
        Me.GroupBox_ReportDesc.Controls.Add(Me.Label_ReportDesc)
        Me.GroupBox_ReportDesc.Name = "GroupBox_ReportDesc"
        Me.GroupBox_ReportDesc.TabStop = False
        '
        'Label_ReportDesc
        '
        resources.ApplyResources(Me.Label_ReportDesc, "Label_ReportDesc")
        Me.Label_ReportDesc.Name = "Label_ReportDesc"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.Button_Delete)
        Me.GroupBox1.Controls.Add(Me.ListView_Reachs)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'Button_Delete
        '
        resources.ApplyResources(Me.Button_Delete, "Button_Delete")
        Me.Button_Delete.Name = "Button_Delete"
        Me.Button_Delete.UseVisualStyleBackColor = True
        '
        'ListView_Reachs
        '
        resources.ApplyResources(Me.ListView_Reachs, "ListView_Reachs")
        Me.ListView_Reachs.FullRowSelect = True
        Me.ListView_Reachs.GridLines = True
        Me.ListView_Reachs.Name = "ListView_Reachs"
        Me.ListView_Reachs.UseCompatibleStateImageBehavior = False
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox_SampleLine)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox_Reach)
        '
        'ReportForm_HECRAS
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Button_Done
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox_ReportDesc)
        Me.Controls.Add(Me.GroupBox_Progress)
        Me.Controls.Add(Me.Button_CreateReport)
        Me.Controls.Add(Me.Button_Help)
        Me.Controls.Add(Me.Button_Done)
        Me.Controls.Add(Me.GroupBox_Settings)
        Me.MinimizeBox = False
        Me.Name = "ReportForm_HECRAS"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.GroupBox_SampleLine.ResumeLayout(False)
        Me.GroupBox_SampleLine.PerformLayout()
        Me.GroupBox_Reach.ResumeLayout(False)
        Me.GroupBox_Reach.PerformLayout()
        Me.GroupBox_Settings.ResumeLayout(False)
        Me.GroupBox_Settings.PerformLayout()
        Me.GroupBox_Progress.ResumeLayout(False)
        Me.GroupBox_ReportDesc.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox_SampleLine As System.Windows.Forms.GroupBox
    Friend WithEvents Label_SelectSampleLine As System.Windows.Forms.Label
    Friend WithEvents Label_SelectAlign As System.Windows.Forms.Label
    Friend WithEvents Combo_LineGroup As System.Windows.Forms.ComboBox
    Friend WithEvents Combo_Align As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox_Reach As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox_Name As System.Windows.Forms.TextBox
    Friend WithEvents Label_ReachEndPt As System.Windows.Forms.Label
    Friend WithEvents Label_ReachBeginPt As System.Windows.Forms.Label
    Friend WithEvents Label_Name As System.Windows.Forms.Label
    Friend WithEvents Combo_BeginPt As System.Windows.Forms.ComboBox
    Friend WithEvents Combo_EndPt As System.Windows.Forms.ComboBox
    Friend WithEvents Button_AddLink As System.Windows.Forms.Button
    Friend WithEvents GroupBox_Settings As System.Windows.Forms.GroupBox
    Friend WithEvents Button_Save As System.Windows.Forms.Button
    Friend WithEvents TextBox_SaveReport As System.Windows.Forms.TextBox
    Friend WithEvents Label_SaveTo As System.Windows.Forms.Label
    Friend WithEvents GroupBox_Progress As System.Windows.Forms.GroupBox
    Friend WithEvents ProgressBar_Creating As System.Windows.Forms.ProgressBar
    Friend WithEvents Button_CreateReport As System.Windows.Forms.Button
    Friend WithEvents Button_Help As System.Windows.Forms.Button
    Friend WithEvents Button_Done As System.Windows.Forms.Button
    Friend WithEvents GroupBox_ReportDesc As System.Windows.Forms.GroupBox
    Friend WithEvents Label_ReportDesc As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Button_Delete As System.Windows.Forms.Button
    Friend WithEvents ListView_Reachs As System.Windows.Forms.ListView
End Class
