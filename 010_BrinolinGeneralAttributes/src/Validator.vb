' Checks an object's members against StringValidator and NumberValidator attributes by reflection.
' Validate walks public properties first, then instance fields of any visibility, reading each
' member's current value. GetControlFromName resolves the control named by the member's Control
' attribute, and ValidateCtrl skips the member when that control is hidden. Each failure is
' appended as a ValidatorError, and the first failure of the whole call also goes to firstError.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Reflection
Public Class Validator
    ''' <summary>
    ''' errList must already exist because it is only appended to, never created or cleared, so
    ''' entries from earlier calls stay in it. firstError is written only on a failure, so with no
    ''' failures the caller's value is left unchanged.
    ''' </summary>
    Public Shared Sub Validate(ByVal validatorObject As Object, ByRef errList As ArrayList, ByRef firstError As String)
        Try
            Dim sErr As String = String.Empty
            Dim sDesc As String = String.Empty
            Dim al As New ArrayList
            Dim i As Integer = 0

            Dim bError As Boolean = False
            Dim tp As Type = validatorObject.GetType
            Dim pInfo As PropertyInfo
            Dim pList As PropertyInfo() = tp.GetProperties()

            Dim fInfo As FieldInfo
            Dim o As Object
            Dim iMin As Integer
            Dim iMax As Integer
            Dim lMin As Long
            Dim lMax As Long
            Dim ctrl As Control
            ' GetProperties returns public properties, static ones included. Each needs a public
            ' parameterless getter; otherwise GetGetMethod gives Nothing or Invoke fails, and the
            ' call ends in an exception before the field pass runs.
            For Each pInfo In pList
                o = pInfo.GetGetMethod().Invoke(validatorObject, Nothing)

                ctrl = GetControlFromName(validatorObject, pInfo)
                ' A member with no Control attribute, or whose named field is missing or holds
                ' Nothing, gets Nothing here and is checked. Only a hidden control suppresses the
                ' checks.
                If ValidateCtrl(ctrl) Then

                    Dim attributes As StringValidatorAttribute() = CType(pInfo.GetCustomAttributes(GetType(StringValidatorAttribute), True), StringValidatorAttribute())
                    ' The validator attributes don't allow multiple use, so this array has zero or
                    ' one entry. Zero entries means no length check is made.
                    If attributes.Length = 1 Then
                        Dim attrib As StringValidatorAttribute = CType(attributes.GetValue(0), StringValidatorAttribute)
                        iMin = attrib.MinLength
                        iMax = attrib.MaxLength
                        sDesc = attrib.Description
                        ' With StringValidator("Name", 2, 5), "ab" and "abcde" pass. "a" adds
                        ' "Name is too short!" and "abcdefg" adds "Name is too long!".
                        If CStr(o).Length < iMin Then
                            i += 1
                            sErr = sDesc & " is too short!" & vbLf & vbLf & "A minimum of " & iMin.ToString & " characters must be entered!"
                            ' i counts failures across the whole call, properties and fields
                            ' together. So only the first failure of all sets firstError, and
                            ' later failures go only to errList.
                            If i = 1 Then
                                firstError = sErr
                            End If
                            errList.Add(New ValidatorError(sErr))
                        End If
                        If CStr(o).Length > iMax Then
                            i += 1
                            sErr = sDesc & " is too long!" & vbLf & vbLf & "A maximum of " & iMax.ToString & " characters are allowed!"
                            If i = 1 Then
                                firstError = sErr
                            End If
                            errList.Add(New ValidatorError(sErr))
                        End If
                    End If
                    Dim attributes2 As NumberValidatorAttribute() = CType(pInfo.GetCustomAttributes(GetType(NumberValidatorAttribute), True), NumberValidatorAttribute())
                    If attributes2.Length = 1 Then
                        Dim attrib2 As NumberValidatorAttribute = CType(attributes2.GetValue(0), NumberValidatorAttribute)
                        lMin = attrib2.MinValue
                        lMax = attrib2.MaxValue
                        sDesc = attrib2.Description
                        ' IsNumeric accepts numeric text as well as numbers, and CLng rounds to a
                        ' whole number. With NumberValidator("Qty", 1, 12), "12.7" becomes 13 and
                        ' is reported too high. "abc" is reported as not numeric and skips both
                        ' range tests.
                        If IsNumeric(o) Then
                            If CLng(o) > lMax Then
                                i += 1
                                sErr = "The value of " & sDesc & " is too high!" & vbLf & vbLf & "The maximum value allowed is " & lMax.ToString & "!"
                                If i = 1 Then
                                    firstError = sErr
                                End If
                                errList.Add(New ValidatorError(sErr))
                            End If
                            If CLng(o) < lMin Then
                                i += 1
                                sErr = "The value of " & sDesc & " is too low!" & vbLf & vbLf & "The mininum value allowed is " & lMin.ToString & "!"
                                If i = 1 Then
                                    firstError = sErr
                                End If
                                errList.Add(New ValidatorError(sErr))
                            End If
                        Else
                            i += 1
                            sErr = sDesc & " is not numeric!"
                            If i = 1 Then
                                firstError = sErr
                            End If
                            errList.Add(New ValidatorError(sErr))
                        End If
                    End If
                End If
            Next

            ' Fields of any visibility, including private backing fields, get the same checks. The
            ' failure counter i carries on from the property pass.
            Dim fList As FieldInfo() = tp.GetFields(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
            For Each fInfo In fList
                o = fInfo.GetValue(validatorObject)
                ctrl = GetControlFromName(validatorObject, fInfo)
                If ValidateCtrl(ctrl) Then
                    Dim attributes As StringValidatorAttribute() = CType(fInfo.GetCustomAttributes(GetType(StringValidatorAttribute), True), StringValidatorAttribute())
                    If attributes.Length = 1 Then
                        Dim attrib As StringValidatorAttribute = CType(attributes.GetValue(0), StringValidatorAttribute)
                        iMin = attrib.MinLength
                        iMax = attrib.MaxLength
                        sDesc = attrib.Description
                        ' The field pass tests too long before too short, the reverse of the
                        ' property pass. This only matters when MinLength exceeds MaxLength, where
                        ' the order decides which message becomes firstError.
                        If CStr(o).Length > iMax Then
                            i += 1
                            sErr = sDesc & " is too long!" & vbLf & vbLf & "A maximum of " & iMax.ToString & " characters are allowed!"
                            If i = 1 Then
                                firstError = sErr
                            End If
                            errList.Add(New ValidatorError(sErr))
                        End If
                        If CStr(o).Length < iMin Then
                            i += 1
                            sErr = sDesc & " is too short!" & vbLf & vbLf & "A minimum of " & iMin.ToString & " characters must be entered!"
                            If i = 1 Then
                                firstError = sErr
                            End If
                            errList.Add(New ValidatorError(sErr))
                        End If
                    End If
                    Dim attributes2 As NumberValidatorAttribute() = CType(fInfo.GetCustomAttributes(GetType(NumberValidatorAttribute), True), NumberValidatorAttribute())
                    If attributes2.Length = 1 Then
                        Dim attrib2 As NumberValidatorAttribute = CType(attributes2.GetValue(0), NumberValidatorAttribute)
                        lMin = attrib2.MinValue
                        lMax = attrib2.MaxValue
                        sDesc = attrib2.Description
                        If IsNumeric(o) Then
                            If CLng(o) > lMax Then
                                i += 1
                                sErr = "The value of " & sDesc & " is too high!" & vbLf & vbLf & "The maximum value allowed is " & lMax.ToString & "!"
                                If i = 1 Then
                                    firstError = sErr
                                End If
                                errList.Add(New ValidatorError(sErr))
                            End If
                            If CLng(o) < lMin Then
                                i += 1
                                sErr = "The value of " & sDesc & " is too low!" & vbLf & vbLf & "The mininum value allowed is " & lMin.ToString & "!"
                                If i = 1 Then
                                    firstError = sErr
                                End If
                                errList.Add(New ValidatorError(sErr))
                            End If
                        Else
                            i += 1
                            sErr = sDesc & " is not numeric!"
                            If i = 1 Then
                                firstError = sErr
                            End If
                            errList.Add(New ValidatorError(sErr))
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Finds the control a field's Control attribute names by looking that string up as an instance
    ''' field, public or not, on the runtime type, and casting the field's value to Control. It
    ''' returns Nothing when the attribute or the field is absent. A non-Control value makes the
    ''' cast fail.
    ''' </summary>
    Public Shared Function GetControlFromName(ByVal inst As Object, ByVal fldInfo As FieldInfo) As Control
        Try
            Dim tInst As Type = inst.GetType
            Dim aAttrbs As ControlAttribute() = CType(fldInfo.GetCustomAttributes(GetType(ControlAttribute), True), ControlAttribute())
            Dim ctrl As Control
            If aAttrbs.Length = 1 Then
                Dim aAttrib As ControlAttribute = CType(aAttrbs.GetValue(0), ControlAttribute)
                Dim sCtrl As String = aAttrib.Control
                ' The lookup is case-sensitive and doesn't reach private fields declared in base
                ' classes.
                Dim fInfo As FieldInfo = tInst.GetField(sCtrl, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
                If Not fInfo Is Nothing Then
                    ctrl = CType(fInfo.GetValue(inst), Control)
                Else
                    ctrl = Nothing
                End If
            Else
                ctrl = Nothing
            End If
            Return ctrl
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Performs the same lookup for a property's Control attribute; the control is still read from
    ''' a field, never from a property.
    ''' </summary>
    Public Shared Function GetControlFromName(ByVal inst As Object, ByVal propInfo As PropertyInfo) As Control
        Try
            Dim tInst As Type = inst.GetType
            Dim aAttrbs As ControlAttribute() = CType(propInfo.GetCustomAttributes(GetType(ControlAttribute), True), ControlAttribute())
            Dim ctrl As Control
            If aAttrbs.Length = 1 Then
                Dim aAttrib As ControlAttribute = CType(aAttrbs.GetValue(0), ControlAttribute)
                Dim sCtrl As String = aAttrib.Control
                Dim fInfo As FieldInfo = tInst.GetField(sCtrl, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
                If Not fInfo Is Nothing Then
                    ctrl = CType(fInfo.GetValue(inst), Control)
                Else
                    ctrl = Nothing
                End If
            Else
                ctrl = Nothing
            End If
            Return ctrl
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Returns True, meaning the member is checked, when there is no control or the control is
    ''' visible. Control.Visible also reads False while any parent is hidden, including a form not
    ''' yet shown. In that case every member tied to such a control is skipped.
    ''' </summary>
    Private Shared Function ValidateCtrl(ByVal ctrl As Control) As Boolean
        Try
            If ctrl Is Nothing Then Return True

            If ctrl.Visible Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
End Class
