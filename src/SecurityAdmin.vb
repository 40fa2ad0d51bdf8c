Namespace Passwordstate

    Public Class SecurityAdmin

        ''' <summary>
        ''' True when the signed-in user holds the named security admin role.
        ''' </summary>
        Public Shared Function QueryIfSecurityAdminRole(ByVal RoleName As String) As Boolean
            Dim Data As New SqlDataSource
            Data.ConnectionString = ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString
            Data.SelectCommand = "SELECT * FROM [SecurityAdminRoles] WHERE UserID = @UserID AND RoleName = @RoleName"
            ' The user comes from the session, so a session with UserID set is needed first;
            ' ToString on a missing value throws.
            Data.SelectParameters.Add("UserID", HttpContext.Current.Session("UserID").ToString)
            Data.SelectParameters.Add("RoleName", RoleName)
            Dim view As DataView = Data.Select(New DataSourceSelectArguments(Nothing))
            ' Both values are bound as parameters rather than spliced into the SQL; any matching
            ' row, one or several, gives True.
            Return view.Count > 0
        End Function

    End Class

End Namespace
