Module Access_Module
    ''' <summary>
    ''' Returns Object rather than Boolean because no As clause is given. Under UAC, an unelevated
    ''' token reports False.
    ''' </summary>
    Function IsUserAdministrator()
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
