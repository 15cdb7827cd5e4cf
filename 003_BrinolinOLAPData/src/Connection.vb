' Holds the settings for connecting to an OLAP source, and lets them be cloned and serialized.
' Serialization uses reflection. GetObjectData writes one entry per public instance property,
' named after that property. The protected constructor walks those entries and calls each matching
' property's setter. Server is the one computed property: its getter reports a different backing
' field depending on ConnType, while its setter always writes the server field.
Imports System.Runtime.Serialization
Imports System.Reflection

<Serializable()> Public Class Connection : Implements ICloneable, ISerializable
#Region " Constructors "
    ''' <summary>
    ''' ConnType holds one of these values, and it decides which field the Server getter returns.
    ''' </summary>
    Public Enum ConnectionType
        Server
        LocalCube
        HTTP
        ConnectionString
    End Enum
    Public Sub New()
        MyBase.new()
    End Sub
''' <summary>
''' Each stored entry name must match a public instance property. Entries are applied in the
''' enumerator's order, but every setter here only assigns a field, so that order does not change
''' the result.
''' </summary>
Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
Try
'            Overloads ctor for serialization
Dim myEnum As SerializationInfoEnumerator
myEnum = info.GetEnumerator
Dim myMethod As MethodInfo
Dim myProperty As PropertyInfo
While myEnum.MoveNext
	' An unknown name gives Nothing here, so the next line throws and the Catch wraps that
	' exception.
	myProperty = Me.GetType.GetProperty(myEnum.Name, BindingFlags.Public Or BindingFlags.Instance)
	myMethod = myProperty.GetSetMethod
	' Properties without a setter are skipped rather than failing.
	If myMethod Is Nothing = False Then
		myMethod.Invoke(Me, New Object() {myEnum.Value})
	End If
End While
Catch ex As Exception
' Rethrows as a plain Exception, keeping the message and the original as InnerException.
Throw New Exception(ex.Message, ex)
End Try
End Sub
Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
Try
'            Overloads method for serialization
Dim arrProp() As PropertyInfo
' Server is stored through its getter, so for ConnType HTTP the entry holds the Url value, which
' the constructor then puts into the server field.
arrProp = Me.GetType.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
Dim myProperty As PropertyInfo
For Each myProperty In arrProp
	info.AddValue(myProperty.Name, myProperty.GetGetMethod.Invoke(Me, Nothing))
Next
Catch ex As Exception
Throw New Exception(ex.Message, ex)
End Try
End Sub
#End Region

#Region " Private Declarations "
    Private _enmConnectionType As ConnectionType
    Private _sServer, _sLocalCube, _sUrl, _sUserName, _sPassword As String
    Private _bIntegratedSecurity As Boolean
    Private _sProvider, _sConnectionString As String
#End Region

#Region " Properties "
    Public Property ConnType() As ConnectionType
        Get
            Return _enmConnectionType
        End Get
        Set(ByVal Value As ConnectionType)
            _enmConnectionType = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter chooses by ConnType: HTTP gives _sUrl, LocalCube gives _sLocalCube, and Server
    ''' and ConnectionString give _sServer; Nothing is returned only for a value outside the enum.
    ''' The setter writes _sServer whatever ConnType is.
    ''' </summary>
    Public Property Server() As String
        Get
            Select Case Me.ConnType
                Case ConnectionType.HTTP
                    Return Me._sUrl
                Case ConnectionType.LocalCube
                    Return Me._sLocalCube
                Case ConnectionType.Server
                    Return Me._sServer
                Case ConnectionType.ConnectionString
                    Return Me._sServer
            End Select
            Return Nothing
        End Get
        Set(ByVal value As String)
            _sServer = value
        End Set
    End Property
    Public Property LocalCube() As String
        Get
            Return _sLocalCube
        End Get
        Set(ByVal value As String)
            _sLocalCube = value
        End Set
    End Property
    Public Property Url() As String
        Get
            Return _sUrl
        End Get
        Set(ByVal value As String)
            _sUrl = value
        End Set
    End Property
    Public Property UserName() As String
        Get
            Return _sUserName
        End Get
        Set(ByVal value As String)
            _sUserName = value
        End Set
    End Property
    Public Property Password() As String
        Get
            Return _sPassword
        End Get
        Set(ByVal value As String)
            _sPassword = value
        End Set
    End Property
    Public Property IntegratedSecurity() As Boolean
        Get
            Return _bIntegratedSecurity
        End Get
        Set(ByVal value As Boolean)
            _bIntegratedSecurity = value
        End Set
    End Property
    Public Property Provider() As String
        Get
            Return _sProvider
        End Get
        Set(ByVal value As String)
            _sProvider = value
        End Set
    End Property
    Public Property ConnectionString() As String
        Get
            Return _sConnectionString
        End Get
        Set(ByVal value As String)
            _sConnectionString = value
        End Set
    End Property
    Private _sConnName As String
#End Region

#Region " Methods "
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Try
            Dim c As New Connection
            c.LocalCube = Me.LocalCube
            c.Password = Me.Password
            ' Copies through the Server getter, so with ConnType HTTP the clone's server field
            ' receives the Url; the other fields are copied directly.
            c.Server = Me.Server
            c.Url = Me.Url
            c.UserName = Me.UserName
            c.ConnType = Me.ConnType
            c.IntegratedSecurity = Me.IntegratedSecurity
            c.Provider = Me.Provider
            c.ConnectionString = Me.ConnectionString
            Return c
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
#End Region

End Class
