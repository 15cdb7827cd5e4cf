Namespace GUI.OLAPControls
''' <summary>
''' Shows the properties of the selected grid cell in a name/value grid that
''' OLAPGrid.ShowCellProperties sets up. Close (the cancel button) ends the dialog.
''' </summary>
Public Class frmCellProperties
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
End Class
End Namespace
