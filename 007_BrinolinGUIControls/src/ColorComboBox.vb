' A read-only drop-down list of the named colours that paints a small swatch of each colour before
' its name. The constructor fills the list once by reflection over Color, and the DrawItem handler
' turns each stored name back into a colour with Color.FromName, reusing one shared brush for both
' the swatch and the text.
Imports System.Windows.Forms

Public Class ColorComboBox

    Inherits ComboBox
    Private _SolidBrush As SolidBrush

    Public Sub New()
        MyBase.New()
        Try
            Initialize()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try
    End Sub
    Private Sub Initialize()
        Try
            MyBase.DropDownStyle = ComboBoxStyle.DropDownList
            ' OwnerDrawFixed makes the control raise DrawItem for every row, which
            ' ColorComboBox_DrawItem handles.
            MyBase.DrawMode = DrawMode.OwnerDrawFixed
            _SolidBrush = New SolidBrush(Color.AliceBlue)
            AddColors()
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try

    End Sub
    Private Sub AddColors()
        Try
            Dim colorValue As Color
            Dim colorMember As System.Reflection.PropertyInfo
            MyBase.BeginUpdate()
            MyBase.Items.Clear()
            For Each colorMember In colorValue.GetType.GetProperties
                ' Only properties whose getter returns Color are kept, which are the shared
                ' named-colour properties; A, R, G, B, Name and the Is flags return other types.
                If colorMember.GetGetMethod.ReturnType Is GetType(Color) Then
                    Me.Items.Add(colorMember.Name.ToString)
                End If
            Next
            MyBase.EndUpdate()
            MyBase.SelectedIndex = 0
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try

    End Sub
    Private Sub ColorComboBox_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs) Handles MyBase.DrawItem
        Try
            Dim item As String
            _SolidBrush.Color = Color.FromName(MyBase.Items.Item(e.Index))
            item = MyBase.Items.Item(e.Index)

            ' The swatch is a square inset 2 pixels with a side of the row height minus 4, and the
            ' text starts 2 pixels past one row height from the left edge.
            e.Graphics.FillRectangle(_SolidBrush, e.Bounds.X + 2, e.Bounds.Y + 2, e.Bounds.Height - 4, e.Bounds.Height - 4)
            _SolidBrush.Color = Color.Black
            Using itemFont As New Font("Arial", 8, FontStyle.Regular)
                e.Graphics.DrawString(item, itemFont, _SolidBrush, e.Bounds.X + e.Bounds.Height + 2, e.Bounds.Y + 1)
            End Using

        Catch ex As Exception

        Finally

        End Try
    End Sub

End Class
