Public Class ConsoleLogger
    Inherits Logger
    Implements IConsoleLogger

    ''' <summary>
    ''' Debug.Print is compiled only into DEBUG builds, so release builds write nothing.
    ''' </summary>
    Protected Overrides Sub Write(_Message As String)
        Try
            ' hh is the 12-hour hour with no AM/PM marker, so 21:05 and 09:05 print the same.
            Debug.Print(Date.Now.ToString("MM-dd hh:mm"))
            Debug.Print(_Message)
            Debug.Print("__________________________________________________________________")
        Catch ex As Exception
            Write(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each line uses the formatted Debug.Print overload, which substitutes the value into {0}.
    ''' </summary>
    Protected Overrides Sub Write(_Exception As Exception)
        Try
            Debug.Print("Exception Found : ")
            Debug.Print(Date.Now.ToString("MM-dd hh:mm"))
            Debug.Print("Type :" & vbTab & " {0}", _Exception.GetType().FullName)
            Debug.Print("HelpLink :" & vbTab & " {0}", _Exception.HelpLink)
            Debug.Print("Message :" & vbTab & " {0}", _Exception.Message)
            Debug.Print("Source :" & vbTab & " {0}", _Exception.Source)
            Debug.Print("StackTrace :" & vbTab & " {0}", _Exception.StackTrace)
            Debug.Print("TargetSite :" & vbTab & " {0}", _Exception.TargetSite)
            Debug.Print("__________________________________________________________________")
        Catch ex As Exception
            Write(ex)
        End Try
    End Sub
End Class
