''' <summary>
''' Lets an administrator pick a web service address, points two shared web service clients at it,
''' and then opens the modal wnStandard window. The clients live in module fields, so every form
''' reaches the same instances. CreateCookieContainer gives both clients one cookie container.
''' </summary>
Module Common
    Public oAgora As Global.Agora.Gateway.csAgora
    Public Agora_Fenteno As New Global.Agora.WS.Admin.Agora.Alrivik.Alrivik
    Public Agora_Admin As New Global.Agora.WS.Admin.Agora.Admin.Admin

    Sub CreateCookieContainer()
        Dim objCookieContainer As New System.Net.CookieContainer
        Dim objCookie As System.Net.Cookie

        objCookie = New System.Net.Cookie
        ' Only the host is taken from the URI, so the cookie's domain is "localhost".
        objCookie.Domain = New System.Uri("http://localhost/Agora.WS/Alrivik.asmx").Host
        objCookie.Name = "AgoraWS"
        objCookie.Expires = DateAdd(DateInterval.Hour, 5, Now)
        objCookie.Discard = True
        objCookieContainer.Add(objCookie)

        ' Both clients share one container, so a session cookie set by either service is sent to
        ' both.
        Agora_Fenteno.CookieContainer = objCookieContainer
        Agora_Admin.CookieContainer = objCookieContainer
    End Sub
End Module


Public Class wnMain

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    <System.STAThread()> _
    Public Shared Sub Main()
        Application.Run(wnMain)
    End Sub

    Private Sub wnMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cbWebServiceURL.Items.Add("http://localhost/Agora.WS/Alrivik.asmx")
        cbWebServiceURL.Items.Add("http://appserver.example/Agora.WS/Alrivik.asmx")
        cbWebServiceURL.Text = "http://localhost/Agora.WS/Alrivik.asmx"
    End Sub

    Private Sub cmConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmConnect.Click
        Try
            Dim i As New wnStandard
            ' Lowercasing lets the case-sensitive Replace calls below match any casing the user
            ' typed.
            Dim cWebServiceURL As String = Trim(cbWebServiceURL.Text).ToLower()

            ' Example: ".../agora.ws/admin.asmx" becomes ".../agora.ws/Alrivik.asmx"; an address
            ' without "/admin" is kept as typed.
            Common.Agora_Fenteno.Url = Replace(cWebServiceURL, "/Admin".ToLower(), "/Alrivik")
            ' This mirrors the line above, so one typed address gives each client its own service.
            Common.Agora_Admin.Url = Replace(cWebServiceURL, "/Alrivik".ToLower(), "/Admin")

            ' Hide while the modal window runs; closing this startup form afterwards ends the
            ' application.
            Me.Visible = False
            i.ShowDialog()
            Me.Close()

        Catch e1 As Exception
            MsgBox(e1.Message, MsgBoxStyle.Critical)
        End Try
    End Sub


End Class
