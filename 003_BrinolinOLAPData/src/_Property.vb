' Holds one OLAP property reference as four strings, a dimension, hierarchy, level and property
' name, each exposed through a read-write property. Serialization works through reflection:
' GetObjectData saves every public instance property by name, and the protected constructor
' restores each saved entry through the matching setter. As a result, adding a public property
' also adds it to the stream. PropertyList reads _property to build measure unique names.
Option Strict On
Option Explicit On 
Imports System.Runtime.Serialization
<Serializable()> _
 Public Class _Property
    Implements ISerializable

    Private _sDimension As String
    Private _shierarchy As String
    Private _sProperty As String
    Private _sLevel As String


    '******************************************************************************
    '*
    '* Default Class Constructor
    '*     
    '******************************************************************************
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Looks up each entry name case-sensitively among the public instance properties of the
    ''' runtime type, so a stream from GetObjectData restores Dimension, hierarchy, _property and
    ''' Level in whatever order the entries arrive.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Dim PropertyEnums As SerializationInfoEnumerator
        Dim currentMethod As System.Reflection.MethodInfo
        Dim currentProperty As System.Reflection.PropertyInfo

        Try
            PropertyEnums = info.GetEnumerator
            While PropertyEnums.MoveNext
                currentProperty = Me.GetType().GetProperty(PropertyEnums.Name, _
                                   (System.Reflection.BindingFlags.Instance _
                        Or System.Reflection.BindingFlags.Public))
                currentMethod = currentProperty.GetSetMethod
                currentMethod.Invoke(Me, New Object() {PropertyEnums.Value})
            End While


        Catch ex As Exception
            Throw New System.Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Every public property here has a getter, so unlike PropertyList no name is filtered out, and
    ''' fields that were never set are stored as Nothing.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        Dim properties() As System.Reflection.PropertyInfo
        Dim currentProperty As System.Reflection.PropertyInfo

        Try
            properties = Me.GetType().GetProperties(System.Reflection.BindingFlags.Instance _
                        Or System.Reflection.BindingFlags.Public)
            For Each currentProperty In properties
                info.AddValue(currentProperty.Name, currentProperty.GetGetMethod.Invoke(Me, Nothing))
            Next
        Catch ex As Exception
            Throw New System.Exception(ex.Message, ex)
        End Try
    End Sub

    '******************************************************************************
    '*
    '* Initializing Class Constructor
    '*     
    '******************************************************************************
    Public Sub New(ByVal dimension As String, ByVal hierarchy As String, ByVal level As String, ByVal _property As String)
        ' Parameters come in the order dimension, hierarchy, level, property, which differs from
        ' the field declaration order, so callers must pass the level third.
        _sDimension = dimension
        _shierarchy = hierarchy
        _sProperty = _property
        _sLevel = level
    End Sub

    Public Property Dimension() As String
        Get
            Return _sDimension
        End Get
        Set(ByVal Value As String)
            _sDimension = Value
        End Set
    End Property
    Public Property hierarchy() As String
        Get
            Return _shierarchy
        End Get
        Set(ByVal Value As String)
            _shierarchy = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds the property name itself, and PropertyList's lookups compare against this value.
    ''' </summary>
    Public Property _property() As String
        Get
            Return _sProperty
        End Get
        Set(ByVal Value As String)
            _sProperty = Value
        End Set
    End Property
    Public Property Level() As String
        Get
            Return _sLevel
        End Get
        Set(ByVal Value As String)
            _sLevel = Value
        End Set
    End Property
End Class
