Namespace Passwordstate

    ''' <summary>
    ''' Reads every row and column of BackupSettings; ToTable copies the view into a new DataTable,
    ''' so callers never hold the data source itself.
    ''' </summary>
    Public Class Backup

        Public Shared Function QueryBackupSettings() As DataTable
            Dim Data As New SqlDataSource
            Data.ConnectionString = ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString
            Data.SelectCommand = "SELECT * FROM [BackupSettings]"
            Dim view As DataView = Data.Select(New DataSourceSelectArguments(Nothing))
            Return view.ToTable()
        End Function

    End Class

End Namespace
