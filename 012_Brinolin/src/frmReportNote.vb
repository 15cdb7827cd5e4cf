' Lets the user edit a report's note text and font in a text box, copying them back to the report
' only on an explicit save or a "Yes" to the close prompt. Typing sets a shared dirty flag and
' saving clears it. Closing from the menu or from the window's own close both go through CanClose,
' which asks about unsaved changes when the flag is set.
Option Explicit On 

Imports System.Drawing

Imports Brinolin.GUI.OLAPControls
Public Class frmReportNote
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New(ByVal rpt As Report)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _rpt = rpt
        txtNotes.Text = rpt.Note
        txtNotes.Font = rpt.FontNotes
        ' Loading the text above raises TextChanged, which marks the form dirty, so the flag is
        ' reset here after loading.
        _bIsDirty = False
        ' The Closing handler is attached by hand so the menu's close path can detach it.
        AddHandler Me.Closing, AddressOf frmReportNote_Closing
    End Sub

#End Region

    Private _rpt As Report
    Private _bIsDirty As Boolean
    Private Sub mnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        Try
            _rpt.Note = txtNotes.Text
            _rpt.FontNotes = txtNotes.Font
            _bIsDirty = False
        Catch ex As Exception
            ' Unlike the other handlers, save failures are rethrown wrapped with the same message
            ' rather than passed to the shared exception handler.
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    Public ReadOnly Property IsDirty() As Boolean
        Get
            Return _bIsDirty
        End Get
    End Property
    Private Sub mnuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClose.Click
        Try
            If (CanClose()) Then
                ' CanClose has already been asked here, so the Closing handler is detached to keep
                ' the prompt from appearing twice.
                RemoveHandler Me.Closing, AddressOf frmReportNote_Closing
                Me.Close()
            End If
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
    Public Function CanClose() As Boolean
        Dim bCanClose As Boolean = False
        Try
            If (IsDirty) Then
                ' Yes copies the edits to the report and allows closing, No discards them and
                ' allows closing, and Cancel keeps the form open.
                Dim dlgrslt As DialogResult = MessageBox.Show("The document has changed." & vbCrLf & vbCrLf & "Do you want to save the changes?", "Claudia 2005", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If (dlgrslt = Windows.Forms.DialogResult.Yes) Then
                    _rpt.Note = txtNotes.Text
                    _rpt.FontNotes = txtNotes.Font
                    bCanClose = True
                ElseIf (dlgrslt = Windows.Forms.DialogResult.No) Then
                    bCanClose = True
                ElseIf (dlgrslt = Windows.Forms.DialogResult.Cancel) Then
                    bCanClose = False
                End If
            Else
                bCanClose = True
            End If
            Return bCanClose
        Catch ex As Exception
            ' After a handled exception there is no explicit return, so the function returns the
            ' Boolean default, False, and the form stays open.
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Function
    Private Sub txtNotes_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNotes.TextChanged
        Try
            _bIsDirty = True
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
    Private Sub mnuFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFont.Click
        Try
            Dim fd As New FontDialog
            fd.Font = txtNotes.Font
            Dim dlgrslt As DialogResult = fd.ShowDialog()
            If (dlgrslt = Windows.Forms.DialogResult.OK) Then
                txtNotes.Font = fd.Font
            End If
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub frmReportNote_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            ' Cancelling the close when CanClose is False keeps the window open, for example after
            ' the user picks Cancel.
            e.Cancel = Not (CanClose())
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
End Class
