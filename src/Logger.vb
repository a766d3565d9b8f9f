''' <summary>
''' Level-gated logging base. Each public method compares the configured pLoggerLevel with a fixed
''' threshold and, when pLoggerLevel is at or below it, hands the message or exception to one of two
''' abstract Write overloads that subclasses implement. A lower configured level therefore lets more
''' calls through. LoggerFactory builds a TextFileLogger or a ConsoleLogger and sets its level
''' before returning it.
''' </summary>
Public MustInherit Class Logger
    Implements ILogger

    Public Property pLoggerLevel As LoggerLevel Implements ILogger.pLoggerLevel


    Protected MustOverride Sub Write(_Message As String)
    Protected MustOverride Sub Write(_Exception As Exception)

    Public Sub Info(_Message As String) Implements ILogger.Info
        If (pLoggerLevel <= LoggerLevel.INFO) Then
            Write(_Message)
        End If
    End Sub

    Public Sub Warn(_Message As String) Implements ILogger.Warn
        If (pLoggerLevel <= LoggerLevel.WARN) Then
            Write(_Message)
        End If
    End Sub

    Public Sub Debug(_Message As String) Implements ILogger.Debug
        If (pLoggerLevel <= LoggerLevel.DEBUG) Then
            Write(_Message)
        End If
    End Sub

    Public Sub Err(_Message As String) Implements ILogger.Err
        If (pLoggerLevel <= LoggerLevel.ERROR) Then
            Write(_Message)
        End If
    End Sub

    Public Sub Err(_Exception As Exception) Implements ILogger.Err
        If (pLoggerLevel <= LoggerLevel.ERROR) Then
            Write(_Exception)
        End If
    End Sub

End Class


Public Class LoggerFactory

    Public Shared Function GetTextFileLogger(_LoggerLevel As LoggerLevel, Optional _FileLogName As String = "", Optional _ProductVersion As String = "", Optional _MyProductType As MyProductType = MyProductType.MYCADTOOLS) As ITextFileLogger
        Try

            ' The TextFileLogger constructor catches its own failures, so this can return a logger
            ' whose pLogFile is Nothing rather than throwing.
            Dim txFileLogger = New TextFileLogger(_FileLogName, _ProductVersion, _MyProductType)
            txFileLogger.pLoggerLevel = _LoggerLevel
            Return txFileLogger

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' No return type is declared, so the ConsoleLogger comes back typed as Object.
    ''' </summary>
    Public Shared Function GetConsoleLogger(_LoggerLevel As LoggerLevel)
        Try

            Dim cnLogger = New ConsoleLogger()
            cnLogger.pLoggerLevel = _LoggerLevel
            Return cnLogger

        Catch ex As Exception
            Throw
        End Try
    End Function


End Class
