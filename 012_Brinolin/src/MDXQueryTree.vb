' Shows a collapsible tree of reports in a single-column grid that paints every row itself, and
' defines a small read-only record for a member's name, unique name and depth. The constructor
' sets up the grid, takes the two icons from the image list and then calls Init, which builds the
' one root node. The paint handler depends on those icons already being loaded, and it uses each
' row's node level to work out the indent, the expand box and the icon. A double left click on a
' row flips that row's expanded state, and the next paint shows the change.
Option Explicit On
Option Strict On

Imports System
Imports C1.Win.C1FlexGrid
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Brinolin.General.Attributes
Imports Brinolin.OLAP.Constants

Partial Public Class MDXQueryTree
    Inherits C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' The constructor fills these from the image list (folder first, then function), and the paint
    ''' handler reads them on every cell draw.
    ''' </summary>
    Private _imgFolder As System.Drawing.Image
    Private _imgFunction As System.Drawing.Image

    Public Sub New()
        MyBase.New()

        Try
            ' Required by the Windows Form Designer
            InitializeComponent()

            ' The grid starts with no rows and one unfixed column. That column holds the tree, and
            ' Init adds the root row.
            Me.Rows.Count = 0
            Me.Cols.Count = 1
            Me.Rows.Fixed = 0
            Me.Cols.Fixed = 0
            Me.ExtendLastCol = True
            Me.AllowEditing = False
            Me.AllowSorting = AllowSortingEnum.None
            Me.Dock = DockStyle.Fill
            Me.AllowDragging = AllowDraggingEnum.None
            Me.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
            Me.Tree.Column = 0
            Me.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None

            _imgFolder = imgList.Images(0)
            _imgFunction = imgList.Images(1)

            Init()
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' This method add a new query
    ''' </summary>
    Public Sub AddQuery(ByVal query As String)
        Try

        Catch ex As System.Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' This method removes a query
    ''' </summary>
    Public Sub RemoveQuery()
        Try

        Catch ex As System.Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' This method edit a query
    ''' </summary>
    Public Sub EditQuery()
        Try

        Catch ex As System.Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid as a single level-0 root node labelled "My Reports". Setting Rows.Count to
    ''' 1 drops any rows that already exist.
    ''' </summary>
    Public Sub Init()
        Try

            Dim members As New System.Collections.ArrayList

            Me.Rows.Count = 1
            Me.Rows(0).IsNode = True
            Me.Rows(0).Node.Level = 0
            Me.SetData(0, 0, "My Reports")

        Catch ex As System.Exception
            Throw New System.Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Draws every cell by hand and sets Handled, so the grid skips its own drawing. Selected rows
    ''' get a khaki fill and white text, other rows a white fill and black text.
    ''' </summary>
    Private Sub FunctionsTree_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles Me.OwnerDrawCell
        Try
            Dim bSelected As Boolean
            Dim indent As Integer
            If Me.RowSel = e.Row Then
                bSelected = True
            Else
                bSelected = False
            End If

            Using shadingBrush As New LinearGradientBrush(e.Bounds, Color.DarkKhaki, Color.DarkKhaki, LinearGradientMode.Horizontal), _
                highlightBrush As New LinearGradientBrush(e.Bounds, Color.Black, Color.LightGray, LinearGradientMode.Vertical), _
                highlightPen As New Pen(highlightBrush, 2.0F)
            Dim x As Integer
            Dim y As Integer

            ' Each level adds 13 pixels of indent. Level 1 gives 30 and level 2 gives 43.
            indent = 30 + (Rows(e.Row).Node.Level - 1) * 13

            ' set background gradient when selected
            If (bSelected) Then
                e.Graphics.FillRectangle(shadingBrush, e.Bounds)
            Else
                e.Graphics.FillRectangle(System.Drawing.Brushes.White, e.Bounds)
            End If

            ' draw standard lines
            If Not (e.Row = (Me.Rows.Count - 1)) Then
                If Not (Me.Rows(e.Row + 1).Node.Level <= Me.Rows(e.Row).Node.Level) Then
                    ' The 8-by-8 box sits 16 pixels left of the icon and is centred vertically.
                    ' For a row 20 pixels high at Y 0, its top is 10 - 4 = 6.
                    e.Graphics.DrawRectangle(Pens.Black, e.Bounds.X + indent - 16, Convert.ToInt32(e.Bounds.Y + e.Bounds.Height / 2 - 4), 8, 8)
                    x = e.Bounds.X + indent - 14
                    y = Convert.ToInt32(e.Bounds.Y + e.Bounds.Height / 2 - 4) + 4
                    ' An expanded node shows a minus. A collapsed node adds a vertical stroke to
                    ' make a plus.
                    If (Me.Rows(e.Row).Node.Expanded) Then
                        e.Graphics.DrawLine(Pens.Black, x, y, x + 4, y)
                    Else
                        e.Graphics.DrawLine(Pens.Black, x, y, x + 4, y)
                        e.Graphics.DrawLine(Pens.Black, x + 2, y - 2, x + 2, y + 2)
                    End If
                End If
            End If

            ' draw icon
            If (Me.Rows(e.Row).Node.Level = 0 Or Me.Rows(e.Row).Node.Level = 1) Then
                e.Graphics.DrawImage(_imgFolder, indent + e.Bounds.X, e.Bounds.Y + 1)
            ElseIf (Me.Rows(e.Row).Node.Level > 1) Then
                e.Graphics.DrawImage(_imgFunction, indent + e.Bounds.X, e.Bounds.Y + 1)
            End If

            ' draw text
            If (bSelected) Then
                e.Graphics.DrawString(CType(Me.GetData(e.Row, 0), String), Me.Font, Brushes.White, _imgFolder.Width + indent + e.Bounds.X, e.Bounds.Y + (e.Bounds.Height - e.Graphics.MeasureString(CType(Me.GetData(e.Row, 0), String), Me.Font).Height) / 2)
            Else
                e.Graphics.DrawString(CType(Me.GetData(e.Row, 0), String), Me.Font, Brushes.Black, _imgFolder.Width + indent + e.Bounds.X, e.Bounds.Y + (e.Bounds.Height - e.Graphics.MeasureString(CType(Me.GetData(e.Row, 0), String), Me.Font).Height) / 2)
            End If

            e.Handled = True
            End Using
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MDXQueryTree_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Try
            ' A double left click toggles the row under the pointer. The range check ignores
            ' clicks that land outside any row, where HitTest reports a negative row.
            If e.Button = MouseButtons.Left And e.Clicks = 2 Then
                Dim hit As C1.Win.C1FlexGrid.HitTestInfo = Me.HitTest(e.X, e.Y)
                If hit.Row >= 0 And hit.Row < Me.Rows.Count Then
                    Me.Rows(hit.Row).Node.Expanded = Not Me.Rows(hit.Row).Node.Expanded
                End If
            End If
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
End Class

''' <summary>
''' Holds one member's display name, unique name and depth, all fixed at construction.
''' </summary>
Public Class MDXQueryMember
    Private _sName As String
    Private _sUniqueName As String
    Private _iLevelDepth As Int32
    Public Sub New(ByVal name As String, ByVal uniqueName As String, ByVal levelDepth As Int32)
        _sName = name
        _sUniqueName = uniqueName
        _iLevelDepth = levelDepth
    End Sub
    Public ReadOnly Property Name() As String
        Get
            Return _sName
        End Get
    End Property
    Public ReadOnly Property UniqueName() As String
        Get
            Return _sUniqueName
        End Get
    End Property
    ''' <summary>
    ''' The depth is stored as an integer but returned as text, so 3 becomes "3".
    ''' </summary>
    Public ReadOnly Property LevelDepth() As String
        Get
            Return CStr(_iLevelDepth)
        End Get
    End Property
End Class
