' Implements a small floating panel that follows the mouse while a dimension, a function or a
' member name is dragged onto the main form, and carries out the drop when the button is released.
' The drag kind is fixed at construction and selects which target OnMouseMove tests, which text
' OnPaint draws and which action OnMouseUp takes. OnMouseMove moves the panel in form coordinates,
' re-tests the target with the IsIn helpers and stores the verdict in _bDragDropAllowed, which
' OnPaint reads to choose its colours. OnMouseMove does nothing unless the panel holds mouse
' capture, and OnMouseUp releases capture and hides the panel before performing the drop.
Imports System.Drawing.Drawing2D
Imports Brinolin.OLAP.Constants
Imports Brinolin.OLAP.Data
Imports Brinolin.GUI.Controls
Imports Brinolin.GUI.OLAPControls

Public Class DragPanel
    Inherits System.Windows.Forms.Panel


    ''' <summary>
    ''' Selects which drop target is tested during a move, which label is painted and which action
    ''' runs on release.
    ''' </summary>
    Public Enum DragObject
        Dimension
        [Function]
        MemberName
    End Enum


#Region "Variables"

    ''' <summary>
    ''' Payload of the drag; which fields matter depends on _enmDragObject: dimension and hierarchy
    ''' for Dimension, the function name for Function, and caption and unique name for MemberName.
    ''' </summary>
    Private _sDimension As String
    Private _sHierarchy As String
    Private _sFunction As String
    Private _sMemberUniqueName As String
    Private _sMemberCaption As String

    Private components As System.ComponentModel.IContainer

    Private _enmDragObject As DragPanel.DragObject
    ''' <summary>
    ''' True while the last captured move found the pointer over a valid target; OnPaint reads it to
    ''' pick the highlight colours, and OnMouseUp clears it.
    ''' </summary>
    Private _bDragDropAllowed As Boolean

#End Region

#Region "Initializers"

    ''' <summary>
    ''' Initialize sets dimension, hierarchy and function to empty strings but leaves the member
    ''' caption and unique name as Nothing until the properties are set.
    ''' </summary>
    Sub New(ByVal dragObject As DragPanel.DragObject)
        _enmDragObject = dragObject
        Initialize()
    End Sub

    ' meant for initialization of variables
    Private Sub Initialize()
        Try
            ' Fixed 120x22 size; OnMouseMove uses this height to centre the panel vertically on
            ' the pointer.
            Me.Height = 22
            Me.Width = 120
            Me.BackColor = System.Drawing.Color.Snow
            _sDimension = String.Empty
            _sHierarchy = String.Empty
            _sFunction = String.Empty
            Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            _bDragDropAllowed = False
            ' With UserPaint, OnPaint draws the whole surface, so the fill and text colours follow
            ' _bDragDropAllowed.
            Me.SetStyle(ControlStyles.UserPaint, True)
            Me.Font = New System.Drawing.Font("Arial", 8, FontStyle.Regular)
        Catch ex As Exception
            ' Rewraps any failure with the same message and keeps the original as the inner
            ' exception.
            Throw New System.Exception(ex.Message, ex)
        End Try
    End Sub

#End Region

#Region "Properties"

    Public Property DragType() As DragObject
        Get
            Return (_enmDragObject)
        End Get
        Set(ByVal Value As DragObject)
            _enmDragObject = Value
        End Set
    End Property

    Public Property Dimension() As String
        Get
            Return (_sDimension)
        End Get
        Set(ByVal Value As String)
            _sDimension = Value
        End Set
    End Property

    Public Property Hierarchy() As String
        Get
            Return (_sHierarchy)
        End Get
        Set(ByVal Value As String)
            _sHierarchy = Value
        End Set
    End Property

    Public Property [Function]() As String
        Get
            Return (_sFunction)
        End Get
        Set(ByVal Value As String)
            _sFunction = Value
        End Set
    End Property


    Public Property MemberUniqueName() As String
        Get
            Return (_sMemberUniqueName)
        End Get
        Set(ByVal Value As String)
            _sMemberUniqueName = Value
        End Set
    End Property


    Public Property MemberCaption() As String
        Get
            Return (_sMemberCaption)
        End Get
        Set(ByVal Value As String)
            _sMemberCaption = Value
        End Set
    End Property

#End Region

