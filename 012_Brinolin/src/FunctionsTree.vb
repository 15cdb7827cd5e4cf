' Shows the MDX function list as a three-level tree in an owner-drawn single-column grid and
' reports when the user double-clicks a function's syntax. LoadFunctions resets the grid to one
' root row and reads the MDXFunctions XML from isolated storage. For each child element it finds
' or appends a level-1 category row through GetFunctionCategory, then inserts a level-2 name row
' and a level-3 syntax row directly beneath that category. The row levels drive the rest:
' OwnerDrawCell derives indent, expander box and icon from them, and MouseDown raises
' FunctionClicked only for level-3 rows, passing the syntax text in FunctionClickedEventArgs.
Imports System.Xml
Imports Brinolin.GUI.Controls
Imports Brinolin.XML.Helper
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports C1.Win.C1FlexGrid
Imports System.ComponentModel

Public Class FunctionsTree

#Region "Raise Events"
    ''' <summary>
    ''' Raised from MouseDown on a left double-click of a level-3 row; the arguments carry that
    ''' row's cell text, which is the function's Syntax attribute.
    ''' </summary>
    Public Event FunctionClicked(ByVal sender As Object, ByVal e As FunctionClickedEventArgs)
#End Region

#Region "Internal matters"
    ''' <summary>
    ''' Both images are taken once from the image list in the constructor and reused on every paint;
    ''' the folder image's width also sets the text offset for every row.
    ''' </summary>
    Dim _imgFolder As System.Drawing.Image
    Dim _imgFunction As System.Drawing.Image
#End Region

#Region "Constructors and destructors"
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Try
            ' The grid is set up before LoadFunctions runs, because row building and painting
            ' assume a single column 0 with no fixed rows.
            Rows.Count = 0
            Cols.Count = 1
            Rows.Fixed = 0
            Cols.Fixed = 0
            ExtendLastCol = True
            AllowEditing = False
            AllowSorting = AllowSortingEnum.None
            DrawMode = DrawModeEnum.OwnerDraw
            Dock = DockStyle.Fill
            Tree.Column = 0
            ' Entry 0 is drawn for levels 0 and 1, entry 1 for levels 2 and 3.
            _imgFolder = imgList.Images(0)
            _imgFunction = imgList.Images(1)

            LoadFunctions()


        Catch ex As Exception
            ' Load failures are rethrown by LoadFunctions and so end up here rather than escaping
            ' the constructor.
            ClientHelper.HandleException(ex)
        End Try

    End Sub

#End Region

#Region "Initializing"
    ''' <summary>
    ''' Leaves exactly one row, the level-0 root at index 0, so categories added later are appended
    ''' after it.
    ''' </summary>
    Private Sub Initialize()
        Try
            ' Blank out
            Rows.Count = 0
            Cols.Count = 1
            Rows.Fixed = 0
            Cols.Fixed = 0

            ' Add a node
            Rows.Add()

            Me.SetData(0, 0, "MDX Functions")
            ' Toggle node
            Rows(0).IsNode = True
            ' Set level
            Rows(0).Node.Level = 0

        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Sub
#End Region

