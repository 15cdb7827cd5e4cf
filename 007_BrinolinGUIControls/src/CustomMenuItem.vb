' Builds an owner-drawn Windows Forms menu item that binds by reflection to a method or Boolean
' property of a target object, and can use a second parameterless method to decide whether it is
' enabled. Constructors store the text, the target and the names, resolve the reflection members
' through SetMethod, then call Initialize to reset the drawing state. OnMeasureItem sizes the item
' from its text plus shortcut text. OnDrawItem paints the background, text, shortcut, image and a
' check mark, taken from a bound Boolean property or from CheckedEvent handlers. A click invokes
' the bound method or toggles the bound property. OnPopup refreshes each child's Enabled flag
' before a submenu opens, and the small classes below carry event data and an attribute sorted by
' index.
Imports Brinolin.OLAP.Constants
Imports Brinolin.GUI.Helper
Imports System.Reflection
Imports System.Collections


Public Class CustomMenuItem : Inherits MenuItem

#Region "Declares*********************"

	''' <summary>
	''' Filled from the class resources in InitializeComponent; its image at position 0 is drawn as
	''' the check mark in OnDrawItem.
	''' </summary>
	Friend WithEvents imgList As ImageList
	''' <summary>
	''' Raised first by the click handler; a handler that sets Cancel to True stops the bound method
	''' or property from being invoked.
	''' </summary>
	Public Event BeforeClickEvent(ByVal sender As Object, ByVal e As CustomMenuClickEventArgs)
	''' <summary>
	''' Raised only while drawing, and only when no method or property is bound; handlers set
	''' Checked on the shared args to request the check image.
	''' </summary>
	Public Event CheckedEvent(ByVal sender As Object, ByVal e As CheckedEventArgs)
    Dim _sText As String
    Dim _image As Image
    ''' <summary>
    ''' Typed Object because SetMethod may store a MethodInfo, a PropertyInfo or Nothing; calls on
    ''' it are late-bound and the runtime type name decides how it is used.
    ''' </summary>
    Dim _MethodInfo As Object
    ''' <summary>
    ''' Friend so a parent item's OnPopup can read the child's enabled method and target directly.
    ''' </summary>
    Friend _MethodInfoEnabled As Object
    Dim _sMethod, _sMethodEnabled As String
    Dim _instance As Object
    Friend _instanceEnabled As Object
	Dim _sProperty, _sDescription As String
	Dim _bChecked As Boolean
	Dim _bDrawRightImage As Boolean
	Dim _Args As ArrayList
	Private components As System.ComponentModel.IContainer
	Private _oFont As System.Drawing.Font
	Private _bIsHeader As Boolean


#End Region

#Region "Constructors*****************"
	Public Sub New()
		MyBase.New()
	End Sub
	''' <summary>
	''' InitializeComponent runs first so imgList exists before any drawing; instance must not be
	''' Nothing, because SetMethod calls GetType on it and the constructor then throws.
	''' </summary>
	Public Sub New(ByVal text As String, ByVal ownerDraw As Boolean, ByVal instance As Object, ByVal method As String)
		Try
			InitializeComponent()
			_sText = text
			MyBase.OwnerDraw = ownerDraw
            _sMethod = method
            _instance = instance
			SetMethod(_sMethod)
			Initialize()
		Catch e As Exception
			' Every constructor rewraps a failure in a plain Exception with the same message,
			' keeping the original as InnerException.
			Throw New Exception(e.Message, e)
		End Try
    End Sub
    Public Sub New(ByVal text As String, ByVal ownerDraw As Boolean, ByVal instance As Object, ByVal method As String, ByVal instanceEnabled As Object, ByVal methodEnabled As String)
        Try
            InitializeComponent()
            _sText = text
            MyBase.OwnerDraw = ownerDraw
            _sMethod = method
            _instance = instance
            _instanceEnabled = instanceEnabled
            _sMethodEnabled = methodEnabled
            ' The enabled method is resolved only when both values are given; otherwise
            ' GetEnabledStatus returns True and OnPopup leaves this item's Enabled untouched.
            If instanceEnabled IsNot Nothing AndAlso methodEnabled IsNot Nothing Then
                ' Type.GetMethod by name finds only public members, returns Nothing when none
                ' matches and throws AmbiguousMatchException for overloads, which the Catch below
                ' rewraps.
                _MethodInfoEnabled = instanceEnabled.GetType().GetMethod(methodEnabled)
            End If
            ' Called after _instance is assigned, because SetMethod reads it.
            SetMethod(method)
            Initialize()
        Catch e As Exception
            Throw New Exception(e.Message, e)
        End Try
	End Sub
	''' <summary>
	''' No target is bound here, so _MethodInfo stays Nothing: a click invokes nothing and the check
	''' mark comes from CheckedEvent handlers or the Checked flag.
	''' </summary>
	Public Sub New(ByVal text As String, ByVal ownerDraw As Boolean)
		Try
			InitializeComponent()
			_sText = text
			Me.OwnerDraw = ownerDraw
			Initialize()
		Catch e As Exception
			Throw New Exception(e.Message, e)
		End Try
	End Sub
    ''' <summary>
    ''' methodEnabled arrives already resolved; its Name is read, so Nothing makes the constructor
    ''' throw. No click target is set.
    ''' </summary>
    Public Sub New(ByVal text As String, ByVal ownerDraw As Boolean, ByVal instanceEnabled As Object, ByVal methodEnabled As System.Reflection.MethodInfo)
        Try
            InitializeComponent()
            _sText = text
            MyBase.OwnerDraw = ownerDraw
            _instanceEnabled = instanceEnabled
            _sMethodEnabled = methodEnabled.Name
            _MethodInfoEnabled = methodEnabled
            Initialize()
        Catch e As Exception
            Throw New Exception(e.Message, e)
        End Try
    End Sub
#End Region

	Public Property Args() As ArrayList
		Get
			Return _Args
		End Get
		Set(ByVal Value As ArrayList)
			_Args = Value
		End Set
	End Property

	''' <summary>
	''' Resets text, font, flags and Args. Every constructor except the parameterless one calls it
	''' last, after _sText has been assigned.
	''' </summary>
	Private Sub Initialize()
		Try
			_bChecked = False
			Me.Text = _sText
			_Args = New ArrayList
			' Used for measuring and drawing in OnDrawItem; OnMeasureItem measures with its own
			' 10-point font instead.
			_oFont = New Font("Arial", 8, FontStyle.Regular)
			MyBase.ShowShortcut = True
			_bIsHeader = False
			_bDrawRightImage = False
		Catch e As Exception
			Throw New Exception(e.Message, e)
		End Try
	End Sub

	Public Property Description() As String
		Get
			Return _sDescription
		End Get
		Set(ByVal Value As String)
			_sDescription = Value
		End Set
	End Property
	Public Property IsHeader() As Boolean
		Get
			Return _bIsHeader
		End Get
		Set(ByVal Value As Boolean)
			_bIsHeader = Value
		End Set
	End Property
	Public Property DrawRightImage() As Boolean
		Get
			Return _bDrawRightImage
		End Get
		Set(ByVal Value As Boolean)
			_bDrawRightImage = Value
		End Set
	End Property

	''' <summary>
	''' Invokes the enabled method with no arguments and converts its result late-bound to Boolean;
	''' returns True when no enabled method or target is bound.
	''' </summary>
	Public Function GetEnabledStatus() As Boolean
		Try
            If Not (_instanceEnabled Is Nothing) And Not (_MethodInfoEnabled Is Nothing) Then
                Return _MethodInfoEnabled.Invoke(_instanceEnabled, Nothing)
            End If
            Return True
        Catch e As Exception
            ' Failures, including an exception thrown inside the invoked method, are rethrown as
            ' ApplicationException.
            Throw New System.ApplicationException(e.Message, e)
        End Try
    End Function

    ''' <summary>
    ''' Returns the last character of the Shortcut enum name, e.g. CtrlS gives "S"; returns Nothing
    ''' when no shortcut is set.
    ''' </summary>
    Private Function GetLetter() As String
        Dim sTemp As String

        Try
            If Me.Shortcut <> Shortcut.None Then
                sTemp = CType(Me.Shortcut, Shortcut).ToString.Substring(CType(Me.Shortcut, Shortcut).ToString.Length - 1, 1)
                Return sTemp
            End If
        Catch e As Exception
            Throw New Exception(e.Message, e)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Builds display text from the Shortcut enum name. It detects "Ctrl" and "Shift", writes them
    ''' as prefixes, then cuts their combined length from the start of the name. For CtrlShiftS,
    ''' iLenShell is 4+5=9, so the result is "Ctrl+Shift+S". For F5 nothing is cut and the result is
    ''' "F5". With no shortcut it returns an empty string.
    ''' </summary>
    Private Function GetShortcutText() As String
        Dim iPos As Integer
        Dim bShift, bCtrl As Boolean
        Dim iLenShell As Integer
        Dim sTemp, sReturn As String

        sReturn = String.Empty
        bShift = False
        bCtrl = False

        Try
            If Me.Shortcut <> Shortcut.None Then
                With CType(Me.Shortcut, Shortcut)
                    iPos = CType(Me.Shortcut, Shortcut).ToString.IndexOf("Shift")
                    If iPos >= 0 Then bShift = True
                    iPos = CType(Me.Shortcut, Shortcut).ToString.IndexOf("Ctrl")
                    If iPos >= 0 Then bCtrl = True
                    If bCtrl Then sReturn = "Ctrl+"
                    If bShift Then sReturn = sReturn & "Shift+"
                    If bCtrl Then iLenShell = "Ctrl".Length
                    If bShift Then iLenShell = iLenShell + "Shift".Length
                    ' The cut assumes that Ctrl, then Shift, lead the enum name, as in CtrlShiftS.
                    sTemp = CType(Me.Shortcut, Shortcut).ToString.Substring(iLenShell)
                    sReturn = sReturn & sTemp
                End With
            End If
            Return sReturn
        Catch e As Exception
            Throw New Exception(e.Message, e)
        End Try
    End Function

    ''' <summary>
    ''' Looks up a public method by name on the target's runtime type, falls back to a public
    ''' property, and stores whichever is found or Nothing. _instance must be set first, and
    ''' _sMethod is not updated.
    ''' </summary>
    Public Sub SetMethod(ByVal text As String)
        Try
            Dim myInfo As Object
            Dim myType As Type
            myType = _instance.GetType()
            myInfo = myType.GetMethod(text)
            If myInfo Is Nothing Then
                myInfo = myType.GetProperty(text)
            End If
            _MethodInfo = myInfo
        Catch e As Exception
            Throw New Exception(e.Message, e)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the resolved MethodInfo, PropertyInfo or Nothing, as set by SetMethod.
    ''' </summary>
    Public ReadOnly Property MethodInfo() As Object
        Get
            Return _MethodInfo
        End Get
    End Property

	Public Property Instance() As Object
		Get
			Return _instance
		End Get
		Set(ByVal Value As Object)
			_instance = Value
		End Set
	End Property

	''' <summary>
	''' Stores only the name; the binding used by drawing and clicking changes only when SetMethod
	''' is called.
	''' </summary>
	Public WriteOnly Property Method() As String
		Set(ByVal Value As String)
			_sMethod = Value
		End Set
	End Property

	Public Property Image() As Image
		Get
			Return _image
		End Get
		Set(ByVal Value As Image)
			_image = Value
		End Set
	End Property

	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CustomMenuItem))
		Me.imgList = New System.Windows.Forms.ImageList(Me.components)
		'
		'imgList
		'
		Me.imgList.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.imgList.TransparentColor = System.Drawing.Color.Transparent

	End Sub

	''' <summary>
	''' Paints everything by hand: background by selection and header state, then text and shortcut
	''' or a separator line, then the image, then the check mark.
	''' </summary>
	Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
		Dim iTextX, iShortCutX, iTextY, iShortCutY As Integer
		Dim sText, sShortCut As String
		Dim myBrush As System.Drawing.SolidBrush
		Dim myGradientBrush As Drawing2D.LinearGradientBrush
		Dim textSize, shortCutSize As System.Drawing.SizeF
		Dim imgChecked As Boolean
		Dim myProperty As System.Reflection.MethodInfo
		Dim myEvent As CheckedEventArgs

		Try
			'######################################################################################
			'#The ownerDrawEvent behaves totally different when it is a checkable menu item.      #
			'#Therefore all things have to be handled by hand (ie. painting the little tickbox). #
			'######################################################################################

			'##########################
			'#Initialize some values.#
			'##########################
			sText = MyBase.Text
			sShortCut = String.Empty
            ' Both gradient colours are the same, so the selected fill is solid; the header branch
            ' replaces this brush with a real gradient.
            myGradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height), Color.LightSteelBlue, Color.LightSteelBlue, Drawing2D.LinearGradientMode.Horizontal)
            myBrush = New System.Drawing.SolidBrush(Color.White)
            textSize = e.Graphics.MeasureString(sText, _oFont)
            myBrush.Color = Color.LightSteelBlue
            iTextX = 24
            ' Centres the text vertically: with Top 40, Height 22 and a text height of 14, iTextY
            ' is 40+4=44.
            iTextY = e.Bounds.Top + ((e.Bounds.Height - textSize.Height) / 2)

            If Not _bIsHeader Then
                ' A selected, enabled item gets a grey 16-pixel strip on the left, then a
                ' highlighted, outlined body.
                If (e.State And DrawItemState.Selected) <> 0 And Enabled Then
                    myBrush.Color = Color.LightGray
                    e.Graphics.FillRectangle(myBrush, e.Bounds.Left, e.Bounds.Top, 16, e.Bounds.Height)
                    myBrush.Color = Color.LightSteelBlue
                    e.Graphics.FillRectangle(myGradientBrush, e.Bounds.Left + 1, e.Bounds.Top, e.Bounds.Width - 2, e.Bounds.Height)
                    e.Graphics.DrawRectangle(SystemPens.Highlight, e.Bounds.Left + 1, e.Bounds.Top, e.Bounds.Width - 2, e.Bounds.Height - 1)
                Else
                    myBrush.Color = Color.White
                    ' An unselected or disabled item gets a white fill with a grey 22-pixel column
                    ' on the left for the image and check mark.
                    e.Graphics.FillRectangle(myBrush, e.Bounds.Left, e.Bounds.Top, e.Bounds.Width, e.Bounds.Height)
                    myBrush.Color = Color.LightGray
                    e.Graphics.FillRectangle(myBrush, e.Bounds.Left, e.Bounds.Top, 22, e.Bounds.Height)
                    myBrush.Color = Color.Black
                End If
            ElseIf _bIsHeader Then
                ' The first brush is disposed before it is replaced, because Finally disposes only
                ' the brush the variable holds at the end.
                myGradientBrush.Dispose()
                myGradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height), Color.GhostWhite, Color.White, Drawing2D.LinearGradientMode.Horizontal)
                e.Graphics.FillRectangle(myGradientBrush, e.Bounds.Left + 1, e.Bounds.Top, e.Bounds.Width - 2, e.Bounds.Height)
                e.Graphics.DrawRectangle(Pens.LightGray, e.Bounds.Left + 1, e.Bounds.Top, e.Bounds.Width - 2, e.Bounds.Height - 1)
            End If

            myBrush.Color = Color.Black

            ' The text "-" marks a separator, which gets a line instead of text and shortcut.
            If sText <> "-" Then
                sShortCut = Me.GetShortcutText
                iShortCutX = e.Bounds.Left + e.Bounds.Width
                shortCutSize = e.Graphics.MeasureString(sShortCut, _oFont)
                ' Right-aligns the shortcut 2 pixels from the right edge: with Left 0, Width 200
                ' and a shortcut width of 40, X is 158.
                iShortCutX = iShortCutX - shortCutSize.Width - 2
                iShortCutY = e.Bounds.Top + ((e.Bounds.Height - shortCutSize.Height) / 2)
                ' Disabled text is drawn twice, light grey in place and then grey one pixel up and
                ' left, giving an embossed look.
                If Not Enabled Then
                    myBrush.Color = Color.LightGray
                    e.Graphics.DrawString(sText, _oFont, myBrush, iTextX, iTextY)
                    e.Graphics.DrawString(sShortCut, _oFont, myBrush, iShortCutX, iShortCutY)
                    myBrush.Color = Color.Gray
                    e.Graphics.DrawString(sText, _oFont, myBrush, iTextX - 1, iTextY - 1)
                    e.Graphics.DrawString(sShortCut, _oFont, myBrush, iShortCutX - 1, iShortCutY - 1)
                Else
                    e.Graphics.DrawString(sText, _oFont, myBrush, iTextX, iTextY)
                    e.Graphics.DrawString(sShortCut, _oFont, myBrush, iShortCutX, iShortCutY)
                End If
            Else
                e.Graphics.DrawLine(Pens.Gray, e.Bounds.Left + e.Bounds.Height + 20, e.Bounds.Top + 2, e.Bounds.Width - e.Bounds.Height + 1, e.Bounds.Top + 2)
            End If
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            If _image IsNot Nothing Then
                ' The image sits at offset (3,2) on the left, or is right-aligned 2 pixels from
                ' the right edge when DrawRightImage is set.
                If Not DrawRightImage Then
                    e.Graphics.DrawImage(_image, e.Bounds.X + 3, e.Bounds.Y + 2)
                Else
                    e.Graphics.DrawImage(_image, e.Bounds.X + e.Bounds.Width - _image.Width - 2, e.Bounds.Y + 2)
                End If
            End If
            If _MethodInfo IsNot Nothing Then
                ' Only a bound property can show a check mark; a bound method draws no check and
                ' raises no CheckedEvent.
                If _MethodInfo.GetType.Name = "RuntimePropertyInfo" Then
                    myProperty = CType(_MethodInfo, PropertyInfo).GetGetMethod()
                    If myProperty Is Nothing Then
                        ' Falls back to a non-public getter when no public one exists.
                        myProperty = CType(_MethodInfo, PropertyInfo).GetGetMethod(True)
                    End If
                    If myProperty IsNot Nothing Then
                        ' Only Boolean properties are read; the check mark appears when the value
                        ' is True and the item is enabled.
                        If myProperty.ReturnType Is GetType(Boolean) Then
                            If Not _instance Is Nothing And Not myProperty Is Nothing Then
                                imgChecked = myProperty.Invoke(_instance, Nothing)
                                If imgChecked And Enabled Then
                                    e.Graphics.DrawImage(imgList.Images(0), New PointF(e.Bounds.X + 2, e.Bounds.Y + ((e.Bounds.Height - imgList.Images(0).Height()) / 2)))
                                End If
                            End If
                        End If
                    End If
                    ' Exit Sub inside Try still runs Finally, so both brushes are disposed.
                    Exit Sub
                End If
            Else
                '############################################################################################################
                '#Without a bound method or property the custom event handlers decide whether the check image is shown.   #
                '############################################################################################################
                myEvent = New CheckedEventArgs
                RaiseEvent CheckedEvent(Me, myEvent)
                ' The check mark shows if any handler set Checked or the base MenuItem.Checked
                ' flag is True.
                If myEvent.Checked Or Checked Then
                    e.Graphics.DrawImage(imgList.Images(0), New PointF(e.Bounds.X + 2, e.Bounds.Y + ((e.Bounds.Height - imgList.Images(0).Height()) / 2)))
                End If
            End If

		Catch ex As Exception
			' Drawing errors go to ClientHelper.HandleException and do not propagate out of the
			' paint call.
			ClientHelper.HandleException(ex)
		Finally
			If myBrush IsNot Nothing Then myBrush.Dispose()
			If myGradientBrush IsNot Nothing Then myGradientBrush.Dispose()
		End Try
	End Sub

	''' <summary>
	''' Before a submenu opens, each child's enabled method is invoked and its result becomes that
	''' child's Enabled value.
	''' </summary>
	Protected Overrides Sub OnPopup(ByVal e As System.EventArgs)
		Dim myDelegate As CustomMenuItem
		Dim answer As Boolean

        Try
            ' For Each casts every child to CustomMenuItem; a child of another type raises
            ' InvalidCastException, which ends the loop and goes to HandleException.
            For Each myDelegate In MyBase.MenuItems
                If Not (myDelegate._instanceEnabled Is Nothing) And Not (myDelegate._MethodInfoEnabled Is Nothing) Then
                    answer = myDelegate._MethodInfoEnabled.Invoke(myDelegate._instanceEnabled, Nothing)
                    myDelegate.Enabled = CType(answer, Boolean)
                End If
            Next
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub


	''' <summary>
	''' Width is the measured text, plus three spaces and the shortcut text, plus 20 pixels of
	''' padding, plus the image width and 2 pixels when the image is drawn on the right. Height is
	''' the text height plus 4, or a fixed 5 for a separator. Example: a 10-point measurement of 80
	''' by 16 gives 100 by 20.
	''' </summary>
	Protected Overrides Sub OnMeasureItem(ByVal e As System.Windows.Forms.MeasureItemEventArgs)
		Dim size As System.Drawing.SizeF

		Try
			Using measureFont As New Font("Arial", 10)
				' IIf evaluates both branches, so GetShortcutText runs even when the shortcut text
				' is not appended.
				size = e.Graphics.MeasureString(CType(MyBase.Text & IIf(Me.Shortcut <> Shortcut.None And Me.Text <> "-", "   " & Me.GetShortcutText, String.Empty), String), measureFont)
			End Using
			If _bDrawRightImage Then
				If _image IsNot Nothing Then
					e.ItemWidth = size.Width + 20 + _image.Width + 2
				Else
					e.ItemWidth = size.Width + 20
				End If
			Else
				e.ItemWidth = size.Width + 20
			End If
			If MyBase.Text <> "-" Then
				e.ItemHeight = size.Height + 4
			Else
                e.ItemHeight = 5
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Raises the BeforeClickEvent event.when the event requirements are met.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' -----------------------------------------------------------------------------
    Private Sub CustomMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        Dim isCancel As Boolean
        Dim arg As CustomMenuClickEventArgs
        Dim myMethod, myProperty As System.Reflection.MethodInfo
        Dim args() As Object
        Dim currentValue As Boolean

        ' Runs the bound action only when the item is enabled and no BeforeClickEvent handler
        ' cancelled it.
        Try
            isCancel = False
            arg = New CustomMenuClickEventArgs
            '########################################
            '#If first eventing is cancale then end#
            '########################################
            RaiseEvent BeforeClickEvent(Me, arg)
            If Enabled And Not arg.Cancel Then
                If _MethodInfo IsNot Nothing Then
                    If _MethodInfo.GetType.Name = "RuntimeMethodInfo" Then
                        ' A bound method is invoked with no arguments on the target.
                        _MethodInfo.Invoke(_instance, Nothing)
                    ElseIf _MethodInfo.GetType.Name = "RuntimePropertyInfo" Then
                        ' A bound property is toggled through its public getter and setter: a
                        ' current value of True is written back as False.
                        myProperty = CType(_MethodInfo, PropertyInfo).GetGetMethod()
                        currentValue = myProperty.Invoke(_instance, Nothing)
                        args = New Object() {Not (currentValue)}
                        myMethod = CType(_MethodInfo, PropertyInfo).GetSetMethod()
                        myMethod.Invoke(_instance, args)
                    End If
                End If
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

End Class

''' <summary>
''' Checked starts False, so the check mark is drawn only if a CheckedEvent handler sets it.
''' </summary>
Public Class CheckedEventArgs : Inherits EventArgs
	Dim _bChecked As Boolean
	Public Sub New()
		_bChecked = False
	End Sub
	Public Property Checked() As Boolean
		Get
			Return _bChecked
		End Get
		Set(ByVal Value As Boolean)
			_bChecked = Value
		End Set
	End Property
