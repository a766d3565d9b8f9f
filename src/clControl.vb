' A single shared helper for WinForms and WPF user interface chores, created only through
' GetInstance. Most of its code saves and restores window geometry in a DataSettings XML store,
' under the "FormState" section, with keys built as window name, then an optional index, then a
' property such as ".Left". Dozens of public overloads fill in empty strings and route to one
' private GetFormState or SaveFormState. Reads and writes must use the same index and XML path, or
' they use different keys or stores. Message and input dialogs clear the owner form's TopMost
' while they are open and restore it afterwards. Option Strict Off is required because the code
' binds mcExpand late and assigns strings and integers to enum properties.
Option Strict Off
Option Explicit On

Imports myCADtools2020.RD.Librairies.RdStandard.RdForms
Imports myCADtools2020.RD.Librairies.RdStandard.FolderSelect

''' <summary>
''' Singleton implementation of IControl; the private constructor means callers obtain it only
''' through GetInstance.
''' </summary>
Public Class clControl
    Implements IControl

    ''' <summary>
    ''' Created lazily on the first GetInstance call and then reused for the rest of the process.
    ''' </summary>
    Private Shared instance As clControl

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Returns the same instance on every call after the first, which creates it.
    ''' </summary>
    Friend Shared Function GetInstance() As clControl
        If instance Is Nothing Then
            instance = New clControl()
        End If
        Return instance
    End Function

    ''' <summary>
    ''' Builds a picture popup but does not show it, so the caller must show it. Each side of the
    ''' image is clamped: width to 80..400 and height to 80..600. For example, a 1000x50 image gives
    ''' a 400x80 popup. Any exception, such as one from a Nothing image, is logged and the function
    ''' returns Nothing.
    ''' </summary>
    Public Function ShowPictureTip(ByVal _Owner As Form, ByVal _Location As Point, ByVal _Title As String, ByVal _Description As String, ByVal _Image As Image, ByVal _Down As Boolean) As Form
        Try
            Dim ThisSize As Size = New Size(Math.Max(Math.Min(_Image.Width, 400), 80), Math.Max(Math.Min(_Image.Height, 600), 80))
            ' When _Down is False, the popup stands above the point: Y moves up by its height.
            If Not _Down Then
                ' Point is a structure passed ByVal, so moving it here changes only the local
                ' copy; the caller's point is left unchanged.
                _Location.Y -= ThisSize.Height
            End If
            ' StartPosition must be Manual, or WinForms ignores the Location that is assigned.
            Return New PopUp With {.Owner = _Owner, .StartPosition = FormStartPosition.Manual, .Location = _Location, .Title = _Title, .Description = _Description, .Image = _Image,
                            .Size = ThisSize}
        Catch ex As Exception
            Call pRdStandardFileLogger.Err(ex)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Searches only the direct children of _Control, not nested containers, and returns the first
    ''' child whose Name matches or Nothing. The NotImplementedException handler only rethrows, so
    ''' every exception still reaches the caller.
    ''' </summary>
    Public Function GetControlByName(ByVal _Name As String, ByVal _Control As Control) As Control Implements IControl.GetControlByName
        Try
            For Each ThisControl As Control In _Control.Controls
                If ThisControl.Name = _Name Then
                    Return ThisControl
                End If
            Next
            Return Nothing
        Catch nie As NotImplementedException
            Throw
        End Try
    End Function


    ''' <summary>
    ''' GetAllNodes
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetAllNodes(ByVal _TreeView As TreeView, ByRef _AllNodes As List(Of TreeNode), Optional ByVal _MaxLevel As Long = -1) As Boolean
        Try

            ' Clears the caller's list, then appends each root followed by its descendants in
            ' depth-first pre-order. Roots count as level 0; a _MaxLevel of 0 returns only the
            ' roots, 1 adds their children, and -1 removes the limit.
            _AllNodes.Clear()
            For Each ThisTreeNode As TreeNode In _TreeView.Nodes
                _AllNodes.Add(ThisTreeNode)
                ' An image index of -1 tells GetAllSubNodes to keep every node without filtering.
                GetAllSubNodes(ThisTreeNode, _AllNodes, 1, _MaxLevel, -1)
            Next
            Return True
        Catch nie As NotImplementedException
            Throw
        End Try
    End Function


    ''' <summary>
    ''' GetAllNodes ajout 03/2018 pour importImage
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetAllNodes(ByVal _TreeView As TreeView, ByRef _AllNodes As List(Of TreeNode), ByVal _MaxLevel As Long, ByVal intImageindex As Integer) As Boolean
        Try

            ' Same walk as the other overload, but when intImageindex is not -1 only nodes with
            ' that ImageIndex are kept. The filter applies to each node separately: a node that
            ' does not match is skipped, but its subtree is still searched. For example, with a
            ' root at index 0, its child at 3, and a filter of 3, only the child is returned.
            _AllNodes.Clear()
            For Each ThisTreeNode As TreeNode In _TreeView.Nodes
                If intImageindex = -1 Then
                    _AllNodes.Add(ThisTreeNode)
                ElseIf ThisTreeNode.ImageIndex = intImageindex Then
                    _AllNodes.Add(ThisTreeNode)
                End If
                GetAllSubNodes(ThisTreeNode, _AllNodes, 1, _MaxLevel, intImageindex)
            Next
            Return True
        Catch nie As NotImplementedException
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reads each value from the store at _XmlPath when that file exists, and from the product
    ''' store otherwise. A key that comes back Nothing is retried in the product store with the same
    ''' default. The default position centres the form on the primary screen: a 1920-pixel screen
    ''' and an 800-pixel form give a Left of "560".
    ''' </summary>
    Private Sub GetFormState(ByVal _thisForm As Form, ByVal _InternalControls As Boolean, ByVal _Indice As String, ByVal _Version As String, ByVal _ProductName As String, ByVal _XmlPath As String, Optional ByVal _MyProductType As MyProductType = MyProductType.MYCADTOOLS) Implements IControl.GetFormState
        Try
            Dim iLeft As Integer
            Dim iTop As Integer
            Dim iWidth As Integer
            Dim iHeight As Integer
            Dim bTopMost As Boolean
            Dim sValue As String
            Dim screenBounds As Rectangle
            screenBounds = Screen.PrimaryScreen.Bounds

            ' The product store is always loaded, even when an override file is used, because it
            ' serves as the fallback for keys missing from the override.
            Dim basicDataSettings = DataSettings.LoadDataSettings(_Version, _ProductName, False, _MyProductType)
            Dim ThisDataSettings As IDataSettings
            If (Not String.IsNullOrEmpty(_XmlPath) AndAlso System.IO.File.Exists(_XmlPath)) Then
                ThisDataSettings = DataSettings.LoadDataSettings(_XmlPath, True)
            Else
                ThisDataSettings = basicDataSettings
            End If
            ' With no store at all, the form is left exactly as it is.
            If (ThisDataSettings) Is Nothing Then Return
            'Any Datasettings

            sValue = ThisDataSettings.GetXMLSetting("FormState", _thisForm.Name & _Indice & ".Left", CStr((screenBounds.Width - _thisForm.Width) / 2))
            If (sValue Is Nothing) Then sValue = basicDataSettings.GetXMLSetting("FormState", _thisForm.Name & _Indice & ".Left", CStr((screenBounds.Width - _thisForm.Width) / 2))
            iLeft = CInt(sValue)
            sValue = ThisDataSettings.GetXMLSetting("FormState", _thisForm.Name & _Indice & ".Top", CStr((screenBounds.Height - _thisForm.Height) / 2))
            If (sValue Is Nothing) Then sValue = basicDataSettings.GetXMLSetting("FormState", _thisForm.Name & _Indice & ".Top", CStr((screenBounds.Height - _thisForm.Height) / 2))
            iTop = CInt(sValue)
            sValue = ThisDataSettings.GetXMLSetting("FormState", _thisForm.Name & _Indice & ".Width", CStr(_thisForm.Width))
            If (sValue Is Nothing) Then sValue = basicDataSettings.GetXMLSetting("FormState", _thisForm.Name & _Indice & ".Width", CStr(_thisForm.Width))
            iWidth = CInt(sValue)
            sValue = ThisDataSettings.GetXMLSetting("FormState", _thisForm.Name & _Indice & ".Height", CStr(_thisForm.Height))
            If (sValue Is Nothing) Then sValue = basicDataSettings.GetXMLSetting("FormState", _thisForm.Name & _Indice & ".Height", CStr(_thisForm.Height))
            iHeight = CInt(sValue)
            sValue = ThisDataSettings.GetXMLSetting("FormState", _thisForm.Name & _Indice & ".TopMost", CStr(_thisForm.TopMost))
            If (sValue Is Nothing) Then sValue = basicDataSettings.GetXMLSetting("FormState", _thisForm.Name & _Indice & ".TopMost", CStr(_thisForm.TopMost))
            bTopMost = CBool(sValue)

            ' Builds one box that encloses all screens: monitorBound holds the smallest X and Y,
            ' starting at 0,0, and monitorHorsBound holds the largest right and bottom edges. For
            ' example, a 1920x1080 primary screen with a 1280x1024 screen to its left gives
            ' (-1280,0) and (1920,1080).
            Dim monitorBound As Point = New Point(0, 0)
            Dim monitorHorsBound As Point = New Point(0, 0)
            For Each ecran As Screen In Screen.AllScreens

                If monitorBound.X > ecran.Bounds.X Then monitorBound.X = ecran.Bounds.X
                If monitorBound.Y > ecran.Bounds.Y Then monitorBound.Y = ecran.Bounds.Y

                If monitorHorsBound.X < ecran.Bounds.Left + ecran.Bounds.Width Then monitorHorsBound.X = ecran.Bounds.Left + ecran.Bounds.Width
                If monitorHorsBound.Y < ecran.Bounds.Top + ecran.Bounds.Height Then monitorHorsBound.Y = ecran.Bounds.Top + ecran.Bounds.Height

            Next

            ' The right-edge check runs second and therefore wins. A saved Left of 1800 with width
            ' 800 against a right edge of 1920 becomes 1120; a form wider than the box can end up
            ' left of its edge.
            If iLeft < monitorBound.X Then iLeft = monitorBound.X
            If iLeft > monitorHorsBound.X - iWidth Then iLeft = monitorHorsBound.X - iWidth

            ' The vertical order is reversed: the bottom is clamped first and the top second, so
            ' the top edge always stays inside the box even when the form is taller than the box.
            If monitorHorsBound.Y < iTop + iHeight Then iTop = monitorHorsBound.Y - iHeight
            If monitorBound.Y > iTop Then iTop = monitorBound.Y

            ' Stored geometry always comes from a Normal window, because SaveFormState writes
            ' these keys only in that state; WindowState is applied after them.
            _thisForm.Left = iLeft
            _thisForm.Top = iTop
            _thisForm.Width = iWidth
            _thisForm.Height = iHeight
            _thisForm.TopMost = bTopMost

            ' The default is FormWindowState.Normal. The integer is assigned to the enum by
            ' implicit conversion under Option Strict Off.
            sValue = ThisDataSettings.GetXMLSetting("FormState", _thisForm.Name & _Indice & ".WindowState", CStr(FormWindowState.Normal))
            If (sValue Is Nothing) Then sValue = basicDataSettings.GetXMLSetting("FormState", _thisForm.Name & _Indice & ".WindowState", CStr(FormWindowState.Normal))
            _thisForm.WindowState = CInt(sValue)

            ' Controls are matched by exact runtime type name, so a subclass with a different name
            ' is not restored. SelectFilesAndFolders is reached through Object and late binding; a
            ' control of that name without an mcExpand member fails at run time.
            If (_InternalControls) Then
                Dim AllControls As New List(Of Control)
                GetAllControls(_thisForm, AllControls)
                For Each objCtl As Control In AllControls
                    Select Case objCtl.GetType().Name
                        Case "SplitContainer"
                            Dim sc = CType(objCtl, SplitContainer)
                            sValue = ThisDataSettings.GetXMLSetting("FormState", _thisForm.Name & _Indice & "." & sc.Name & ".SplitterDistance", CStr(sc.SplitterDistance))
                            If (sValue Is Nothing) Then sValue = basicDataSettings.GetXMLSetting("FormState", _thisForm.Name & _Indice & "." & sc.Name & ".SplitterDistance", CStr(sc.SplitterDistance))
                            ' The splitter is restored after the form size has been set, so the
                            ' distance is applied to the restored size.
                            sc.SplitterDistance = CInt(sValue)
                        Case "SelectFilesAndFolders"
                            Dim sc As Object = objCtl
                            sValue = ThisDataSettings.GetXMLSetting("FormState", _thisForm.Name & _Indice & "." & objCtl.Name & ".mcExpand", CStr(sc.mcExpand))
                            If (sValue Is Nothing) Then sValue = basicDataSettings.GetXMLSetting("FormState", _thisForm.Name & _Indice & "." & objCtl.Name & ".mcExpand", CStr(sc.mcExpand))
                            sc.mcExpand = CBool(sValue)
                    End Select
                Next
            End If

        Catch nie As NotImplementedException
            ' The handler only rethrows, so errors such as an InvalidCastException from CInt on
            ' non-numeric stored text reach the caller.
            Throw

        End Try
    End Sub

    ''' <summary>
    ''' Every public overload passes "" for the arguments it lacks. An empty _XmlPath means no
    ''' override file, and an empty index means keys are the form name plus the property only.
    ''' </summary>
    Public Sub GetFormState(ByVal _thisForm As Form) Implements IControl.GetFormState
        GetFormState(_thisForm, False, "", "", "", "")
    End Sub

    Public Sub GetFormState(ByVal _thisForm As Form, ByVal _InternalControls As Boolean) Implements IControl.GetFormState
        GetFormState(_thisForm, _InternalControls, "", "", "", "")
    End Sub

    Public Sub GetFormState(ByVal _thisForm As Form, ByVal _Indice As String) Implements IControl.GetFormState
        GetFormState(_thisForm, False, _Indice, "", "", "")
    End Sub

    Public Sub GetFormState(ByVal _thisForm As Form, ByVal _InternalControls As Boolean, ByVal _Indice As String) Implements IControl.GetFormState
        GetFormState(_thisForm, _InternalControls, _Indice, "", "", "")
    End Sub

    Public Sub GetFormState(ByVal _thisForm As Form, ByVal _Version As String, ByVal _ProductName As String) Implements IControl.GetFormState
        GetFormState(_thisForm, False, "", _Version, _ProductName, "")
    End Sub

    Public Sub GetFormState(ByVal _thisForm As Form, ByVal _InternalControls As Boolean, ByVal _Version As String, ByVal _ProductName As String) Implements IControl.GetFormState
        GetFormState(_thisForm, _InternalControls, "", _Version, _ProductName, "")
    End Sub

    Public Sub GetFormState(ByVal _thisForm As Form, ByVal _InternalControls As Boolean, ByVal _Indice As String, ByVal _Version As String, ByVal _ProductName As String) Implements IControl.GetFormState
        GetFormState(_thisForm, _InternalControls, _Indice, _Version, _ProductName, "")
    End Sub

    ''' <summary>
    ''' This is the only GetFormState overload that chooses the product type; all the others use the
    ''' MYCADTOOLS default.
    ''' </summary>
    Public Sub GetFormState(ByVal _thisForm As Form, ByVal _Indice As String, ByVal _Version As String, ByVal _ProductName As String, Optional ByVal _MyProductType As MyProductType = MyProductType.MYCADTOOLS) Implements IControl.GetFormState
        GetFormState(_thisForm, False, _Indice, _Version, _ProductName, "", _MyProductType)
    End Sub
    ''' <summary>
    ''' Argument order decides how a string is read: (String, Form) treats it as the XML path, while
    ''' (Form, String) treats it as the index.
    ''' </summary>
    Public Sub GetFormState(ByVal _XmlPath As String, ByVal _thisForm As Form) Implements IControl.GetFormState
        GetFormState(_thisForm, False, "", "", "", _XmlPath)
    End Sub

    ''' <summary>
    ''' Here (Form, String, Boolean) takes the string as the XML path, whereas (Form, Boolean,
    ''' String) takes it as the index.
    ''' </summary>
    Public Sub GetFormState(ByVal _thisForm As Form, ByVal _XmlPath As String, ByVal _InternalControls As Boolean) Implements IControl.GetFormState
        GetFormState(_thisForm, _InternalControls, "", "", "", _XmlPath)
    End Sub

    Public Sub GetFormState(ByVal _XmlPath As String, ByVal _thisForm As Form, ByVal _InternalControls As Boolean, ByVal _Indice As String) Implements IControl.GetFormState
        GetFormState(_thisForm, _InternalControls, _Indice, "", "", _XmlPath)
    End Sub

    Public Sub GetFormState(ByVal _XmlPath As String, ByVal _thisForm As Form, ByVal _Indice As String) Implements IControl.GetFormState
        GetFormState(_thisForm, False, _Indice, "", "", _XmlPath)
    End Sub


    ''' <summary>
    ''' Writes to a single store: the one at _XmlPath when it loads, and otherwise the product
    ''' store, which is always opened with MYCADTOOLS. Unlike GetFormState, values are never split
    ''' across two stores.
    ''' </summary>
    Private Sub SaveFormState(ByVal _thisForm As Form, ByVal _InternalControls As Boolean, ByVal _Indice As String, ByVal _Version As String, ByVal _ProductName As String, ByVal _XmlPath As String) Implements IControl.SaveFormState
        Try

            Dim ThisDataSettings As IDataSettings = If(DataSettings.LoadDataSettings(_XmlPath, True), DataSettings.LoadDataSettings(_Version, _ProductName, False, MyProductType.MYCADTOOLS))
            If (ThisDataSettings) Is Nothing Then
                Return
            End If
            'Any Datasettings
            ThisDataSettings.SaveXMLSetting("FormState", _thisForm.Name & _Indice & ".WindowState", CStr(_thisForm.WindowState))

            ' Don't save if form is minimized or maximized
            ' otherwise you risk saving the minimized/maximized form size,
            ' which is usually not desired.
            If (_thisForm.WindowState = FormWindowState.Normal) Then
                ' Minimized or maximized forms keep their earlier geometry keys; only WindowState
                ' is updated for them.
                ThisDataSettings.SaveXMLSetting("FormState", _thisForm.Name & _Indice & ".Left", CStr(_thisForm.Left))
                ThisDataSettings.SaveXMLSetting("FormState", _thisForm.Name & _Indice & ".Top", CStr(_thisForm.Top))
                ThisDataSettings.SaveXMLSetting("FormState", _thisForm.Name & _Indice & ".Width", CStr(_thisForm.Width))
                ThisDataSettings.SaveXMLSetting("FormState", _thisForm.Name & _Indice & ".Height", CStr(_thisForm.Height))
                ThisDataSettings.SaveXMLSetting("FormState", _thisForm.Name & _Indice & ".TopMost", CStr(_thisForm.TopMost))

                ' Splitter distances and mcExpand values sit inside the Normal-state branch, so
                ' they are not saved while the form is minimized or maximized.
                If (_InternalControls) Then
                    Dim AllControls As New List(Of Control)
                    GetAllControls(_thisForm, AllControls)
                    For Each objCtl As Control In AllControls
                        Select Case objCtl.GetType().Name
                            Case "SplitContainer"
                                Dim sc = CType(objCtl, SplitContainer)
                                ThisDataSettings.SaveXMLSetting("FormState", _thisForm.Name & _Indice & "." & sc.Name & ".SplitterDistance", CStr(sc.SplitterDistance))
                            Case "SelectFilesAndFolders"
                                Dim sc As Object = objCtl
                                ThisDataSettings.SaveXMLSetting("FormState", _thisForm.Name & _Indice & "." & objCtl.Name & ".mcExpand", CStr(sc.mcExpand))
                        End Select
                    Next
                End If
            End If

        Catch nie As NotImplementedException
            Throw

        End Try
    End Sub


    ''' <summary>
    ''' Saves plain geometry with no index, no product arguments and no XML path; it is public but
    ''' is not part of IControl.
    ''' </summary>
    Public Sub SaveFormState2(ByVal _thisForm As Form)
        SaveFormState(_thisForm, False, "", "", "", "")
    End Sub

    Public Sub SaveFormState(ByVal _thisForm As Form, ByVal _InternalControls As Boolean) Implements IControl.SaveFormState
        SaveFormState(_thisForm, _InternalControls, "", "", "", "")
    End Sub

    Public Sub SaveFormState(ByVal _thisForm As Form, ByVal _Indice As String) Implements IControl.SaveFormState
        SaveFormState(_thisForm, False, _Indice, "", "", "")
    End Sub

    Public Sub SaveFormState(ByVal _thisForm As Form, ByVal _InternalControls As Boolean, ByVal _Indice As String) Implements IControl.SaveFormState
        SaveFormState(_thisForm, _InternalControls, _Indice, "", "", "")
    End Sub

    Public Sub SaveFormState(ByVal _thisForm As Form, ByVal _Version As String, ByVal _ProductName As String) Implements IControl.SaveFormState
        SaveFormState(_thisForm, False, "", _Version, _ProductName, "")
    End Sub

    Public Sub SaveFormState(ByVal _thisForm As Form, ByVal _InternalControls As Boolean, ByVal _Version As String, ByVal _ProductName As String) Implements IControl.SaveFormState
        SaveFormState(_thisForm, _InternalControls, "", _Version, _ProductName, "")
    End Sub

    Public Sub SaveFormState(ByVal _thisForm As Form, ByVal _InternalControls As Boolean, ByVal _Indice As String, ByVal _Version As String, ByVal _ProductName As String) Implements IControl.SaveFormState
        SaveFormState(_thisForm, _InternalControls, _Indice, _Version, _ProductName, "")
    End Sub
    Public Sub SaveFormState(ByVal _thisForm As Form, ByVal _Indice As String, ByVal _Version As String, ByVal _ProductName As String) Implements IControl.SaveFormState
        SaveFormState(_thisForm, False, _Indice, _Version, _ProductName, "")
    End Sub
    Public Sub SaveFormState(ByVal _XmlPath As String, ByVal _thisForm As Form) Implements IControl.SaveFormState
        SaveFormState(_thisForm, False, "", "", "", _XmlPath)
    End Sub

    Public Sub SaveFormState(ByVal _thisForm As Form, ByVal _XmlPath As String, ByVal _InternalControls As Boolean) Implements IControl.SaveFormState
        SaveFormState(_thisForm, _InternalControls, "", "", "", _XmlPath)
    End Sub

    Public Sub SaveFormState(ByVal _XmlPath As String, ByVal _thisForm As Form, ByVal _InternalControls As Boolean, ByVal _Indice As String) Implements IControl.SaveFormState
        SaveFormState(_thisForm, _InternalControls, _Indice, "", "", _XmlPath)
    End Sub

    Public Sub SaveFormState(ByVal _XmlPath As String, ByVal _thisForm As Form, ByVal _Indice As String) Implements IControl.SaveFormState
        SaveFormState(_thisForm, False, _Indice, "", "", _XmlPath)
    End Sub

    ''' <summary>
    ''' Appends every descendant in depth-first pre-order without clearing the list first. The
    ''' caller should pass an empty list, because calling twice on the same list adds each control
    ''' twice.
    ''' </summary>
    Public Sub GetAllControls(ByRef _ParentControl As Control, ByRef _AllControls As List(Of Control)) Implements IControl.GetAllControls
        Try

            For Each objCtl As Control In _ParentControl.Controls
                _AllControls.Add(objCtl)
                If objCtl.Controls.Count > 0 Then
                    GetAllControls(objCtl, _AllControls)
                End If
            Next
        Catch nie As NotImplementedException
            Throw

        End Try
    End Sub

    ''' <summary>
    ''' The owner's TopMost is turned off so the message box can appear above it, and the saved flag
    ''' is put back afterwards. Only an exactly empty _Application becomes "RdStandard"; Nothing
    ''' passes through, since "".Equals(Nothing) is False.
    ''' </summary>
    Public Function ShowMessage(ByVal _Text As String, ByVal _Buttons As MessageBoxButtons, ByVal _Icons As MessageBoxIcon, ByVal _Form As Form, ByVal _Application As String) As DialogResult Implements IControl.ShowMessage
        Try
            Dim bTopMost As Boolean
            If _Form IsNot Nothing Then
                bTopMost = _Form.TopMost
                _Form.TopMost = False
            End If
            If "".Equals(_Application) Then _Application = "RdStandard"
            Dim dResult As DialogResult
            ' The box is shown without an owner; _Form is used only for its TopMost flag.
            dResult = MessageBox.Show(_Text, _Application, _Buttons, _Icons)
            If _Form IsNot Nothing Then
                _Form.TopMost = bTopMost
            End If
            Return dResult
        Catch nie As NotImplementedException
            Throw
        End Try
    End Function

    Public Function ShowMessage(ByVal _Text As String, ByVal _Buttons As MessageBoxButtons, ByVal _Icons As MessageBoxIcon) As DialogResult Implements IControl.ShowMessage
        Return ShowMessage(_Text, _Buttons, _Icons, Nothing, "")
    End Function

    Public Function ShowMessage(ByVal _Text As String, ByVal _Buttons As MessageBoxButtons, ByVal _Icons As MessageBoxIcon, ByVal _Form As Form) As DialogResult Implements IControl.ShowMessage
        Return ShowMessage(_Text, _Buttons, _Icons, _Form, "")
    End Function
    ''' <summary>
    ''' _Reply goes into the dialog as its starting text, and the caller's variable is overwritten
    ''' only when the user confirms with OK. Otherwise it keeps its original value.
    ''' </summary>
    Public Function InputBoxMessage(ByVal _FormParent As Form, ByVal _Message As String, ByRef _Reply As String, Optional ByVal _Title As String = "myCADtools") As DialogResult Implements IControl.InputBoxMessage
        Try
            Dim bTopMost As Boolean
            If _FormParent IsNot Nothing Then
                bTopMost = _FormParent.TopMost
                _FormParent.TopMost = False
            End If
            ' The input dialog is made TopMost itself, so it stays in front while the parent's
            ' flag is off.
            Dim InputBoxApp = New InputBoxMessage(_Message, _Reply, _Title) With {.TopMost = True}
            Dim dResult As DialogResult = InputBoxApp.ShowDialog()
            If dResult = DialogResult.OK Then
                _Reply = InputBoxApp.pReply
            End If
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
            ' explicitly.
            InputBoxApp.Dispose()
            If _FormParent IsNot Nothing Then
                _FormParent.TopMost = bTopMost
            End If
            Return dResult
        Catch nie As NotImplementedException
            Throw
        End Try

    End Function

    Public Function ShowMessage(ByVal _Text As String, ByVal _Buttons As MessageBoxButtons, ByVal _Icons As MessageBoxIcon, ByVal _Application As String) As DialogResult Implements IControl.ShowMessage
        Return ShowMessage(_Text, _Buttons, _Icons, Nothing, _Application)
    End Function

    Public Function ShowMessageDontShowAgain(ByVal _Text As String, ByVal _Buttons As MessageBoxButtons, ByVal _Icons As MessageBoxIcon) As DialogResult Implements IControl.ShowMessageDontShowAgain
        Return ShowMessageDontShowAgain(_Text, _Buttons, _Icons, Nothing, "", "")
    End Function

    Public Function ShowMessageDontShowAgain(ByVal _Text As String, ByVal _Buttons As MessageBoxButtons, ByVal _Icons As MessageBoxIcon, ByVal _Form As Form) As DialogResult Implements IControl.ShowMessageDontShowAgain
        Return ShowMessageDontShowAgain(_Text, _Buttons, _Icons, _Form, "", "")
    End Function

    ''' <summary>
    ''' The string in this overload becomes the application caption of the full overload; the
    ''' hyperlink stays empty.
    ''' </summary>
    Public Function ShowMessageDontShowAgain(ByVal _Text As String, ByVal _Buttons As MessageBoxButtons, ByVal _Icons As MessageBoxIcon, ByVal _Title As String) As DialogResult Implements IControl.ShowMessageDontShowAgain
        Return ShowMessageDontShowAgain(_Text, _Buttons, _Icons, Nothing, _Title, "")
    End Function

    Public Function ShowMessageDontShowAgain(ByVal _Text As String, ByVal _Buttons As MessageBoxButtons, ByVal _Icons As MessageBoxIcon, ByVal _Form As Form, ByVal _Title As String) As DialogResult Implements IControl.ShowMessageDontShowAgain
        Return ShowMessageDontShowAgain(_Text, _Buttons, _Icons, _Form, _Title, "")
    End Function

    ''' <summary>
    ''' This check uses VB string equality, so unlike the ShowMessage check, a Nothing _Application
    ''' is also replaced by "RdStandard".
    ''' </summary>
    Public Function ShowMessageDontShowAgain(ByVal _Text As String, ByVal _Buttons As MessageBoxButtons, ByVal _Icons As MessageBoxIcon, ByVal _Form As Form, ByVal _Application As String, ByVal _Hyperlink As String) As DialogResult Implements IControl.ShowMessageDontShowAgain
        Try
            Dim bTopMost As Boolean
            If _Form IsNot Nothing Then
                bTopMost = _Form.TopMost
                _Form.TopMost = False
            End If
            If _Application = "" Then _Application = "RdStandard"
            Dim dResult As DialogResult
            Dim MessageBoxShowApp = New MessageBoxShow(_Text, _Buttons, _Icons, dResult, _Application, "", _Hyperlink) With {.TopMost = True}
            ' dResult is handed to the MessageBoxShow constructor, and the dialog is shown only if
            ' dResult is still DialogResult.None afterwards. Any other value is returned without
            ' showing anything.
            If dResult = DialogResult.None Then
                dResult = MessageBoxShowApp.ShowDialog()
            End If
            ' The dialog is disposed whether or not it was shown.
            MessageBoxShowApp.Dispose()

            If _Form IsNot Nothing Then
                _Form.TopMost = bTopMost
            End If
            Return dResult
        Catch nie As NotImplementedException
            Throw
        End Try
    End Function

    ''' <summary>
    ''' With an owner form the dialog opens modal to it; without one it is centred on the screen. An
    ''' empty name becomes "RdStandard" before the dialog is built.
    ''' </summary>
    Public Sub ShowHiddenMessage(ByVal _ApplicationName As String, ByVal _ApplicationVersion As String, ByVal _Form As Form) Implements IControl.ShowHiddenMessage
        Try
            Dim bTopMost As Boolean
            If _Form IsNot Nothing Then
                bTopMost = _Form.TopMost
                _Form.TopMost = False
            End If
            If _ApplicationName = "" Then _ApplicationName = "RdStandard"
            Dim DontShowMessagesApp As Form = New DontShowMessages(_ApplicationName, _ApplicationVersion)
            If _Form IsNot Nothing Then
                DontShowMessagesApp.ShowDialog(_Form)
            Else
                DontShowMessagesApp.StartPosition = FormStartPosition.CenterScreen
                DontShowMessagesApp.ShowDialog()
            End If
            DontShowMessagesApp.Dispose()
            If _Form IsNot Nothing Then
                _Form.TopMost = bTopMost
            End If
        Catch nie As NotImplementedException
            Throw
        End Try
    End Sub

    Public Sub ShowHiddenMessage() Implements IControl.ShowHiddenMessage
        ShowHiddenMessage("", "", Nothing)
    End Sub

    ''' <summary>
    ''' Version defaults to "", and no owner form is used.
    ''' </summary>
    Public Sub ShowHiddenMessage(ByVal _ApplicationName As String, Optional ByVal _ApplicationVersion As String = "") Implements IControl.ShowHiddenMessage
        ShowHiddenMessage(_ApplicationName, _ApplicationVersion, Nothing)
    End Sub

    Public Sub ShowHiddenMessage(ByVal _Form As Form) Implements IControl.ShowHiddenMessage
        ShowHiddenMessage("", "", _Form)
    End Sub

    Public Sub ShowHiddenMessage(ByVal _ApplicationName As String, ByVal _Form As Form) Implements IControl.ShowHiddenMessage
        ShowHiddenMessage(_ApplicationName, "", _Form)
    End Sub

    ''' <summary>
    ''' The overloads are told apart by argument order: (Form, String) passes a version, while
    ''' (String, Form) passes an application name.
    ''' </summary>
    Public Sub ShowHiddenMessage(ByVal _Form As Form, ByVal _ApplicationVersion As String) Implements IControl.ShowHiddenMessage
        ShowHiddenMessage("", _ApplicationVersion, _Form)
    End Sub

    ''' <summary>
    ''' Rewrites the control's text into numeric input. Digits are kept, the listed top-row
    ''' characters become digits, and ",", ".", CR and ";" become the currency decimal separator.
    ''' Any other character is deleted unless WithOperator is True, which also keeps "-". Replace
    ''' changes every occurrence in stxt at once, not only position i. With a separator of ",", the
    ''' text "1a,5" becomes "1,5".
    ''' </summary>
    Public Sub SuppressAlphaChars(ByVal obTextBox As Control, Optional ByVal WithOperator As Boolean = False) Implements IControl.SuppressAlphaChars
        Try
            Dim i As Integer
            Dim c As String
            Dim stxt As String
            Dim textBox As System.Windows.Forms.TextBox = Nothing
            Dim domainUpDown As System.Windows.Forms.DomainUpDown = Nothing
            Dim cntrStart As Integer
            'TEXTE actuelle du contrôle
            stxt = obTextBox.Text
            Select Case obTextBox.GetType().Name
                Case "TextBox"
                    textBox = CType(obTextBox, System.Windows.Forms.TextBox)
                    ' For a TextBox the caret position before editing is saved; it is not shifted
                    ' to account for characters removed before it.
                    cntrStart = textBox.SelectionStart
                Case "DomainUpDown"
                    domainUpDown = CType(obTextBox, System.Windows.Forms.DomainUpDown)
                    ' A DomainUpDown has no SelectionStart here, so its caret is put at the end of
                    ' the original text.
                    cntrStart = stxt.Length
            End Select

            'pour chaque caractère saisi, du dernier au premier : un retrait ne décale pas ceux qui restent
            For i = Len(obTextBox.Text) To 1 Step -1
                ' Characters are read from the unchanged control text, while edits go to stxt.
                ' Deleting by position stays aligned because each replacement swaps one character
                ' for one.
                c = Mid(obTextBox.Text, i, 1)

                Select Case Asc(c)
                    Case 48 To 57 'chiffres non baladeurs
                    Case Asc("&") ' = maj 1
                        stxt = Replace(stxt, c, "1", 1, -1, CompareMethod.Binary)
                    Case Asc("é") ' = maj 2
                        stxt = Replace(stxt, c, "2", 1, -1, CompareMethod.Binary)
                    Case Asc("""") ' = maj 3
                        stxt = Replace(stxt, c, "3", 1, -1, CompareMethod.Binary)
                    Case Asc("'") ' = maj 4
                        stxt = Replace(stxt, c, "4", 1, -1, CompareMethod.Binary)
                    Case Asc("(") ' = maj 5
                        stxt = Replace(stxt, c, "5", 1, -1, CompareMethod.Binary)
                    Case Asc("-") ' = maj 6
                        If Not WithOperator Then stxt = Replace(stxt, c, "6", 1, -1, CompareMethod.Binary)
                    Case Asc("è") ' = maj 7
                        stxt = Replace(stxt, c, "7", 1, -1, CompareMethod.Binary)
                    Case Asc("_") ' = maj 8
                        stxt = Replace(stxt, c, "8", 1, -1, CompareMethod.Binary)
                    Case Asc("ç") ' = maj 9
                        stxt = Replace(stxt, c, "9", 1, -1, CompareMethod.Binary)
                    Case Asc("à") ' = maj 0
                        stxt = Replace(stxt, c, "0", 1, -1, CompareMethod.Binary)
                    Case Asc("=") ' = + /
                        stxt = Replace(stxt, c, "+", 1, -1, CompareMethod.Binary)
                    Case Asc(":") ' = / /
                        stxt = Replace(stxt, c, "/", 1, -1, CompareMethod.Binary)
                    Case Asc(",")
                        stxt = Replace(stxt, c, IoCServiceLocator.GetRdMath().GetCurrencyDecimalSeparator, 1, -1, CompareMethod.Binary)
                    Case Asc(".")
                        stxt = Replace(stxt, c, IoCServiceLocator.GetRdMath().GetCurrencyDecimalSeparator, 1, -1, CompareMethod.Binary)
                    Case Asc(vbCr)
                        stxt = Replace(stxt, c, IoCServiceLocator.GetRdMath().GetCurrencyDecimalSeparator, 1, -1, CompareMethod.Binary)
                    Case Asc(";")
                        stxt = Replace(stxt, c, IoCServiceLocator.GetRdMath().GetCurrencyDecimalSeparator, 1, -1, CompareMethod.Binary)
                    Case Else
                        ' For a one-character text, both the first and the last branch run. After
                        ' the first has emptied stxt, the second has nothing left to remove.
                        If i = 1 And WithOperator = False Then
                            stxt = Mid(stxt, i + 1)
                        End If
                        If i > 1 And i < Len(obTextBox.Text) And WithOperator = False Then
                            stxt = Left(stxt, i - 1) & Mid(stxt, i + 1)
                        End If
                        If i = Len(obTextBox.Text) And WithOperator = False Then
                            stxt = Left(stxt, i - 1)
                        End If
                End Select
            Next

            ' Other control types still get the filtered text, but their caret is left untouched.
            obTextBox.Text = stxt
            Select Case obTextBox.GetType().Name
                Case "TextBox"
                    textBox.SelectionStart = Math.Max(cntrStart, 0)
                Case "DomainUpDown"
                    domainUpDown.Select(Math.Max(cntrStart, 0), 0)
            End Select
        Catch ex As Exception
            Throw
        End Try
    End Sub

#Region "WPF Window Helper"

    ''' <summary>
    ''' Restores a WPF window from the store at _XmlPath, using the product store when that file
    ''' gives no store.
    ''' </summary>
    Public Function GetWindowState(_Window As System.Windows.Window, _XmlPath As String) As Boolean
        Try
            Return GetWindowState(_Window, String.Empty, String.Empty, _XmlPath)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Restores a WPF window from the product store only, with no override path.
    ''' </summary>
    Public Function GetWindowState(_Window As System.Windows.Window, _Version As String, _ProductName As String) As Boolean
        Try
            Return GetWindowState(_Window, _Version, _ProductName, String.Empty)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' SizeToContent is set to Manual before any size is assigned, so the window stops sizing
    ''' itself to its content. Unlike GetFormState, values come from one store with no per-key
    ''' fallback, and keys carry no index.
    ''' </summary>
    Private Function GetWindowState(_Window As System.Windows.Window, _Version As String, _ProductName As String, _XmlPath As String) As Boolean
        Try
            _Window.SizeToContent = System.Windows.SizeToContent.Manual
            Dim ThisDataSettings As IDataSettings = DataSettings.LoadDataSettings(_XmlPath, True)
            If ThisDataSettings Is Nothing OrElse String.IsNullOrEmpty(ThisDataSettings.pPath) Then ThisDataSettings = DataSettings.LoadDataSettings(_Version, _ProductName, False, MyProductType.MYCADTOOLS)
            If (ThisDataSettings) Is Nothing Then Return False
            ' The numeric string is converted to the WPF enum implicitly. Geometry is read only
            ' when the restored state is Normal, so a maximized window keeps its XAML size.
            _Window.WindowState = ThisDataSettings.GetXMLSetting("FormState", _Window.Name & ".WindowState", CStr(_Window.WindowState))
            If _Window.WindowState = System.Windows.WindowState.Normal Then
                _Window.Top = ThisDataSettings.GetXMLSetting("FormState", _Window.Name & ".Top", CStr(_Window.Top))
                _Window.Left = ThisDataSettings.GetXMLSetting("FormState", _Window.Name & ".Left", CStr(_Window.Left))
                _Window.Width = ThisDataSettings.GetXMLSetting("FormState", _Window.Name & ".Width", CStr(_Window.Width))
                _Window.Height = ThisDataSettings.GetXMLSetting("FormState", _Window.Name & ".Height", CStr(_Window.Height))
                _Window.Topmost = ThisDataSettings.GetXMLSetting("FormState", _Window.Name & ".TopMost", CStr(_Window.Topmost))
            End If
            ' Clamping happens only on a single-screen system; with several screens the saved
            ' position is used as stored. The right and bottom checks run last and win. In a
            ' 1920-wide working area, a window at Left 1500 that is 600 wide moves to 1320.
            If (Screen.AllScreens.Length = 1) Then
                Dim primaryScreen As System.Windows.Forms.Screen
                primaryScreen = Screen.PrimaryScreen

                If (_Window.Left < primaryScreen.WorkingArea.Left) Then _Window.Left = primaryScreen.WorkingArea.Left
                If (_Window.Top < primaryScreen.WorkingArea.Top) Then _Window.Top = primaryScreen.WorkingArea.Top

                If (_Window.Left + _Window.Width > primaryScreen.WorkingArea.Left + primaryScreen.WorkingArea.Width) Then _Window.Left = primaryScreen.WorkingArea.Left + primaryScreen.WorkingArea.Width - _Window.Width
                If (_Window.Top + _Window.Height > primaryScreen.WorkingArea.Top + primaryScreen.WorkingArea.Height) Then _Window.Top = primaryScreen.WorkingArea.Top + primaryScreen.WorkingArea.Height - _Window.Height
            End If


            Return True
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Saves a WPF window to the store at _XmlPath, or to the product store when that file gives no
    ''' store.
    ''' </summary>
    Public Function SaveWindowState(_Window As System.Windows.Window, _XmlPath As String) As Boolean
        Try
            Return SaveWindowState(_Window, String.Empty, String.Empty, _XmlPath)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function SaveWindowState(_Window As System.Windows.Window, _Version As String, _ProductName As String) As Boolean
        Try
            Return SaveWindowState(_Window, _Version, _ProductName, String.Empty)
        Catch ex As Exception
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Chooses the store the same way GetWindowState does. Any exception makes it return False,
    ''' whereas GetWindowState rethrows.
    ''' </summary>
    Private Function SaveWindowState(_Window As System.Windows.Window, _Version As String, _ProductName As String, _XmlPath As String) As Boolean
        Try
            Dim ThisDataSettings As IDataSettings = DataSettings.LoadDataSettings(_XmlPath, True)
            If ThisDataSettings Is Nothing OrElse String.IsNullOrEmpty(ThisDataSettings.pPath) Then ThisDataSettings = DataSettings.LoadDataSettings(_Version, _ProductName, False, MyProductType.MYCADTOOLS)
            If (ThisDataSettings) Is Nothing Then Return False

            ThisDataSettings.SaveXMLSetting("FormState", _Window.Name & ".WindowState", CStr(_Window.WindowState))
            ' Like the WinForms save, position, size and TopMost are written only when the window
            ' is Normal.
            If _Window.WindowState = System.Windows.WindowState.Normal Then
                ThisDataSettings.SaveXMLSetting("FormState", _Window.Name & ".Top", CStr(_Window.Top))
                ThisDataSettings.SaveXMLSetting("FormState", _Window.Name & ".Left", CStr(_Window.Left))
                ThisDataSettings.SaveXMLSetting("FormState", _Window.Name & ".Width", CStr(_Window.Width))
                ThisDataSettings.SaveXMLSetting("FormState", _Window.Name & ".Height", CStr(_Window.Height))
                ThisDataSettings.SaveXMLSetting("FormState", _Window.Name & ".TopMost", CStr(_Window.Topmost))
            End If
            Return True
        Catch
            Return False
        End Try
    End Function


#End Region


    ''' <summary>
    ''' Returns a configured folder dialog without showing it; the caller must show it. The title
    ''' comes from translation key "msg014".
    ''' </summary>
    Public Function OpenFolderDialog() As FolderSelectDialog Implements IControl.OpenFolderDialog
        Dim folderDlg As New FolderSelect.FolderSelectDialog()
        folderDlg.Title = IoCServiceLocator.pStandardTranslator.Traduction("msg014")
        folderDlg.InitialDirectory = "c:\"
        Return folderDlg

    End Function

    ''' <summary>
    ''' _Niveau is the level of this node's children; the exit test runs before any child is added.
    ''' Because _Niveau is ByVal, the paired increment and decrement act only on the argument
    ''' passed, so the recursion behaves as if it passed _Niveau + 1.
    ''' </summary>
    Private Sub GetAllSubNodes(ByRef _ParentTreeNode As TreeNode, ByRef _AllNodes As List(Of TreeNode), ByVal _Niveau As Long, ByVal _NiveauMax As Long, ByVal intImageindex As Integer)
        Try
            If _NiveauMax <> -1 AndAlso _Niveau > _NiveauMax Then Exit Sub
            For Each objTreeNode As TreeNode In _ParentTreeNode.Nodes
                If intImageindex = -1 Then
                    _AllNodes.Add(objTreeNode)
                ElseIf objTreeNode.ImageIndex = intImageindex Then
                    _AllNodes.Add(objTreeNode)
                End If

                ' Only nodes that have children recurse, and the filter by image index does not
                ' stop the descent into a skipped node's subtree.
                If objTreeNode.Nodes.Count > 0 Then
                    _Niveau += 1
                    GetAllSubNodes(objTreeNode, _AllNodes, _Niveau, _NiveauMax, intImageindex)
                    _Niveau -= 1
                End If
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

End Class
