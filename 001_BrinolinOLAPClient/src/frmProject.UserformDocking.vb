' Docks and floats the project window's tool forms (layout manager, dimension manager, database
' explorer, search panel, chart and report container) in fixed panels, and wires the
' dimension-manager, chart and layout-manager events. While a form is dragged, its Moving event
' checks the mouse against a per-form drop rectangle and sets the main form's flags or panel
' visibility. Its Anchored event then re-parents it into the matching panel, and its Released
' event hands it back as an owned floating window. After each change SetViewers recomputes which
' viewer panes are enabled, and the panel Paint handlers draw a hatched "Drop here" target in any
' empty panel while the last dragged form is floating.
#Region " Option Statements "

Option Explicit On

#End Region

#Region " Namespaces "

Imports Brinolin.GUI.Helper
Imports Brinolin.XML.Helper
Imports Brinolin.GUI.Controls
Imports Brinolin.OLAP.Constants
Imports System.Drawing.Printing
Imports Brinolin.OLAP.Data
Imports Brinolin.GUI.OLAPControls

#End Region

Partial Public Class frmProject
    Inherits System.Windows.Forms.Form

#Region " Declare "

#End Region

#Region " Userform events "
    ''' <summary>
    ''' Runs when a docked tool form is torn off: it is made an owned floating window of this
    ''' project form, and the flag or panel that held it is switched off.
    ''' </summary>
    Private Sub userform_Released(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrfrmDimensionManager.Released, usrfrmLayoutManager.Released, usrfrmDatabaseExplorer.Released, usrfrmReportContainer.Released, usrfrmSearchPanel.Released, usrfrmIntelliChart.Released

        ' Any failure is passed to the shared exception handler rather than propagated to the form
        ' raising the event.
        Try
            ' set the parent to the project
            Try
                ' A failure to set the owner is ignored on purpose so that the flag and panel
                ' updates below still run.
                CType(sender, UserForm).Owner = Me
            Catch ex As Exception
            End Try

            Dim sName As String = CType(sender, UserForm).Name
            If sName = usrfrmLayoutManager.Name Then
                Main._frmMain.LayoutManager = False
            ElseIf sName = usrfrmDimensionManager.Name Then
                Main._frmMain.DimensionManager = False
                ' make sure that the dimensionlist is set to its proper size
                If Not _DimensionManager Is Nothing Then
                    ' Passing True puts the dimension list back into its tab page, the reverse of
                    ' the False call made when the dimension manager is docked.
                    _DimensionManager.ShowDimensionsInTabpage(True)
                End If

            ElseIf sName = usrfrmDatabaseExplorer.Name Then
                Main._frmMain.DatabaseExplorer = False

            ElseIf sName = usrfrmSearchPanel.Name Then
                ' Search panel, chart and report container have no main-form flag; their host
                ' panel is simply hidden.
                pnlSearchPanel.Visible = False
            ElseIf sName = usrfrmIntelliChart.Name Then
                pnlIntelliChart.Visible = False

            ElseIf sName = usrfrmReportContainer.Name Then
                pnlReports.Visible = False

            End If


            ' A floating form may be resized again; AnchorUserform turns this off while docked.
            CType(sender, UserForm).CanResize = True

            ' set the viewers, if dm released, jou kunnen allemaal disabled worden.
            SetViewers()
        Catch ex As Exception
            ' Unlike SetViewers, which rethrows, the event handlers report errors through the
            ' shared client handler.
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Docks a tool form into the panel that belongs to it, chosen by comparing the form's name
    ''' with each known user form, then fills that panel with it.
    ''' </summary>
    Friend Sub AnchorUserform(ByVal frm As UserForm)

        ' Called from userform_Anchored, so it runs at the end of a drag that ended inside the
        ' form's drop rectangle.
        Try
            ' set the parent to nothing
            CType(frm, Form).Owner = Nothing
            ' The form is about to become a child control inside a panel rather than a floating
            ' window, so its owner link is cleared and resizing is turned off.
            frm.CanResize = False

            Dim pnl As Panel
            ' Each branch below sets TopLevel to False before Controls.Add, because Windows Forms
            ' refuses to add a top-level form as a child control.
            Dim sName As String = CType(frm, Control).Name

            If sName = usrfrmLayoutManager.Name Then

                pnl = Me.pnlReport
                usrfrmLayoutManager.TopLevel = False
                pnlReport.Controls.Add(usrfrmLayoutManager)
                Main._frmMain.LayoutManager = True
            ElseIf sName = usrfrmDimensionManager.Name Then

                pnl = Me.pnlDimensions
                usrfrmDimensionManager.TopLevel = False

                pnlDimensions.Controls.Add(usrfrmDimensionManager)
                ' make sure that the dimensionlist is set to its proper size
                If Not _DimensionManager Is Nothing Then
                    ' Unlike the Released handler, the main-form flag here is only set when
                    ' _DimensionManager exists.
                    Main._frmMain.DimensionManager = True
                    _DimensionManager.ShowDimensionsInTabpage(False)
                End If

            ElseIf sName = usrfrmDatabaseExplorer.Name Then

                pnl = pnlTop
                usrfrmDatabaseExplorer.TopLevel = False
                pnlTop.Controls.Add(usrfrmDatabaseExplorer)
                Main._frmMain.DatabaseExplorer = True

            ElseIf sName = usrfrmSearchPanel.Name Then

                pnl = pnlSearchPanel
                usrfrmSearchPanel.TopLevel = False
                pnlSearchPanel.Controls.Add(usrfrmSearchPanel)
                pnlSearchPanel.Visible = True

            ElseIf sName = usrfrmIntelliChart.Name Then

                pnl = pnlIntelliChart
                usrfrmIntelliChart.TopLevel = False
                pnl.Controls.Add(usrfrmIntelliChart)
                pnl.Visible = True

            ElseIf sName = usrfrmReportContainer.Name Then

                pnl = pnlReports
                usrfrmReportContainer.TopLevel = False
                usrfrmReportContainer.ShowInTaskbar = False
                pnl.Controls.Add(usrfrmReportContainer)
                pnl.Visible = True
            End If

            ' Marks the form as docked; the GetReleased checks in SetViewers, userform_Moving and
            ' PaintDropPanel read this state.
            frm.SetReleased(False)
            ' Refreshing lets the panel repaint; because it now holds a control, PaintDropPanel no
            ' longer draws the drop target in it.
            pnl.Refresh()
            ' Leaves a 2-pixel margin on every side: a 300 x 200 panel gets the form at (2, 2)
            ' with size 296 x 196.
            frm.Left = 2
            frm.Top = 2
            frm.Width = pnl.Width - 4
            frm.Height = pnl.Height - 4
            ' Anchoring to all four edges keeps that margin as the panel is resized later.
            CType(frm, Control).Anchor = AnchorStyles.Bottom + AnchorStyles.Left + AnchorStyles.Right + AnchorStyles.Top

            SetViewers()
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Forwards the Anchored event of every tool form to AnchorUserform.
    ''' </summary>
    Private Sub userform_Anchored(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrfrmDimensionManager.Anchored, usrfrmLayoutManager.Anchored, usrfrmDatabaseExplorer.Anchored, usrfrmReportContainer.Anchored, usrfrmSearchPanel.Anchored, usrfrmIntelliChart.Anchored
        Try

            AnchorUserform(CType(sender, UserForm))

        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Tracks a tool form while it is dragged and decides from the mouse position whether it is
    ''' over its drop region, updating flags and panels live as a preview.
    ''' </summary>
    Friend Sub userform_Moving(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrfrmDimensionManager.Moving, usrfrmLayoutManager.Moving, usrfrmDatabaseExplorer.Moving, usrfrmReportContainer.Moving, usrfrmSearchPanel.Moving, usrfrmIntelliChart.Moving
        Try

            ' Without a selected report, dragging the layout manager or dimension manager does no
            ' drop tracking at all.
            If Not Main._frmMain.IsReportSelected() And _
                    (CType(sender, UserForm).Name Is usrfrmLayoutManager.Name Or CType(sender, UserForm).Name Is usrfrmDimensionManager.Name) Then Exit Sub

            Dim frm As UserForm = CType(sender, UserForm)
            ' Remembers the dragged form so PaintDropPanel can tell whether a floating form is in
            ' play.
            userformReleased = frm
            ' Drop rectangles are in this form's coordinates; for the layout manager on a form 900
            ' high, it spans x 0 to 350 and y 500 to 900.
            Dim rect As Rectangle
            Dim sName As String = CType(sender, UserForm).Name
            If sName = usrfrmLayoutManager.Name Then
                rect = New Rectangle(0, Me.Height - 400, 350, 400)
            ElseIf sName = usrfrmDimensionManager.Name Then
                rect = New Rectangle(pnlBrowser.Left, 0, pnlDimensions.Width, 250)
            ElseIf sName = usrfrmDatabaseExplorer.Name Then
                rect = New Rectangle(0, pnlSearchPanel.Height, 350, pnlTop.Height)
            ElseIf sName = usrfrmSearchPanel.Name Then
                rect = New Rectangle(0, 0, 350, 90)
            ElseIf sName = usrfrmIntelliChart.Name Then
                rect = New Rectangle(pnlBrowser.Left, Me.Height - 300, Me.Width - pnlBrowser.Width - pnlRightViewer.Width, 300)
            ElseIf sName = usrfrmReportContainer.Name Then
                rect = New Rectangle(pnlBrowser.Left, 500, 600, 500)
            End If


            ' The mouse position is converted to client coordinates so it can be compared with
            ' those rectangles.
            Dim pt As Point = Me.PointToClient(MousePosition)

            ' Inside the region, the target area is switched on; outside it, it is switched off
            ' again, so the preview follows the mouse.
            If rect.Contains(pt) Then
                ' set the type to anchor region
                sender.IsInAnchorRegion = True
                ' zet de flags
                Select Case CType(sender, UserForm).Name
                    Case usrfrmLayoutManager.Name
                        If Not Main._frmMain.LayoutManager Then
                            Main._frmMain.LayoutManager = True

                            ' The layout manager and database explorer are handled as alternatives
                            ' here: bringing in one clears the other's flag if that one is
                            ' floating, and hides the search panel if it is floating.
                            If usrfrmDatabaseExplorer.GetReleased Then Main._frmMain.DatabaseExplorer = False
                            If usrfrmSearchPanel.GetReleased Then
                                pnlSearchPanel.Visible = False
                            End If
                        End If
                    Case usrfrmDimensionManager.Name
                        If Not Main._frmMain.DimensionManager Then
                            Main._frmMain.DimensionManager = True
                        End If
                    Case usrfrmDatabaseExplorer.Name
                        If Not Main._frmMain.DatabaseExplorer Then
                            Main._frmMain.DatabaseExplorer = True
                            If usrfrmLayoutManager.GetReleased Then Main._frmMain.LayoutManager = False
                            If usrfrmSearchPanel.GetReleased Then
                                pnlSearchPanel.Visible = False
                            End If
                        End If
                    Case usrfrmSearchPanel.Name
                        ' The search panel is only shown when at least one of the layout manager
                        ' or database explorer is docked.
                        If Not pnlSearchPanel.Visible And (Not usrfrmLayoutManager.GetReleased Or Not usrfrmDatabaseExplorer.GetReleased) Then
                            pnlSearchPanel.Visible = True
                        End If
                    Case usrfrmIntelliChart.Name
                        pnlIntelliChart.Visible = True
                    Case usrfrmReportContainer.Name
                        pnlReports.Visible = True
                End Select

            Else
                ' set the type to anchor region
                frm.IsInAnchorRegion = False
                ' Each flag or panel is only changed when it is currently set, undoing the preview
                ' above.
                Select Case CType(sender, UserForm).Name
                    Case usrfrmLayoutManager.Name
                        If Main._frmMain.LayoutManager Then
                            Main._frmMain.LayoutManager = False
                        End If
                    Case usrfrmDimensionManager.Name
                        If Main._frmMain.DimensionManager Then
                            Main._frmMain.DimensionManager = False
                        End If
                    Case usrfrmDatabaseExplorer.Name
                        If Main._frmMain.DatabaseExplorer Then
                            Main._frmMain.DatabaseExplorer = False
                        End If
                    Case usrfrmSearchPanel.Name
                        If pnlSearchPanel.Visible Then
                            pnlSearchPanel.Visible = False
                        End If

                    Case usrfrmIntelliChart.Name
                        pnlIntelliChart.Visible = False

                    Case usrfrmReportContainer.Name
                        pnlReports.Visible = False
                End Select

                ' SetViewers runs only on this leaving branch; entering a region leaves the
                ' viewers as they are until the form is anchored or released.
                SetViewers()


            End If

        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)

        End Try
    End Sub


#End Region

#Region " Generieke combinatie userform/viewerpanels"
    ''' <summary>
    ''' Enables or disables the OLAP browser, layout manager and cube browser viewer panes from the
    ''' docked state of the layout manager and database explorer and from whether a report is
    ''' selected.
    ''' </summary>
    Private Sub SetViewers()
        Try
            ' The report selection is read once here for the three-way choice; the final check
            ' below reads it again.
            Dim bIsReportSelected As Boolean = Main._frmMain.IsReportSelected

            ' With both forms floating, all three viewers are off and the main form's Explorer
            ' flag is cleared.
            If usrfrmLayoutManager.GetReleased And usrfrmDatabaseExplorer.GetReleased Then
                vwOLAPBrowser.Enabled = False
                vwLayoutManager.Enabled = False
                vwCubeBrowser.Enabled = False
                Main._frmMain.Explorer = False
            ElseIf usrfrmLayoutManager.GetReleased Or usrfrmDatabaseExplorer.GetReleased Then
                vwOLAPBrowser.Enabled = True
                vwLayoutManager.Enabled = False
                vwCubeBrowser.Enabled = False
            ElseIf Not usrfrmLayoutManager.GetReleased And Not usrfrmDatabaseExplorer.GetReleased Then
                vwOLAPBrowser.Enabled = True
                vwLayoutManager.Enabled = bIsReportSelected
                vwCubeBrowser.Enabled = bIsReportSelected
            End If

            ' altijd uitzetten indien geen rapport geselecteerd...
            If usrfrmDatabaseExplorer.GetReleased And Not Main._frmMain.IsReportSelected Then
                vwOLAPBrowser.Enabled = False
                vwLayoutManager.Enabled = False
                vwCubeBrowser.Enabled = False
                Main._frmMain.Explorer = False
            End If

        Catch ex As Exception
            ' Errors are wrapped and rethrown so that the calling event handler reports them.
            Throw New Exception(ex.Message, ex)
        End Try


    End Sub
#End Region

#Region " Common Panel functions "
    ''' <summary>
    ''' Draws the hatched "Drop here" target, centred in the panel, but only when the panel holds no
    ''' docked control and the last dragged form is still floating.
    ''' </summary>
    Private Sub PaintDropPanel(ByVal paintPanel As Panel, ByVal gr As Graphics, ByVal message As String)
        Try
            If paintPanel.Controls.Count = 0 Then
                ' Before any drag has happened nothing is drawn.
                If userformReleased Is Nothing Then Exit Sub
                If userformReleased.GetReleased Then

                    Using br As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Percent20, Color.FromArgb(100, System.Drawing.Color.SteelBlue), System.Drawing.Color.LightSteelBlue)
                    Dim rect As New Rectangle(4, 4, paintPanel.Width - 8, paintPanel.Height - 8)
                    Dim p As Pen = Pens.SteelBlue

                    ' Centring example: a panel 350 wide with a message measuring 70 wide gives x
                    ' = (350 - 70) / 2 = 140.
                    Dim x As Integer = CInt((paintPanel.Width - gr.MeasureString(message, _fntDrop).Width) / 2)
                    Dim y As Integer = CInt((paintPanel.Height - gr.MeasureString(message, _fntDrop).Height) / 2)

                    gr.FillRectangle(br, rect)
                    gr.DrawRectangle(p, rect)
                    gr.DrawString(message, _fntDrop, Brushes.SteelBlue, x, y)
                    ' Pending window messages are processed straight after drawing, inside the
                    ' paint call.
                    System.Windows.Forms.Application.DoEvents()
                    End Using
                End If
            End If
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' All six docking panels share this paint handler, so each shows the same drop hint while it
    ''' is empty.
    ''' </summary>
    Private Sub pnlDrop_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
            Handles pnlIntelliChart.Paint, pnlReport.Paint, pnlReports.Paint, pnlSearchPanel.Paint, _
                pnlTop.Paint, pnlDimensions.Paint

        Try
            PaintDropPanel(CType(sender, Panel), e.Graphics, "Drop here")
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try


    End Sub

#End Region

#Region " OlapChart "

    ''' <summary>
    ''' When the chart resets its format, its OLAP data is stored in _od and given to the dimension
    ''' manager, so all three refer to the chart's current data.
    ''' </summary>
    Private Sub _olapChart_FormatResetEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles _olapChart.FormatResetEvent
        Try
            Dim od As OLAPData = _olapChart.OLAPData
            _od = od
            _DimensionManager.OLAPData = od
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
#End Region

#Region " DimensionManager "

    ''' <summary>
    ''' Dispatches context-menu clicks by the item text, so each case must match, character for
    ''' character, the caption built in _DimensionManager_BeforeContextMenuIsShown; any other text
    ''' does nothing.
    ''' </summary>
    Private Sub menuItem_DimensionManagerClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' The sender is late-bound here, so its Text property is resolved at run time.
            Select Case sender.text
                Case "Select Children"
                    Main._frmMain.SelectChildren()

                Case "Select Children Including Parent Member"
                    Main._frmMain.SelectChildrenIncludingParentMember()

                Case "Select Members In Current Level"
                    Main._frmMain.SelectMembersInCurrentLevel()

                Case "Select Members In Level..."
                    Main._frmMain.SelectMembersInLevel()

                Case "Convert To Selected Members..."
                    Main._frmMain.ConvertToSelectedMembers()

                Case "IntelliSelect..."
                    Main._frmMain.IntelliSelect()

                Case "Manage Dimensions..."
                    Main._frmMain.ManageDimensions()

            End Select
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the dimension commands to the dimension manager's context menu each time it is about to
    ''' open; every item except the "-" separators is hooked to menuItem_DimensionManagerClick.
    ''' </summary>
    Private Sub _DimensionManager_BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As Brinolin.GUI.Controls.CustomMenuItemEventArgs) Handles _DimensionManager.BeforeContextMenuIsShown
        Try
            Dim mnuItem As CustomMenuItem

            mnuItem = New OLAPMenuitem("Manage Dimensions...", True)
            e.ContextMenu.MenuItems.Add(mnuItem)
            AddHandler mnuItem.Click, AddressOf menuItem_DimensionManagerClick
            mnuItem = New OLAPMenuitem("-", True)
            e.ContextMenu.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Select Children", True)
            e.ContextMenu.MenuItems.Add(mnuItem)
            AddHandler mnuItem.Click, AddressOf menuItem_DimensionManagerClick

            mnuItem = New OLAPMenuitem("Select Children Including Parent Member", True)
            e.ContextMenu.MenuItems.Add(mnuItem)
            AddHandler mnuItem.Click, AddressOf menuItem_DimensionManagerClick

            mnuItem = New OLAPMenuitem("Select Members In Current Level", True)
            e.ContextMenu.MenuItems.Add(mnuItem)
            AddHandler mnuItem.Click, AddressOf menuItem_DimensionManagerClick

            mnuItem = New OLAPMenuitem("Select Members In Level...", True)
            e.ContextMenu.MenuItems.Add(mnuItem)
            AddHandler mnuItem.Click, AddressOf menuItem_DimensionManagerClick


            mnuItem = New OLAPMenuitem("-", True)
            e.ContextMenu.MenuItems.Add(mnuItem)



            mnuItem = New OLAPMenuitem("IntelliSelect...", True)
            e.ContextMenu.MenuItems.Add(mnuItem)
            AddHandler mnuItem.Click, AddressOf menuItem_DimensionManagerClick

            mnuItem = New OLAPMenuitem("Convert To Selected Members...", True)
            e.ContextMenu.MenuItems.Add(mnuItem)
            AddHandler mnuItem.Click, AddressOf menuItem_DimensionManagerClick

        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Any change in the dimension manager marks the project as dirty.
    ''' </summary>
    Private Sub _DimensionManager_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _DimensionManager.Changed
        Try
            _bIsDirty = True
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
#End Region

#Region " Cache funcs "
    ''' <summary>
    ''' The data-retrieved notification is caught but currently triggers no work.
    ''' </summary>
    Private Sub olapdataConsumer_DataRetrieved(ByVal sender As Object, ByVal e As System.EventArgs) Handles olapdataConsumer.DataRetrieved
        Try

        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

#End Region

#Region " Layout Manager "
    ''' <summary>
    ''' Runs before the layout manager switches dimensions: perspective charts refuse the switch,
    ''' and spreadsheets keep a snapshot of their data first.
    ''' </summary>
    Private Sub _layoutManager_BeforeSwitchDimensions(ByVal sender As Object, ByVal e As Brinolin.GUI.OLAPControls.SwitchDimensionsEventArgs) Handles _layoutManager.BeforeSwitchDimensions
        Try
            If reportContainer.SelectedReport.OlapDataContainer.OLAPContent = OLAPConstants.OLAPContent.PerspectiveChart Then
                MessageBox.Show("You cannot switch dimensions in a report of type 'Perspective Chart'.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Cancelling stops the switch, and Exit Sub skips the spreadsheet snapshot.
                e.Cancel = True
                Exit Sub
            Else
                e.Cancel = False
            End If

            If reportContainer.SelectedReport.OlapDataContainer.OLAPContent = OLAPConstants.OLAPContent.Spreadsheet Then
                ' A copy of the grid's current OLAP data is stored as OLAPDataOld before the
                ' switch changes it.
                CType(reportContainer.SelectedReport.OlapDataContainer.Content, OLAPGrid).OLAPDataOld = CType(reportContainer.SelectedReport.OlapDataContainer.Content, OLAPGrid).OLAPData.GetOLAPDataCopy
            End If

        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

#End Region

#Region " Cache handlingstuff "

    ''' <summary>
    ''' One-shot timer: it is stopped first so the dimension manager is added to the cache only once
    ''' per start, using the server, database and cube names held in the cache fields.
    ''' </summary>
    Private Sub tmrDmCache_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrDmCache.Tick
        Try
            tmrDmCache.Stop()
            tmrDmCache.Enabled = False
            AddDimensionManagerToCache(_sServerCache, _sDBCache, _sCubeCache)
        Catch ex As Exception
            ' Failures while caching are dropped silently instead of being reported.
            Exit Sub
        End Try
    End Sub

#End Region

#Region " Intellichart "

    ''' <summary>
    ''' Builds a "Chart Type" submenu with one item for each name in the charting library's
    ''' SeriesChartType enumeration, each labelled with the name plus " Chart".
    ''' </summary>
    Private Sub _frmIntelliChart_BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As Brinolin.GUI.Controls.CustomMenuItemEventArgs) Handles _intelliChart.BeforeContextMenuIsShown
        Try

            Dim mnuSparklineMain As OLAPMenuitem
            Dim mnuSparklineItem As OLAPMenuitem
            mnuSparklineMain = New OLAPMenuitem("Chart Type", True)
            e.ContextMenu.MenuItems.Add(mnuSparklineMain)
            ' Taking the names from the enumeration means the menu always lists every series type
            ' that the library defines.
            Dim arSparklineTypes() As String = System.Enum.GetNames(GetType(Dundas.Charting.WinControl.SeriesChartType))
            Dim sSparkline As String
            For i As Integer = 0 To arSparklineTypes.Length - 1
                sSparkline = CType(arSparklineTypes.GetValue(i), String)

                mnuSparklineItem = New OLAPMenuitem(sSparkline & " Chart", True)
                AddHandler mnuSparklineItem.Click, AddressOf mnuItemChartType
                AddHandler mnuSparklineItem.CheckedEvent, AddressOf mnuChartTypeChecked
                mnuSparklineMain.MenuItems.Add(mnuSparklineItem)

            Next


        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a chart-type menu caption back into the enum value and applies it to the chart: "Line
    ''' Chart" becomes "Line" and is then parsed.
    ''' </summary>
    Private Sub mnuItemChartType(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim mnuItem As OLAPMenuitem = CType(sender, OLAPMenuitem)
            Dim sType As String = mnuItem.Text
            ' This relies on the " Chart" suffix added in
            ' _frmIntelliChart_BeforeContextMenuIsShown; enum names contain no spaces, so only
            ' that suffix is removed.
            sType = sType.Replace(" Chart", "")
            Dim ctType As Dundas.Charting.WinControl.SeriesChartType = CType([Enum].Parse(GetType(Dundas.Charting.WinControl.SeriesChartType), sType), Dundas.Charting.WinControl.SeriesChartType)
            _intelliChart.SetChartType(ctType)
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub


#End Region

End Class
