''' <summary>
''' The two-column name/value list of the task pane's Properties frame.
''' </summary>
Public Class PropertyListGrid
    Inherits System.Windows.Forms.ListView

    Public Sub New()
        MyBase.New()
        Me.View = View.Details
        Me.FullRowSelect = True
        Me.HeaderStyle = ColumnHeaderStyle.Nonclickable
        Me.Columns.Add("Property")
        Me.Columns.Add("Value")
    End Sub

    ''' <summary>
    ''' Removes the properties of an earlier selection.
    ''' </summary>
    Public Sub Initialize()
        Me.Items.Clear()
    End Sub

    Public Sub AddProperty(ByVal name As String, ByVal value As String)
        Me.Items.Add(New ListViewItem(New String() {name, value}))
    End Sub

    Public Sub AutoSizeCols()
        Me.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
    End Sub

End Class
