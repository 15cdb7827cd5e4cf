Partial Class frmReportPreview
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents printPreview As C1.Win.C1PrintPreview.C1PrintPreview
    Friend WithEvents PreviewToolBarButton1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton2 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton3 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton4 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton5 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton6 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton7 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton8 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton9 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton10 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton11 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton12 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton13 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton14 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton15 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton16 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton17 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton18 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton19 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton20 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton21 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton22 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton23 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton24 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton25 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton26 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton27 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton28 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton29 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton30 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton31 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton32 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton33 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents C1PrintPreview1 As C1.Win.C1PrintPreview.C1PrintPreview
    Friend WithEvents PreviewToolBarButton34 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton35 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton36 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton37 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton38 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton39 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton40 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton41 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton42 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton43 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton44 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton45 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton46 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton47 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton48 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton49 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton50 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton51 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton52 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton53 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton54 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton55 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton56 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton57 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton58 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton59 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton60 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton61 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton62 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton63 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton64 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton65 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents PreviewToolBarButton66 As C1.Win.C1PrintPreview.PreviewToolBarButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmReportPreview))
        Me.C1PrintPreview1 = New C1.Win.C1PrintPreview.C1PrintPreview
        Me.PreviewToolBarButton34 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton35 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton36 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton37 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton38 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton39 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton40 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton41 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton42 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton43 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton44 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton45 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton46 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton47 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton48 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton49 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton50 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton51 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton52 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton53 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton54 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton55 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton56 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton57 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton58 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton59 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton60 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton61 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton62 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton63 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton64 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton65 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.PreviewToolBarButton66 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        CType(Me.C1PrintPreview1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.C1PrintPreview1.C1DPageSettings = "color:False;landscape:False;margins:100,100,100,100;papersize:827,1169,QQA0ACAAKAAyADEAMAAgAHgAIAAyADkANwAgAG0AbQApAA=="
        Me.C1PrintPreview1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1PrintPreview1.Location = New System.Drawing.Point(0, 0)
        Me.C1PrintPreview1.Name = "C1PrintPreview1"
        Me.C1PrintPreview1.NavigationBar.Cursor = System.Windows.Forms.Cursors.Default
        Me.C1PrintPreview1.NavigationBar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C1PrintPreview1.NavigationBar.OutlineView.Cursor = System.Windows.Forms.Cursors.Default
        Me.C1PrintPreview1.NavigationBar.OutlineView.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C1PrintPreview1.NavigationBar.OutlineView.Indent = 19
        Me.C1PrintPreview1.NavigationBar.OutlineView.ItemHeight = 16
        Me.C1PrintPreview1.NavigationBar.OutlineView.TabIndex = 0
        Me.C1PrintPreview1.NavigationBar.OutlineView.Visible = False
        Me.C1PrintPreview1.NavigationBar.Padding = New System.Drawing.Point(6, 3)
        Me.C1PrintPreview1.NavigationBar.TabIndex = 2
        Me.C1PrintPreview1.NavigationBar.ThumbnailsView.AutoArrange = True
        Me.C1PrintPreview1.NavigationBar.ThumbnailsView.Cursor = System.Windows.Forms.Cursors.Default
        Me.C1PrintPreview1.NavigationBar.ThumbnailsView.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C1PrintPreview1.NavigationBar.ThumbnailsView.TabIndex = 0
        Me.C1PrintPreview1.NavigationBar.ThumbnailsView.Visible = True
        Me.C1PrintPreview1.NavigationBar.Width = 160
        Me.C1PrintPreview1.Size = New System.Drawing.Size(292, 273)
        Me.C1PrintPreview1.Splitter.Cursor = System.Windows.Forms.Cursors.VSplit
        Me.C1PrintPreview1.Splitter.Width = 3
        Me.C1PrintPreview1.StatusBar.Cursor = System.Windows.Forms.Cursors.Default
        Me.C1PrintPreview1.StatusBar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C1PrintPreview1.StatusBar.TabIndex = 4
        Me.C1PrintPreview1.TabIndex = 0
        Me.C1PrintPreview1.ToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.PreviewToolBarButton34, Me.PreviewToolBarButton35, Me.PreviewToolBarButton36, Me.PreviewToolBarButton37, Me.PreviewToolBarButton38, Me.PreviewToolBarButton39, Me.PreviewToolBarButton40, Me.PreviewToolBarButton41, Me.PreviewToolBarButton42, Me.PreviewToolBarButton43, Me.PreviewToolBarButton44, Me.PreviewToolBarButton45, Me.PreviewToolBarButton46, Me.PreviewToolBarButton47, Me.PreviewToolBarButton48, Me.PreviewToolBarButton49, Me.PreviewToolBarButton50, Me.PreviewToolBarButton51, Me.PreviewToolBarButton52, Me.PreviewToolBarButton53, Me.PreviewToolBarButton54, Me.PreviewToolBarButton55, Me.PreviewToolBarButton56, Me.PreviewToolBarButton57, Me.PreviewToolBarButton58, Me.PreviewToolBarButton59, Me.PreviewToolBarButton60, Me.PreviewToolBarButton61, Me.PreviewToolBarButton62, Me.PreviewToolBarButton63, Me.PreviewToolBarButton64, Me.PreviewToolBarButton65, Me.PreviewToolBarButton66})
        Me.C1PrintPreview1.ToolBar.Cursor = System.Windows.Forms.Cursors.Default
        Me.C1PrintPreview1.ToolBar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PreviewToolBarButton34.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.FileOpen
        Me.PreviewToolBarButton34.ImageIndex = 0
        Me.PreviewToolBarButton34.ToolTipText = "File Open"
        Me.PreviewToolBarButton35.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.FileSave
        Me.PreviewToolBarButton35.ImageIndex = 1
        Me.PreviewToolBarButton35.ToolTipText = "File Save"
        Me.PreviewToolBarButton36.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.FilePrint
        Me.PreviewToolBarButton36.ImageIndex = 2
        Me.PreviewToolBarButton36.ToolTipText = "Print"
        Me.PreviewToolBarButton37.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.FilePageSetup
        Me.PreviewToolBarButton37.ImageIndex = 3
        Me.PreviewToolBarButton37.ToolTipText = "Page Setup"
        Me.PreviewToolBarButton38.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.FileReflow
        Me.PreviewToolBarButton38.ImageIndex = 4
        Me.PreviewToolBarButton38.ToolTipText = "Reflow"
        Me.PreviewToolBarButton39.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.Stop
        Me.PreviewToolBarButton39.ImageIndex = 5
        Me.PreviewToolBarButton39.ToolTipText = "Stop"
        Me.PreviewToolBarButton39.Visible = False
        Me.PreviewToolBarButton40.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.None
        Me.PreviewToolBarButton40.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.PreviewToolBarButton41.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.ShowNavigationBar
        Me.PreviewToolBarButton41.ImageIndex = 6
        Me.PreviewToolBarButton41.Pushed = True
        Me.PreviewToolBarButton41.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.PreviewToolBarButton41.ToolTipText = "Show Navigation Bar"
        Me.PreviewToolBarButton42.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.None
        Me.PreviewToolBarButton42.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.PreviewToolBarButton43.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.MouseHand
        Me.PreviewToolBarButton43.ImageIndex = 7
        Me.PreviewToolBarButton43.Pushed = True
        Me.PreviewToolBarButton43.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.PreviewToolBarButton43.ToolTipText = "Hand Tool"
        Me.PreviewToolBarButton44.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.MouseZoom
        Me.PreviewToolBarButton44.ImageIndex = 8
        Me.PreviewToolBarButton44.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.PreviewToolBarButton44.ToolTipText = "Zoom In Tool"
        Me.PreviewToolBarButton45.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.MouseZoomOut
        Me.PreviewToolBarButton45.ImageIndex = 25
        Me.PreviewToolBarButton45.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.PreviewToolBarButton45.ToolTipText = "Zoom Out Tool"
        Me.PreviewToolBarButton45.Visible = False
        Me.PreviewToolBarButton46.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.MouseSelect
        Me.PreviewToolBarButton46.ImageIndex = 9
        Me.PreviewToolBarButton46.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.PreviewToolBarButton46.ToolTipText = "Select Text"
        Me.PreviewToolBarButton47.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.FindText
        Me.PreviewToolBarButton47.ImageIndex = 10
        Me.PreviewToolBarButton47.ToolTipText = "Find Text"
        Me.PreviewToolBarButton48.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.None
        Me.PreviewToolBarButton48.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.PreviewToolBarButton49.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.GoFirst
        Me.PreviewToolBarButton49.Enabled = False
        Me.PreviewToolBarButton49.ImageIndex = 11
        Me.PreviewToolBarButton49.ToolTipText = "First Page"
        Me.PreviewToolBarButton50.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.GoPrev
        Me.PreviewToolBarButton50.Enabled = False
        Me.PreviewToolBarButton50.ImageIndex = 12
        Me.PreviewToolBarButton50.ToolTipText = "Previous Page"
        Me.PreviewToolBarButton51.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.GoNext
        Me.PreviewToolBarButton51.ImageIndex = 13
        Me.PreviewToolBarButton51.ToolTipText = "Next Page"
        Me.PreviewToolBarButton52.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.GoLast
        Me.PreviewToolBarButton52.ImageIndex = 14
        Me.PreviewToolBarButton52.ToolTipText = "Last Page"
        Me.PreviewToolBarButton53.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.None
        Me.PreviewToolBarButton53.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.PreviewToolBarButton54.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.HistoryPrev
        Me.PreviewToolBarButton54.Enabled = False
        Me.PreviewToolBarButton54.ImageIndex = 15
        Me.PreviewToolBarButton54.ToolTipText = "Previous View"
        Me.PreviewToolBarButton55.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.HistoryNext
        Me.PreviewToolBarButton55.Enabled = False
        Me.PreviewToolBarButton55.ImageIndex = 16
        Me.PreviewToolBarButton55.ToolTipText = "Next View"
        Me.PreviewToolBarButton56.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.None
        Me.PreviewToolBarButton56.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.PreviewToolBarButton56.Visible = False
        Me.PreviewToolBarButton57.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.ZoomOut
        Me.PreviewToolBarButton57.ImageIndex = 17
        Me.PreviewToolBarButton57.ToolTipText = "Zoom Out"
        Me.PreviewToolBarButton57.Visible = False
        Me.PreviewToolBarButton58.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.ZoomIn
        Me.PreviewToolBarButton58.ImageIndex = 18
        Me.PreviewToolBarButton58.ToolTipText = "Zoom In"
        Me.PreviewToolBarButton58.Visible = False
        Me.PreviewToolBarButton59.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.None
        Me.PreviewToolBarButton59.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.PreviewToolBarButton59.Visible = False
        Me.PreviewToolBarButton60.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.ViewActualSize
        Me.PreviewToolBarButton60.ImageIndex = 19
        Me.PreviewToolBarButton60.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.PreviewToolBarButton60.ToolTipText = "Actual Size"
        Me.PreviewToolBarButton61.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.ViewFullPage
        Me.PreviewToolBarButton61.ImageIndex = 20
        Me.PreviewToolBarButton61.Pushed = True
        Me.PreviewToolBarButton61.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.PreviewToolBarButton61.ToolTipText = "Full Page"
        Me.PreviewToolBarButton62.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.ViewPageWidth
        Me.PreviewToolBarButton62.ImageIndex = 21
        Me.PreviewToolBarButton62.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.PreviewToolBarButton62.ToolTipText = "Page Width"
        Me.PreviewToolBarButton63.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.ViewTwoPages
        Me.PreviewToolBarButton63.ImageIndex = 22
        Me.PreviewToolBarButton63.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.PreviewToolBarButton63.ToolTipText = "Two Pages"
        Me.PreviewToolBarButton64.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.ViewFourPages
        Me.PreviewToolBarButton64.ImageIndex = 23
        Me.PreviewToolBarButton64.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.PreviewToolBarButton64.ToolTipText = "Four Pages"
        Me.PreviewToolBarButton65.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.None
        Me.PreviewToolBarButton65.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.PreviewToolBarButton65.Visible = False
        Me.PreviewToolBarButton66.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.HelpShow
        Me.PreviewToolBarButton66.ImageIndex = 24
        Me.PreviewToolBarButton66.ToolTipText = "Help"
        Me.PreviewToolBarButton66.Visible = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 273)
        Me.Controls.Add(Me.C1PrintPreview1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmReportPreview"
        Me.Text = "Preview"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.C1PrintPreview1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
End Class
