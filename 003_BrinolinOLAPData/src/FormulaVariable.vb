' Holds a pair of strings, a unique name and a variable name, and ToString returns the unique
' name. Serialization uses reflection in both directions. GetObjectData writes every public
' instance property by name, and the protected constructor sets each stored entry back through the
' matching property's setter. As a result, a new public read-write property round-trips without
' further code.
Imports System.Runtime.Serialization

<Serializable()> _
Public Class FormulaVariable
	Implements System.Runtime.Serialization.ISerializable

#Region " Private variables "

	Private _sUniqueName As String
	Private _sVariableName As String

#End Region

#Region " Constructors "

	Public Sub New()
	End Sub

	Public Sub New(ByVal uniqueName As String, ByVal VariableName As String)
		_sUniqueName = uniqueName
		_sVariableName = VariableName
	End Sub

	Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		Try
			Dim enu As SerializationInfoEnumerator = info.GetEnumerator
			Dim objProp As Reflection.PropertyInfo
			Dim mi As Reflection.MethodInfo

			While enu.MoveNext

				objProp = Me.GetType().GetProperty(enu.Name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)

				mi = objProp.GetSetMethod
				' A property without a public setter gives Nothing here, and its stored value is
				' ignored.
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
			Dim properties As Reflection.PropertyInfo() = Me.GetType().GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
			Dim i As Integer
			Dim currentProperty As Reflection.PropertyInfo

			For i = 0 To properties.Length - 1
				currentProperty = properties(i)
				' Neither public property here takes an index, so each can be read with no
				' arguments and none needs to be skipped.
				info.AddValue(currentProperty.Name, currentProperty.GetGetMethod.Invoke(Me, Nothing))
			Next

		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try

	End Sub


#End Region

#Region " Properties "

	Public Property UniqueName() As String
		Get
			Return _sUniqueName
		End Get
		Set(ByVal Value As String)
			_sUniqueName = Value
		End Set
	End Property

	Public Property VariableName() As String
		Get
			Return _sVariableName
		End Get
		Set(ByVal Value As String)
			_sVariableName = Value
		End Set
	End Property

#End Region

#Region " Methods "

	''' <summary>
	''' An instance built with the parameterless constructor returns Nothing until UniqueName is
	''' set.
	''' </summary>
	Public Overrides Function ToString() As String
		Return _sUniqueName
	End Function

#End Region

End Class
