Imports System.Reflection

''' <summary>
''' What the start script sets up, for one test: a clean settings file (restored afterwards), a
''' work folder typed Windows-style as the Parent Folder, the converter stand-ins beside the
''' program, ComSpec at stubs/cmd and "serverurl" at the store and portal stand-in.
''' </summary>
Public Class TestEnv
    Implements IDisposable

    Public ReadOnly sWork As String
    Public ReadOnly sParent As String
    Public ReadOnly sCompany As String = "acme" & Guid.NewGuid.ToString("N").Substring(0, 6)
    Private ReadOnly sSettings As String = GetMyDaldarixFolder() & "/settings.txt"
    Private ReadOnly sSavedSettings As String
    Private Shared sStore As String
    Private Shared pStub As Process
    Private Shared sStubURL As String

    Public Sub New()
        If IO.File.Exists(sSettings) Then sSavedSettings = IO.File.ReadAllText(sSettings)
        DeleteFile(sSettings)
        sWork = IO.Path.Combine(IO.Path.GetTempPath, "kmx" & Guid.NewGuid.ToString("N").Substring(0, 8))
        IO.Directory.CreateDirectory(sWork)
        sParent = sWork.Replace("/", "\")
        Dim sStubs As String = getAppPath()
        Do Until IO.Directory.Exists(sStubs & "/stubs/PotreeConverter")
            sStubs = IO.Path.GetDirectoryName(sStubs)
        Loop
        sStubs &= "/stubs"
        For Each sTool As String In {"PotreeConverter/PotreeConverter.exe", "ffmpeg/ffmpeg.exe"}
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(getAppPath() & "/" & sTool))
            IO.File.Copy(sStubs & "/" & sTool, getAppPath() & "/" & sTool, True)
        Next
        Environment.SetEnvironmentVariable("ComSpec", sStubs & "/cmd")
        SetConfigSetting("mxsynxroot", sParent)
        SetConfigSetting("mxsynxcompany", sCompany)
        SetConfigSetting("serverurl", StartStub())
    End Sub

    Private Shared Function StartStub() As String
        If pStub IsNot Nothing Then Return sStubURL
        Dim iPort As Integer = FreePort()
        sStore = IO.Path.Combine(IO.Path.GetTempPath, "kstore" & iPort)
        Dim pInfo As New ProcessStartInfo("mono", """" & getAppPath() & "/KStoreStub.exe"" " & iPort & " """ & sStore & """")
        pInfo.UseShellExecute = False
        pInfo.RedirectStandardOutput = True
        pStub = Process.Start(pInfo)
        ' The stand-in prints one line when it listens.
        pStub.StandardOutput.ReadLine()
        Task.Run(Sub() pStub.StandardOutput.ReadToEnd())
        sStubURL = "http://127.0.0.1:" & iPort
        Return sStubURL
    End Function

    Public Shared Function FreePort() As Integer
        Dim pPort As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        pPort.Start()
        FreePort = CType(pPort.LocalEndpoint, Net.IPEndPoint).Port
        pPort.Stop()
    End Function

    Public Shared Sub StopStub()
        If pStub IsNot Nothing Then pStub.Kill()
        pStub = Nothing
    End Sub

    ''' <summary>
    ''' A file as the stand-in stored it, by its path below the store's folder.
    ''' </summary>
    Public Function Stored(ByVal sKey As String) As String
        Return IO.Path.Combine(sStore, sKey.Replace("\", "/"))
    End Function

    Public Function Local(ByVal sRel As String) As String
        Return IO.Path.Combine(sWork, sRel.Replace("\", "/"))
    End Function

    Public Function MakeFile(ByVal sRel As String, Optional ByVal sText As String = "data") As String
        Dim sFile As String = Local(sRel)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sFile))
        IO.File.WriteAllText(sFile, sText)
        Return sFile
    End Function

    ''' <summary>
    ''' A JPG of that size, noisy so that it stays large when compressed.
    ''' </summary>
    Public Function MakeJPG(ByVal sRel As String, ByVal iWidth As Integer, ByVal iHeight As Integer) As String
        Dim sFile As String = MakeFile(sRel)
        Dim abPixels(iWidth * iHeight * 3 - 1) As Byte
        Call New Random(1).NextBytes(abPixels)
        Using pBitmap As New Bitmap(iWidth, iHeight, Imaging.PixelFormat.Format24bppRgb)
            Dim pData As Imaging.BitmapData = pBitmap.LockBits(New Rectangle(0, 0, iWidth, iHeight), Imaging.ImageLockMode.WriteOnly, pBitmap.PixelFormat)
            For y As Integer = 0 To iHeight - 1
                Runtime.InteropServices.Marshal.Copy(abPixels, y * iWidth * 3, pData.Scan0 + y * pData.Stride, iWidth * 3)
            Next
            pBitmap.UnlockBits(pData)
            pBitmap.Save(sFile, Imaging.ImageFormat.Jpeg)
        End Using
        Return sFile
    End Function

    Public Shared Function Ctl(Of T As Control)(ByVal pForm As Form, ByVal sName As String) As T
        Return CType(pForm.Controls.Find(sName, True)(0), T)
    End Function

    ''' <summary>
    ''' Runs a form's private handler, as a click on its control would.
    ''' </summary>
    Public Shared Sub Click(ByVal pForm As Object, ByVal sHandler As String)
        pForm.GetType.GetMethod(sHandler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(pForm, New Object() {Nothing, Nothing})
    End Sub

    ''' <summary>
    ''' Runs pRun and hands each dialog that opens meanwhile to the next of pActs, as a user
    ''' answering it would.
    ''' </summary>
    Public Shared Sub Dialogs(ByVal pRun As Action, ByVal ParamArray pActs() As Action(Of Form))
        Dim pSeen As New List(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim iNext As Integer = 0
        Dim pTimer As New Timer With {.Interval = 50}
        AddHandler pTimer.Tick, Sub()
                                    For Each pDialog As Form In Application.OpenForms.Cast(Of Form).ToList
                                        If iNext >= pActs.Length OrElse Not pDialog.Visible OrElse pSeen.Contains(pDialog) Then Continue For
                                        pSeen.Add(pDialog)
                                        Dim pAct As Action(Of Form) = pActs(iNext)
                                        iNext += 1
                                        pDialog.BeginInvoke(Sub() pAct(pDialog))
                                    Next
                                End Sub
        pTimer.Start()
        Try
            pRun()
        Finally
            pTimer.Dispose()
        End Try
    End Sub

    Public Shared Function Reply(ByVal sText As String) As Action(Of Form)
        Return Sub(pDialog)
                   pDialog.Controls.OfType(Of TextBox).First.Text = sText
                   pDialog.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
               End Sub
    End Function

    Public Shared Function ReadMessage(ByVal pMessages As List(Of String)) As Action(Of Form)
        Return Sub(pDialog)
                   pMessages.Add(CStr(pDialog.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(pDialog)))
                   pDialog.Close()
               End Sub
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        DeleteFile(sSettings)
        If sSavedSettings IsNot Nothing Then IO.File.WriteAllText(sSettings, sSavedSettings)
        IO.Directory.Delete(sWork, True)
        If IO.Directory.Exists("/TMXArchive" & sWork) Then IO.Directory.Delete("/TMXArchive" & sWork, True)
    End Sub
End Class

''' <summary>
''' Stops the store stand-in once the tests that use it are done; the test host is ended too
''' abruptly for an exit handler.
''' </summary>
Public Class StubFixture
    Implements IDisposable
    Public Sub Dispose() Implements IDisposable.Dispose
        TestEnv.StopStub()
    End Sub
End Class

<CollectionDefinition("Stub")>
Public Class StubCollection
    Implements ICollectionFixture(Of StubFixture)
End Class
