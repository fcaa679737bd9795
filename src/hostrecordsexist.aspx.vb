Imports Telerik.Web.UI
Imports Mono.Data.Sqlite

Partial Class hosts_hostrecordsexist
    Inherits System.Web.UI.Page

#Region " Page Init / Load etc "
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        litHead.Text = "<title>" & Branding.GetProductName("Passwords") & "</title>"
    End Sub

    Protected Sub Page_PreInit(sender As Object, e As EventArgs) Handles Me.PreInit
        ' Runs at PreInit, the earliest page event, before any control is loaded or rendered.
        CommonControls.CheckPageIsAccessedOverHTTPS()
    End Sub

    ''' <summary>
    ''' Mono's System.Web has the ValidateRequestMode enum but no Control.ValidateRequestMode
    ''' property, which the last line of FrameworkInitialize sets. This one takes that value; the
    ''' httpRuntime requestValidationMode in Web.config leaves this page's input unvalidated.
    ''' </summary>
    Public Property ValidateRequestMode As ValidateRequestMode

#End Region

#Region " Data "
    Private Shared Function OpenConnection() As SqliteConnection
        Dim connection As New SqliteConnection(ConfigurationManager.ConnectionStrings("Passwords").ConnectionString)
        connection.Open()
        Return connection
    End Function

    ''' <summary>
    ''' Gives the grid the password records linked to the host named by HostID; a missing or
    ''' unknown HostID gives none.
    ''' </summary>
    Protected Sub RadGrid1_NeedDataSource(sender As Object, e As EventArgs) Handles RadGrid1.NeedDataSource
        Using connection As SqliteConnection = OpenConnection(), command As SqliteCommand = connection.CreateCommand()
            command.CommandText = "SELECT PasswordID, HostID, Title, PasswordList, TreePath, UserName, DomainOrHost, ADDomainNetBIOS, AccountType, ImageFileName, Description, DependencyType, DependencyName, Deleted FROM Passwords WHERE HostID = @HostID"
            command.Parameters.AddWithValue("@HostID", Request.QueryString("HostID"))
            Dim records As New DataTable()
            records.Load(command.ExecuteReader())
            RadGrid1.DataSource = records
        End Using
    End Sub

    ''' <summary>
    ''' Deletes the host named by HostID and all its password records in one transaction, then
    ''' closes the pop-up and has the host list refreshed.
    ''' </summary>
    Protected Sub YesButton_Click(sender As Object, e As EventArgs) Handles YesButton.Click
        Using connection As SqliteConnection = OpenConnection(), transaction As SqliteTransaction = connection.BeginTransaction(), command As SqliteCommand = connection.CreateCommand()
            command.Transaction = transaction
            command.Parameters.AddWithValue("@HostID", Request.QueryString("HostID"))
            command.CommandText = "DELETE FROM Passwords WHERE HostID = @HostID"
            command.ExecuteNonQuery()
            command.CommandText = "DELETE FROM Hosts WHERE HostID = @HostID"
            command.ExecuteNonQuery()
            transaction.Commit()
        End Using
        ClientScript.RegisterStartupScript(Me.GetType(), "CloseWindowRefreshHosts", "CloseWindowRefreshHosts();", True)
    End Sub

#End Region

End Class
