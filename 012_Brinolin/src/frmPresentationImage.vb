' Lets the user assign an image file to each presentation image in a list and writes the chosen
' paths back when confirmed. The constructor keeps the caller's list, and Initialize fills a grid
' from it: one row per image, with the sheet in column 0 and the path in column 1. A cell button
' opens a multi-select file dialog, and the sorted files fill the path column downward from the
' clicked row. OK runs Save, which copies column 1 back onto the list items in order, then closes.
' Cancel closes without saving.
Option Explicit On 
Option Strict On

Imports System.Collections
Imports Brinolin.GUI.Controls
Imports Brinolin.GUI

''' <summary>
''' Provides a form to select presentation images.
''' </summary>
Public Class frmPresentationImage

#Region " Private Members "

    ''' <summary>
    ''' Created in code rather than by the designer, so its CellButtonClick handler only takes
    ''' effect once Initialize assigns this field.
    ''' </summary>
    Private WithEvents _grid As PresentationImageGrid
    ''' <summary>
    ''' The same list the caller passed in, kept so Save can write the edited paths back onto its
    ''' items.
    ''' </summary>
    Private _presImages As ArrayList

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Creates a new instance of the <see cref="frmPresentationImage"/> class.
    ''' </summary>
    ''' <param name="presentationImages">Arraylist containing the images.</param>
    Public Sub New(ByVal presentationImages As ArrayList)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The check runs after InitializeComponent, so a null argument throws only once the form's
        ' controls have been built.
        If presentationImages Is Nothing Then
            Throw New System.ArgumentNullException("presentationImages")
        End If

        'Add any initialization after the InitializeComponent() call
        _presImages = presentationImages
        Initialize()
    End Sub

#End Region

#Region " Form Re-Initialization "

    ''' <summary>
    ''' Fills the grid with the presentation images.
    ''' </summary>
    Private Sub Initialize()
        Try
            _grid = New PresentationImageGrid
            Me.pnlContainer.Controls.Add(_grid)
            _grid.Dock = DockStyle.Fill

            Dim obj As Object
            For Each obj In _presImages
                ' The exact type is compared, so an instance of a derived type also goes to the
                ' ArgumentException branch.
                If obj.GetType Is GetType(Brinolin.GUI.OLAPControls.PresentationImage) Then
                    Dim img As Brinolin.GUI.OLAPControls.PresentationImage = CType(obj, GUI.OLAPControls.PresentationImage)
                    ' Each image appends one row at the end, so rows follow the list order.
                    _grid.Rows.Count = _grid.Rows.Count + 1
                    _grid.SetData(_grid.Rows.Count - 1, 0, img.Sheet)
                    _grid.SetData(_grid.Rows.Count - 1, 1, img.imagePath)
                Else
                    ' This is caught below and passed to ClientHelper, so rows added before the
                    ' bad item stay in the grid and the form still opens.
                    Throw New ArgumentException("Object is not of type 'PresentationImage'")
                End If
            Next
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

#End Region

#Region " Grid Events "

    Private Sub _grid_CellButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _grid.CellButtonClick
        Dim rowIndex As Integer
        rowIndex = e.Row
        Try
            Dim dlgOpenFile As OpenFileDialog
            Dim Filter As String
            Dim result As DialogResult
            Dim fileName As String
            Dim i As Integer
            Filter = "Jpeg files (*.jpg;*.jpeg)|*.jpg;*.jpeg|Gif files (*.gif)|*.gif|Metafiles (*.emf)|*.emf|Bmp files (*.bmp)|*.bmp|Png files (*.png)|*.png|All graphic files (*.emf;*.bmp;*.gif;*.jpg;*.jpeg;*.png)|*.emf;*.bmp;*.gif;*.jpg;*.jpeg;*.png"

            dlgOpenFile = New Windows.Forms.OpenFileDialog
            dlgOpenFile.Title = "Select Image"
            dlgOpenFile.Multiselect = True
            dlgOpenFile.Filter = Filter
            result = dlgOpenFile.ShowDialog

            If result = DialogResult.OK Then
                Dim fileList As String()
                ' A copy is sorted, so the dialog's own FileNames array is never reordered.
                fileList = CType(dlgOpenFile.FileNames.Clone, String())

                ' Sorts by the trailing number in each name, so for example img2.jpg comes before
                ' img10.jpg.
                Array.Sort(fileList, New FileNameComparer)

                For i = 0 To fileList.GetLength(0) - 1
                    fileName = fileList(i)
                    ' Files beyond the last grid row are dropped, and the rows above the clicked
                    ' row are never changed.
                    If rowIndex >= _grid.Rows.Count Then Exit For
                    _grid.SetData(rowIndex, 1, fileName)
                    rowIndex += 1
                Next
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

