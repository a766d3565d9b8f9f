' Stand-in for the licensing service that decides whether a licence is valid. That service
' can't be had here, so this stand-in refuses every licence.
Friend Class LicenceService
    Friend Shared Function IsValid(_Licence As String) As Boolean
        Return False
    End Function
End Class
