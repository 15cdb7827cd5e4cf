' Lets the user create or edit a calculated formula over the OLAP data shown by a grid, chart,
' perspective chart or gauge. The constructor fills a variable grid and a dimension list from the
' given formula. Members picked in the OLAP object, or passed through SetText, are written into
' the parent member box or into the current variable row, depending on which of the two was last
' focused. On OK, the formula is first applied and run against a copy of the OLAP data. Only when
' that run succeeds are the same changes applied to the live formula and data, and the view is
' reloaded. Clicking the image at the right edge of a member cell collapses or restores the form
' through a small view state kept in _enmMemberView.
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Helper
Imports Brinolin.XML.Helper
Imports Brinolin.GUI.Controls
Imports Brinolin.GUI.Helper
Imports System.Xml.XPath

Namespace GUI.OLAPControls

   Public Class frmAddFormula

      ''' <summary>
      ''' Layout state of the form. Form is the full dialog. AllVariables shrinks the form to the
      ''' whole variable grid. ActiveVariable shrinks it to the single row being filled.
      ''' </summary>
      Public Enum MemberView As Integer
         AllVariables = 0
         ActiveVariable = 1
         Form = 2
      End Enum

      Public Enum FormulaMode As Integer
         Add = 0
         Edit = 1
      End Enum

#Region "Fields"

#Region "Declarations"

      ''' <summary>
      ''' Only the field that matches the object's exact type is set by the constructor. The others
      ''' stay Nothing, and GetData and GetOlapData rely on that to find the source object.
      ''' </summary>
      Private WithEvents _olapGrid As OLAPGrid
      Private WithEvents _olapChart As OLAPChart
      Private WithEvents _perspectiveChart As PerspectiveChart
      Private WithEvents _olapGauge As OLAPGauge
      Private _formula As Formula
      Private _dimensions As System.Collections.ArrayList
      Private _enmMemberView As MemberView
      ''' <summary>
      ''' Grid geometry saved while in Form view, so it can be restored after a collapsed view.
      ''' </summary>
      Private _iLeft, _iTop, _iWidth, _iHeight As Integer
      ''' <summary>
      ''' Target for picked members: either the variable grid or txtParentMember. It also controls
      ''' whether the grid draws its selected-row highlight.
      ''' </summary>
      Private _selObject As Object
      Private _enmFormulaMode As FormulaMode
#End Region

#End Region

#Region "Methods"

#Region ".Ctor"

      ''' <summary>
      ''' Type dispatch uses GetType Is, so only exact types match; a subclass instance leaves every
      ''' source field Nothing. Initialize must run before the lists are filled because it sets the
      ''' grid headers and the Form view.
      ''' </summary>
      Public Sub New(ByVal olapObject As Object, ByVal dimensions As System.Collections.ArrayList, ByVal f As Formula, ByVal fMode As FormulaMode)
         MyBase.New()
         InitializeComponent()
         Initialize()
         _enmFormulaMode = fMode
         If olapObject.GetType Is GetType(OLAPGrid) Then
            _olapGrid = CType(olapObject, OLAPGrid)
         ElseIf olapObject.GetType Is GetType(OLAPChart) Then
            _olapChart = CType(olapObject, OLAPChart)
         ElseIf olapObject.GetType Is GetType(PerspectiveChart) Then
            _perspectiveChart = CType(olapObject, PerspectiveChart)
         ElseIf olapObject.GetType Is GetType(OLAPGauge) Then
            _olapGauge = CType(olapObject, OLAPGauge)

         End If
         _dimensions = dimensions
         _formula = f

         ' Variables must be listed before the first row is selected below. Dimensions must be
         ' listed before the formula's dimension is selected in the combo.
         AddVariables()
         AddDimensions()
         ' Solve order and display format are copied into the controls only when editing; in Add
         ' mode they keep their designer defaults.
         If _enmFormulaMode = FormulaMode.Edit Then
            chkSolveOrder.Checked = f.SolveOrder
            If f.SolveOrder Then txtSolveOrder.Text = f.SolveOrderString
            chkDisplayFormat.Checked = f.DisplayFormat
            If f.DisplayFormat Then
               cmbDisplayFormat.SelectedItem = Nothing
               cmbDisplayFormat.Text = f.DisplayFormatString
            End If
         End If
         If Not String.Compare(f.FormulaName, String.Empty) Then txtFomulaName.Text = f.FormulaName
         Dim dg As DimensionGroup
         If Not f.Dimension Is Nothing AndAlso f.Dimension.Length <> 0 Then
            For Each dg In _dimensions
               ' Measures is matched on dimension alone, because SetFormulaProperties stores an
               ' empty hierarchy for it. Other dimensions need both dimension and hierarchy to
               ' match.
               If f.Dimension = "Measures" Then
                  If dg.Dimension = f.Dimension Then
                     cmbDimensions.SelectedItem = dg
                  End If
               Else
                  If dg.Dimension = f.Dimension And dg.Hierarchy = f.Hierarchy Then
                     cmbDimensions.SelectedItem = dg
                  End If
               End If
            Next
         End If
         txtParentMember.Text = f.ParentMember
         ' Selects the first variable row, if any exist, and makes the grid the initial target, so
         ' the first picked member fills that variable.
         If Me.flxVariables.Rows.Count > 1 Then Me.flxVariables.Select(1, 0)
         _selObject = Me.flxVariables
      End Sub

