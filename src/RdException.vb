''' <summary>
''' Base class for the library's exceptions; each of its constructors forwards to Exception,
''' including the one that rebuilds an exception from serialization data.
''' </summary>
Public MustInherit Class RdException
    Inherits Exception
    Public Sub New()
    End Sub
    Public Sub New(_Message As String)
        MyBase.New(_Message)
    End Sub
    Public Sub New(_Message As String, _InnerException As Exception)
        MyBase.New(_Message, _InnerException)
    End Sub
    Public Sub New(_Info As System.Runtime.Serialization.SerializationInfo, _Context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(_Info, _Context)
    End Sub
End Class

''' <summary>
''' Thrown by Standard when a licence check fails; its message is fixed.
''' </summary>
Public Class LicenceNotValidException
    Inherits RdException
    Public Sub New()
        MyBase.New("Licence is not valid!")
    End Sub
End Class
