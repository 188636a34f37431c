<%@ Application Language="C#" %>
<script runat="server">
    // The repository settings the engine reports after logon, shared by the sessions (TORVODEXConnector reads
    // them from the application state).
    void Application_Start(object sender, EventArgs e)
    {
        Application["RepositorySettingsCollection"] = new Torvodex.onVision.WebServices.RepositorySettingsCollection();
    }
</script>
