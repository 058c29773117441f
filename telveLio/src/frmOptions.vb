' Mirrors configuration settings into the options dialog's controls on load and writes them back
' on save. Flags are stored as "1" or "0" strings, and the proxy address and credentials are
' stored as plain text. The connection test saves first, then sends one GET request, through a
' proxy if one is configured, and shows the returned page text.
Imports System.Net
Imports System.Net.Http
Public Class frmOptions
    Private Sub LoadConfigs()

        '------------------------------
        If GetConfigSetting("COLORLAS") = "1" Then
            chklasRGB.Checked = True
        Else
            chklasRGB.Checked = False

        End If

        If GetConfigSetting("ELEVLAS") = "1" Then
            chkLASEle.Checked = True
        Else
            chkLASEle.Checked = False

        End If

        If GetConfigSetting("DOPANO") = "1" Then
            chkPannos.Checked = True
        Else
            chkPannos.Checked = False

        End If

        If GetConfigSetting("DOASSET") = "1" Then
            chkAssets.Checked = True
        Else
            chkAssets.Checked = False
        End If

        If GetConfigSetting("DOLAS") = "1" Then
            chkLASsync.Checked = True
        Else
            chkLASsync.Checked = False
        End If

        ' Text settings are copied into the fields exactly as stored.
        txtLocalPotree.Text = GetConfigSetting("LOCALPOTREEFOLDER")
        proxyAddress.Text = GetConfigSetting("proxyaddress")
        proxyUserName.Text = GetConfigSetting("proxyusername")
        proxyPassword.Text = GetConfigSetting("proxypassword")


        '------------------------------
    End Sub
    ''' <summary>
    ''' Uses the same keys LoadConfigs reads, so saving and reopening the dialog restores the same
    ''' checkbox states.
    ''' </summary>
    Private Sub SaveConfig()

        '------------------------------
        SetConfigSetting("DOLAS", If(chkLASsync.Checked = True, "1", "0"))
        SetConfigSetting("COLORLAS", If(chklasRGB.Checked = True, "1", "0"))

        SetConfigSetting("ELEVLAS", If(chkLASEle.Checked = True, "1", "0"))


        SetConfigSetting("DOPANO", If(chkPannos.Checked = True, "1", "0"))
        SetConfigSetting("DOASSET", If(chkAssets.Checked = True, "1", "0"))

        SetConfigSetting("LOCALPOTREEFOLDER", txtLocalPotree.Text)

        SetConfigSetting("proxyaddress", proxyAddress.Text)
        SetConfigSetting("proxyusername", proxyUserName.Text)
        SetConfigSetting("proxypassword", proxyPassword.Text)


        '------------------------------

    End Sub
    Private Sub frmOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        LoadConfigs()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        SaveConfig()
        Me.Close()
    End Sub

    Private Sub lnkConnTest_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkConnTest.LinkClicked
        ' Saving comes first because ConnectionTest reads the proxy settings from the config
        ' store, not from the text boxes.
        SaveConfig()

        ConnectionTest()
    End Sub

    ''' <summary>
    ''' As an Async Sub the caller does not wait for it, so every exception has to be caught inside.
    ''' </summary>
    Private Async Sub ConnectionTest()
        Dim url As String = ServerURL("https://portal.example/admin/hello.html")
        Try
            Using content As New MultipartFormDataContent
                ' This proxy-less client is used when the proxy address is empty; otherwise it is
                ' replaced by one built on the handler.
                Dim client As New HttpClient()
                'USE PROXY ONCE ON FOR CONNECTION TEST
                'https://stackoverflow.com/questions/21112352/httpclient-with-basic-authentication
                Dim proxyText As String = GetConfigSetting("proxyaddress")
                Dim handler As New HttpClientHandler()
                If proxyText <> "" Then
                    Dim proxObj = New WebProxy()
                    ' A malformed proxy address makes New Uri throw, and the Catch below shows the
                    ' error.
                    proxObj.Address = New Uri(proxyText)
                    proxObj.BypassProxyOnLocal = False
                    Dim userN = GetConfigSetting("proxyusername")
                    Dim pass = GetConfigSetting("proxypassword")
                    ' A non-empty user name uses explicit credentials; otherwise the current
                    ' user's default credentials are sent to the proxy.
                    If userN <> "" Then
                        proxObj.UseDefaultCredentials = False
                        proxObj.Credentials = New NetworkCredential(userN, pass)

                    Else
                        proxObj.UseDefaultCredentials = True

                    End If


                    handler.UseProxy = True
                    handler.Proxy = proxObj

                    client = New HttpClient(handler)
                End If
                'run one hello request
                Dim request = New HttpRequestMessage(HttpMethod.Get, url)
                Dim response = Await client.SendAsync(request)
                ' The status code is not checked, so an error page's body is displayed like a
                ' successful one.
                Dim pageContent = response.Content.ReadAsStringAsync().Result


                MessageBox.Show(pageContent)

            End Using
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
