Imports System.IO

''' <summary>
''' The dialogs of clControl and the password form, answered as a user would.
''' </summary>
Public Class DialogTests
    Implements IDisposable

    ''' <summary>
    ''' Fields are initialised again for each test, so every test gets its own application name and
    ''' temporary folder.
    ''' </summary>
    Private ReadOnly control As clControl = IoCServiceLocator.GetRdControl()
    ''' <summary>
    ''' A unique application name keeps the remembered answers of the hidden messages apart from any
    ''' other run.
    ''' </summary>
    Private ReadOnly application As String = "RdDialog" & Guid.NewGuid().ToString("N")
    Private ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "RdFolder" & Guid.NewGuid().ToString("N"))).FullName

    Public Sub New()
        ' Button and caption texts asserted below are the English ones, so the translator must be
        ' switched to English before any dialog opens.
        IoCServiceLocator.pStandardTranslator.SetLanguage(e_Language.EN)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(folder, True)
        ' Removes the user data folders these tests write into: the one of the unique application,
        ' and the one the password form reads under "2020".
        For Each productFolder In {IoCServiceLocator.GetRdIO().GetUserDataFolderPath("2021", application), IoCServiceLocator.GetRdIO().GetUserDataFolderPath("2020", "myCADpassport")}
            If Directory.Exists(productFolder) Then Directory.Delete(productFolder, True)
        Next
        ' Clears the shared settings instances so that no later test reuses settings loaded from
        ' the folders just deleted.
        DataSettings.dataSettingsInstances = Nothing
    End Sub

    <Fact>
    Public Sub ShowMessageReturnsTheButtonPressed()
        Dim texts As String = ""
        Using owner As New Form With {.TopMost = True}
            Dim result = AnswerDialog(Sub(dialog)
                                          texts = DialogTexts(dialog)
                                          ClickButton(dialog, "No")
                                      End Sub, Function() control.ShowMessage("Continue?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, owner))
            Assert.Equal(DialogResult.No, result)
            Assert.True(owner.TopMost)
        End Using
        ' With an owner and no caption the title is "RdStandard". The texts read in order: title,
        ' the controls, then the message.
        Assert.Equal("RdStandard|Yes|No|Continue?", texts)
        AnswerDialog(Sub(dialog)
                         texts = DialogTexts(dialog)
                         ClickButton(dialog, "OK")
                     End Sub, Function() control.ShowMessage("Done", MessageBoxButtons.OK, MessageBoxIcon.Information, "Tool"))
        Assert.Equal("Tool|OK|Done", texts)
    End Sub

    <Fact>
    Public Sub InputBoxGivesTheReplyOnlyOnOk()
        Dim reply As String = "seed"
        Dim texts As String = ""
        Dim result = AnswerDialog(Sub(dialog)
                                      texts = DialogTexts(dialog)
                                      FindControl(Of TextBox)(dialog, Function(box) True).Text = "typed"
                                      ClickButton(dialog, "OK")
                                  End Sub, Function() control.InputBoxMessage(Nothing, "Name?", reply, "Title"))
        Assert.Equal(DialogResult.OK, result)
        Assert.Equal("typed", reply)
        Assert.Equal("Title|seed|Name?||OK|Cancel", texts)

        result = AnswerDialog(Sub(dialog)
                                  FindControl(Of TextBox)(dialog, Function(box) True).Text = "other"
                                  ClickButton(dialog, "Cancel")
                              End Sub, Function() control.InputBoxMessage(Nothing, "Name?", reply))
        Assert.Equal(DialogResult.Cancel, result)
        ' After Cancel, reply keeps the previous value and does not take the "other" that was
        ' typed.
        Assert.Equal("typed", reply)
    End Sub

    <Fact>
    Public Sub PictureTipTakesTheImageSizeWithinBounds()
        Using owner As New Form(), image As New Bitmap(1000, 50)
            Dim tip As Form = control.ShowPictureTip(owner, New Point(10, 100), "Title", "Description", image, False)
            ' A 1000x50 image gives 400x80, so the width is capped at 400 and the height raised to
            ' at least 80. With False, the tip's bottom edge sits on the point: y = 100 - 80 = 20.
            Assert.Equal(New Size(400, 80), tip.Size)
            Assert.Equal(New Point(10, 20), tip.Location)
            Assert.Same(owner, tip.Owner)
            Assert.Equal(New Point(10, 20), ShownLocation(tip))
            Using tall As New Bitmap(300, 700)
                tip = control.ShowPictureTip(owner, New Point(10, 20), "Title", "Description", tall, True)
                ' A 300x700 image keeps its width but its height is capped at 600. With True, the
                ' top-left corner is the point itself.
                Assert.Equal(New Size(300, 600), tip.Size)
                Assert.Equal(New Point(10, 20), tip.Location)
                Assert.Equal(New Point(10, 20), ShownLocation(tip))
            End Using
            ' Without an image, no tip is created and Nothing is returned.
            Assert.Null(control.ShowPictureTip(owner, New Point(10, 20), "Title", "Description", Nothing, True))
        End Using
    End Sub

    ''' <summary>
    ''' Shows the tip, reads where it stands, then activates another window, which closes it as it
    ''' closes for a user.
    ''' </summary>
    Private Function ShownLocation(_Tip As Form) As Point
        _Tip.Show()
        ' Lets the shown form process its pending messages before its location is read.
        Windows.Forms.Application.DoEvents()
        Dim _Shown = _Tip.Location
        Using _Other As New Form()
            _Other.Show()
            _Other.Activate()
            ' Bounds the wait to ten seconds, so a tip that never closes fails the assertion
            ' instead of hanging the run.
            Dim _Until = Date.Now.AddSeconds(10)
            While Not _Tip.IsDisposed AndAlso Date.Now < _Until
                Windows.Forms.Application.DoEvents()
            End While
        End Using
        Assert.True(_Tip.IsDisposed)
        Return _Shown
    End Function

    <Fact>
    Public Sub HiddenMessageAnswersUntilReleased()
        Dim texts As String = ""
        ' Ticks the dialog's only checkbox, "Don't show this message again", and then presses the
        ' given button.
        Dim tickAndAnswer = Sub(dialog As Form, button As String)
                                texts = DialogTexts(dialog)
                                FindControl(Of CheckBox)(dialog, Function(box) True).Checked = True
                                ClickButton(dialog, button)
                            End Sub
        Dim first = AnswerDialog(Sub(dialog) tickAndAnswer(dialog, "Yes"), Function() ShowHidable("First?"))
        Assert.Equal(DialogResult.Yes, first)
        ' The dialog's title is the application name passed to ShowMessageDontShowAgain.
        Assert.Equal(application & "||No|Yes|Don't show this message again||First?|", texts)
        Assert.Equal(DialogResult.No, AnswerDialog(Sub(dialog) tickAndAnswer(dialog, "No"), Function() ShowHidable("Second?")))

        ' Hidden: the remembered answer comes back and nothing is shown.
        texts = ""
        Assert.Equal(DialogResult.Yes, AnswerDialog(Sub(dialog) tickAndAnswer(dialog, "No"), Function() ShowHidable("First?")))
        Assert.Equal("", texts)

        ' Releasing the first one shows it again; the second stays hidden.
        AnswerDialog(Sub(dialog)
                         Dim list = FindControl(Of CheckedListBox)(dialog, Function(box) True)
                         texts = DialogTexts(dialog) & String.Join(";", list.Items.Cast(Of String)())
                         ' Checks "First?" in the list of hidden messages before pressing "Show
                         ' again". The list then holds only "Second?", as the asserted texts show.
                         list.SetItemChecked(list.Items.IndexOf("First?"), True)
                         ClickButton(dialog, "Show again")
                         texts &= "|" & String.Join(";", list.Items.Cast(Of String)())
                         ClickButton(dialog, "Close")
                     End Sub, Sub() control.ShowHiddenMessage(application))
        Assert.Equal("Hidden messages|Close|Show again|First?;Second?|Second?", texts)
        ' "First?" is shown again. Yes is pressed without ticking the box, so it is not hidden a
        ' second time.
        Assert.Equal(DialogResult.Yes, AnswerDialog(Sub(dialog) ClickButton(dialog, "Yes"), Function() ShowHidable("First?")))
        ' Called without AnswerDialog: "Second?" must still be hidden and return its remembered
        ' No, or the call would wait on a dialog nobody answers.
        Assert.Equal(DialogResult.No, ShowHidable("Second?"))
    End Sub

    Private Function ShowHidable(text As String) As DialogResult
        Return control.ShowMessageDontShowAgain(text, MessageBoxButtons.YesNo, MessageBoxIcon.Question, Nothing, application, "")
    End Function

    <Fact>
    Public Sub FolderDialogReturnsTheChosenFolder()
        Dim dialog As FolderSelect.FolderSelectDialog = control.OpenFolderDialog()
        Assert.Equal("Select a folder", dialog.Title)
        ' The dialog starts with the title "Select a folder" and the initial directory "c:\".
        Assert.Equal("c:\", dialog.InitialDirectory)
        dialog.InitialDirectory = folder
        Dim texts As String = ""
        Assert.True(AnswerDialog(Sub(shown)
                                     texts = DialogTexts(shown)
                                     ClickButton(shown, "OK")
                                 End Sub, Function() dialog.ShowDialog()))
        Assert.Equal(folder, dialog.FileName)
        Assert.Contains("Select a folder", texts)
        Assert.False(AnswerDialog(Sub(shown) ClickButton(shown, "Cancel"), Function() dialog.ShowDialog()))
    End Sub

    <Fact>
    Public Sub PasswordFormAcceptsOnlyTheStoredPassword()
        ' Stores the encoded "secret" under the setting the password form compares against.
        DataSettings.LoadDataSettings("2020", "myCADpassport").SaveXMLSetting("Settings", "swfTbPasswordTools.Text", RdStandardShared.EncodingText("secret"))
        Dim texts As String = ""
        Dim warnings As New List(Of String)
        ' The OK click runs inside its own AnswerDialog, which answers a warning box if one opens.
        ' With the right password none opens, the timer never fires and the click simply returns.
        Dim typeAndConfirm = Sub(form As Form, password As String)
                                 CType(form, RdForms.swfformPassword).PasswordTextBox.Text = password
                                 AnswerDialog(Sub(warning)
                                                  warnings.Add(DialogTexts(warning))
                                                  ClickButton(warning, "OK")
                                              End Sub, Sub() ClickButton(form, "OK"))
                             End Sub
        Using form As New RdForms.swfformPassword("2020")
            Assert.Equal(DialogResult.OK, AnswerDialog(Sub(shown)
                                                           texts = DialogTexts(shown)
                                                           typeAndConfirm(shown, "secret")
                                                       End Sub, Function() form.ShowDialog()))
        End Using
        ' The title "Password" comes first, followed by the prompt.
        Assert.StartsWith("Password|This part of the program needs a password. Please enter it.|", texts)
        Assert.Empty(warnings)

        Using form As New RdForms.swfformPassword("2020")
            Assert.Equal(DialogResult.Cancel, AnswerDialog(Sub(shown)
                                                               typeAndConfirm(shown, "wrong")
                                                               ' After a wrong password the form has emptied its
                                                               ' text box, so texts records "".
                                                               texts = form.PasswordTextBox.Text
                                                               typeAndConfirm(shown, "")
                                                               ClickButton(shown, "Cancel")
                                                           End Sub, Function() form.ShowDialog()))
        End Using
        Assert.Equal("", texts)
        Assert.Equal({"myCADtools|OK|Wrong password.", "myCADtools|OK|Wrong password."}, warnings)
    End Sub

End Class
