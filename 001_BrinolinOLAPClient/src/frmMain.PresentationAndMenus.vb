' Builds the main form's Edit, View, Navigation and Dimension Manager menus, and switches the
' report area in and out of a full-screen presentation mode. Each menu item is built with this
' form and a public Boolean member looked up by name, so the predicate functions here
' (GetExplorerEnabled, CanManageDimensions and the like) are coupled to the menus through strings.
' Entering presentation mode moves the main menu and the toolbar into a small floating form owned
' by the report container. Leaving it goes through the project form's close-button handler. Every
' method routes exceptions to ClientHelper.HandleException instead of letting them propagate.
#Region "Imports"
Imports Brinolin.GUI.Controls
Imports Brinolin.GUI.Controls.CustomControls
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.OLAP.Constants
Imports Brinolin.OLAP.Data
Imports Brinolin.XML.Helper
Imports Brinolin.General.Attributes
Imports Brinolin.OLAP.Controls
Imports Brinolin.OLAP.Office2.PowerpointHelper

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends the Edit menu to mnuMain, so the order in which the Create*Menu methods are called
    ''' sets the order of the top-level menus. The numbers passed to imgList.Images are positions in
    ''' the image list, so reordering that list changes the icons shown here.
    ''' </summary>
    Private Sub CreateEditMenu()
        Try
            Dim mnuItemEdit As OLAPMenuitem 'edit menu
            Dim mnuItem As OLAPMenuitem

            mnuItemEdit = New OLAPMenuitem("&Edit", False)
            mnuMain.MenuItems.Add(mnuItemEdit)

            ' GetMethod(String) finds only public methods and returns Nothing when no member has
            ' that name, and it throws AmbiguousMatchException if the name is overloaded. The
            ' named predicates must therefore stay Public, keep their names and have no overloads.
            mnuItem = New OLAPMenuitem("Undo", True, Me, Me.GetType.GetMethod("CanUndo"))
            mnuItem.Image = imgList.Images(52)
            mnuItemEdit.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Redo", True, Me, Me.GetType.GetMethod("CanRedo"))
            mnuItem.Image = imgList.Images(51)
            mnuItemEdit.MenuItems.Add(mnuItem)

            ' A "-" caption with no predicate separates Undo and Redo from the clipboard group.
            mnuItem = New OLAPMenuitem("-", True)
            mnuItemEdit.MenuItems.Add(mnuItem)

            ' Copy and Copy Report... share the IsDataRetrievedInSpreadsheet predicate, and Paste
            ' uses CanCommit instead.
            mnuItem = New OLAPMenuitem("Copy", True, Me, Me.GetType.GetMethod("IsDataRetrievedInSpreadsheet"))
            mnuItem.Shortcut = Shortcut.CtrlC
            mnuItem.Image = imgList.Images(44)
            mnuItemEdit.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Paste", True, Me, Me.GetType.GetMethod("CanCommit"))
            mnuItem.Shortcut = Shortcut.CtrlV
            mnuItemEdit.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Copy Report...", True, Me, Me.GetType.GetMethod("IsDataRetrievedInSpreadsheet"))
            mnuItemEdit.MenuItems.Add(mnuItem)
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one header entry with a fixed image under the given parent. Unlike the other builders
    ''' it takes the parent and caption as arguments, so it can be reused for several help headings.
    ''' </summary>
    Private Sub CreateHelpMenuItem(ByVal text As String, ByVal parentMenuItem As CustomMenuItem)
        Try
            Dim mnuItemHelp As CustomMenuItem

            mnuItemHelp = New OLAPMenuitem(text, True)
            ' IsHeader is set through the CustomMenuItem-typed variable, even though the instance
            ' is an OLAPMenuitem.
            mnuItemHelp.IsHeader = True
            mnuItemHelp.Image = imgList.Images(37)
            parentMenuItem.MenuItems.Add(mnuItemHelp)

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when a report is selected and neither the layout manager nor the database
    ''' explorer reports GetReleased. For example, with a report selected and only the layout
    ''' manager released, the result is False. The View menu uses this for both the Database
    ''' Explorer and the Layout Manager items.
    ''' </summary>
    Public Function GetDatabaseExplorerEnabled() As Boolean
        Dim enabled As Boolean = True
        Try
            If Me.IsReportSelected Then
                ' Or evaluates both sides, so both panes are read even when the first is already
                ' released.
                If Me._frmProject.usrfrmLayoutManager.GetReleased = True Or Me._frmProject.usrfrmDatabaseExplorer.GetReleased = True Then
                    enabled = False
                End If
            Else
                enabled = False
            End If

            ' If an exception is handled, control leaves the Try without a Return, and the
            ' function yields the Boolean default, False.
            Return enabled
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Function

    'View GetExplorerEnabled
    Public Function GetExplorerEnabled() As Boolean
        ' Requires an open project. With both panes released it returns False, and with only the
        ' database explorer released it returns False unless a report is selected. Example:
        ' project open, layout manager released, database explorer not released, no report
        ' selected gives True.
        Dim enabled As Boolean = True
        Try

            '''''''''''''''''''''''''''''''''''''''''''
            'BASED ON PROJECT AND WHICH PANE IS OPEN|'
            '''''''''''''''''''''''''''''''''''''''''''
            'if project open
            If Me.IsProjectOpen Then

                'if they're both open then hide them
                If Me._frmProject.usrfrmLayoutManager.GetReleased = True And Me._frmProject.usrfrmDatabaseExplorer.GetReleased = True Then
                    enabled = False
                Else
                    'or where one of them is hidden but the report container is not
                    If Me._frmProject.usrfrmDatabaseExplorer.GetReleased = True And Not Me.IsReportSelected Then
                        ' This branch runs only when the two panes are not both released, so it
                        ' covers the database explorer alone being released.
                        enabled = False
                    End If
                End If

            Else
                enabled = False
            End If
            Return enabled
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' True only when a report is selected and the dimension manager pane does not report
    ''' GetReleased. No report selected gives False, and so does any handled exception.
    ''' </summary>
    Public Function GetDimensionManagerEnabled() As Boolean
        Dim enabled As Boolean = True
        Try
            If Me.IsReportSelected Then
                If Me._frmProject.usrfrmDimensionManager.GetReleased Then
                    enabled = False
                End If
            Else
                enabled = False
            End If

            Return enabled
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Function

#Region "Presentation Mode"

    ''' <summary>
    ''' Cancelling the close hides the floating menu form instead of disposing it, so the main menu
    ''' and toolbar that PresentationMode moved onto it are not destroyed with it.
    ''' </summary>
    Friend Sub frmMenu_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        e.Cancel = True
        Me.frmMenu.Visible = False
    End Sub


    ''' <summary>
    ''' Without a report it always returns True. With a report it is the negation of the report
    ''' container's GetReleased. Apart from handled exceptions, which yield False here too, it is
    ''' the complement of IsPresentationModeActivated.
    ''' </summary>
    Public Function IsPresentationModeNotActivated() As Boolean
        Try
            If ExistsReport() Then
                If _frmProject.usrfrmReportContainer.GetReleased Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Same test as IsInPresentationMode, but it checks ExistsReport first and returns False when
    ''' there is none, instead of reading the container directly.
    ''' </summary>
    Public Function IsPresentationModeActivated() As Boolean
        Try
            If ExistsReport() Then
                If _frmProject.usrfrmReportContainer.GetReleased Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Function

    'Export as images into powerpoint presentation
    Public Sub ExportPowerpointPresentationAsImages()
        ' Runs two dialogs in sequence. The presentation path is taken only if the first returns
        ' OK, and the export happens only if the second also returns OK. Cancelling either step
        ' exits quietly.
        Try
            Dim pptPath As String
            Dim folderPath As String
            Dim fileFilter As String = "Presentation (*.ppt)|*.ppt"
            Dim browser As OpenFileDialog = New OpenFileDialog
            browser.Title = "Step 1 of 2: Select Presentation"
            browser.Multiselect = False
            browser.Filter = fileFilter
            ' Multiselect is off, so FileName holds the single chosen presentation.
            Dim dr As DialogResult = browser.ShowDialog
            If dr = DialogResult.OK Then
                pptPath = browser.FileName
                fileFilter = "Jpeg files (*.jpg;*.jpeg)|*.jpg;*.jpeg|Gif files (*.gif)|*.gif|Metafiles (*.emf)|*.emf|Bmp files (*.bmp)|*.bmp|Png files (*.png)|*.png|All graphic files (*.emf;*.bmp;*.gif;*.jpg;*.jpeg;*.png)|*.emf;*.bmp;*.gif;*.jpg;*.jpeg;*.png"
                Dim saveBrowser As SaveFileDialog = New SaveFileDialog
                saveBrowser.Title = "Step 2 of 2: Select Image Location"
                saveBrowser.Filter = fileFilter
                dr = saveBrowser.ShowDialog
                If dr = DialogResult.OK Then
                    folderPath = saveBrowser.FileName
                    Try
                        ' The path chosen in the save dialog is passed as the second argument. The
                        ' filter the user picked there is not read back, so the image format is
                        ' not taken from it.
                        ExportPresentationImages(pptPath, folderPath)
                        MessageBox.Show("Powerpoint presentation has been exported as images into the specified folder.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Catch ex As Exception
                        ' Export errors are caught here and shown to the user with the exception
                        ' text. They do not reach the outer handler, so only dialog or setup
                        ' failures go to HandleException.
                        MessageBox.Show("Powerpoint presentation could not be exported as images due to the following error:" & vbCrLf & vbCrLf & ex.Message, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try
                End If
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same toggle as PresentationMode, wrapped in its own handler. Calling it while presentation
    ''' mode is active leaves the mode.
    ''' </summary>
    Public Sub ViewPresentation()
        Try
            'configure the report area to take up the whole screen
            PresentationMode()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the container's state without checking ExistsReport, so it needs _frmProject and its
    ''' report container to exist.
    ''' </summary>
    Public ReadOnly Property IsInPresentationMode() As Boolean
        Get
            Return _frmProject.usrfrmReportContainer.GetReleased
        End Get
    End Property

    'View PresentationMode
    Public Sub PresentationMode()
        Dim Bmp As System.Drawing.Image
        Try
            ' The image array is sorted before either branch, so it is sorted on leaving as well
            ' as on entering.
            SortPresentationImageArray()

            ' Acts as a toggle. When the container is already released, leaving is delegated to
            ' the project form's close-button handler, as if the user had clicked the close
            ' button.
            If Me._frmProject.usrfrmReportContainer.GetReleased Then
                Me._frmProject.userForm_CloseButtonClicked(Me._frmProject.usrfrmReportContainer, New System.EventArgs)
            Else
                ' ReleaseEnabled is set before Release is called, and the close button is enabled
                ' afterwards, which gives the user a way back out of the mode.
                Me._frmProject.usrfrmReportContainer.ReleaseEnabled = True
                Me._frmProject.usrfrmReportContainer.Release()
                Me._frmProject.usrfrmReportContainer.HasCloseButton = True
                ' Mono maximizes a form only through a window manager: where there is none, the
                ' report area gets the screen's working area itself.
                Me._frmProject.usrfrmReportContainer.Bounds = Screen.PrimaryScreen.WorkingArea
                Me._frmProject.usrfrmReportContainer.WindowState = FormWindowState.Maximized
                Me._frmProject.usrfrmReportContainer.Title = "Presentation Mode"

                'hide the title bar
                Me._frmProject.usrfrmReportContainer.pnlTitleBar.Visible = False
                ' Shifts the content panel up by the space the hidden title bar used, keeping its
                ' bottom edge in place. For example, Top 20 and Height 400 become Top 0 and Height
                ' 420, and the bottom stays at 420. These two lines must stay paired.
                With Me._frmProject.usrfrmReportContainer.pnlContent
                    .Top -= 20
                    .Height += 20
                End With

                Me._frmProject.usrfrmReportContainer.pnlTitleBar.Visible = False

                If Not ExistsReport() Then Me._frmProject.ClaudiaWinHelper.Visible = False

                ' A new floating form is created on every entry into the mode. Because closing it
                ' is cancelled, it stays alive after the user closes it.
                Me.frmMenu = New Form
                Me.frmMenu.ShowInTaskbar = False
                AddHandler Me.frmMenu.Closing, AddressOf Me.frmMenu_Closing
                ' Mono draws no menu bar on a tool window, so the window gets a sizable border.
                Me.frmMenu.FormBorderStyle = FormBorderStyle.Sizable
                ' The main menu object is handed to the floating form, and Me.Menu is then
                ' cleared. This form is left without a menu until the mode is left.
                Me.frmMenu.Menu = Me.Menu
                ' Mono leaves the menu on the main form as well, where Windows takes it off: then
                ' giving it back on leaving presentation mode would change nothing.
                Me.Menu = Nothing
                Me.frmMenu.Left = 2
                Me.frmMenu.Top = 20
                ' The height leaves 80 pixels above the toolbar for the menu bar and window frame.
                ' With a toolbar 28 high, the form is 108 pixels tall, and MaximumSize holds it at
                ' that height and at the report container's width.
                Me.frmMenu.Height = 80 + Me._tbMain.Height
                Me.frmMenu.Width = 300
                Me.frmMenu.MaximumSize = New Size(Me._frmProject.usrfrmReportContainer.Width, 80 + Me._tbMain.Height)
                ' Adding _tbMain to another control collection removes it from its current parent,
                ' so the toolbar leaves the main form while presentation mode is active.
                Me.frmMenu.Controls.Add(Me._tbMain)
                ' An owned form stays above its owner and is minimized with it, so the floating
                ' menu stays visible over the full-screen report area.
                Me.frmMenu.Owner = Me._frmProject.usrfrmReportContainer
                Me._frmProject.usrfrmReportContainer.Name = "Report Area"
                Me._frmProject.usrfrmReportContainer.Text = "Report Area"
                Me._frmProject.usrfrmReportContainer.ShowInTaskbar = False
                ' The background image is chosen by the caption of the selected sheet tab, so a
                ' sheet with no matching presentation image keeps its current background.
                Dim pi As PresentationImage = Me._frmProject.GetPresentationImage(Me._frmProject.tabSheets.GetSelectedTabpage.Text)

                If Not pi Is Nothing Then

                    Bmp = Me._frmProject.GetImage(pi.imagePath, True)

                    ' GetImage may return Nothing, and in that case the existing background is
                    ' left unchanged.
                    If Not Bmp Is Nothing Then Me._frmProject.reportContainer.BackgroundImage = Bmp

                End If
                ' Mono activates a shown form only through a window manager: the report area takes
                ' the focus itself, so that its KeyDown sees the keys that move between the sheets.
                Me._frmProject.usrfrmReportContainer.Focus()

            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Appends the View menu. Toolbar and Status Bar get no predicate object or method, unlike the
    ''' other entries.
    ''' </summary>
    Private Sub CreateViewMenu()
        Try
            Dim mnuItemView As OLAPMenuitem 'view menu
            Dim mnuItem As OLAPMenuitem

            mnuItemView = New OLAPMenuitem("&View", False)
            mnuMain.MenuItems.Add(mnuItemView)

            mnuItem = New OLAPMenuitem("Explorer", True, Me, Me.GetType.GetMethod("GetExplorerEnabled"))
            mnuItemView.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("-", True)
            mnuItemView.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Database Explorer", True, Me, Me.GetType.GetMethod("GetDatabaseExplorerEnabled"))
            ' Keeps a reference to the Database Explorer item so that other code can reach it
            ' directly, and not only through the menu tree.
            _mnuItemBrowser = mnuItem
            mnuItemView.MenuItems.Add(mnuItem)

            ' Layout Manager reuses GetDatabaseExplorerEnabled, so both items share the same
            ' enabled rule.
            mnuItem = New OLAPMenuitem("Layout Manager", True, Me, Me.GetType.GetMethod("GetDatabaseExplorerEnabled"))
            mnuItemView.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Tools", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            mnuItemView.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("-", True)
            mnuItemView.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Dimension Manager", True, Me, Me.GetType.GetMethod("GetDimensionManagerEnabled"))
            mnuItemView.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("-", True)
            mnuItemView.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Dashboard View", True, Me, Me.GetType.GetMethod("IsReportSelected"))
            mnuItem.Shortcut = Shortcut.None
            mnuItemView.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("-", True)
            mnuItemView.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Toolbar", True)
            mnuItemView.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Status Bar", True)
            mnuItemView.MenuItems.Add(mnuItem)

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Passes the request straight to the project's dimension manager. A missing project or
    ''' dimension manager surfaces only as a handled exception.
    ''' </summary>
    Public Sub ConvertToSelectedMembers()
        Try
            Me._frmProject._DimensionManager.ConvertMarkedMembersToSelectedMembers()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Appends the Navigation menu. The four drill entries share IsReportNavigator, Isolate and
    ''' Eliminate share IsReportEliminator, and the remaining entries use
    ''' IsSelectedReportNotReportDesigner, except Restore Eliminated Members.
    ''' </summary>
    Private Sub CreateNavigationMenu()
        Try
            Dim mnuItemNavigation As OLAPMenuitem
            Dim mnuItem As OLAPMenuitem

            mnuItemNavigation = New OLAPMenuitem("&Navigation", False)
            mnuMain.MenuItems.Add(mnuItemNavigation)

            mnuItem = New OLAPMenuitem("Drill Down", True, Me, Me.GetType.GetMethod("IsReportNavigator"))
            mnuItem.Shortcut = Shortcut.CtrlD
            mnuItemNavigation.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Drill Up", True, Me, Me.GetType.GetMethod("IsReportNavigator"))
            mnuItem.Shortcut = Shortcut.CtrlU
            mnuItemNavigation.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Contract Member", True, Me, Me.GetType.GetMethod("IsReportNavigator"))
            ' Contract and Expand Member take the Shift variants of the Drill Up and Drill Down
            ' shortcuts (Ctrl+U and Ctrl+D).
            mnuItem.Shortcut = Shortcut.CtrlShiftU
            mnuItemNavigation.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Expand Member", True, Me, Me.GetType.GetMethod("IsReportNavigator"))
            mnuItem.Shortcut = Shortcut.CtrlShiftD
            mnuItemNavigation.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("-", True)
            mnuItemNavigation.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Isolate", True, Me, Me.GetType.GetMethod("IsReportEliminator"))
            mnuItemNavigation.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Eliminate", True, Me, Me.GetType.GetMethod("IsReportEliminator"))
            mnuItemNavigation.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Restore Eliminated Members", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            mnuItemNavigation.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("-", True)
            mnuItemNavigation.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Switch Dimensions", True, Me, Me.GetType.GetMethod("IsSelectedReportNotReportDesigner"))
            mnuItem.Shortcut = Shortcut.CtrlW
            mnuItemNavigation.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("-", True)
            mnuItemNavigation.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Expand", True, Me, Me.GetType.GetMethod("IsSelectedReportNotReportDesigner"))
            mnuItemNavigation.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Drill", True, Me, Me.GetType.GetMethod("IsSelectedReportNotReportDesigner"))
            mnuItemNavigation.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("-", True)
            mnuItemNavigation.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Remember Expanded Members", True, Me, Me.GetType.GetMethod("IsSelectedReportNotReportDesigner"))
            mnuItemNavigation.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("-", True)
            mnuItemNavigation.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Remove Empty Columns", True, Me, Me.GetType.GetMethod("IsSelectedReportNotReportDesigner"))
            mnuItemNavigation.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Remove Empty Rows", True, Me, Me.GetType.GetMethod("IsSelectedReportNotReportDesigner"))
            mnuItemNavigation.MenuItems.Add(mnuItem)
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Public, unlike the other menu builders. Every entry except Manage Dimensions... uses
    ''' IsSelectedReportOlapDataConsumer as its predicate.
    ''' </summary>
    Public Sub CreateDimensionManagerMenu()
        Try
            Dim mnuItemDimensionManager As OLAPMenuitem
            Dim mnuItem As OLAPMenuitem
            mnuItemDimensionManager = New OLAPMenuitem("&Dimension Manager", False)
            mnuMain.MenuItems.Add(mnuItemDimensionManager)

            mnuItem = New OLAPMenuitem("Maximize Dimensions", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Minimize Dimensions", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("-", True)
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Refresh Selected Dimension", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Refresh All Dimensions", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("-", True)
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            ' This is the only entry here with an extra condition, given by CanManageDimensions
            ' below.
            mnuItem = New OLAPMenuitem("Manage Dimensions...", True, Me, Me.GetType.GetMethod("CanManageDimensions"))
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("-", True)
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Select Children", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Select Children Including Parent Member", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Select Members In Current Level", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Select Members In Level...", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("-", True)
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Keep Children", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Keep Children Including Parent Member", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Keep Members In Current Level", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Keep Members In Level...", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("-", True)
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("IntelliSelect...", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Convert To Selected Members...", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("-", True)
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("New Named Selection...", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Edit Named Selection...", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Delete Named Selection...", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("-", True)
            mnuItemDimensionManager.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Clear Search Result", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            mnuItemDimensionManager.MenuItems.Add(mnuItem)
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the selected report is an OLAP data consumer and the dimension
    ''' manager's tab control is not visible. While that tab control is shown the result is False,
    ''' and a handled exception also leaves it False.
    ''' </summary>
    Public Function CanManageDimensions() As Boolean
        Dim retval As Boolean = False
        Try
            If IsSelectedReportOlapDataConsumer() Then
                If Not _frmProject._DimensionManager._tabCtrl.Visible Then
                    retval = True
                End If
            End If
            Return retval
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Function

End Class
