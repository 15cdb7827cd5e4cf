Imports System.IO
Imports System.Threading
Imports Brinolin.OLAP.Client

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Runs the client as Main.vb does once the trial dialog's Evaluate has been pressed: one frmMain, on a
' UI thread of its own, with the program's Settings and Demo folders in the current folder (the test
' command gives it a fresh XDG_CONFIG_HOME, so its isolated store is new). Tests act on the UI thread through Run; dialogs
' that the code opens modally are answered through Answer, and exception dialogs are collected.
Public NotInheritable Class Client

    Private Shared _invoker As Form
    Private Shared ReadOnly _answers As New List(Of Func(Of Form, Boolean))
    Private Shared ReadOnly _errors As New List(Of String)
    Private Shared ReadOnly _messages As New List(Of String)
    Private Shared ReadOnly _starting As New Object

    Public Shared ReadOnly Property Main() As frmMain
        Get
            Start()
            Return Brinolin.OLAP.Client.Main._frmMain
        End Get
    End Property

    Private Shared Sub Start()
        SyncLock _starting
            If _invoker IsNot Nothing Then Return
            Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
            Dim ready As New ManualResetEvent(False)
            Dim failure As Exception = Nothing
            Dim ui As New Thread(Sub()
                                     Try
                                         _invoker = New Form()
                                         Dim handle As IntPtr = _invoker.Handle
                                         Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
                                         AddHandler timer.Tick, AddressOf AnswerDialogs
                                         timer.Start()
                                         Brinolin.OLAP.Client.Main._frmMain = New frmMain()
                                         Brinolin.OLAP.Client.Main._frmMain.Show()
                                         ' Xvfb has no window manager to maximize the main window; it gets a screen's size.
                                         Brinolin.OLAP.Client.Main._frmMain.WindowState = FormWindowState.Normal
                                         Brinolin.OLAP.Client.Main._frmMain.Bounds = New Drawing.Rectangle(0, 0, 1280, 960)
                                         Application.DoEvents()
                                     Catch ex As Exception
                                         failure = ex
                                     End Try
                                     ready.Set()
                                     Application.Run()
                                 End Sub)
            ui.SetApartmentState(ApartmentState.STA)
            ui.IsBackground = True
            ui.Start()
            ready.WaitOne()
            If failure IsNot Nothing Then Throw New Exception("The main window did not start", failure)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Connects the demo cube through File > Connect To Olap Server, as the first start does beside the
    ''' program folder (the test host's folder has none).
    ''' </summary>
    Public Shared Sub ConnectDemoCube()
        If Run(Function() Main.GetCubes().Count) > 0 Then Return
        Answer(Of Brinolin.GUI.OLAPControls.frmAddServer)(Sub(f)
                                                              f.optLocalCube.Checked = True
                                                              f.txtLocalCube.Text = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Demo", "FoodMart2000.cub")
                                                              f.cmdOK_Click(Nothing, Nothing)
                                                          End Sub)
        Click("File", "Connect To Olap Server")
        Assert.True(Run(Function() Main.GetCubes().Count) > 0, "The demo cube did not connect")
    End Sub

    ''' <summary>
    ''' Report > New Spreadsheet on the first cube, top on the layout manager's Rows (drawn across the top) and
    ''' side on its Columns (drawn down the side), placed as a drop from the explorer does, then Report > Retrieve Data
    ''' with no error shown.
    ''' </summary>
    Public Shared Function NewSpreadsheet(ByVal top As String, ByVal side As String) As Brinolin.GUI.OLAPControls.OLAPGrid
        ConnectDemoCube()
        Answer(Of Brinolin.frmNewReport)(Sub(f) f.cmdOK.PerformClick())
        Click("Report", "New Spreadsheet")
        Run(Sub()
                Main._frmProject._layoutManager.AddDimension(Brinolin.OLAP.Constants.OLAPConstants.Axis.Row, top, String.Empty)
                Main._frmProject._layoutManager.AddDimension(Brinolin.OLAP.Constants.OLAPConstants.Axis.Column, side, String.Empty)
            End Sub)
        Click("Report", "Retrieve Data")
        AssertNoErrors()
        Return Run(Function() CType(Main._frmProject.reportContainer.SelectedReport.OlapDataContainer.Content, Brinolin.GUI.OLAPControls.OLAPGrid))
    End Function

    ''' <summary>Header captions across the top (header row 1 unless another is given).</summary>
    Public Shared Function TopHeaders(ByVal g As Brinolin.GUI.OLAPControls.OLAPGrid, Optional ByVal row As Integer = 1) As String()
        Return Run(Function() (From c In Enumerable.Range(g.Cols.Fixed, g.Cols.Count - g.Cols.Fixed) Select CStr(g.GetData(row, c)).Trim()).ToArray())
    End Function

    ' Waits while a modeless dialog of this type is open (its answer runs from the client's dialog timer).
    Public Shared Sub WaitClosed(Of TForm As Form)()
        For i As Integer = 1 To 100
            If Not Client.Run(Function() Application.OpenForms.OfType(Of TForm)().Any()) Then Return
            Threading.Thread.Sleep(100)
        Next
        Assert.True(False, GetType(TForm).Name & " stayed open")
    End Sub

    ''' <summary>Fills the open formula editor of a new function: its name, its category and its formula, then OK.</summary>
    Public Shared Sub FillFunction(ByVal f As Brinolin.frmFormulaEditor, ByVal name As String, ByVal category As String, ByVal formula As String)
        f.txtFormulaName.Text = name
        f.cmbFormulaCategory.SelectedItem = category
        Dim ed As Brinolin.GUI.OLAPControls.MDXEditor = f.GetType().GetField("_mdxEditor", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
        ed.MDX = formula
        f.cmdOK.PerformClick()
    End Sub

    ''' <summary>Fills the open function editor: the dimension, the name, the two members in the variable rows, then OK.</summary>
    Public Shared Sub FillFormula(ByVal f As Brinolin.GUI.OLAPControls.frmAddFormula, ByVal name As String, ByVal dimension As String, ByVal first As String, ByVal second As String)
        f.cmbDimensions.SelectedItem = f.cmbDimensions.Items.Cast(Of Brinolin.GUI.OLAPControls.DimensionGroup)().First(Function(d) d.Dimension = dimension)
        f.txtFomulaName.Text = name
        f.flxVariables.Select(1, 1)
        f.SetText(first)
        f.SetText(second)
        f.cmdOK.PerformClick()
    End Sub

    ''' <summary>Header captions down the side (header column 0).</summary>
    Public Shared Function SideHeaders(ByVal g As Brinolin.GUI.OLAPControls.OLAPGrid) As String()
        Return Run(Function() (From r In Enumerable.Range(g.Rows.Fixed, g.Rows.Count - g.Rows.Fixed) Select CStr(g.GetData(r, 0)).Trim()).ToArray())
    End Function

    ''' <summary>
    ''' The control gets this mouse event, left button at pt in its own coordinates, as the X server delivers
    ''' it; called on the UI thread.
    ''' </summary>
    Public Shared Sub RaiseMouse(ByVal c As Control, ByVal name As String, ByVal pt As Drawing.Point)
        GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, New Object() {New MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0)})
    End Sub

    ''' <summary>
    ''' A click with this button in the middle of a grid cell, as the mouse gives it; called on the UI thread.
    ''' </summary>
    Public Shared Sub ClickCell(ByVal g As Brinolin.GUI.OLAPControls.OLAPGrid, ByVal row As Integer, ByVal col As Integer, Optional ByVal button As MouseButtons = MouseButtons.Left)
        Dim r As Rectangle = Rectangle.Intersect(g.GetCellRect(row, col), g.ClientRectangle)
        Dim e As New MouseEventArgs(button, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0)
        For Each name As String In {"OnMouseDown", "OnMouseUp"}
            GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, New Object() {e})
        Next
    End Sub

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
    Private Declare Function XDefaultRootWindow Lib "libX11.so.6" (ByVal display As IntPtr) As IntPtr
    Private Declare Function XTranslateCoordinates Lib "libX11.so.6" (ByVal display As IntPtr, ByVal source As IntPtr, ByVal target As IntPtr, ByVal x As Integer, ByVal y As Integer, ByRef targetX As Integer, ByRef targetY As Integer, ByRef child As IntPtr) As Integer
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (ByVal display As IntPtr) As Integer

    ''' <summary>
    ''' The control whose window the X server shows at this screen point, the one a click there reaches
    ''' (Nothing for none); asked on the UI thread once the client's queued messages have run.
    ''' </summary>
    Public Shared Function ControlAt(ByVal pt As Drawing.Point) As Control
        Return Run(Function()
                       ' A round trip on the client's own connection: the X server has then done all it was asked.
                       Dim cursor As Drawing.Point = Control.MousePosition
                       Dim display As IntPtr = XOpenDisplay(IntPtr.Zero)
                       Dim root As IntPtr = XDefaultRootWindow(display)
                       Dim window As IntPtr = IntPtr.Zero, child As IntPtr = root, x, y As Integer
                       Do While child <> IntPtr.Zero
                           window = child
                           XTranslateCoordinates(display, root, window, pt.X, pt.Y, x, y, child)
                       Loop
                       XCloseDisplay(display)
                       Return Control.FromChildHandle(window)
                   End Function)
    End Function

    ''' <summary>The next input box is answered with this text.</summary>
    Public Shared Sub AnswerInput(ByVal text As String)
        Answer(Of Brinolin.GUI.Controls.frmInputbox)(Sub(f)
                                                        f.txtName.Text = text
                                                        f.cmdOK.PerformClick()
                                                    End Sub)
    End Sub

    ''' <summary>Runs the action on the UI thread, then lets the queued window messages run.</summary>
    Public Shared Sub Run(ByVal action As Action)
        Run(Of Object)(Function()
                           action()
                           Return Nothing
                       End Function)
    End Sub

    Public Shared Function Run(Of T)(ByVal f As Func(Of T)) As T
        Start()
        Dim pending As IAsyncResult = _invoker.BeginInvoke(New Func(Of T)(Function()
                                                                            Dim result As T = f()
                                                                            Application.DoEvents()
                                                                            Return result
                                                                        End Function))
        If Not pending.AsyncWaitHandle.WaitOne(TimeSpan.FromSeconds(60)) Then
            Throw New TimeoutException("The client did not come back; open windows: " & OpenWindows())
        End If
        Return CType(_invoker.EndInvoke(pending), T)
    End Function

    Private Shared Function OpenWindows() As String
        Dim names As New List(Of String)
        For Each f As Form In New ArrayList(Application.OpenForms)
            If f.Visible Then names.Add(f.GetType().Name & " """ & f.Text & """")
        Next
        Return String.Join(", ", names.ToArray())
    End Function

    ''' <summary>The next form of type TForm that opens gets this answer, on the UI thread.</summary>
    Public Shared Sub Answer(Of TForm As Form)(ByVal action As Action(Of TForm))
        SyncLock _answers
            _answers.Add(Function(f As Form)
                             If Not TypeOf f Is TForm Then Return False
                             action(CType(f, TForm))
                             Return True
                         End Function)
        End SyncLock
    End Sub

    ''' <summary>The next message box is answered with result.</summary>
    Public Shared Sub AnswerMessageBox(ByVal result As DialogResult)
        SyncLock _answers
            _answers.Add(Function(f As Form)
                             If f.GetType().Name <> "MessageBoxForm" Then Return False
                             f.DialogResult = result
                             Return True
                         End Function)
        End SyncLock
    End Sub

    ''' <summary>Texts of the message boxes shown since the last call; those without an answer are cancelled.</summary>
    Public Shared Function TakeMessages() As List(Of String)
        SyncLock _answers
            Dim taken As New List(Of String)(_messages)
            _messages.Clear()
            Return taken
        End SyncLock
    End Function

    ''' <summary>Fails with the messages of the exception dialogs the client showed since the last call.</summary>
    Public Shared Sub AssertNoErrors()
        Dim shown As String
        SyncLock _answers
            shown = String.Join(vbLf, _errors.ToArray())
            _errors.Clear()
        End SyncLock
        Assert.True(shown = String.Empty, "The client showed errors: " & shown)
    End Sub

    ''' <summary>The menu item under the main menu at this caption path ("&amp;" and "..." ignored).</summary>
    Public Shared Function MenuItem(ByVal ParamArray captions() As String) As MenuItem
        Return Run(Function()
                       Dim items As Menu.MenuItemCollection = Main.mnuMain.MenuItems
                       Dim found As MenuItem = Nothing
                       For Each caption As String In captions
                           found = Nothing
                           For Each item As MenuItem In items
                               If Plain(item.Text) = Plain(caption) Then found = item : Exit For
                           Next
                           Assert.True(found IsNot Nothing, "No menu item " & caption)
                           items = found.MenuItems
                       Next
                       Return found
                   End Function)
    End Function

    ''' <summary>Clicks the menu item at this caption path as a user does.</summary>
    Public Shared Sub Click(ByVal ParamArray captions() As String)
        Dim item As MenuItem = MenuItem(captions)
        Run(Sub() item.PerformClick())
    End Sub

    Private Shared Function Plain(ByVal caption As String) As String
        Return caption.Replace("&", "").Replace(".", "").Trim()
    End Function

    Private Shared Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In New ArrayList(Application.OpenForms)
            If Not f.Visible OrElse f.Tag Is "answered" Then Continue For
            If TypeOf f Is Brinolin.GUI.Controls.frmException Then
                SyncLock _answers
                    _errors.Add(ExceptionText(CType(f, Brinolin.GUI.Controls.frmException)))
                End SyncLock
                f.Tag = "answered"
                f.Close()
                Continue For
            End If
            If f.GetType().Name = "MessageBoxForm" Then
                SyncLock _answers
                    _messages.Add(MessageText(f))
                End SyncLock
            End If
            Dim handler As Func(Of Form, Boolean) = Nothing
            SyncLock _answers
                For Each candidate As Func(Of Form, Boolean) In _answers
                    If candidate(f) Then handler = candidate : Exit For
                Next
                If handler IsNot Nothing Then _answers.Remove(handler)
            End SyncLock
            If handler IsNot Nothing Then
                f.Tag = "answered"
            ElseIf f.GetType().Name = "MessageBoxForm" Then
                f.Tag = "answered"
                f.DialogResult = DialogResult.Cancel
            End If
        Next
    End Sub

    Private Shared Function MessageText(ByVal f As Form) As String
        Dim field As Reflection.FieldInfo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If field Is Nothing Then Return f.Text
        Return CStr(field.GetValue(f))
    End Function

    Private Shared Function ExceptionText(ByVal f As Brinolin.GUI.Controls.frmException) As String
        Return f.txtException.Text & vbLf & f.txtExceptionDetailed.Text
    End Function

End Class