#End Region

      Private Sub Initialize()
         Try
            Me.flxVariables.SetData(0, 0, "Variable")
            Me.flxVariables.SetData(0, 1, "Member")
            Me.flxVariables.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw

            ' The view flag starts as Form, so the first image click saves the grid geometry
            ' before collapsing.
            SetMemberView(MemberView.Form)

            ' Needs at least one display format item in the combo, or setting index 0 fails.
            Me.cmbDisplayFormat.SelectedIndex = 0

         Catch ex As Exception
            Throw New Exception(ex.Message, ex)
         End Try
      End Sub

      Private Sub AddDimensions()
         Try
            Dim dg As DimensionGroup
            Me.cmbDimensions.Items.Clear()
            For Each dg In _dimensions
               Me.cmbDimensions.Items.Add(dg)
            Next
            ' The dimension list given to the constructor must not be empty, or setting index 0
            ' fails.
            Me.cmbDimensions.SelectedIndex = 0
         Catch ex As Exception
            Throw New Exception(ex.Message, ex)
         End Try
      End Sub

      Private Sub AddVariables()
         Try
            Dim fv As FormulaVariable
            ' Keeping one row leaves only the header, so any earlier variable rows are cleared
            ' before refilling.
            Me.flxVariables.Rows.Count = 1
            ' Each variable gets one row: its name in column 0 and its assigned member in column
            ' 1.
            For Each fv In _formula.GetVariables()
               Me.flxVariables.Rows.Add()
               Me.flxVariables.SetData(Me.flxVariables.Rows.Count - 1, 0, fv.VariableName)
               Me.flxVariables.SetData(Me.flxVariables.Rows.Count - 1, 1, fv.UniqueName)
            Next
            Me.flxVariables.AutoSizeCols()
         Catch ex As Exception
            Throw New Exception(ex.Message, ex)
         End Try
      End Sub

      ''' <summary>
      ''' Copies the member names from grid column 1 onto f, matching rows by variable name. All
      ''' variables in f that share that name receive the same member, so a variable used several
      ''' times in the expression is set once in the grid.
      ''' </summary>
      Private Sub SetVariables(ByVal f As Formula)
         Try
            Dim fv As FormulaVariable
            Dim varname, uname As String
            Dim c As ArrayList
            For i As Integer = 1 To Me.flxVariables.Rows.Count - 1
               varname = Me.flxVariables.GetData(i, 0)
               c = f.GetVariables(varname)
               For Each fv In c
                  uname = Me.flxVariables.GetData(i, 1)
                  fv.UniqueName = uname
               Next
            Next
         Catch ex As Exception
            Throw New Exception(ex.Message, ex)
         End Try
      End Sub

      Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
         Me.Close()
      End Sub

      ''' <summary>
      ''' Checks run in order and each one is gated on vld, so message holds the first failure only.
      ''' For example, an empty name wins over a bad solve order.
      ''' </summary>
      Private Function IsValid(ByRef message As String) As Boolean
         Dim vld As Boolean = True
         Try
            If Me.txtFomulaName.Text = String.Empty And vld Then
               vld = False
               message = "You must enter a function name."
            End If

            If Me.chkSolveOrder.Checked And vld Then
               Dim v As Double
               ' The style allows surrounding whitespace and a sign but no decimal point, which is
               ' how whole numbers are enforced.
               Dim style As System.Globalization.NumberStyles = Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite Or Globalization.NumberStyles.AllowLeadingSign
               Dim res As Boolean = ClientHelper.IsNumberValid(style, Me.txtSolveOrder.Text, v)
               If Not res Then
                  vld = False
                  message = "Solve order must be a numeric value and must not contain any decimals."
               End If
            End If

            If Me.chkDisplayFormat.Checked And vld Then
               If Me.cmbDisplayFormat.Text.Length = 0 Then
                  vld = False
                  message = "Display format has not been set."
               ElseIf Me.cmbDisplayFormat.Text.IndexOf("'") >= 0 Then
                  vld = False
                  message = "Display format contains characters that are not allowed."
               End If
            End If

            ' Every variable row needs a member in column 1; the message names the first row that
            ' is empty.
            For i As Integer = 1 To Me.flxVariables.Rows.Count - 1
               Dim varname As String = Me.flxVariables.GetData(i, 0)
               Dim varvalue As String = Me.flxVariables.GetData(i, 1)
               If varvalue = String.Empty And vld Then
                  vld = False
                  message = "Variable '" & varname & "' has not been set."
               End If
            Next

            ' The name Ratio is reserved for the percentage calculation feature.
            If Me.txtFomulaName.Text = "Ratio" And vld Then
               vld = False
               message = "The function name cannot be 'Ratio' since this is a reserved name used by Claudia, when user has activated 'Percentage Calculation'."
            End If

            Return vld

         Catch ex As Exception
            Throw New Exception(ex.Message, ex)
         End Try
      End Function

      ''' <summary>
      ''' Asks whichever source object is set to reload its data. The call is late-bound because obj
      ''' is typed as Object.
      ''' </summary>
      Private Sub GetData()
         Try
            Dim obj As Object
            If Not Me._olapChart Is Nothing Then obj = _olapChart
            If Not _olapGrid Is Nothing Then obj = _olapGrid
            If Not _olapGauge Is Nothing Then obj = _olapGauge
            If Not _perspectiveChart Is Nothing Then obj = _perspectiveChart
            obj.getolapdata()
         Catch ex As Exception
            Throw New Exception(ex.Message, ex)
         End Try
      End Sub

      ''' <summary>
      ''' Returns the live OLAPData of the source object; the constructor sets at most one source
      ''' field.
      ''' </summary>
      Private Function GetOlapData() As OLAPData
         Try
            Dim od As OLAPData
            If Not Me._olapChart Is Nothing Then od = _olapChart.OLAPData
            If Not Me._olapGrid Is Nothing Then od = _olapGrid.OLAPData
            If Not Me._olapGauge Is Nothing Then od = _olapGauge.OLAPData
            If Not Me._perspectiveChart Is Nothing Then od = _perspectiveChart.OLAPData

            Return od
         Catch ex As Exception
            Throw New Exception(ex.Message, ex)
         End Try
      End Function

      ''' <summary>
      ''' Points references from oldUniqueName to newUniqueName. It updates variables in every other
      ''' formula and the except-sets in each dimension, where the MDX text is replaced by the bare
      ''' unique name. A formula whose own unique name is oldUniqueName is skipped.
      ''' </summary>
      Private Sub SetNewName(ByVal od As OLAPData, ByVal oldUniqueName As String, ByVal newUniqueName As String)
         Try
            Dim dc As DimensionContainer
            Dim fm As Formula
            Dim fv As FormulaVariable
            Dim ms As MDXSet

            For Each fm In od.FormulaList
               If fm.GetUniqueName() = oldUniqueName Then Continue For
               For Each fv In fm.GetVariables()
                  If fv.UniqueName = oldUniqueName Then fv.UniqueName = newUniqueName
               Next
            Next

            For Each dc In od.DimensionList
               For Each ms In dc.MDXExceptList
                  If ms.uniqueName = oldUniqueName Then
                     ms.uniqueName = newUniqueName
                     ms.MDX = newUniqueName
                  End If
               Next
            Next

         Catch ex As Exception
            Throw New Exception(ex.Message, ex)
         End Try
      End Sub

      Private Sub SetFormulaProperties(ByVal f As Formula, ByVal dg As DimensionGroup)
         Try
            f.Dimension = dg.Dimension
            ' Measures formulas carry no hierarchy; the constructor's Measures match depends on
            ' this.
            If dg.Dimension = "Measures" Then
               f.Hierarchy = String.Empty
            Else
               f.Hierarchy = dg.Hierarchy
            End If
            f.Enabled = True
            f.FormulaName = Me.txtFomulaName.Text
            f.ParentMember = Me.txtParentMember.Text
            If Me.chkDisplayFormat.Checked Then
               f.DisplayFormat = True
               f.DisplayFormatString = Me.cmbDisplayFormat.Text
            Else
               f.DisplayFormat = False
            End If
            If Me.chkSolveOrder.Checked Then
               f.SolveOrder = True
               f.SolveOrderString = Me.txtSolveOrder.Text
            Else
               f.SolveOrder = False
            End If
            ' Applied last so the variable members follow the same grid state as the other
            ' properties.
            SetVariables(f)
         Catch ex As Exception
            Throw New Exception(ex.Message, ex)
         End Try
      End Sub

      ''' <summary>
      ''' Two-phase save. Phase one edits a copy of the OLAP data and runs it through MDXBuilder, so
      ''' a broken formula or a name clash leaves the live data untouched. Phase two repeats the
      ''' changes on _formula and the live data only after the trial run succeeds.
      ''' </summary>
      Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
         Try
            Dim f As Formula
            Dim msg As String
            If Not IsValid(msg) Then
               MessageBox.Show(msg, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
               Exit Sub
            End If
            ' Every check and the trial query work on this copy, not on the live data.
            Dim od As OLAPData = Me.GetOlapData().GetOLAPDataCopy()

            Dim dg As DimensionGroup = CType(Me.cmbDimensions.SelectedItem, DimensionGroup)

            ' In Edit mode the old formula is taken out of the copy first. That way the
            ' duplicate-name check below does not trip over the formula being edited when its name
            ' is kept.
            If _enmFormulaMode = FormulaMode.Edit Then
               f = od.FormulaList.FindByFormulaName(_formula.FormulaName)
               od.FormulaList.Remove(f)
            ElseIf _enmFormulaMode = FormulaMode.Add Then
               ' In Add mode a clone is used, so _formula itself is changed only after the trial
               ' run.
               f = CType(_formula.Clone(), Formula)
            End If

            SetFormulaProperties(f, dg)


            ' Compares against the other formulas remaining in the copy.
            If (Not od.FormulaList.FindByFormulaName(f.FormulaName) Is Nothing) Then
               MessageBox.Show("This function is already added.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
               Exit Sub
            End If

            ' The parent member is checked only when one was entered; it must not be the unique
            ' name of any formula.
            If Me.txtParentMember.Text.Length <> 0 Then
               If od.FormulaList.ExistsByUniqueName(f.ParentMember) Then
                  MessageBox.Show("A function cannot act as a parent of another function.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                  Exit Sub
               End If
            End If

            If od.PropertyList.ExistsByUniqueName(f.GetUniqueName()) Then
               MessageBox.Show("The name of the function is already used by a property.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
               Exit Sub
            End If

            od.DirtyFlag = True
            Dim uniqueName As String
            Dim newUniqueName As String
            ' Renaming in Edit mode: other formulas and except-sets that point at the old unique
            ' name are redirected in the copy. The trial run then sees consistent references.
            If _enmFormulaMode = FormulaMode.Edit Then
               uniqueName = _formula.GetUniqueName()
               newUniqueName = f.GetUniqueName()
               SetNewName(od, uniqueName, newUniqueName)
            End If

            od.FormulaList.Add(f)

            ' Trial run of the copy. Any exception is reported with its base message, and the
            ' dialog stays open so the user can correct the formula.
            Try
               MDXBuilder.GETOLAPData(od, False)
            Catch ex As Exception

               MessageBox.Show("There seems to be an error in the function." & ControlChars.NewLine & ControlChars.NewLine & "The error message is: " & ex.GetBaseException().Message, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
               Exit Sub
            End Try

            ' Phase two begins: the real formula receives the same properties, and od now refers
            ' to the live data.
            SetFormulaProperties(_formula, dg)
            od = GetOlapData()

            ' The same rename is applied to the live data. uniqueName and newUniqueName were
            ' captured before the live formula changed.
            If _enmFormulaMode = FormulaMode.Edit Then
               SetNewName(od, uniqueName, newUniqueName)
            End If

            ' In Edit mode _formula is already in the live list, so only new formulas are added.
            If _enmFormulaMode = FormulaMode.Add Then od.FormulaList.Add(_formula)

            GetData()
            Me.Close()
         Catch ex As Exception
            MessageBox.Show(ex.GetBaseException().Message, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
         End Try
      End Sub

      ''' <summary>
      ''' Variable names in column 0 are fixed; only the member column can be edited.
      ''' </summary>
      Private Sub flxVariables_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flxVariables.StartEdit
         If e.Col = 0 Then e.Cancel = True
      End Sub

      ''' <summary>
      ''' State transitions for a click on row `row`. From Form: the header goes to AllVariables and
      ''' a data row to ActiveVariable. From AllVariables: the header goes to Form and a data row to
      ''' ActiveVariable. From ActiveVariable: any row goes back to Form. The grid geometry is saved
      ''' only while still in Form, before leaving it.
      ''' </summary>
      Private Sub HandleMemberView(ByVal row As Integer)
         Try
            Dim vis As Boolean

            If GetMemberView() = MemberView.Form Then
               _iLeft = Me.flxVariables.Left
               _iHeight = Me.flxVariables.Height
               _iWidth = Me.flxVariables.Width
               _iTop = Me.flxVariables.Top
            End If

            If GetMemberView() = MemberView.AllVariables Then
               If row = 0 Then
                  SetMemberView(MemberView.Form)
               Else
                  SetMemberView(MemberView.ActiveVariable)
               End If
            ElseIf GetMemberView() = MemberView.Form Then
               If row = 0 Then
                  SetMemberView(MemberView.AllVariables)
               Else
                  SetMemberView(MemberView.ActiveVariable)
               End If

            ElseIf GetMemberView() = MemberView.ActiveVariable Then
               SetMemberView(MemberView.Form)
            End If

            ' In both collapsed views, the labels, name box and buttons are hidden so only the
            ' grid remains.
            If GetMemberView() <> MemberView.Form Then
               vis = False
            Else
               vis = True
            End If
            Me.lblDimensions.Visible = vis
            Me.lblFormulaName.Visible = vis
            Me.cmdOK.Visible = vis
            Me.cmdCancel.Visible = vis
            Me.txtFomulaName.Visible = vis

            ' ActiveVariable hides every row except the clicked one, including the header. The
            ' other views show all rows.
            For i As Integer = 0 To Me.flxVariables.Rows.Count - 1
               If GetMemberView() = MemberView.ActiveVariable Then
                  If i <> row Then
                     Me.flxVariables.Rows(i).Visible = False
                  End If
               ElseIf GetMemberView() = MemberView.AllVariables Or GetMemberView() = MemberView.Form Then
                  Me.flxVariables.Rows(i).Visible = True
               End If
            Next

            ' The form height follows the grid. For example, with the last row's top at 60 and a
            ' header height of 20, the grid becomes 100 high and the form 124.
            If GetMemberView() = MemberView.AllVariables Then
               Me.flxVariables.Height = 20 + Me.flxVariables.Rows(Me.flxVariables.Rows.Count - 1).Top + Me.flxVariables.Rows(0).Height
               Me.flxVariables.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
               Me.Height = 24 + Me.flxVariables.Height
               Me.flxVariables.Dock = System.Windows.Forms.DockStyle.Fill
            ElseIf GetMemberView() = MemberView.ActiveVariable Then
               Me.flxVariables.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
               Me.Height = 44
               Me.flxVariables.Dock = System.Windows.Forms.DockStyle.Fill
            ElseIf GetMemberView() = MemberView.Form Then
               Me.flxVariables.Dock = System.Windows.Forms.DockStyle.None
               Me.flxVariables.Height = 192
               Me.flxVariables.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
               Me.Height = 432
               Me.flxVariables.Height = _iHeight
               Me.flxVariables.Left = _iLeft
               Me.flxVariables.Top = _iTop
               Me.flxVariables.Width = _iWidth
            End If

         Catch ex As Exception
            Throw New Exception(ex.Message, ex)
         End Try
      End Sub

      ''' <summary>
      ''' Public entry for placing a member name into the current target. It mirrors the
      ''' MemberSelected handler, minus the dimension sync.
      ''' </summary>
      Public Sub SetText(ByVal text As String)
         Try
            If Not _selObject Is Nothing Then
               If _selObject.GetType Is GetType(TextBox) Then
                  txtParentMember.Text = text
               Else
                  ' GetRow gives the selected row, or the single visible row in ActiveVariable
                  ' view. Out-of-range results, such as the header, are ignored.
                  Dim row As Integer = Me.GetRow()
                  If row > 0 And row <= Me.flxVariables.Rows.Count - 1 Then
                     Me.flxVariables.FinishEditing()
                     Me.flxVariables.SetData(row, 1, text)
                     ' Moves to the next variable and wraps to row 1 after the last. For example,
                     ' with three variables (Rows.Count 4), filling row 3 selects row 1.
                     If row + 1 > Me.flxVariables.Rows.Count - 1 Then
                        Me.flxVariables.Select(1, 1, True)
                     Else
                        Me.flxVariables.Select(row + 1, 1, True)
                     End If
                     Me.flxVariables.Refresh()
                  End If
               End If
            End If
         Catch ex As Exception
            ClientHelper.HandleException(ex)
         End Try
      End Sub

      ''' <summary>
      ''' Clicking makes the grid the target. A click in column 1 within one image width of the
      ''' cell's right edge, where OwnerDrawCell paints the image, switches the view. This also
      ''' works on the header row.
      ''' </summary>
      Private Sub flxVariables_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles flxVariables.MouseDown
         Try
            _selObject = Me.flxVariables
            Dim ht As C1.Win.C1FlexGrid.HitTestInfo = Me.flxVariables.HitTest(e.X, e.Y)
            If ht.Column = 1 And ht.Row >= 0 And ht.Row <= Me.flxVariables.Rows.Count - 1 Then
               Dim x As Integer = e.X
               If x > Me.flxVariables.GetCellRect(ht.Row, ht.Column).Left + Me.flxVariables.GetCellRect(ht.Row, ht.Column).Width - Me.imgList.Images(0).Width Then
                  HandleMemberView(ht.Row)
                  Me.flxVariables.RowSel = ht.Row
               End If
            End If
            Me.Refresh()
         Catch ex As Exception
            ClientHelper.HandleException(ex)
         End Try
      End Sub

      ''' <summary>
      ''' Paints each cell itself. The header is grey. The selected row is highlighted only while
      ''' the grid is the target. Column 1 gets the view image, header included. Text is drawn
      ''' left-aligned and centred vertically.
      ''' </summary>
      Private Sub flxVariables_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles flxVariables.OwnerDrawCell
         Try
            If e.Row = 0 Then
               e.Graphics.FillRectangle(Brushes.Gainsboro, e.Bounds)
            ElseIf e.Row = Me.flxVariables.RowSel And _selObject Is Me.flxVariables Then
               e.Graphics.FillRectangle(Brushes.LightSteelBlue, e.Bounds)
            Else
               e.Graphics.FillRectangle(Brushes.White, e.Bounds)
            End If
            e.DrawCell(C1.Win.C1FlexGrid.DrawCellFlags.Border)
            If e.Col = 1 And e.Row >= 0 Then
               e.Graphics.DrawImage(imgList.Images(0), New PointF(e.Bounds.Left + e.Bounds.Width - 18, e.Bounds.Top + 1))
            End If
            ' Vertical offset is (cell height - text height) / 2. For example, a 20-pixel cell
            ' with 14-pixel text starts the text 3 pixels down.
            e.Graphics.DrawString(Me.flxVariables.GetData(e.Row, e.Col), Me.Font, Brushes.Black, e.Bounds.Left + 2, e.Bounds.Top + (e.Bounds.Height - e.Graphics.MeasureString(Me.flxVariables.GetData(e.Row, e.Col), Me.Font).Height) / 2)
            e.Handled = True
         Catch ex As Exception
            ClientHelper.HandleException(ex)
         End Try
      End Sub

      Private Function GetMemberView() As MemberView
         Return _enmMemberView
      End Function

      Private Sub SetMemberView(ByVal view As MemberView)
         _enmMemberView = view
      End Sub

      ''' <summary>
      ''' A repaint is needed because the selection highlight comes from owner drawing.
      ''' </summary>
      Private Sub flxVariables_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles flxVariables.SelChange
         Try
            Me.flxVariables.Refresh()
         Catch ex As Exception
            ClientHelper.HandleException(ex)
         End Try
      End Sub

      ''' <summary>
      ''' If every data row is visible, this returns the top row of the selection. Otherwise it
      ''' returns the first visible data row, which in ActiveVariable view is the active one. If no
      ''' data row is visible, it returns Rows.Count, which callers reject as out of range.
      ''' </summary>
      Private Function GetRow() As Integer
         Dim b As Boolean = True
         Dim i As Integer
         Try
            For i = 1 To Me.flxVariables.Rows.Count - 1
               If Not Me.flxVariables.Rows(i).Visible Then
                  b = False
                  Exit For
               End If
            Next
            If b Then
               Return Me.flxVariables.Selection.r1
            End If
            For i = 1 To Me.flxVariables.Rows.Count - 1
               If Me.flxVariables.Rows(i).Visible Then
                  Exit For
               End If
            Next
            Return i
         Catch ex As Exception
            Throw New Exception(ex.Message, ex)
         End Try
      End Function

      ''' <summary>
      ''' Toggles a compact mode in which the parent member panel fills a 46-pixel form. Clicking
      ''' again restores the panel's fixed position and the 432 form height used by Form view.
      ''' </summary>
      Private Sub picParentMember_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picParentMember.Click
         Try
            Me.txtParentMember.Focus()
            If Me.pnlParentMember.Dock = DockStyle.Fill Then
               Me.pnlParentMember.Dock = DockStyle.None
               Me.pnlParentMember.Left = 8
               Me.pnlParentMember.Top = 144
               Me.pnlParentMember.Width = 344
               Me.Height = 432
            Else
               Me.Height = 46
               Me.pnlParentMember.Dock = DockStyle.Fill
            End If
         Catch ex As Exception
            ClientHelper.HandleException(ex)
         End Try
      End Sub

      Private Sub txtParentMember_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtParentMember.GotFocus
         ' The grid is repainted so its selected-row highlight disappears now that the text box is
         ' the target.
         _selObject = Me.txtParentMember
         Me.txtParentMember.BackColor = Color.LightSteelBlue
         Me.flxVariables.Refresh()
      End Sub

      ''' <summary>
      ''' Receives member picks from the grid, chart and perspective chart. When the member carries
      ''' a dimension, the matching dimension is selected first, and lookup failures are swallowed
      ''' so the member name is still placed. The rest follows SetText: fill the target, then
      ''' advance with wrap-around.
      ''' </summary>
      Private Sub _olapObject_MemberSelected(ByVal sender As Object, ByVal e As MemberSelectedEventArgs) Handles _olapGrid.MemberSelected, _olapChart.MemberSelected, _perspectiveChart.MemberSelected
         Try
            If Not _selObject Is Nothing Then
               Dim un As String = e.UniqueName
               If e.Dimension.Length <> 0 Then
                  Try
                     Dim dg As DimensionGroup
                     For Each dg In _dimensions
                        If dg.Dimension = e.Dimension And dg.Hierarchy = e.Hierarchy Then
                           cmbDimensions.SelectedItem = dg
                           Exit For
                        End If
                     Next
                  Catch ex As Exception
                  End Try
               End If
               If _selObject.GetType Is GetType(TextBox) Then
                  txtParentMember.Text = un
               Else
                  Dim row As Integer = GetRow()
                  If row > 0 And row <= Me.flxVariables.Rows.Count - 1 Then
                     Me.flxVariables.FinishEditing()
                     Me.flxVariables.SetData(row, 1, un)
                     If row + 1 > Me.flxVariables.Rows.Count - 1 Then
                        Me.flxVariables.Select(1, 1, True)
                     Else
                        Me.flxVariables.Select(row + 1, 1, True)
                     End If
                     Me.flxVariables.Refresh()
                  End If
               End If
            End If

         Catch ex As Exception
            ClientHelper.HandleException(ex)
         End Try
      End Sub

      ''' <summary>
      ''' Assigning Nothing to WithEvents fields detaches their handlers from those sources.
      ''' </summary>
      Private Sub frmAddFormula_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
         _olapGrid = Nothing
         _olapChart = Nothing
         _perspectiveChart = Nothing
      End Sub

      Private Sub chkDisplayFormat_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDisplayFormat.CheckedChanged
         Me.cmbDisplayFormat.Enabled = Me.chkDisplayFormat.Checked
      End Sub

      Private Sub chkSolveOrder_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSolveOrder.CheckedChanged
         Me.txtSolveOrder.Enabled = Me.chkSolveOrder.Checked
      End Sub

      ''' <summary>
      ''' Only the colour is reset; _selObject stays on the text box until the grid is clicked.
      ''' </summary>
      Private Sub txtParentMember_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtParentMember.LostFocus
         Me.txtParentMember.BackColor = SystemColors.Window
         Me.flxVariables.Refresh()
      End Sub
#End Region

   End Class

End Namespace