#Region "Event Handlers"

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim p As Point
        Dim bDragDropAllowed As Boolean
        Try

            ' While captured, mouse events keep coming to this panel even when the pointer is
            ' over other controls. So e.X and e.Y are panel-relative and can be negative.
            ' OnMouseUp releases the capture.
            ' A move queued before OnMouseUp released the capture still reaches the hidden panel
            ' under Mono; it would show the panel again, so it is ignored.
            If Not Me.Capture Then Return
            bDragDropAllowed = _bDragDropAllowed

            ' The panel-relative point is converted to screen coordinates and then into the form's
            ' client coordinates, because Left and Top are relative to the form.
            p = PointToScreen(New Point(e.X, e.Y))
            Me.Visible = True

            ' Keeps the panel above the controls it passes over.
            Me.BringToFront()
            Me.Left = Me.FindForm.PointToClient(p).X - 10
            ' Example: with the pointer at form point (300, 200) the panel's top-left becomes
            ' (290, 189), since Height / 2 is 11.
            Me.Top = Me.FindForm.PointToClient(p).Y - (Me.Height / 2)

            ' Each drag kind has its own target test; Function also requires the main form to
            ' report the current report as calculable, so hovering over a report that cannot take
            ' functions stays unhighlighted.
            If _enmDragObject = DragPanel.DragObject.Dimension Then
                If IsInLayoutManager(e.X, e.Y) Then
                    _bDragDropAllowed = True
                Else
                    _bDragDropAllowed = False
                End If
            ElseIf _enmDragObject = DragPanel.DragObject.Function Then
                If IsInReport(e.X, e.Y) And _frmMain.IsReportCalculable Then
                    _bDragDropAllowed = True
                Else
                    _bDragDropAllowed = False
                End If

            ElseIf _enmDragObject = DragPanel.DragObject.MemberName Then
                If IsIsMemberNameTree(e.X, e.Y) Then
                    _bDragDropAllowed = True
                Else
                    _bDragDropAllowed = False
                End If
            End If


            ' Repaints at once so the colour change from _bDragDropAllowed shows while the pointer
            ' moves.
            Me.Refresh()

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Ends the drag: restores the default cursor on the form's controls, releases capture, hides
    ''' the panel and then dispatches the drop by drag kind.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            Dim sMsg As String
            Dim p As Point
            Dim p2 As Point

            ClientHelper.SetMousePointer(Me.FindForm.Controls, Cursors.Default)
            Me.Capture = False
            Me.Visible = False
            ' Lets pending messages, including paints for the area the hidden panel covered, run
            ' before any message box or dialog opens.
            System.Windows.Forms.Application.DoEvents()
            ' Cleared so a later repaint of the panel shows the unhighlighted state.
            _bDragDropAllowed = False
            p = PointToScreen(New Point(e.X, e.Y))

            If _enmDragObject = DragPanel.DragObject.Dimension Then
                With _frmMain._frmProject._layoutManager
                    ' The release point is tested against the rows area and then the columns area;
                    ' a drop on rows adds a row dimension and continues to the columns test, while
                    ' a drop on columns returns. A dimension and hierarchy already present only
                    ' raise a message.
                    p2 = .Rows.PointToClient(p)
                    ' Only X is shifted by Rows.Left before the Bounds test, the same conversion
                    ' IsInLayoutManager applies, so the hover highlight and the drop use one rule.
                    p2 = New Point(p2.X + .Rows.Left, p2.Y)

                    If .Rows.Bounds.Contains(p2) Then
                        If .IsInLayoutManager(Me.Dimension, Me.Hierarchy) Then
                            MessageBox.Show("The dimension already exists.", Constant.FORMTEXT, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            .AddDimension(Brinolin.OLAP.Constants.OLAPConstants.Axis.Row, Me.Dimension, Me.Hierarchy)
                        End If
                    End If

                    p2 = .Cols.PointToClient(p)
                    If .Cols.Bounds.Contains(p2) Then
                        If .IsInLayoutManager(Me.Dimension, Me.Hierarchy) Then
                            MessageBox.Show("The dimension already exists.", Constant.FORMTEXT, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            .AddDimension(Brinolin.OLAP.Constants.OLAPConstants.Axis.Column, Me.Dimension, Me.Hierarchy)
                        End If
                        Return
                    End If
                End With

            ElseIf _enmDragObject = DragPanel.DragObject.MemberName Then
                ' A disabled panel drops nothing; this branch tests the current cursor position
                ' rather than the event point.
                If Me.Enabled = True Then
                    p2 = _frmMain._frmProject.MyMemberNameTree.PointToClient(Windows.Forms.Cursor.Position)
                    If _frmMain._frmProject.MyMemberNameTree.Bounds.Contains(p2) Then
                        _frmMain._frmProject.MyMemberNameTree.AddMemberNameByName(_sMemberCaption, _sMemberUniqueName)
                    End If
                    Return
                End If


            ElseIf _enmDragObject = DragPanel.DragObject.Function Then
                ' A function drop opens frmAddFormula only when the report is calculable and the
                ' cursor is inside the selected report; otherwise a message explains why nothing
                ' was added.
                If _frmMain.IsReportCalculable Then

                    '1.  Get OLAPData object from report
                    Dim olap As OLAPData = _frmMain._frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.olapdata
                    Dim report As Object = _frmMain._frmProject.reportContainer.SelectedReport.OlapDataContainer.Content
                    p = _frmMain._frmProject.reportContainer.PointToClient(Windows.Forms.Cursor.Position)
                    Dim formula As String
                    Dim advanced As Boolean
                    Dim formulaVar As FormulaVariable
                    Dim alDimensionGroups As New ArrayList
                    If _frmMain._frmProject.reportContainer.SelectedReport.Bounds.Contains(p) Then

                        formula = _frmMain._frmProject.MyFunctionsTree.GetFormula(Me.Function)
                        advanced = _frmMain._frmProject.MyFunctionsTree.IsAdvanced(Me.Function)
                        Dim fiFormula As New Formula()
                        fiFormula.Advanced = advanced
                        ' Each variable name found in the formula text is added once as a
                        ' FormulaVariable built from String.Empty and the name, even if it occurs
                        ' several times.
                        Dim alVariable As ArrayList = FormulaHelper.GetVariables(formula, advanced)
                        For Each s As String In alVariable
                            If fiFormula.GetVariable(s) Is Nothing Then
                                formulaVar = New FormulaVariable(String.Empty, s)
                                fiFormula.AddVariable(formulaVar)
                            End If
                        Next

                        '2. Get dimensions and hierarchies
                        Dim alDimensions As ArrayList = _frmMain._frmProject.olapBrowser.GetDimensions(olap.Server, olap.Database, olap.Cube)
                        ' Every dimension and hierarchy the OLAP browser lists for the report's
                        ' server, database and cube is passed to the dialog as a DimensionGroup.
                        For Each oNode As OLAPNode In alDimensions
                            alDimensionGroups.Add(New DimensionGroup(oNode.Dimension, oNode.Hierarchy))
                        Next

                        '3. Create the module object and invoke
                        fiFormula.FormulaName = Me.Function
                        fiFormula.Formula = formula

                        ' 4.
                        Dim f As New frmAddFormula(report, alDimensionGroups, fiFormula, frmAddFormula.FormulaMode.Add)

                        ' Show is modeless with the form as owner, so this handler returns before
                        ' the formula is completed.
                        f.Owner = Me.FindForm
                        f.Show()

                    End If

                Else
                    ' If data is already retrieved the report type is the reason; otherwise
                    ' OLAPData and OLAPCustomData content only lacks data, and any other content
                    ' type cannot take functions.
                    If _frmMain.IsDataRetrievedInOLAPDataConsumer Then
                        sMsg = "This report type cannot contain functions."
                    Else

                        With _frmMain._frmProject.reportContainer.SelectedReport
                            Select Case CType(.OlapDataContainer.OLAPContent, OLAPConstants.OLAPContent)
                                Case OLAPConstants.OLAPContent.OLAPData, OLAPConstants.OLAPContent.OLAPCustomData
                                    sMsg = "You must retrieve data before adding a function."
                                Case Else
                                    sMsg = "This report type cannot contain functions."
                            End Select
                        End With
                    End If

                    MessageBox.Show(sMsg, Constant.FORMTEXT, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ' to test whether current point lies in layout panel
    Private Function IsInLayoutManager(ByVal x As Integer, ByVal y As Integer) As Boolean
        ' Maps the panel point to screen coordinates and returns True if it falls in the rows or
        ' the columns area, with the same conversions as the Dimension drop in OnMouseUp.
        IsInLayoutManager = False  ' Initialize
        Try
            Dim p As Point
            p = PointToScreen(New Point(x, y))
            With _frmMain._frmProject._layoutManager
                Dim p2 As Point
                p2 = .Rows.PointToClient(p)
                p2 = New Point(p2.X + .Rows.Left, p2.Y)

                If .Rows.Bounds.Contains(p2) Then
                    IsInLayoutManager = True
                End If

                p2 = .Cols.PointToClient(p)
                If .Cols.Bounds.Contains(p2) Then
                    IsInLayoutManager = True
                End If
            End With

            Return IsInLayoutManager
        Catch ex As Exception
            Throw New System.Exception(ex.Message, ex)
        End Try
    End Function

    ' to test whether the cursor lies in the member name tree
    Private Function IsIsMemberNameTree(ByVal x As Integer, ByVal y As Integer) As Boolean
        ' x and y are not read; the test uses the current cursor position, as the MemberName drop
        ' in OnMouseUp does.
        IsIsMemberNameTree = False  ' Initialize
        Try

            With _frmMain._frmProject.MyMemberNameTree
                Dim p As Point

                p = .PointToClient(Windows.Forms.Cursor.Position)
                If .Bounds.Contains(p) Then
                    IsIsMemberNameTree = True
                End If
            End With

            Return IsIsMemberNameTree
        Catch ex As Exception
            Throw New System.Exception(ex.Message, ex)
        End Try
    End Function

    ' to test whether current point lies in Report area
    Private Function IsInReport(ByVal x As Integer, ByVal y As Integer) As Boolean
        IsInReport = False  ' Initialize
        Try
            Dim p As Point
            Dim pInReportContainer As Point

            ' The point is mapped into the report container's client coordinates and compared with
            ' the selected report's Bounds, the same test the Function drop applies to the cursor
            ' position.
            p = PointToScreen(New Point(x, y))
            pInReportContainer = _frmMain._frmProject.reportContainer.PointToClient(p)

            With _frmMain._frmProject.reportContainer.SelectedReport
                If .Bounds.Contains(pInReportContainer) Then
                    IsInReport = True
                End If
            End With

            Return IsInReport
        Catch ex As Exception
            Throw New System.Exception(ex.Message, ex)
        End Try
    End Function

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim y As Integer
        Dim sDisplayString As String
        Try

            Dim format As StringFormat = New StringFormat
            format.Trimming = StringTrimming.EllipsisCharacter
            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Near
            format.FormatFlags = StringFormatFlags.NoWrap

            ' The label depends on the drag kind; a dimension shows its hierarchy after a space
            ' only when one is set.
            If _enmDragObject = DragPanel.DragObject.Dimension Then
                sDisplayString = Dimension & IIf(Hierarchy.Length = 0, String.Empty, " " & Hierarchy)
            ElseIf _enmDragObject = DragPanel.DragObject.Function Then
                sDisplayString = [Function]
            ElseIf _enmDragObject = DragPanel.DragObject.MemberName Then
                sDisplayString = _sMemberCaption
            End If

            Dim rect As RectangleF = New RectangleF(0, 0, Me.Width, Me.Height)

            Dim myBrush As LinearGradientBrush

            ' Both gradient ends use one colour, so the fill is flat: steel blue over a valid
            ' target, light grey elsewhere.
            If _bDragDropAllowed = True Then
                myBrush = New LinearGradientBrush(rect, Color.LightSteelBlue, Color.LightSteelBlue, LinearGradientMode.Vertical)
            Else
                myBrush = New LinearGradientBrush(rect, Color.Gainsboro, Color.Gainsboro, LinearGradientMode.Vertical)
            End If

            e.Graphics.FillRectangle(myBrush, rect)
            myBrush.Dispose()

            ' Centres the single text line vertically; e.g. a 22 pixel panel with text measuring
            ' 13 pixels gives 4.5, which becomes 4 when stored in the Integer y.
            y = (Me.Height - e.Graphics.MeasureString(sDisplayString, Me.Font).Height) / 2
            ' Leaves 2 pixels on each side; with NoWrap and EllipsisCharacter a long label ends in
            ' an ellipsis instead of wrapping.
            rect = New RectangleF(2, y, (Me.Width - 4), Me.Height)

            If _bDragDropAllowed Then
                e.Graphics.DrawString(sDisplayString, Me.Font, Brushes.Black, rect, format)
            Else
                ' Off target the grey pass is drawn over the white one at the same position.
                e.Graphics.DrawString(sDisplayString, Me.Font, Brushes.White, rect, format)
                e.Graphics.DrawString(sDisplayString, Me.Font, Brushes.Gray, rect, format)
            End If
            format.Dispose()

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub


#End Region

End Class
