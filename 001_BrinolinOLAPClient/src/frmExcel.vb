Imports Microsoft.Win32
Imports System.Windows.Forms
Imports Brinolin.OLAP.Controls
Imports Brinolin.GUI.Controls
Imports Brinolin.OLAP.Data
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1PrintDocument
Imports C1.C1PrintDocument
Imports C1.Win.C1PrintPreview
Imports Brinolin.OLAP.Constants


Partial Public Class frmExcel

    ''' <summary>
    ''' Builds the tool window holding the Database Explorer and Dimension Manager tabs; nothing
    ''' else is set up.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

End Class
