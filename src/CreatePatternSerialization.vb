Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' Stores any value as text by turning it into BinaryFormatter bytes and encoding them as Base64,
''' and reverses that in Deserialize.
''' </summary>
Public Class CreatePatternSerialization
    Implements ICreatePatternSerialization

    Sub New()
    End Sub

    ''' <summary>
    ''' The factory hands out a fresh instance on every call, and the catch only rethrows, so any
    ''' exception from the constructor reaches the caller unchanged.
    ''' </summary>
    Friend Shared Function LoadCreatePatternSerialization() As ICreatePatternSerialization
        Try
            Return New CreatePatternSerialization()
        Catch ex As Exception
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Turns a path into a file path. An existing folder, or a missing path with no extension, is
    ''' treated as a folder and gets "Example.txt" appended. Otherwise the path is kept as a file
    ''' path and only its parent folder is created. Example: missing "C:\Data" becomes
    ''' "C:\Data\Example.txt" once the folder is made. "C:\Data\a.cfg" is returned unchanged after
    ''' "C:\Data" is made.
    ''' </summary>
    Private Shared Function GetDataSettingsPath(_Path As String, Optional _CreateFolderIfNotExists As Boolean = True) As String
        Try
            If String.IsNullOrEmpty(_Path) Then Return Nothing
            If Not IoCServiceLocator.GetRdRegEx.IsCorrectPathName(_Path) Then Return Nothing

            Dim blExist As Boolean
            Dim blFolderExist As Boolean = IO.Directory.Exists(_Path)
            If Not blFolderExist Then
                blExist = IO.File.Exists(_Path)
                If Not blExist Then
                    Dim _extension As String = IO.Path.GetExtension(_Path)
                    ' A path that is neither a folder nor a file, and has no extension, is assumed
                    ' to name a folder that does not exist yet.
                    blFolderExist = "".Equals(_extension)
                End If
            End If
            If blFolderExist Then
                If _CreateFolderIfNotExists Then
                    blExist = IO.Directory.Exists(_Path)
                    If Not blExist Then IO.Directory.CreateDirectory(_Path)
                End If
                _Path = IO.Path.Combine(_Path, "Example.txt")
            Else
                If _CreateFolderIfNotExists Then
                    Dim _FolderPath As String = IO.Path.GetDirectoryName(_Path)
                    blExist = IO.Directory.Exists(_FolderPath)
                    If _CreateFolderIfNotExists AndAlso Not blExist Then IO.Directory.CreateDirectory(_FolderPath)
                End If
            End If
            Return _Path
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The whole object graph is written into memory and returned as Base64, so the result is plain
    ''' text that Deserialize accepts.
    ''' </summary>
    Public Function Serialize(Of T)(_Instance As T) As String Implements ICreatePatternSerialization.Serialize
        Dim serializer = New BinaryFormatter

        Using ms = New MemoryStream()
            serializer.Serialize(ms, _Instance)
            Return Convert.ToBase64String(ms.ToArray())
        End Using
    End Function

    ''' <summary>
    ''' Although private, this is reachable through ICreatePatternSerialization. Invalid Base64
    ''' makes FromBase64String throw, and a stored graph of another type makes the CType cast throw.
    ''' </summary>
    Private Function Deserialize(Of T)(_Instance As String) As T Implements ICreatePatternSerialization.Deserialize
        Dim serializer = New BinaryFormatter
        Dim arr As Byte() = Convert.FromBase64String(_Instance)

        Using ms = New MemoryStream(arr)
            If ms IsNot Nothing Then
                Return CType(serializer.Deserialize(ms), T)
            End If
            Return Nothing
        End Using
    End Function
End Class