End Class

Public Class CustomMenuItemEventArgs : Inherits EventArgs
	Dim _ctxMenu As ContextMenu

	Public Sub New(ByRef ctxMenu As ContextMenu)
		_ctxMenu = ctxMenu
	End Sub

	Public Property ContextMenu() As ContextMenu
		Get
			Return _ctxMenu
		End Get
		Set(ByVal Value As ContextMenu)
			_ctxMenu = Value
		End Set
	End Property

End Class
''' <summary>
''' Cancel starts False; handlers share one instance, so the value left by the last handler decides
''' whether the click action runs.
''' </summary>
Public Class CustomMenuClickEventArgs : Inherits EventArgs
	Dim _bCancel As Boolean
	Public Sub New()
		_bCancel = False
	End Sub
	Public Property Cancel() As Boolean
		Get
			Return _bCancel
		End Get
		Set(ByVal Value As Boolean)
			_bCancel = Value
		End Set
	End Property
End Class


''' <summary>
''' Describes a menu entry with its text, sort index, a separator-after flag and a method name, and
''' orders entries by Index through IComparable.
''' </summary>
Public Class CustomMenuItemAttribute : Inherits Attribute
    Implements IComparable
    Private _sText As String
    Private _iIndex As Integer
    Private _sSeparatorAfter As Boolean
    Private _methInfo As String


    Public Sub New(ByVal text As String, ByVal index As Integer)
        _sText = text
        _iIndex = index
        _sSeparatorAfter = False
	End Sub
    Public Sub New(ByVal text As String, ByVal index As Integer, ByVal SeparatorAfter As Boolean)
        _sText = text
        _iIndex = index
        _sSeparatorAfter = SeparatorAfter
    End Sub

    Public ReadOnly Property SeparatorAfter() As Boolean
        Get
            Return _sSeparatorAfter
        End Get
    End Property

    Public ReadOnly Property Text() As String
        Get
            Return _sText
        End Get
    End Property

    Public ReadOnly Property Index() As Integer
        Get
            Return _iIndex
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets the method info. Only the name of the method is stored.
    ''' </summary>
    Public Property MethodInfo() As String
        Get
            Return _methInfo
        End Get
        Set(ByVal Value As String)
            _methInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Example: when this Index is 3 and obj's index is 5, the result is -1, so this entry sorts
    ''' first.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Try
            ' Sorts by Index ascending. Equal indexes return 0. obj is
            ' read late-bound, and an object without an index member throws a wrapped exception.
            If obj.index < _iIndex Then
                Return 1
            ElseIf obj.index > _iIndex Then
                Return -1
            Else
                Return 0
            End If
        Catch exception As Exception
            Throw New Exception(exception.Message, exception)
        End Try
    End Function

End Class
