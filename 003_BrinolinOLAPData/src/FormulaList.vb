' Holds Formula objects in an ArrayList, keeps their names unique without regard to case, and
' reports changes through events. Add and the Formula overload of Remove raise a Before event with
' empty EventArgs, then change the base list, then raise an After event carrying the formula's
' dimension and hierarchy. The dimension/hierarchy overload of Remove sends each deletion through
' the Formula overload, so a bulk removal fires the events once per item. Lookups scan the list in
' order and return the first match. Serialization writes public properties by reflection and
' restores those that have setters. FormulaEventArgs is the payload of the After events.
Imports System.Runtime.Serialization

<Serializable()> _
Public Class FormulaList
	Inherits System.Collections.ArrayList
	Implements System.Runtime.Serialization.ISerializable

#Region " Constructors "

	Public Sub New()
	End Sub

	''' <summary>
	''' Rebuilds the object from serialized name/value pairs. For each pair it finds the public
	''' instance property with that name and calls its setter. Entries whose property has no setter,
	''' such as read-only ArrayList properties, are skipped. Any failure is rethrown as a plain
	''' Exception that wraps the original.
	''' </summary>
	Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		Try
			Dim enu As SerializationInfoEnumerator = info.GetEnumerator
			Dim objProp As Reflection.PropertyInfo
			Dim mi As Reflection.MethodInfo

			While enu.MoveNext

				objProp = Me.GetType().GetProperty(enu.Name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)

				mi = objProp.GetSetMethod
				If Not mi Is Nothing Then

					mi.Invoke(Me, New Object() {enu.Value})

				End If

			End While

		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try

	End Sub

	Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

		Try
			Dim i As Integer = 0
			Dim properties As Reflection.PropertyInfo() = Me.GetType().GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
			Dim currentProperty As Reflection.PropertyInfo

			For Each currentProperty In properties
				' Item is the indexer, and its getter needs an index argument, so calling it with
				' no arguments would fail.
				If Not currentProperty.Name = "Item" Then
					info.AddValue(currentProperty.Name, currentProperty.GetGetMethod.Invoke(Me, Nothing))
				End If

			Next

		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try

	End Sub


#End Region


