''' <summary>
''' Administrator checks shared by the association tool and the maintenance program (006 links this
''' file). IsRunningAsAdmin: the process already holds administrator rights. CanElevateToAdmin: it
''' holds them, or its user is an administrator whose rights UAC has filtered out of this process,
''' so a restart with the "runas" verb would get them.
''' </summary>
Public Class AdminCheckClass

    Private Const AdministratorsSid As String = "S-1-5-32-544"

    Public Shared Function IsRunningAsAdmin() As Boolean
        Dim Principal As New System.Security.Principal.WindowsPrincipal(System.Security.Principal.WindowsIdentity.GetCurrent())
        Return Principal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
    End Function

    Public Shared Function CanElevateToAdmin() As Boolean
        If IsRunningAsAdmin() Then Return True
        Try
            ' Under UAC a filtered token still lists the Administrators group, marked deny-only.
            For Each ThisClaim As System.Security.Claims.Claim In System.Security.Principal.WindowsIdentity.GetCurrent().Claims
                If ThisClaim.Type = System.Security.Claims.ClaimTypes.DenyOnlySid AndAlso ThisClaim.Value = AdministratorsSid Then Return True
            Next
        Catch ex As Exception
        End Try
        Return False
    End Function

End Class
