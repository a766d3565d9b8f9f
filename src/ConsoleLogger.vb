''' <summary>
''' Writes log messages and exceptions to the debug output by overriding Logger's two Write methods.
''' Each entry starts with a month-day hour:minute timestamp and ends with a separator line. If
''' printing throws, either method passes the caught exception to the exception overload.
''' </summary>
Public Class ConsoleLogger
    Inherits Logger
    Implements IConsoleLogger

    ''' <summary>
    ''' Debug.Print is compiled only into DEBUG builds, so release builds write nothing.
    ''' </summary>
    Protected Overrides Sub Write(_Message As String)
        Try
            ' "MM-dd HH:mm" yields, for example, 03-07 14:05 on a 24-hour clock, with no year or
            ' seconds.
            System.Diagnostics.Debug.Print(Date.Now.ToString("MM-dd HH:mm"))
            System.Diagnostics.Debug.Print(_Message)
            System.Diagnostics.Debug.Print("__________________________________________________________________")
        Catch ex As Exception
            ' Failures while logging a message are reported through the exception overload.
            Write(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each line uses the formatted Debug.Print overload, which substitutes the value into {0}.
    ''' </summary>
    Protected Overrides Sub Write(_Exception As Exception)
        Try
            System.Diagnostics.Debug.Print("Exception Found : ")
            System.Diagnostics.Debug.Print(Date.Now.ToString("MM-dd HH:mm"))
            System.Diagnostics.Debug.Print("Type :" & vbTab & " {0}", _Exception.GetType().FullName)
            ' HelpLink is often Nothing, and a Nothing value fills {0} with an empty string.
            System.Diagnostics.Debug.Print("HelpLink :" & vbTab & " {0}", _Exception.HelpLink)
            System.Diagnostics.Debug.Print("Message :" & vbTab & " {0}", _Exception.Message)
            System.Diagnostics.Debug.Print("Source :" & vbTab & " {0}", _Exception.Source)
            System.Diagnostics.Debug.Print("StackTrace :" & vbTab & " {0}", _Exception.StackTrace)
            System.Diagnostics.Debug.Print("TargetSite :" & vbTab & " {0}", _Exception.TargetSite)
            System.Diagnostics.Debug.Print("__________________________________________________________________")
        Catch ex As Exception
            ' The newly caught exception goes back through this same method.
            Write(ex)
        End Try
    End Sub
End Class
