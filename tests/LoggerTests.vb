Imports System.IO

Public Class LoggerTests

    ''' <summary>
    ''' The tests expect every log file in a myCADtoolsLogFiles folder under the folder named by the
    ''' Temp environment variable.
    ''' </summary>
    Private ReadOnly logFolder As String = Path.Combine(Environment.GetEnvironmentVariable("Temp"), "myCADtoolsLogFiles")

    <Fact>
    Public Sub TextFileLoggerWritesHeaderAndCallsAtOrAboveItsLevel()
        Dim logger As ITextFileLogger = LoggerFactory.GetTextFileLogger(LoggerLevel.INFO, "RdLoggerTest", "1.0")
        ' The path is read back from the FileStream under the logger's writer, since the file name
        ' carries a timestamp the test cannot predict.
        Dim logFile As String = CType(logger.pLogFile.BaseStream, FileStream).Name
        Assert.Equal(logFolder, Path.GetDirectoryName(logFile))
        ' The name is the logger name, a space, then a date and a time whose parts are separated
        ' by dots, so 14:05:09 appears as "14.05.09".
        Assert.Matches("^RdLoggerTest \d{4}-\d\d-\d\d \d\d\.\d\d\.\d\d\.log$", Path.GetFileName(logFile))
        ' At level INFO a Debug call is below the threshold and must leave no trace, while Info,
        ' Warn and Err are all written.
        logger.Debug("hidden debug")
        logger.Info("shown info")
        logger.Warn("shown warn")
        logger.Err(New InvalidOperationException("shown error"))
        ' Closing the writer first makes its text reach the file and lets the file be read and
        ' deleted.
        logger.pLogFile.Close()

        Dim lines As String() = File.ReadAllLines(logFile)
        File.Delete(logFile)
        Assert.Equal("RdLoggerTest - v 1.0", lines(0))
        Assert.StartsWith("Date : ", lines(1))
        Assert.Equal(New String("-"c, 40), lines(2))
        Dim text As String = String.Join(vbLf, lines)
        Assert.DoesNotContain("hidden debug", text)
        Assert.Contains("shown info", text)
        Assert.Contains("shown warn", text)
        ' An exception is written as labelled lines whose label and value are separated by a tab
        ' and a space.
        Assert.Contains("Type :" & vbTab & " System.InvalidOperationException", text)
        Assert.Contains("Message :" & vbTab & " shown error", text)
    End Sub

    <Fact>
    Public Sub ErrorLevelLoggerWritesOnlyErrors()
        Dim logger As ITextFileLogger = LoggerFactory.GetTextFileLogger(LoggerLevel.ERROR, "RdErrorTest")
        Dim logFile As String = CType(logger.pLogFile.BaseStream, FileStream).Name
        logger.Warn("hidden warn")
        logger.Err("shown error")
        logger.pLogFile.Close()
        Dim lines As String() = File.ReadAllLines(logFile)
        File.Delete(logFile)
        ' Without a version the first header line is the name padded with ten spaces instead of "
        ' - v" and the version.
        Assert.Equal("RdErrorTest" & Space(10), lines(0))
        ' Against an array these asserts compare whole lines, so the error text must appear as a
        ' line of its own.
        Assert.DoesNotContain("hidden warn", lines)
        Assert.Contains("shown error", lines)
    End Sub

    <Fact>
    Public Sub LogsOlderThanFiveDaysAreDeleted()
        Directory.CreateDirectory(logFolder)
        Dim oldLog As String = Path.Combine(logFolder, "RdOld.log")
        Dim recentLog As String = Path.Combine(logFolder, "RdRecent.log")
        File.WriteAllText(oldLog, "")
        File.WriteAllText(recentLog, "")
        ' Both dates are set six days back so the file counts as old whichever date the cleanup
        ' reads.
        File.SetCreationTime(oldLog, Date.Now.AddDays(-6))
        File.SetLastWriteTime(oldLog, Date.Now.AddDays(-6))
        Dim logger = New TextFileLogger("RdDeleteTest", "")
        ' DeleteLogFile removes the six-day-old log, keeps the fresh one and returns 0 here.
        Assert.Equal(0, logger.DeleteLogFile())
        logger.pLogFile.Close()
        Assert.False(File.Exists(oldLog))
        Assert.True(File.Exists(recentLog))
        File.Delete(recentLog)
    End Sub

    <Fact>
    Public Sub ConsoleLoggerPrintsThroughDebug()
        Dim output As New StringWriter()
        Dim listener As New TextWriterTraceListener(output)
        ' Debug output goes to the same listener collection as Trace, so this listener captures
        ' what the console logger prints.
        Trace.Listeners.Add(listener)
        Try
            Dim logger As IConsoleLogger = LoggerFactory.GetConsoleLogger(LoggerLevel.WARN)
            logger.Info("hidden info")
            logger.Warn("shown warn")
            logger.Err(New ArgumentException("shown error"))
        Finally
            ' Removed in Finally so the StringWriter does not keep collecting output from later
            ' tests.
            Trace.Listeners.Remove(listener)
        End Try
        Assert.DoesNotContain("hidden info", output.ToString())
        Assert.Contains("shown warn", output.ToString())
        Assert.Contains("Type :" & vbTab & " System.ArgumentException", output.ToString())
    End Sub

End Class
