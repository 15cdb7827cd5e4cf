' Shows a drill-through ADODB recordset in the flex grid and copies grid text to the clipboard,
' either with Ctrl+C or from a right-click menu. Both menu commands put the header line from
' CopyHeadLines in front of the grid's Clip text. That line covers the same columns as the current
' selection, so its tabs line up with the copied rows. "Copy All Rows" first selects every row and
' column except row 0 and column 0, and only then builds the header line from that selection.
Option Strict Off
Imports System.Text

Friend Class frmDrillThrough
    Inherits System.Windows.Forms.Form

#Region " Global Variables "
    Private _rs As ADODB.Recordset
    ''' <summary>
    ''' Holds the menu from the most recent right-click, so it can be disposed when the next one is
    ''' built.
    ''' </summary>
    Private _mnu As ContextMenu
#End Region


    Public Sub New(ByVal rs As ADODB.Recordset)
        MyBase.New()

        Try
            InitializeComponent()
            _rs = rs

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally

        End Try
    End Sub

    Private Sub flex_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles flex.KeyDown
        Try
            If e.Control AndAlso e.KeyCode = Keys.C Then
                ' Ctrl+C copies only the selected cells, without the header line that the menu
                ' commands add.
                Clipboard.SetDataObject(flex.Clip)
            End If
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
    Private Sub flex_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles flex.MouseDown
        Try

            If e.Button = MouseButtons.Right Then
                ' Each right-click builds a new menu, so the previous one is disposed first to
                ' keep menus from piling up.
                If _mnu IsNot Nothing Then _mnu.Dispose()
                Dim mnu As New ContextMenu
                _mnu = mnu
                Dim m As GUI.Controls.CustomMenuItem = Nothing

                'Add Copy to the range
                m = New GUI.Controls.CustomMenuItem("Copy Selection", True)
                mnu.MenuItems.Add(m)
                AddHandler m.Click, AddressOf CopyEvent

                'Add copy item 
                m = New GUI.Controls.CustomMenuItem("Copy All Rows", True)
                mnu.MenuItems.Add(m)
                AddHandler m.Click, AddressOf CopyEventall

                mnu.Show(Me.flex, New Point(e.X, e.Y))
            End If
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Joins the row 0 text of the selected columns c1 through c2 with tabs and ends it with CRLF.
    ''' For example, columns 2 to 4 with headers A, B and C give "A", tab, "B", tab, "C", CRLF. No
    ''' tab follows the last column.
    ''' </summary>
    Private Function CopyHeadLines() As String

        Dim str As New StringBuilder
        Try
            For i As Integer = Me.flex.Selection.c1 To Me.flex.Selection.c2
                str.Append(Me.flex.GetData(0, i))
                If i <> Me.flex.Selection.c2 Then
                    str.Append(vbTab)
                End If
            Next
            str.Append(vbCrLf)
            Return str.ToString
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Function
    Private Sub CopyEventall(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' More than one row means there is at least one row below row 0; if there is only row
            ' 0, nothing is copied.
            If flex.Rows.Count > 1 Then
                ' The selection must be set before CopyHeadLines runs, because that function reads
                ' its column range from the current selection.
                Me.flex.Select(1, 1, flex.Rows.Count - 1, flex.Cols.Count - 1)
                Dim str As String = CopyHeadLines()
                str &= flex.Clip
                Clipboard.SetDataObject(str)
            End If
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
    Private Sub CopyEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If flex.Rows.Count > 1 Then
                ' Uses the user's current selection unchanged, so the header line and Clip cover
                ' the same columns.
                Dim str As String = CopyHeadLines()
                str &= flex.Clip
                Clipboard.SetDataObject(str)
            End If
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub


End Class
