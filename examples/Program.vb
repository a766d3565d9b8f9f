''' <summary>
''' Does what a calling program does: asks Standard for its instance with the licence given on
''' the command line, then prints what comes back.
''' </summary>
Module Program

    Function Main(args As String()) As Integer
        Dim licence As String = If(args.Length > 0, args(0), "")
        Try
            Dim rdStandard As Standard = Standard.GetInstance(licence)
            Console.WriteLine("Licence accepted: 3665 s = " & rdStandard.GetRdMath().ConvertSecondsToTime(3665))
            Return 0
        Catch ex As LicenceNotValidException
            Dim logger As ITextFileLogger = LoggerFactory.GetTextFileLogger(LoggerLevel.ERROR, "RdStandardExample")
            logger.Err(ex)
            Console.WriteLine("Licence """ & licence & """ refused: " & ex.Message)
            Console.WriteLine("The refusal is written to " & CType(logger.pLogFile.BaseStream, IO.FileStream).Name)
            Return 1
        End Try
    End Function

End Module
