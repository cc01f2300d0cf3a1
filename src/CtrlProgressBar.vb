''' <summary>
''' Wires an existing progress bar, in its group box, into the progress of a report being written.
''' The bar is repainted at each step, since the report is written without returning to the
''' message loop.
''' </summary>
Public Class CtrlProgressBar

    Private progressBar_ As ProgressBar
    Private groupBox_ As GroupBox

    Public Sub Initialize(ByVal progressBar As ProgressBar, ByVal groupBox As GroupBox)
        progressBar_ = progressBar
        groupBox_ = groupBox
    End Sub

    Public ReadOnly Property ProgressBar() As ProgressBar
        Get
            Return progressBar_
        End Get
    End Property

    Public Sub ProgressBegin(ByVal maximum As Integer)
        progressBar_.Minimum = 0
        progressBar_.Maximum = maximum
        progressBar_.Value = 0
        groupBox_.Refresh()
    End Sub

    Public Sub PerformStep()
        progressBar_.PerformStep()
        progressBar_.Refresh()
    End Sub

    Public Sub ProgressEnd()
        progressBar_.Value = progressBar_.Maximum
        groupBox_.Refresh()
    End Sub
End Class
