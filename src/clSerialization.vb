Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization

''' <summary>
''' Converts values of type T to and from text, either as XML through XmlSerializer or as Base64
''' text of BinaryFormatter output. The shared instance field belongs to a generic class, so each
''' closed type, such as clSerialization(Of String), keeps its own single instance, created on the
''' first GetInstance call.
''' </summary>
Public Class clSerialization(Of T)
    Implements ISerialization(Of T)
    Private Sub New()
    End Sub
    Private Shared instance As clSerialization(Of T) = Nothing
    Friend Shared Function GetInstance() As clSerialization(Of T)
        If instance Is Nothing Then instance = New clSerialization(Of T)()
        Return instance
    End Function

    Public Function Serialize(_Instance As T) As String Implements ISerialization(Of T).Serialize
        Try
            ' Uses the runtime type of the value, so a derived object is serialized as its own
            ' type; a Nothing value throws here before any XML is written.
            Dim _XmlSerializer = New XmlSerializer(_Instance.GetType())
            Dim _StringWriter = New StringWriter()
            _XmlSerializer.Serialize(_StringWriter, _Instance)
            Return _StringWriter.ToString()
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function Deserialize(_Instance As String) As T Implements ISerialization(Of T).Deserialize
        Try
            Dim _Serializer = New XmlSerializer(GetType(T))
            Dim _StringReader = New StringReader(_Instance)
            Return CType(_Serializer.Deserialize(_StringReader), T)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function SerializeData(_Instance As T) As String Implements ISerialization(Of T).SerializeData
        Dim bf = New BinaryFormatter()
        ' The Simple assembly style means deserialization does not need an exact assembly version
        ' match when it looks up types.
        bf.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple
        Using ms = New MemoryStream()
            bf.Serialize(ms, _Instance)
            Return Convert.ToBase64String(ms.ToArray())
        End Using
    End Function

    Public Function DeserializeData(_Instance As String) As T Implements ISerialization(Of T).DeserializeData
        Dim bf = New BinaryFormatter()
        bf.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple
        ' Text that is not valid Base64 throws a FormatException here, before any deserializing
        ' starts.
        Dim bytes As Byte() = Convert.FromBase64String(_Instance)
        Using ms = New MemoryStream(bytes)
            If ms IsNot Nothing Then
                Return CType(bf.Deserialize(ms), T)
            Else
                Return Nothing
            End If
        End Using
    End Function
End Class
