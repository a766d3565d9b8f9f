' Writes log entries to a timestamped .log file in a product-specific folder under the Temp
' directory. The constructor calls CreateLogFile, which first deletes old .log files through
' DeleteLogFile. It then builds the file name, creates the folder, writes a header and returns an
' append-mode writer kept in pLogFile. The Write overrides run after the base class's level check
' and append a timestamped block ending in a separator line. Failures in the constructor and in
' Write go to pRdStandardConsoleLogger instead of being thrown, so a failed file creation leaves
' pLogFile Nothing and later writes report to the console logger.
Imports System.IO

Public Class TextFileLogger
    Inherits Logger
    Implements ITextFileLogger

    Private _pLogFile As StreamWriter
    Public Property pLogFile As StreamWriter Implements ITextFileLogger.pLogFile
        Set(value As StreamWriter)
            _pLogFile = value
        End Set
        Get
            Return _pLogFile
        End Get
    End Property

    ''' <summary>
    '''   Constructeur d'un logger dans un fichier
    ''' </summary>
    ''' <param name="_FileLogName"></param>
    ''' <param name="_ProductVersion"></param>
    ''' <remarks>  </remarks>
    Public Sub New(_FileLogName As String, _ProductVersion As String, Optional _MyProductType As MyProductType = MyProductType.MYCADTOOLS)
        Try
            Me.pLogFile = CreateLogFile(_FileLogName, _ProductVersion, _MyProductType)

        Catch ex As Exception
            pRdStandardConsoleLogger.Err(ex)
        End Try
    End Sub

    Protected Overrides Sub Write(_Message As String)
        Try
            ' et assurez-vous que le stream est à jour
        
            pLogFile.WriteLine(DateTime.Now.ToString("MM-dd HH:mm"))
            pLogFile.WriteLine(_Message)
            pLogFile.WriteLine("__________________________________________________________________")
            ' pLogFile can be replaced through its public setter, so this flush covers writers
            ' that lack the AutoFlush set in CreateLogFile.
            pLogFile.Flush()

        Catch ex As Exception
            pRdStandardConsoleLogger.Err(ex)
        End Try
    End Sub

    Protected Overrides Sub Write(_Exception As Exception)
        Try
            ' et assurez-vous que le stream est à jour
            pLogFile.WriteLine("Exception Found : ")
            pLogFile.WriteLine(DateTime.Now.ToString("MM-dd HH:mm"))
            ' With a Nothing argument, such as a missing HelpLink or Source, the format
            ' placeholder becomes an empty string.
            pLogFile.WriteLine("Type :" & vbTab & " {0}", _Exception.[GetType]().FullName)
            pLogFile.WriteLine("HelpLink :" & vbTab & " {0}", _Exception.HelpLink)
            pLogFile.WriteLine("Message :" & vbTab & " {0}", _Exception.Message)
            pLogFile.WriteLine("Source :" & vbTab & " {0}", _Exception.Source)
            pLogFile.WriteLine("StackTrace :" & vbTab & " {0}", _Exception.StackTrace)
            pLogFile.WriteLine("TargetSite :" & vbTab & " {0}", _Exception.TargetSite)
            pLogFile.WriteLine("__________________________________________________________________")
            pLogFile.Flush()

        Catch ex As Exception
            pRdStandardConsoleLogger.Err(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Creation du Log File 
    ''' </summary>
    ''' <param name="_FileLogName"></param>
    ''' <param name="_ProductVersion"></param>
    ''' <returns></returns>
    ''' <remarks> 
    ''' </remarks>
    Private Function CreateLogFile(_FileLogName As String, _ProductVersion As String, Optional _MyProductType As MyProductType = MyProductType.MYCADTOOLS) As StreamWriter
        Dim _LogFileText As StreamWriter = Nothing

        Dim stMessage As String
        Dim stFileLogLocation As String
        Dim stFileLogName As String
        Dim stFullFileLogName As String
        Dim stDate As String

        Try

            'Suppression des fichiers de log de plus de 5 jours
            DeleteLogFile(_MyProductType:=_MyProductType)

            ' In VB a Nothing string also compares equal to "", so both fall back to the default
            ' name.
            If _FileLogName = "" Then
                _FileLogName = "RdStandard"
            End If

            ' The name has second resolution, so two loggers with the same name created in the
            ' same second map to the same path.
            stFileLogName = _FileLogName & Space(1) & Format(DateTime.Now, "yyyy-MM-dd HH.mm.ss") & ".log"

            ' These replacements run over the caller's name too, turning any colon into a dot and
            ' dropping any uppercase Z. The header line still uses the unmodified name.
            stFileLogName = stFileLogName.Replace(":", ".")
            stFileLogName = stFileLogName.Replace("Z", "")

            Dim sType As String = If(_MyProductType = MyProductType.SOLIDWATCH, "SolidWatchLogFiles", "myCADtoolsLogFiles")
            
            ' The folder rule matches DeleteLogFile, so cleanup targets the same folder that is
            ' written here.
            stFileLogLocation = Path.Combine(Environment.GetEnvironmentVariable("Temp"), sType)
            If Not System.IO.Directory.Exists(stFileLogLocation) Then
                System.IO.Directory.CreateDirectory(stFileLogLocation)
            End If

            stFullFileLogName = Path.Combine(stFileLogLocation, stFileLogName)

            ' Opening without append creates or truncates the file; it is then closed and reopened
            ' in append mode with AutoFlush.
            _LogFileText = New StreamWriter(stFullFileLogName, False)

            stMessage = _FileLogName
            If (Not String.IsNullOrEmpty(_ProductVersion)) Then
                stMessage &= " - v " & _ProductVersion
            Else
                ' The padding lengthens the dash underline, which is twice the header length.
                ' "RdStandard" plus ten spaces gives 20 characters and 40 dashes, while
                ' "RdStandard - v 2.1" gives 18 characters and 36 dashes.
                stMessage &= Space(10)
            End If

            stDate = "Date : " & DateTime.Now.ToString & Space(1)

            _LogFileText.Close()
            _LogFileText = New StreamWriter(stFullFileLogName, True)
            _LogFileText.AutoFlush = True
            _LogFileText.WriteLine(stMessage)
            _LogFileText.WriteLine(stDate)
            _LogFileText.WriteLine(StrDup(Len(stMessage) * 2, "-"))


            Return _LogFileText

        Catch ex As Exception
            ' The rethrow reaches the constructor's handler, which reports it to the console
            ' logger.
            Throw ' Je dois forcement renvoiyer une erreur
        End Try

    End Function

    ''' <summary>
    ''' Détruit les fichiers de log de plus de _NbDay jours
    ''' </summary>
    ''' <remarks></remarks>
    Public Function DeleteLogFile(Optional _NbDay As Integer = 5, Optional _MyProductType As MyProductType = MyProductType.MYCADTOOLS) As Integer
        Dim sPathTemp As String
        Dim sPath As String
        Dim tbsLogFiles() As String
        Dim lifCreationDate As Date
        Dim iErrors As Integer
        Dim sType As String


        Try


            sPathTemp = Environment.GetEnvironmentVariable("Temp")
            sType = If(_MyProductType = MyProductType.SOLIDWATCH, "SolidWatchLogFiles", "myCADtoolsLogFiles")
            sPath = Path.Combine(sPathTemp, sType)

            If Not Directory.Exists(sPath) Then
                Return 0
            End If

            tbsLogFiles = IO.Directory.GetFiles(sPath, "*.log")

            iErrors = 0
            For Each sLogFile As String In tbsLogFiles
                'Verification de la date du fichier

                lifCreationDate = IO.File.GetCreationTime(sLogFile)
                ' The difference of OLE Automation dates is in days, fractions included, so with
                ' the default of 5 a file created 5.5 days ago is deleted and one created exactly
                ' 5 days ago is kept.
                If (DateTime.Now.ToOADate - lifCreationDate.ToOADate) > _NbDay Then
                    Try
                        IO.File.Delete(sLogFile)
                    Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                        iErrors += 1
                    End Try
                End If
            Next

            ' Returns the number of files that could not be deleted, and 0 when the folder does
            ' not exist.
            Return iErrors


        Catch ex As Exception
            Throw
        End Try

    End Function

End Class
