Module Access_Module
    ''' <summary>
    ''' True when the current user is an administrator. Under UAC, an unelevated
    ''' token reports False.
    ''' </summary>
    Function IsUserAdministrator() As Boolean
        Dim identity As Security.Principal.WindowsIdentity = Security.Principal.WindowsIdentity.GetCurrent
        Dim principal As New Security.Principal.WindowsPrincipal(identity)
        Dim result As Boolean
        result = principal.IsInRole(Security.Principal.WindowsBuiltInRole.Administrator)
        If result = True Then
            Return True
        Else
            Return False
        End If
    End Function
End Module
