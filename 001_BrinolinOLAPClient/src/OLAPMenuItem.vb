' Defines a menu item that adds project bookkeeping to the base custom menu item. Before a click,
' it cancels the click while the main form's learning-mode flag is set, except for the "Learning
' Mode" item. On a click, it refreshes the main form's toolbar and, when a project form is open,
' marks the project dirty unless the caption is a save or open command or ends in ".cla". Both
' handlers depend on the shared _frmMain reference and send any exception to HandleException.
Imports Brinolin.GUI.Controls
Imports Brinolin.OLAP.Constants
Imports System.Reflection

Public Class OLAPMenuitem
    Inherits Brinolin.GUI.Controls.CustomMenuItem

    ''' <summary>
    ''' Each constructor passes its arguments unchanged to the matching base constructor and adds no
    ''' state of its own.
    ''' </summary>
    Public Sub New(ByVal text As String, ByVal ownerDraw As Boolean, ByVal instance As Object, ByVal method As String)
        MyBase.New(text, ownerDraw, instance, method)
    End Sub

    Public Sub New(ByVal text As String, ByVal ownerDraw As Boolean, ByVal instance As Object, ByVal method As String, ByVal instanceEnabled As Object, ByVal methodEnabled As String)
        MyBase.New(text, ownerDraw, instance, method, instanceEnabled, methodEnabled)
    End Sub

    Public Sub New(ByVal text As String, ByVal ownerDraw As Boolean)
        MyBase.New(text, ownerDraw)
    End Sub

    Public Sub New(ByVal text As String, ByVal ownerDraw As Boolean, ByVal instanceEnabled As Object, ByVal methodEnabled As MethodInfo)
        MyBase.New(text, ownerDraw, instanceEnabled, methodEnabled)
    End Sub

    ''' <summary>
    ''' The toolbar is refreshed on every click while the main form exists, even if no project form
    ''' is open.
    ''' </summary>
    Private Sub OLAPMenuitem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        Try
            If Not _frmMain Is Nothing Then
                _frmMain.RefreshToolbar()
                If Not _frmMain._frmProject Is Nothing Then
                    ' The caption is read from the sender. If the sender is not an OLAPMenuitem,
                    ' the cast throws and the error goes to HandleException.
                    Dim Text As String = CType(sender, OLAPMenuitem).Text
                    Select Case Text
                        ' The captions are matched exactly. The empty branch leaves IsDirty
                        ' unchanged, so saving or opening does not mark the project as changed.
                        ' Renaming a caption breaks this.
                        Case "Save Project", "Save Project As...", "Open Project..."
                        Case Else
                            ' A Recent Projects entry (a .cla path) closes the current project: it must not mark it as changed first.
                            If Not Text.EndsWith(".cla") Then _frmMain._frmProject.IsDirty = True
                    End Select
                End If
            End If
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs before the click. Setting e.Cancel to True blocks the item while learning mode is on.
    ''' </summary>
    Private Sub OLAPMenuitem_BeforeClickEvent(ByVal sender As System.Object, ByVal e As Brinolin.GUI.Controls.CustomMenuClickEventArgs) Handles MyBase.BeforeClickEvent
        Try
            ' The "Learning Mode" item is never cancelled, so it stays clickable while every other
            ' item of this type is blocked.
            If sender.text = "Learning Mode" Then
                e.Cancel = False
                Exit Sub
            End If
            If _frmMain._bLearningMode Then
                e.Cancel = True
            Else
                e.Cancel = False
            End If
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub
End Class