#End Region

#Region " Form Events "

    ''' <summary>
    ''' Handles the <see cref="cmdOK"/>'s Click event.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' Save handles its own exceptions, so the form closes even if writing a path fails.
            Save()
            Me.Close()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub Save()
        Dim i As Integer
        ' Starts at row 1, so list item n takes its path from grid row n + 1.
        i = 1
        Try
            Dim img As GUI.OLAPControls.PresentationImage
            For Each img In _presImages
                img.imagePath = CType(_grid.GetData(i, 1), String)
                i = i + 1
            Next
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the <see cref="cmdCancel"/>'s Click event.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            ' Closes without calling Save, so paths edited in the grid are never written to the
            ' list.
            Me.Close()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

#End Region

End Class

''' <summary>
''' Orders file names by a one- or two-digit number just before a three-letter extension, and falls
''' back to plain string order when either name has none.
''' </summary>
Public Class FileNameComparer : Implements IComparer

    Public Sub New()

    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim xVersion As Integer
        Dim yVersion As Integer
        Dim xSet As Boolean = False
        Dim ySet As Boolean = False
        Try
            Dim sVersion As String
            ' The two characters at Length - 6 sit just before a four-character ending such as
            ' ".jpg". For "img12.jpg" (length 9) they are "12", giving 12.
            If CType(x, String).Length >= 6 Then
                sVersion = CType(x, String).Substring(CType(x, String).Length - 6, 2)
                If IsNumeric(sVersion) Then
                    xVersion = CInt(sVersion)
                    xSet = True
                End If
            End If
            If CType(y, String).Length >= 6 Then
                sVersion = CType(y, String).Substring(CType(y, String).Length - 6, 2)
                If IsNumeric(sVersion) Then
                    yVersion = CInt(sVersion)
                    ySet = True
                End If
            End If
            ' When the two characters are not numeric, the single character at Length - 5 is tried
            ' instead. For "img3.jpg", "g3" is not a number, so "3" is used.
            If xSet = False Then
                If CType(x, String).Length >= 5 Then
                    sVersion = CType(x, String).Substring(CType(x, String).Length - 5, 1)
                    If IsNumeric(sVersion) Then
                        xVersion = CInt(sVersion)
                        xSet = True
                    End If
                End If
            End If
            If ySet = False Then
                If CType(y, String).Length >= 5 Then
                    sVersion = CType(y, String).Substring(CType(y, String).Length - 5, 1)
                    If IsNumeric(sVersion) Then
                        yVersion = CInt(sVersion)
                        ySet = True
                    End If
                End If
            End If
            ' If only one name has a number, both are compared as whole strings rather than mixing
            ' the two kinds of comparison.
            If xSet = False Or ySet = False Then
                If Convert.ToString(x) < Convert.ToString(y) Then
                    Return -1
                ElseIf Convert.ToString(x) = Convert.ToString(y) Then
                    Return 0
                Else
                    Return 1
                End If
            End If
            If xVersion < yVersion Then
                Return -1
            ElseIf xVersion = yVersion Then
                Return 0
            Else
                Return 1
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

End Class
