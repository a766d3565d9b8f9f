''' <summary>
''' Serves as the licensed entry point to the library. GetInstance checks a licence string and
''' returns one shared Standard object. The other members forward to factories or shared helpers
''' such as IoCServiceLocator, clTranslator, DataSettings, LoggerFactory, RdStandardShared and
''' CreatePatternSerialization, and keep no state of their own. Because the constructor is private,
''' callers must go through GetInstance. The Try/Catch blocks end in a bare Throw, which keeps the
''' original stack trace, so exceptions from the delegates reach the caller unchanged.
''' </summary>
Public Class Standard
    Implements IStandard
    ''' <summary>
    ''' Checks the licence again through the instance method CheckLicence, which calls the same
    ''' RdStandardShared check; if it throws, _Instance stays unset.
    ''' </summary>
    Private Sub New(_Licence As String)
        If Not CheckLicence(_Licence) Then
            Throw New LicenceNotValidException
        End If
    End Sub
    ''' <summary>
    ''' Holds the instance that GetInstance returns; it is created once and reused afterwards.
    ''' </summary>
    Private Shared _Instance As Standard

    ''' <summary>
    ''' Every call needs a licence that passes the check, even after the instance exists, but only
    ''' the licence from the first successful call reaches the constructor; later calls return the
    ''' stored object.
    ''' </summary>
    Public Shared Function GetInstance(_Licence As String) As Standard
        Try
            If Not RdStandardShared.CheckLicence(_Licence) Then
                Throw New LicenceNotValidException
            End If
            If _Instance Is Nothing Then _Instance = New Standard(_Licence)
            Return _Instance
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function GetRdControl() As IControl Implements IStandard.GetRdControl
        Try
            Return IoCServiceLocator.GetRdControl
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function GetRdMath() As IMath Implements IStandard.GetRdMath
        Try
            Return IoCServiceLocator.GetRdMath()
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function GetRdEquation() As IEquation Implements IStandard.GetRdEquation
        Try
            Return IoCServiceLocator.GetRdEquation()
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function GetRdStrings() As IStrings Implements IStandard.GetRdStrings
        Try
            Return IoCServiceLocator.GetRdStrings()
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function GetRdRegister() As IRegister Implements IStandard.GetRdRegister
        Try
            Return IoCServiceLocator.GetRdRegister()
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function GetRdMyCAD() As IMyCAD Implements IStandard.GetRdMyCAD
        Try
            Return IoCServiceLocator.GetRdMyCAD()
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function GetRdIO() As IIO Implements IStandard.GetRdIO
        Try
            Return IoCServiceLocator.GetRdIO
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function GetRdRegEx() As IRegEx Implements IStandard.GetRdRegEx
        Try
            Return IoCServiceLocator.GetRdRegEx
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function GetRdProcess() As IProcess Implements IStandard.GetRdProcess
        Try
            Return IoCServiceLocator.GetRdProcess
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The type argument is chosen on each call, and the locator decides which serializer to return
    ''' for it.
    ''' </summary>
    Public Function GetRdSerialization(Of T)() As ISerialization(Of T) Implements IStandard.GetRdSerialization
        Try
            Return IoCServiceLocator.GetRdSerialization(Of T)()
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' This overload selects a translator by tool suite and tool name; it has no Try block, but
    ''' that changes nothing, since the other blocks only rethrow.
    ''' </summary>
    Public Function LoadTranslator(toolSuite As String, toolName As String) As ITranslator Implements IStandard.LoadTranslator
        Return clTranslator.LoadTranslator(toolSuite, toolName)
    End Function

    Public Function GetRdDrawing() As IDrawing Implements IStandard.GetRdDrawing
        Try
            Return IoCServiceLocator.GetRdDrawing()
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function GetRdCollection() As ICollection Implements IStandard.GetRdCollection
        Return IoCServiceLocator.GetRdCollection()
    End Function

    ''' <summary>
    ''' This overload loads the translator from the given resource name or path together with the
    ''' assembly.
    ''' </summary>
    Public Function LoadTranslator(_NLSRessourceOrNLSPath As String, _Assembly As Reflection.Assembly) As ITranslator Implements IStandard.LoadTranslator
        Try
            Return clTranslator.LoadTranslator(_NLSRessourceOrNLSPath, _Assembly)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' _CreateFolderIfNotExists defaults to True and is passed straight to DataSettings.
    ''' </summary>
    Public Function LoadDataSettings(_Path As String, Optional _CreateFolderIfNotExists As Boolean = True) As IDataSettings Implements IStandard.LoadDataSettings
        Try
            Return DataSettings.LoadDataSettings(_Path, _CreateFolderIfNotExists)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function LoadDataSettings(_Version As String, _ProductName As String, Optional _PreviousVersion As Boolean = False, Optional _MyProductType As MyProductType = MyProductType.MYCADTOOLS) As IDataSettings Implements IStandard.LoadDataSettings
        Try
            Return DataSettings.LoadDataSettings(_Version, _ProductName, _PreviousVersion, _MyProductType)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Passes an empty version and an empty product name, with the MYCADTOOLS product type, and
    ''' leaves the rest to DataSettings.
    ''' </summary>
    Public Function LoadDataSettings(Optional _PreviousVersion As Boolean = False) As IDataSettings Implements IStandard.LoadDataSettings
        Try
            Return DataSettings.LoadDataSettings("", "", _PreviousVersion, MyProductType.MYCADTOOLS)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function GetConsoleLogger(_LoggerLevel As LoggerLevel) As IConsoleLogger Implements IStandard.GetConsoleLogger
        Try
            Return LoggerFactory.GetConsoleLogger(_LoggerLevel)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Passes the optional arguments through as given, so the empty defaults reach LoggerFactory as
    ''' empty strings.
    ''' </summary>
    Public Function GetTextFileLogger(_LoggerLevel As LoggerLevel, Optional _FileLogName As String = "", Optional _ProductVersion As String = "", Optional _MyProductType As MyProductType = MyProductType.MYCADTOOLS) As ITextFileLogger Implements IStandard.GetTextFileLogger
        Try
            Return LoggerFactory.GetTextFileLogger(_LoggerLevel, _FileLogName, _ProductVersion, _MyProductType)

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Encoding and decoding use the same default key, so calls that leave out the key use matching
    ''' keys on both sides.
    ''' </summary>
    Public Function DecodingText(_Text As String, Optional _Key As String = "OL") As String Implements IStandard.DecodingText
        Return RdStandardShared.DecodingText(_Text, _Key)
    End Function

    Public Function EncodingText(_Text As String, Optional _Key As String = "OL") As String Implements IStandard.EncodingText
        Return RdStandardShared.EncodingText(_Text, _Key)
    End Function


    ''' <summary>
    ''' Runs the same check that GetInstance and the constructor use, so a caller can test a licence
    ''' before asking for the instance.
    ''' </summary>
    Public Function CheckLicence(_Licence As String) As Boolean Implements IStandard.CheckLicence
        Return RdStandardShared.CheckLicence(_Licence)
    End Function

    ''' <summary>
    ''' Passes the bytes unchanged to RdStandardShared, which does the conversion to integers.
    ''' </summary>
    Public Function ConvertBytesToInt(_Bytes As Byte()) As Integer() Implements IStandard.ConvertBytesToInt
        Return RdStandardShared.ConvertBytesToInt(_Bytes)
    End Function

    Public Function LoadCreatePatternSerialization() As ICreatePatternSerialization Implements IStandard.LoadCreatePatternSerialization
        Return CreatePatternSerialization.LoadCreatePatternSerialization()
    End Function

End Class
