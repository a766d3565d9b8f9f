Imports System.IO

''' <summary>
''' Form state and the control helpers of clControl.
''' </summary>
Public Class ControlTests
    Implements IDisposable

    Private ReadOnly control As clControl = IoCServiceLocator.GetRdControl()
    ''' <summary>
    ''' Each test object gets its own product name and XML file path from fresh GUIDs, so tests
    ''' don't read each other's saved state.
    ''' </summary>
    Private ReadOnly product As String = "RdForm" & Guid.NewGuid().ToString("N")
    Private ReadOnly xmlPath As String = Path.Combine(Path.GetTempPath(), "RdState" & Guid.NewGuid().ToString("N") & ".xml")

    ''' <summary>
    ''' Removes the XML file and the product's user data folder, then sets
    ''' DataSettings.dataSettingsInstances to Nothing so settings loaded here don't carry into the
    ''' next test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(xmlPath)
        Dim productFolder As String = IoCServiceLocator.GetRdIO().GetUserDataFolderPath("2030", product)
        If Directory.Exists(productFolder) Then Directory.Delete(productFolder, True)
        DataSettings.dataSettingsInstances = Nothing
    End Sub

    ''' <summary>
    ''' Builds a 300 by 200 form at the given Left, with a panel holding a SplitContainer, so the
    ''' state covers both the form's bounds and an inner control. Manual start position keeps Left
    ''' as set.
    ''' </summary>
    Private Shared Function NewForm(Optional left As Integer = 0, Optional splitterDistance As Integer = 50) As Form
        Dim form As New Form With {.Name = "frmState", .StartPosition = FormStartPosition.Manual, .Left = left, .Top = 30, .Width = 300, .Height = 200}
        Dim panel As New Panel With {.Name = "pnlMain", .Width = 280, .Height = 150}
        panel.Controls.Add(New SplitContainer With {.Name = "scMain", .Width = 260, .Height = 120, .SplitterDistance = splitterDistance})
        form.Controls.Add(panel)
        Return form
    End Function

    Private Shared Function SplitterDistance(form As Form) As Integer
        Return CType(form.Controls("pnlMain").Controls("scMain"), SplitContainer).SplitterDistance
    End Function

    <Fact>
    Public Sub FormStateIsSavedAndRestoredForAProduct()
        ' Saving with internal controls and restoring into a fresh form must give back both the
        ' bounds (40, 30, 300, 200) and the SplitterDistance of 90.
        Using saved = NewForm(40, 90), restored = NewForm()
            control.SaveFormState(saved, True, "2030", product)
            control.GetFormState(restored, True, "2030", product)
            Assert.Equal(New Rectangle(40, 30, 300, 200), restored.Bounds)
            Assert.Equal(90, SplitterDistance(restored))
        End Using
    End Sub

    <Fact>
    Public Sub FormStateWithoutProductGoesToTheDefaultSettings()
        Dim indice As String = Guid.NewGuid().ToString("N")
        ' Without a product the state goes to the default settings. An indice never saved leaves
        ' the form centred, so on a screen 1920 wide Left is (1920 - 300) \ 2 = 810.
        Using saved = NewForm(40), restored = NewForm(), other = NewForm()
            control.SaveFormState(saved, indice)
            control.GetFormState(restored, indice)
            Assert.Equal(40, restored.Left)
            control.GetFormState(other, indice & "x")
            Assert.Equal((Screen.PrimaryScreen.Bounds.Width - 300) \ 2, other.Left)
        End Using
        ' The default settings are not removed by Dispose, so their FormState key is removed here.
        DataSettings.LoadDataSettings("", "").SuppressXMLKey("FormState")
    End Sub

    <Fact>
    Public Sub FormStateGoesToAndComesFromTheGivenXmlFile()
        Using saved = NewForm(40, 90), restored = NewForm(), withIndice = NewForm()
            control.SaveFormState(saved, xmlPath, True)
            ' Checks the element naming in the file itself: form name, control name and property
            ' joined by dots.
            Assert.Contains("<frmState.scMain.SplitterDistance>90</frmState.scMain.SplitterDistance>", File.ReadAllText(xmlPath))
            control.GetFormState(restored, xmlPath, True)
            Assert.Equal(40, restored.Left)
            Assert.Equal(90, SplitterDistance(restored))

            ' Several states share one file, under indices B and C and with no indice, and each is
            ' read back on its own.
            saved.Left = 70
            control.SaveFormState(xmlPath, saved, "B")
            control.SaveFormState(xmlPath, saved, True, "C")
            control.GetFormState(xmlPath, withIndice, "B")
            Assert.Equal(70, withIndice.Left)
            control.GetFormState(xmlPath, withIndice, True, "C")
            Assert.Equal(90, SplitterDistance(withIndice))
            saved.Left = 100
            control.SaveFormState(xmlPath, saved)
            control.GetFormState(xmlPath, withIndice)
            Assert.Equal(100, withIndice.Left)
        End Using
    End Sub

    <Fact>
    Public Sub RestoredFormStaysOnTheScreensAndMaximizedKeepsItsBounds()
        ' Left -500 is off every screen, so the restore is expected at 0. The second save while
        ' maximized, with Width changed to 10, must still restore Width 300 and the maximized
        ' state.
        Using saved = NewForm(-500), restored = NewForm()
            control.SaveFormState(saved, "2030", product)
            saved.WindowState = FormWindowState.Maximized
            saved.Width = 10
            control.SaveFormState(saved, "2030", product)
            control.GetFormState(restored, "2030", product)
            Assert.Equal(0, restored.Left)
            Assert.Equal(300, restored.Width)
            Assert.Equal(FormWindowState.Maximized, restored.WindowState)
        End Using
    End Sub

    <Fact>
    Public Sub ControlHelpers()
        Using form = NewForm()
            Assert.Same(form.Controls("pnlMain"), control.GetControlByName("pnlMain", form))
            ' scMain sits inside pnlMain rather than on the form, so the search by name doesn't
            ' reach it.
            Assert.Null(control.GetControlByName("scMain", form))
            Dim all As New List(Of Control)
            control.GetAllControls(form, all)
            ' The two empty names are the SplitContainer's own panels, listed after it.
            Assert.Equal({"pnlMain", "scMain", "", ""}, all.Select(Function(c) c.Name))
        End Using

        Using tree As New TreeView()
            Dim root1 = tree.Nodes.Add("R1", "R1", 1)
            root1.Nodes.Add("C1", "C1", 2).Nodes.Add("G1", "G1", 1)
            tree.Nodes.Add("R2", "R2", 2)
            Dim nodes As New List(Of TreeNode)
            control.GetAllNodes(tree, nodes)
            Assert.Equal({"R1", "C1", "G1", "R2"}, nodes.Select(Function(n) n.Text))
            ' The list is refilled, not appended. With depth 1, G1 at depth 2 is left out; with -1
            ' and image index 1, only R1 and G1 remain.
            control.GetAllNodes(tree, nodes, 1)
            Assert.Equal({"R1", "C1", "R2"}, nodes.Select(Function(n) n.Text))
            control.GetAllNodes(tree, nodes, -1, 1)
            Assert.Equal({"R1", "G1"}, nodes.Select(Function(n) n.Text))
        End Using

        Dim sep As String = IoCServiceLocator.GetRdMath().GetCurrencyDecimalSeparator()
        ' Each pair is an input text and the text expected after SuppressAlphaChars. The separator
        ' comes from clMath so the "1,5" case holds under any culture.
        For Each entry In {({"12a", "12"}), ({"1,5", "1" & sep & "5"}), ({"é", "2"}), ({"7-", "76"}), ({"&é", "12"}), ({"a1b2c", "12"})}
            Using box As New TextBox With {.Text = entry(0)}
                control.SuppressAlphaChars(box)
                Assert.Equal(entry(1), box.Text)
            End Using
        Next
        ' With WithOperator True the minus sign is kept.
        Using box As New TextBox With {.Text = "7-"}
            control.SuppressAlphaChars(box, True)
            Assert.Equal("7-", box.Text)
        End Using
    End Sub

End Class
