Imports System.Text

''' <summary>
''' The library's own loggers and the helpers that Standard hands on.
''' </summary>
Friend Module RdStandardShared

    ' The console logger comes first: the text file logger's constructor reports to it.
    Friend pRdStandardConsoleLogger As IConsoleLogger = LoggerFactory.GetConsoleLogger(LoggerLevel.DEBUG)
    Friend pRdStandardFileLogger As ITextFileLogger = LoggerFactory.GetTextFileLogger(LoggerLevel.ERROR)

    ''' <summary>
    ''' Encodes a text with a key, for a value kept in a settings file: each UTF-8 byte is mixed
    ''' with the key's bytes and the result is written in base 64, which XML holds as it is.
    ''' DecodingText with the same key gives the text back.
    ''' </summary>
    Friend Function EncodingText(_Text As String, Optional _Key As String = "OL") As String
        Return Convert.ToBase64String(MixWithKey(Encoding.UTF8.GetBytes(_Text), _Key))
    End Function

    Friend Function DecodingText(_Text As String, Optional _Key As String = "OL") As String
        Return Encoding.UTF8.GetString(MixWithKey(Convert.FromBase64String(_Text), _Key))
    End Function

    Private Function MixWithKey(_Bytes As Byte(), _Key As String) As Byte()
        Dim _KeyCodes As Integer() = ConvertBytesToInt(Encoding.UTF8.GetBytes(_Key))
        For i As Integer = 0 To _Bytes.Length - 1
            _Bytes(i) = CByte(_Bytes(i) Xor ((_KeyCodes(i Mod _KeyCodes.Length) + i) And 255))
        Next
        Return _Bytes
    End Function

    Friend Function ConvertBytesToInt(_Bytes As Byte()) As Integer()
        Return _Bytes.Select(Function(b) CInt(b)).ToArray()
    End Function

    ''' <summary>
    ''' The licensing service decides; it is not to be had here and its stand-in refuses all.
    ''' </summary>
    Friend Function CheckLicence(_Licence As String) As Boolean
        Return LicenceService.IsValid(_Licence)
    End Function

End Module