#Region "Event handlers"
#Region "Load"
    ''' <summary>
    ''' Rebuilds the whole tree from scratch on each call, since Initialize first clears every row.
    ''' </summary>
    Public Sub LoadFunctions()
        Try
            Dim xmlDoc As New System.Xml.XmlDocument
            Dim iCat As Integer = 0


            ' First initialize the control as the root node.
            Initialize()

            xmlDoc = IsolatedStorageHelper.GetFile(IsolatedStorageHelper.FileType.MDXFunctions)

            ' Start from "MDXFunctions" node
            Dim xmlRoot As System.Xml.XmlNode = xmlDoc.SelectSingleNode("MDXFunctions")

            ' Each child needs Category, Name and Syntax attributes; a missing one makes
            ' GetNamedItem return Nothing and the load fails with an exception.
            For Each xmlChild As XmlNode In xmlRoot

                ' Get the category of this function.
                iCat = GetFunctionCategory(xmlChild.Attributes.GetNamedItem("Category").InnerText)
                ' When the category is the last row there is nothing below it, so a row is
                ' appended instead of inserted.
                If iCat = Me.Rows.Count - 1 Then
                    Me.Rows.Add()
                Else
                    ' Inserting right after the category places each new function above those
                    ' loaded before it, so a category lists its functions in reverse XML order.
                    Me.Rows.Insert(iCat + 1)
                End If
                ' Increment past the category node
                iCat = iCat + 1
                Me.Rows(iCat).IsNode = True
                Me.Rows(iCat).Node.Level = 2

                Me.SetData(iCat, 0, xmlChild.Attributes.GetNamedItem("Name").InnerText)

                ' The same append-or-insert choice is repeated for the syntax row, which always
                ' lands directly under its name row.
                If iCat = Me.Rows.Count - 1 Then
                    Me.Rows.Add()
                Else
                    Me.Rows.Insert(iCat + 1)
                End If
                ' Increment past the category and name node
                iCat = iCat + 1

                Me.Rows(iCat).IsNode = True
                Me.Rows(iCat).Node.Level = 3
                Me.SetData(iCat, 0, xmlChild.Attributes.GetNamedItem("Syntax").InnerText)

            Next

            ' Collapse nodes
            For iCat = 0 To Rows.Count - 1
                ' Every row starts collapsed, so only the root shows until the user expands it.
                Rows(iCat).Node.Collapsed = True
            Next

            Me.Refresh()

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the row index of the level-1 row whose text equals Category, appending such a row at
    ''' the end if none exists; with root at 0, the first category becomes row 1.
    ''' </summary>
    Private Function GetFunctionCategory(ByVal Category As String) As Integer
        Try

            Dim bFound As Boolean
            Dim iRow As Integer

            bFound = False
            For iRow = 0 To Me.Rows.Count - 1
                ' Only level-1 rows are compared, so a function name or syntax equal to a category
                ' name never matches.
                If Me.Rows(iRow).Node.Level = 1 Then
                    If Me.GetData(iRow, 0) = Category Then
                        GetFunctionCategory = iRow
                        bFound = True
                        Exit For
                    End If
                End If
            Next


            ' A category seen for the first time is always appended after all existing rows, so
            ' categories keep their first-seen XML order.
            If Not bFound Then
                ' Add a row
                Me.Rows.Add()
                ' Toggle node
                Me.Rows(Me.Rows.Count - 1).IsNode = True
                Me.Rows(Me.Rows.Count - 1).Node.Level = 1
                Me.SetData(Me.Rows.Count - 1, 0, Category)

            End If

            If Not bFound Then
                GetFunctionCategory = Me.Rows.Count - 1
            End If

            Return GetFunctionCategory

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally


        End Try
    End Function

#End Region

    ''' <summary>
    ''' Paints each row itself: background, expander box, icon and text, all offset from an indent
    ''' computed from the node level.
    ''' </summary>
    Private Sub FunctionsTree_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles Me.OwnerDrawCell
        Try


            Dim ImageVisibility As Boolean
            Dim Selected As Boolean
            Dim Level As Integer
            Dim w As Integer
            Dim i, j As Integer

            ImageVisibility = True
            ' Only the row matching RowSel is drawn as selected, so one row is highlighted even if
            ' a range is selected.
            If Me.RowSel = e.Row Then
                Selected = True
            Else
                Selected = False
            End If
            ' Both gradient colours are the same, so the selected background is a solid fill.
            Using bGradBrush As New LinearGradientBrush(e.Bounds, Color.DarkKhaki, Color.DarkKhaki, LinearGradientMode.Horizontal)

            ' Calc indent level * 13
            Level = (Me.Rows(e.Row).Node.Level - 1) * 13

            ' Calc left margin + indent
            w = 30 + Level

            ' Fill an indent
            If Selected Then
                e.Graphics.FillRectangle(bGradBrush, e.Bounds)
            Else
                e.Graphics.FillRectangle(Brushes.White, e.Bounds)
            End If
            End Using

            ' Draw node bitmaps
            If e.Row <> Me.Rows.Count - 1 Then
                ' A row gets an expander only when the next row is deeper, so the last row and
                ' level-3 syntax rows never show one.
                If Me.Rows(e.Row + 1).Node.Level > Me.Rows(e.Row).Node.Level Then
                    ' Worked example: level 3 gives indent (3-1)*13 = 26 and w = 56; with a
                    ' 20-pixel row at Y=0 the 8x8 box starts at X+40, Y=6. Level 0 gives w = 17.
                    e.Graphics.DrawRectangle(System.Drawing.Pens.Black, e.Bounds.X + w - 16, CInt(e.Bounds.Y + e.Bounds.Height / 2 - 4), 8, 8)
                    i = e.Bounds.X + w - 14
                    j = CInt(e.Bounds.Y + e.Bounds.Height / 2 - 4) + 4
                    ' A horizontal stroke alone is the minus for expanded; collapsed adds a
                    ' vertical stroke through its centre to form a plus.
                    If Me.Rows(e.Row).Node.Expanded Then
                        e.Graphics.DrawLine(System.Drawing.Pens.Black, i, j, i + 4, j)
                    Else
                        e.Graphics.DrawLine(System.Drawing.Pens.Black, i, j, i + 4, j)
                        e.Graphics.DrawLine(System.Drawing.Pens.Black, i + 2, j - 2, i + 2, j + 2)
                    End If
                End If
            End If

            ' Draw node graphic images
            If Me.Rows(e.Row).Node.Level <= 1 Then
                e.Graphics.DrawImage(_imgFolder, w + e.Bounds.X, e.Bounds.Y + 1)
            ElseIf Me.Rows(e.Row).Node.Level > 1 Then
                e.Graphics.DrawImage(_imgFunction, w + e.Bounds.X, e.Bounds.Y + 1)
            End If


            ' Draw text, with the same indent as DrawImage.
            If Selected Then
                ' If the cell is selected, display white letters 
                Dim size As SizeF = e.Graphics.MeasureString(CStr(Me.GetData(e.Row, 0)), Me.Font)

                ' Text starts after the folder image's width for every level and is centred
                ' vertically using the measured string height.
                e.Graphics.DrawString(CStr(Me.GetData(e.Row, 0)), _
                    Me.Font, _
                    Brushes.White, _
                    _imgFolder.Width + w + e.Bounds.X, _
                    e.Bounds.Y + (e.Bounds.Height - size.Height) / 2)
            Else
                Dim size As SizeF = e.Graphics.MeasureString(CStr(Me.GetData(e.Row, 0)), Me.Font)

                ' Display black letters
                e.Graphics.DrawString(CStr(Me.GetData(e.Row, 0)), _
                                Me.Font, _
                                Brushes.Black, _
                                _imgFolder.Width + w + e.Bounds.X, _
                                e.Bounds.Y + (e.Bounds.Height - size.Height) / 2)

            End If

            ' Raise flag so that the default handler won't paint this cell.
            e.Handled = True

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' A left double-click toggles the hit row's expansion and, for a syntax row, also reports that
    ''' text to listeners.
    ''' </summary>
    Private Sub FunctionsTree_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Dim iRow As Integer
        Dim sText As String

        Try
            If e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 2 Then
                iRow = Me.HitTest(e.X, e.Y).Row
                ' HitTest returns a negative row outside any row, which this range check filters
                ' out.
                If iRow >= 0 And iRow < Me.Rows.Count Then
                    Me.Rows(iRow).Node.Expanded = Not Me.Rows(iRow).Node.Expanded

                    ' Syntax rows have no children, so toggling them changes nothing visible
                    ' before the event is raised.
                    If Me.Rows(iRow).Node.Level = 3 Then
                        sText = CStr(Me.GetData(iRow, 0))
                        RaiseEvent FunctionClicked(Me, New FunctionClickedEventArgs(sText))
                    End If


                End If
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
#End Region

End Class

#Region "Eventargs for Function clicked"
''' <summary>
''' Immutable carrier for the text of the double-clicked syntax row.
''' </summary>
Public Class FunctionClickedEventArgs
    Inherits System.EventArgs

    Private _sText As String

    Public Sub New(ByVal text As String)
        _sText = text
    End Sub


    Public ReadOnly Property Text() As String
        Get
            Return _sText
        End Get
    End Property

End Class
#End Region