#Region " Public Methods "

	Public Function ExistsByUniqueName(ByVal uniqueName As String) As Boolean
		Try

			Dim bReturn As Boolean = False
			Dim currentFormula As Formula
			For Each currentFormula In Me
				' String.Equals compares ordinally and is case-sensitive, unlike the name checks
				' in FindByFormulaName and Add.
				If currentFormula.GetUniqueName.Equals(uniqueName) Then
					bReturn = True
					Exit For
				End If
			Next
			Return bReturn

		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function

	Public Function ExistsByDimension(ByVal dimension As String, ByVal hierarchy As String) As Boolean
		Try

			Dim bReturn As Boolean = False
			Dim currentFormula As Formula
			For Each currentFormula In Me
				' Both parts must match, and And evaluates both comparisons even when the first is
				' false.
				If currentFormula.Dimension.Equals(dimension) And currentFormula.Hierarchy.Equals(hierarchy) Then
					bReturn = True
					Exit For
				End If
			Next
			Return bReturn

		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function

	Public Function FindByUniqueName(ByVal uniqueName As String) As Formula
		Try

			Dim bFound As Boolean
			Dim formula As Formula
			Dim currentFormula As Formula

			For Each currentFormula In Me

				' A Nothing name never matches, so the loop runs to the end and the function
				' returns Nothing.
				If Not uniqueName Is Nothing Then

					If currentFormula.GetUniqueName.Equals(uniqueName) Then
						bFound = True
						Exit For
					End If

				End If

			Next

			' After Exit For the loop variable still holds the matching item. Without a match it
			' holds the last item, which is why bFound decides the result.
			If bFound Then
				formula = currentFormula
			Else
				formula = Nothing
			End If

			Return formula
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function

	Public Function FindByFormulaName(ByVal formulaName As String) As Formula
		Try

			Dim bFound As Boolean
			Dim formula As Formula
			Dim currentFormula As Formula

			For Each currentFormula In Me

				If Not formulaName Is Nothing Then

					' Both sides are lowered, so 'Sum' finds a formula named 'SUM'.
					If currentFormula.FormulaName.ToLower.Equals(formulaName.ToLower) Then
						bFound = True
						Exit For
					End If

				End If

			Next

			If bFound Then
				formula = currentFormula
			Else
				formula = Nothing
			End If

			Return formula
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function

	Public Overloads Function Add(ByVal value As Formula) As Integer
		Try
			Dim currentFormula As Formula
			For Each currentFormula In Me
				' Names are compared ignoring case, so adding 'total' when 'Total' exists throws.
				' The catch below rewraps it, and callers get an Exception whose InnerException is
				' the ApplicationException.
				If currentFormula.FormulaName.ToLower.Equals(value.FormulaName.ToLower) Then
					Throw New ApplicationException("There already exists a function by the name '" & currentFormula.FormulaName & "'")
				End If
			Next

			RaiseEvent FormulaBeforeAdded(Me, New EventArgs)

			Dim index As Integer = MyBase.Add(value)

			RaiseEvent FormulaAdded(Me, New FormulaEventArgs(value.Dimension, value.Hierarchy))
			Return index
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function

	Public Overloads Sub Remove(ByVal dimension As String, ByVal hierarchy As String, ByVal including As Boolean)
		Try

			Dim currentFormula As Formula
			Dim i As Integer

			' Walks from the end so that removing index i does not shift the items still to be
			' visited.
			For i = Me.Count - 1 To 0 Step -1
				currentFormula = Me.Item(i)

				' When including is True, formulas whose dimension and hierarchy both match are
				' deleted. When it is False, every other formula is deleted and only the matching
				' ones are kept.
				If including Then

					If StrComp(currentFormula.Dimension, dimension) = 0 And StrComp(currentFormula.Hierarchy, hierarchy) = 0 Then

						' currentFormula is typed Formula, so this call binds to the
						' Remove(Formula) overload and raises both removal events.
						Me.Remove(currentFormula)
					End If

				Else

					If Not (StrComp(currentFormula.Dimension, dimension) = 0 And StrComp(currentFormula.Hierarchy, hierarchy) = 0) Then

						Me.Remove(currentFormula)
					End If

				End If

			Next

		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Sub

	Public Overloads Sub Remove(ByVal value As Formula)
		Try

			Dim currentFormula As Formula
			Dim removedNow As Boolean = False

			For Each currentFormula In Me
				' Matches by reference, not by name, so an equal but distinct Formula is not
				' removed.
				If currentFormula Is value Then
					RaiseEvent FormulaBeforeRemoved(Me, New EventArgs)

					MyBase.Remove(currentFormula)
					removedNow = True
					' Leaving the For Each at once means the enumerator is never advanced over the
					' list it just changed.
					Exit For
				End If
			Next

			' FormulaRemoved fires only when an item was removed. FormulaBeforeRemoved has already
			' fired just before the base removal.
			If removedNow Then
				RaiseEvent FormulaRemoved(Me, New FormulaEventArgs(value.Dimension, value.Hierarchy))
			End If

		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Sub

#End Region

#Region " Events "

	'FormulaRemoved
	Public Event FormulaRemoved(ByVal sender As Object, ByVal e As FormulaEventArgs)
	'FormulaAdded
	Public Event FormulaAdded(ByVal sender As Object, ByVal e As FormulaEventArgs)
	'FormulaBeforeRemoved
	Public Event FormulaBeforeRemoved(ByVal sender As Object, ByVal e As EventArgs)
	'FormulaBeforeAdded
	Public Event FormulaBeforeAdded(ByVal sender As Object, ByVal e As EventArgs)

#End Region

End Class

''' <summary>
''' Event payload naming the dimension and hierarchy of the formula that was just added or removed.
''' </summary>
Public Class FormulaEventArgs
	Inherits EventArgs

#Region " Private Variables "

	Private _sDimension As String
	Private _sHierarchy As String

#End Region

#Region " Constructor "

	Public Sub New(ByVal dimension As String, ByVal hierarchy As String)
		_sDimension = dimension
		_sHierarchy = hierarchy
	End Sub


#End Region

#Region " Properties "

	Public ReadOnly Property Dimension() As String
		Get
			Return _sDimension
		End Get
	End Property

	Public ReadOnly Property Hierarchy() As String
		Get
			Return _sHierarchy
		End Get
	End Property

#End Region


End Class
