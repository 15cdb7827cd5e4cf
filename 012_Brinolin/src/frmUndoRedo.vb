''' <summary>
''' Hosts an UndoRedoGrid docked to fill the form and built from a step count and current step.
''' Reset passes new row and step values to the grid and rethrows any failure wrapped in a new
''' exception. The grid's CurrentStepChanged event is re-raised unchanged, so callers can subscribe
''' on the form itself.
''' </summary>
Public Class frmUndoRedo
    Private _iCounter As Integer = 0

    Public Event CurrentStepChanged(ByVal sender As Object, ByVal e As StepChangedEventArgs)

    Private WithEvents _undoredoGrid As UndoRedoGrid
    Public Sub New(ByVal steps As Integer, ByVal currentStep As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        _undoredoGrid = New UndoRedoGrid(steps, currentStep)
        Me.Controls.Add(_undoredoGrid)
        _undoredoGrid.Dock = DockStyle.Fill
    End Sub

Public Sub Reset(ByVal rows As Integer, ByVal currentStep As Integer)
    Try
        _undoredoGrid.Reset(rows, currentStep)
    Catch ex As Exception
        Throw New Exception(ex.Message, ex)
    End Try
End Sub

    Private Sub _undoredoGrid_CurrentStepChanged(ByVal sender As Object, ByVal e As StepChangedEventArgs) Handles _undoredoGrid.CurrentStepChanged
        RaiseEvent CurrentStepChanged(sender, e)
    End Sub
End Class
