Imports System.IO
Public Class Serializer

    '******************************************************************************
    '*
    '* Static Serialization routine that converts the OLAP Data Object into an Xml
    '* file. 
    '*
    '* Input : ReportPath - string that represents the path where the file is to
    '*                      be saved.
    '*         olapData - The OLAP Data Object that is to be serialized.
    '* Output: Nothing 
    '*
    '******************************************************************************

    Public Shared Sub SaveOLAPData(ByVal ReportPath As String, ByVal olapData As Interfaces.IOLAPData)

        ' olapData must be an OLAPData at runtime, because the serializer is built for that type.
        ' Any other IOLAPData implementation makes Serialize throw.
        Try
            'Create a new XmlSerializer object to serialize the OLAPData object.
            Dim Serializer As New System.Xml.Serialization.XmlSerializer(GetType(OLAPData))
            ' StreamWriter creates the file, or overwrites an existing one, and writes UTF-8 text.
            Using writer As TextWriter = New StreamWriter(ReportPath)

            'Serialize the OLAPData object into the file at ReportPath.
            'You must have write permission to the directory otherwise an
            'exception will be thrown.
            Serializer.Serialize(writer, olapData)
            writer.Close()
            End Using

        Catch ex As Exception
            ' Every failure reaches the caller as a plain System.Exception with the same message.
            ' The specific type, such as IOException, survives only as InnerException.
            Throw New System.Exception(ex.Message, ex)
        End Try
    End Sub

    '******************************************************************************
    '*
    '* Static Serialization routine that reads an XML file as defined by the 
    '* OLAPData Object.
    '*
    '* Input : fileName - string that represents the path where the file is  
    '*                  located.
    '* Output: an OLAPData reconstructed object. 
    '*
    '******************************************************************************

    Public Shared Function RestoreOLAPData(ByVal fileName As String) As OLAPData

        Try
            'Create an XmlSerializer for the OLAPData class.
            Dim Serializer As New System.Xml.Serialization.XmlSerializer(GetType(OLAPData))

            'Open the file and read values from it.
            Using readFile As New System.IO.FileStream(fileName, System.IO.FileMode.Open)
            ' A missing file throws when the FileStream opens, and XML that does not fit OLAPData
            ' throws here. Both reach the caller wrapped as below.
            Dim result As OLAPData = CType(Serializer.Deserialize(readFile), OLAPData)
            readFile.Close()

            Return (result)
            End Using

        Catch ex As Exception
            Throw New System.Exception(ex.Message, ex)
        End Try
    End Function
End Class
