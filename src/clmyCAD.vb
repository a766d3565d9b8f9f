Public Class clmyCAD
    Implements IMyCAD

    Private Shared instance As clmyCAD
    Private Sub New()
    End Sub
    Friend Shared Function GetInstance() As clmyCAD
        If instance Is Nothing Then instance = New clmyCAD()
        Return instance
    End Function

    ''' <summary>
    ''' The site's links, read from the registry beside the install folder: the value named after
    ''' the site under HKLM\SOFTWARE\Sysaza\myCADtools\App Paths, links separated by ";". A
    ''' missing value gives one empty link.
    ''' </summary>
    Public Function GetWebSiteLink(_SiteWebLink As e_SiteWebLink) As String() Implements IMyCAD.GetWebSiteLink
        Dim _Links As String = IoCServiceLocator.GetRdRegister().GetValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Sysaza\myCADtools\App Paths", _SiteWebLink.ToString())
        Return If(_Links, "").Split(";"c)
    End Function
End Class
