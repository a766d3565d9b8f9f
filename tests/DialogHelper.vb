''' <summary>
''' Answers the dialog that a call opens: a WinForms timer on the calling thread, which the
''' dialog's own message loop runs, hands the first new visible form to the answer.
''' </summary>
Friend Module DialogHelper

    Friend Function AnswerDialog(Of T)(_Answer As Action(Of Form), _Call As Func(Of T)) As T
        Dim _Before As List(Of Form) = Application.OpenForms.Cast(Of Form)().ToList()
        Dim _Failure As Exception = Nothing
        Using _Timer As New Timer With {.Interval = 100}
            AddHandler _Timer.Tick, Sub()
                                        Dim _Dialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso Not _Before.Contains(f))
                                        If _Dialog Is Nothing Then Return
                                        _Timer.Stop()
                                        Try
                                            _Answer(_Dialog)
                                        Catch ex As Exception
                                            ' A failed answer closes the dialog, so that the call returns and fails.
                                            _Failure = ex
                                            _Dialog.Close()
                                        End Try
                                    End Sub
            _Timer.Start()
            Dim _Result As T = _Call()
            If _Failure IsNot Nothing Then Throw New InvalidOperationException("The dialog could not be answered.", _Failure)
            Return _Result
        End Using
    End Function

    Friend Sub AnswerDialog(_Answer As Action(Of Form), _Call As Action)
        AnswerDialog(Of Boolean)(_Answer, Function()
                                              _Call()
                                              Return True
                                          End Function)
    End Sub

    ''' <summary>
    ''' Clicks the button with that text (or name).
    ''' </summary>
    Friend Sub ClickButton(_Form As Form, _Text As String)
        FindControl(Of Button)(_Form, Function(b) b.Text.Replace("&", "") = _Text OrElse b.Name = _Text).PerformClick()
    End Sub

    Friend Function FindControl(Of T As Control)(_Parent As Control, _Match As Func(Of T, Boolean)) As T
        For Each _Control As Control In _Parent.Controls
            Dim _Found = TryCast(_Control, T)
            If _Found IsNot Nothing AndAlso _Match(_Found) Then Return _Found
            _Found = FindControl(_Control, _Match)
            If _Found IsNot Nothing Then Return _Found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' All the texts that a dialog shows, its title first.
    ''' </summary>
    Friend Function DialogTexts(_Form As Form) As String
        Dim _Texts As New List(Of String) From {_Form.Text}
        Dim _All As New List(Of Control)
        IoCServiceLocator.GetRdControl().GetAllControls(_Form, _All)
        _Texts.AddRange(_All.Select(Function(c) c.Text))
        ' Mono's message box draws its text instead of holding it in a control.
        Dim _MessageField = _Form.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If _MessageField IsNot Nothing Then _Texts.Add(CStr(_MessageField.GetValue(_Form)))
        Return String.Join("|", _Texts)
    End Function

End Module
