' Watches a root folder with one company subfolder, counts the work waiting in its subfolders, and
' runs upload and conversion jobs from link clicks or from a timer. Imagery runs shrink large JPGs
' and upload every file with its run-folder name. CSVs in those runs are first converted to JFL
' and enriched with road fields from a network file. LAS clouds go through a generated batch file
' to viewer folders under Potree, those folders are zipped into numbered parts, and the parts are
' uploaded. Each job starts with EnableUI(False), which clears _bAbort, and ends with
' EnableUI(True), which recounts. Each loop checks _bAbort after its current item. The Refresh*
' methods set _iNextOp, which the timer uses to pick the next job.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports Ionic.Zip


Public Class Form1
    ''' <summary>
    ''' Set only by the abort link and cleared by EnableUI(False); loops read it after finishing an
    ''' item, so the item in progress is always completed.
    ''' </summary>
    Private _bAbort As Boolean = False
    ''' <summary>
    ''' True when the application path contains "\Debug"; sources are then kept after upload,
    ''' conversion or zipping, and each cloud conversion asks for confirmation first.
    ''' </summary>
    Private _bIsDebugging As Boolean = False
    ''' <summary>
    ''' Next job for the timer: 1 imagery, 2 cloud conversion, 3 zip upload, 4 videos, 10 plain
    ''' files. The timer acts only on 1, 2 and 3. Some Refresh methods set it only while it is still
    ''' 0, others always, so refresh order decides the winner.
    ''' </summary>
    Private _iNextOp As Integer
    ''' <summary>
    ''' This and the flags below are read from config in LoadConfigs; each is True only when its
    ''' setting is exactly "1".
    ''' </summary>
    Private _bAdvanced As Boolean = False
    Private _bLASsync As Boolean = False
    Private _bColorLas As Boolean = False
    Private _bAVIsync As Boolean = False
    Private _bTIFsync As Boolean = False
    Private _bElevLas As Boolean = False


    ''' <summary>
    ''' Shows the message on the status label and writes it to the log. If either step throws, the
    ''' temp folder is created so later calls can succeed, but this message is dropped.
    ''' </summary>
    Private Sub AddLogEntry(sMsg As String)
        Try
            lblFunction.Text = sMsg
            logtofile(sMsg)
        Catch
            IO.Directory.CreateDirectory(GetTempFolder)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first codec whose FormatID equals the format's Guid, or Nothing when none match.
    ''' </summary>
    Private Function GetEncoder(ByVal format As ImageFormat) As Imaging.ImageCodecInfo

        Dim codecs As Imaging.ImageCodecInfo() = Imaging.ImageCodecInfo.GetImageDecoders()

        Dim codec As Imaging.ImageCodecInfo
        For Each codec In codecs
            If codec.FormatID = format.Guid Then
                Return codec
            End If
        Next
        Return Nothing

    End Function

    ''' <summary>
    ''' Writes a copy of sSource scaled by dRatio to sTarget as a JPEG at quality 90. Returns True
    ''' only if the target exists afterwards. The target is deleted first so that a stale file
    ''' cannot pass that final check.
    ''' </summary>
    Private Function ResampleJPG(ByVal sSource As String, sTarget As String, ByVal dRatio As Double) As Boolean
        If Not IO.File.Exists(sSource) Then Return False
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sTarget))

        DeleteFile(sTarget)
        Dim myBitmap1 As Bitmap
        ' An image that can't be read gives False, so the caller keeps the source.
        Try
            myBitmap1 = New Bitmap(IO.Path.GetFullPath(sSource))
        Catch
            Return False
        End Try
        ' Both sides are scaled and rounded by CInt. For example, with ratio 0.5 a 4000x3000 image
        ' becomes 2000x1500, and a width of 4001 gives 2000.5, which rounds to even, 2000.
        Dim newBitmap As New Bitmap(myBitmap1, New Size(CInt(myBitmap1.Width * dRatio), CInt(myBitmap1.Height * dRatio)))

        Dim myEncoder As Imaging.ImageCodecInfo = GetEncoder(ImageFormat.Jpeg)
        Dim myEncoderParameters As Imaging.EncoderParameters = New EncoderParameters(1)
        Dim myEncoderParameter As Imaging.EncoderParameter = New EncoderParameter(Imaging.Encoder.Quality, 90L)
        myEncoderParameters.Param(0) = myEncoderParameter
        newBitmap.Save(IO.Path.GetFullPath(sTarget), myEncoder, myEncoderParameters)
        ' Disposing both bitmaps releases the lock on the source file, so the caller can delete or
        ' rename it right after this returns.
        newBitmap.Dispose()
        myBitmap1.Dispose()
        newBitmap = Nothing
        myBitmap1 = Nothing
        If Not IO.File.Exists(sTarget) Then Return False
        GC.Collect()
        Return True
    End Function

    ''' <summary>
    ''' Sends a file as base64 text inside a multipart form and treats the upload as done only when
    ''' the reply body contains the literal "success":"true". Any other reply is logged as a
    ''' failure. An exception is logged and also shown on the status label.
    ''' </summary>
    Private Function UploadToKstore(sTile As String, sCompany As String, bIncludeSubFolder As Boolean) As Boolean
        Try
            Dim sURL As String = ServerURL("https://kstore.example/admin/asset/UploadImage/")
            Dim sFileName As String = IO.Path.GetFileName(sTile)
            ' Name of the file's parent folder. With bIncludeSubFolder set, a file at
            ' ...\Imagery\Run1\a.jpg is keyed as "Run1\a.jpg".
            Dim sTileSub As String = IO.Path.GetFileName(IO.Path.GetDirectoryName(sTile))


            Dim byteTile = IO.File.ReadAllBytes(sTile)
            Dim key = ""
            If bIncludeSubFolder Then
                key = sTileSub & "\" & sFileName
            Else
                key = sFileName
            End If
            ' Degree signs in the key become hyphens, so "51°N.jpg" is sent as "51-N.jpg".
            key = key.Replace("°", "-")

            Using content As New System.Net.Http.MultipartFormDataContent()

                Dim values = {
                                New KeyValuePair(Of String, String)("company", sCompany),
                                New KeyValuePair(Of String, String)("msgId", Guid.NewGuid().ToString),
                                New KeyValuePair(Of String, String)("fileName", key),
                                New KeyValuePair(Of String, String)("filesize", byteTile.Length.ToString),
                                New KeyValuePair(Of String, String)("file", Convert.ToBase64String(byteTile))
                            }
                For Each nextValue In values
                    content.Add(New System.Net.Http.StringContent(nextValue.Value), nextValue.Key)
                Next
                Dim client As System.Net.Http.HttpClient = New System.Net.Http.HttpClient()

                ' Reading .Result blocks the calling thread, here the UI thread, until the server
                ' replies.
                Dim responseMessage As Net.Http.HttpResponseMessage = client.PostAsync(New Uri(sURL), content).Result
                Dim taskAPI = responseMessage.Content.ReadAsStringAsync()
                If taskAPI.Result.Contains("""success"":""true""") Then
                    Return True
                End If
            End Using
            AddLogEntry("Fail UploadToKstore")
            Return False
        Catch ex As Exception
            AddLogEntry("Err UploadToKstore:" & ex.Message)
            lblFunction.Text = "Err UP"
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Uploads one file keyed by its path relative to txtFolder.Text. Failures and exceptions are
    ''' logged and give False.
    ''' </summary>
    Private Function DeepUploadToKstore(sFile As String) As Boolean
        Try

            Dim sURL As String = ServerURL("https://kstore.example/admin/asset/UploadImage/")
            Dim sFileName As String = IO.Path.GetFileName(sFile)


            ' Requires sFile to start with txtFolder.Text plus one separator. With folder "C:\exp"
            ' and file "C:\exp\acme\a\b.tif", the key is "acme\a\b.tif". A shorter path throws
            ' here and the catch turns it into False.
            Dim sThisFileRelative As String = sFile.Substring(txtFolder.Text.Length + 1)

            Dim byteTile = IO.File.ReadAllBytes(sFile)
            Dim key = sThisFileRelative

            Using content As New System.Net.Http.MultipartFormDataContent()

                Dim values = {
                                New KeyValuePair(Of String, String)("company", "..\resilio2"),
                                New KeyValuePair(Of String, String)("msgId", "121212"),
                                New KeyValuePair(Of String, String)("fileName", key),
                                New KeyValuePair(Of String, String)("filesize", byteTile.Length.ToString),
                                New KeyValuePair(Of String, String)("file", Convert.ToBase64String(byteTile))
                            }
                For Each nextValue In values
                    content.Add(New System.Net.Http.StringContent(nextValue.Value), nextValue.Key)
                Next
                Dim client As System.Net.Http.HttpClient = New System.Net.Http.HttpClient()

                Dim responseMessage As Net.Http.HttpResponseMessage = client.PostAsync(New Uri(sURL), content).Result
                Dim taskAPI = responseMessage.Content.ReadAsStringAsync()
                If taskAPI.Result.Contains("""success"":""true""") Then
                    Return True
                Else
                    AddLogEntry("Fail DeepUploadToKstore:" & sFileName)
                End If
            End Using
        Catch ex As Exception
            AddLogEntry("Err DeepUploadToKstore:" & IO.Path.GetFileName(sFile) & ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Uploads like UploadToKstore but adds a fileLocation field and can route through a proxy from
    ''' config. The file is read before the Try block, so a missing file throws to the caller. An
    ''' exception is logged and the function falls through to End Function, which returns the
    ''' default False.
    ''' </summary>
    Private Function UploadToKPortal(sFile As String, sCompany As String, sPortalFolder As String) As Boolean
        Dim sURL As String = ServerURL("https://kportal.example/development-mvclocation/tracker/UploadImage/")
        Dim sFileName As String = IO.Path.GetFileName(sFile)

        Dim byteTile = IO.File.ReadAllBytes(sFile)
        Dim key = sFileName
        Try

            Using content As New System.Net.Http.MultipartFormDataContent()

                Dim values = {
                                New KeyValuePair(Of String, String)("company", sCompany),
                                New KeyValuePair(Of String, String)("msgId", "121212"),
                                New KeyValuePair(Of String, String)("fileName", key),
                                New KeyValuePair(Of String, String)("filesize", byteTile.Length.ToString),
                                New KeyValuePair(Of String, String)("file", Convert.ToBase64String(byteTile)),
                                New KeyValuePair(Of String, String)("fileLocation", sPortalFolder)
                            }
                For Each nextValue In values
                    content.Add(New System.Net.Http.StringContent(nextValue.Value), nextValue.Key)
                Next

                ' Used as is when no proxy address is configured; otherwise it is replaced below
                ' by a client built on the proxy handler.
                Dim client As New System.Net.Http.HttpClient()
                Dim proxyaddr As String = GetConfigSetting("proxyaddress")
                Dim clientHandler As New System.Net.Http.HttpClientHandler()
                If proxyaddr <> "" Then
                    Dim PROXY_INFO As New Net.WebProxy()
                    PROXY_INFO.Address = New Uri(proxyaddr)
                    PROXY_INFO.BypassProxyOnLocal = False

                    Dim username As String = GetConfigSetting("proxyusername")
                    Dim password As String = GetConfigSetting("proxypassword")
                    ' A proxy username switches to explicit credentials; without one, the default
                    ' network credentials are sent to the proxy.
                    If username <> "" Then
                        PROXY_INFO.UseDefaultCredentials = False
                        PROXY_INFO.Credentials = New System.Net.NetworkCredential(username, password)
                    Else
                        PROXY_INFO.UseDefaultCredentials = True
                    End If
                    clientHandler.UseProxy = True
                    clientHandler.Proxy = PROXY_INFO
                    client = New Net.Http.HttpClient(clientHandler)
                End If
                Dim responseMessage As Net.Http.HttpResponseMessage = client.PostAsync(New Uri(sURL), content).Result
                Dim taskAPI = responseMessage.Content.ReadAsStringAsync()
                If taskAPI.Result.Contains("""success"":""true""") Then
                    Return True
                End If
            End Using
            Return False
        Catch ex As Exception
            AddLogEntry("Err UploadToKPortal:" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Converts a CSV to a JFL beside it and returns the JFL path, or "" when the converter wrote
    ''' nothing. sCSV is ByRef because the CSV may be renamed.
    ''' </summary>
    Private Function ConvertMXToJFL(ByRef sCSV As String, sCompany As String) As String
        Dim sFolder As String = IO.Path.GetDirectoryName(sCSV)
        Dim sJFL As String = IO.Path.ChangeExtension(sCSV, ".JFL")
        ' A CSV whose name contains "panorama" or starts with "import_locations" is renamed after
        ' its folder. For example, C:\r\Run7\panorama.csv becomes C:\r\Run7\Run7.CSV, and the
        ' output becomes Run7.JFL.
        If IO.Path.GetFileName(sCSV).ToLower.Contains("panorama") Or IO.Path.GetFileName(sCSV).ToLower.StartsWith("import_locations") Then
            Dim sOldCSV As String = sCSV
            sCSV = sFolder & "\" & IO.Path.GetFileName(sFolder) & ".CSV"
            RenameFile(sOldCSV, sCSV)
            sJFL = sFolder & "\" & IO.Path.GetFileName(sFolder) & ".JFL"
        End If
        Dim pConverter As New JFLtoASCII
        pConverter.ConvertMX7toJFL(sCSV, sJFL, "MXDriver," + sCompany, False)
        If Not IO.File.Exists(sJFL) Then Return ""
        Return sJFL
    End Function

    ''' <summary>
    ''' Collects files from the direct subfolders only; files in the parent itself and in deeper
    ''' levels are skipped. sWild1 matches are appended and sWild2 matches are inserted at the
    ''' front, so all sWild2 files come before any sWild1 file. iFolderCount is left unchanged when
    ''' the parent is missing.
    ''' </summary>
    Private Function GetSubFolderFileList(sParentFolder As String, sWild1 As String, sWild2 As String, ByRef iFolderCount As Integer) As List(Of String)
        Dim pAll As List(Of String) = New List(Of String)
        If Not IO.Directory.Exists(sParentFolder) Then Return pAll
        Dim sFolders() As String = IO.Directory.GetDirectories(sParentFolder)
        For Each sFolder As String In sFolders
            If sWild1 <> "" Then
                Dim pFiles As String() = IO.Directory.GetFiles(sFolder, sWild1)
                For Each sFile As String In pFiles
                    pAll.Add(sFile)
                Next
            End If
            If sWild2 <> "" Then
                Dim pFiles As String() = IO.Directory.GetFiles(sFolder, sWild2)
                For Each sFile As String In pFiles
                    ' Inserting at index 0 also reverses the order in which the sWild2 files were
                    ' found.
                    pAll.Insert(0, sFile)
                Next
            End If
        Next
        iFolderCount = sFolders.Length
        Return pAll
    End Function

    ''' <summary>
    ''' Recursive, depth first: each subfolder's files are added before the parent's own files.
    ''' iFolderCount grows by one for every descendant folder, so the caller must start it at 0.
    ''' Results accumulate in the caller's pAll, and a missing folder leaves it untouched.
    ''' </summary>
    Private Sub GetAllFolderFileList(sParentFolder As String, sWild1 As String, ByRef iFolderCount As Integer, pAll As List(Of String))
        If Not IO.Directory.Exists(sParentFolder) Then Return
        Dim sFolders() As String = IO.Directory.GetDirectories(sParentFolder)
        For Each sFolder As String In sFolders
            GetAllFolderFileList(sFolder, sWild1, iFolderCount, pAll)
            iFolderCount += 1
        Next
        Dim pFiles As String() = IO.Directory.GetFiles(sParentFolder, sWild1)
        For Each sFile As String In pFiles
            pAll.Add(sFile)
        Next
    End Sub

    ''' <summary>
    ''' Returns the network line whose polyline passes closest to the point in sMXGeom, or "" if
    ''' none qualifies. Lines without _GEOM are skipped. A road is tried only when the point lies in
    ''' its bounding box widened by dRoadDist. For example, offsets of 3.2 and -1.5 pick the second
    ''' road, since 1.5 is smaller.
    ''' </summary>
    Private Function FindBestRoadMatch(sMXGeom As String, sSourceRoads As String()) As String
        Dim sBestRoadMatch As String = ""
        Dim MxPT As New Point3D(sMXGeom)
        ' Margin added on each side of a road's box, in the same units as the coordinates.
        Dim dRoadDist As Double = 10.0
        ' Only roads whose absolute offset is below 100 can match. A tie keeps the earlier road
        ' because the test is strict.
        Dim dBestRoadDist As Double = 100.0

        For Each sRoad As String In sSourceRoads
            Dim sGeom As String = ExtractJSONfield("_GEOM", sRoad)
            If sGeom = "" Then Continue For
            Dim pSourcePTS As New List(Of Point3D)
            WKTtoPTS(sGeom, pSourcePTS)
            Dim pSourceExt As dRECT3d = GetNodeListRectangle(pSourcePTS)
            pSourceExt.pLL.X -= dRoadDist
            pSourceExt.pLL.Y -= dRoadDist
            pSourceExt.pUR.X += dRoadDist
            pSourceExt.pUR.Y += dRoadDist
            ' This cheap box test is done before the projection, so roads far from the point cost
            ' no chainage calculation.
            If is_between(MxPT, pSourceExt.pLL, pSourceExt.pUR) Then
                Dim dRoadChainage As Double = -9999.0
                Dim dRoadOffset As Double = 9999.0
                If CalcChainageDownLine(pSourcePTS, MxPT, dRoadChainage, dRoadOffset) Then
                    ' The chainage must lie between 0 and the road's total length; otherwise the
                    ' road is passed over.
                    If dRoadChainage >= 0 And dRoadChainage <= CalcTotalLength(pSourcePTS, False) Then
                        If Math.Abs(dRoadOffset) < dBestRoadDist Then
                            dBestRoadDist = Math.Abs(dRoadOffset)
                            sBestRoadMatch = sRoad
                        End If
                    End If
                End If
            End If
        Next
        Return sBestRoadMatch
    End Function

    ''' <summary>
    ''' Rewrites the pano JFL in place. Each line with a _GEOM gets MXWard, MXRoadName, MXUSRN and
    ''' CloudID copied from the nearest network road, read through the field names passed in. Lines
    ''' without geometry or without a match are written back unchanged. Returns -1 when either file
    ''' is missing, otherwise 1.
    ''' </summary>
    Private Function IntegrateClosestRoadName(sPanoFullJFL As String, sSourceFullJFL As String, sWardName As String, sRoadName As String, sRoadUSRN As String, sCloudID As String) As Integer
        'find closest source road and read rd name
        If Not IO.File.Exists(sPanoFullJFL) Then Return -1
        If Not IO.File.Exists(sSourceFullJFL) Then Return -1
        Dim jflArr() As String = IO.File.ReadAllLines(sPanoFullJFL)
        Dim jflArrSrc() As String = IO.File.ReadAllLines(sSourceFullJFL)
        ' Both files are read fully above before this writer opens, because opening it truncates
        ' the pano file.
        Dim pSw As New System.IO.StreamWriter(sPanoFullJFL)
        For Each sLine As String In jflArr
            Dim sMXGEOM As String = ExtractJSONfield("_GEOM", sLine)
            If sMXGEOM <> "" Then
                Dim sClosestRoad As String = FindBestRoadMatch(sMXGEOM, jflArrSrc)
                If sClosestRoad <> "" Then
                    Dim sWard As String = ExtractJSONfield(sWardName, sClosestRoad)
                    Dim sNetRoadName As String = ExtractJSONfield(sRoadName, sClosestRoad)
                    Dim sRoadGUID As String = ExtractJSONfield(sRoadUSRN, sClosestRoad)
                    Dim sLineCloudID As String = ExtractJSONfield(sCloudID, sClosestRoad)
                    ' A road without a cloud id gets "-1".
                    If sLineCloudID = "" Then sLineCloudID = "-1"
                    sLine = ReplaceJSONfield("MXWard", sWard, sLine)
                    sLine = ReplaceJSONfield("MXRoadName", sNetRoadName, sLine)
                    sLine = ReplaceJSONfield("MXUSRN", sRoadGUID, sLine)
                    sLine = ReplaceJSONfield("CloudID", sLineCloudID, sLine)
                End If
            End If
            pSw.WriteLine(sLine)
        Next
        pSw.Close()

        Return 1
    End Function

    ''' <summary>
    ''' Sets CloudID on every line that has a _GEOM to the file name without its extension; Run7.JFL
    ''' gives "Run7". The file is read into memory before the writer truncates it.
    ''' </summary>
    Private Function IntegrateNameAsCloudID(sPanoFullJFL As String) As Integer
        If Not IO.File.Exists(sPanoFullJFL) Then Return -1
        Dim sCloudID As String = IO.Path.GetFileNameWithoutExtension(sPanoFullJFL)
        Dim jflArr() As String = IO.File.ReadAllLines(sPanoFullJFL)
        Dim pSw As New System.IO.StreamWriter(sPanoFullJFL)
        For Each sLine As String In jflArr
            Dim sMXGEOM As String = ExtractJSONfield("_GEOM", sLine)
            If sMXGEOM <> "" Then
                sLine = ReplaceJSONfield("CloudID", sCloudID, sLine)
            End If
            pSw.WriteLine(sLine)
        Next
        pSw.Close()
        Return 1
    End Function


    ''' <summary>
    ''' Uses network.JFL from sFolder when it exists, matching each line to a road through fixed
    ''' field names. Otherwise it falls back to the file name as CloudID. An empty sPanoJFL, as
    ''' returned by a failed conversion, fails the Exists test and gives False.
    ''' </summary>
    Private Function IntegrateNetworkRoadNames(sPanoJFL As String, sFolder As String) As Boolean
        Dim sNetwork As String = sFolder & "\network.JFL"
        Dim sWardName As String = "WARD"
        Dim sRoadName As String = "ROAD_NAME"
        Dim sRoadUSRN As String = "USRN"
        Dim sCloudID As String = "CLOUDID"
        Dim iResult As Integer = 0
        If Not IO.File.Exists(sPanoJFL) Then Return False
        If IO.File.Exists(sNetwork) Then
            iResult = IntegrateClosestRoadName(sPanoJFL, sNetwork, sWardName, sRoadName, sRoadUSRN, sCloudID)
            If iResult <= 0 Then Return False
        Else
            iResult = IntegrateNameAsCloudID(sPanoJFL)
            If iResult <= 0 Then Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Handles every JPG and CSV one level under sFolder, with the CSVs first. Each CSV whose path
    ''' does not contain "trajectory" is converted and enriched against network.JFL in sFolder
    ''' itself. JPGs are cleaned and shown in the preview. Every file is then uploaded under company
    ''' plus suffix, so "acme" with "-mx" gives "acme-mx", and deleted on success unless debugging.
    ''' </summary>
    Private Sub ProcessImageryFolder(sCompany As String, sFolder As String, sSuffix As String)
        Dim iFolderCount As Integer = 0
        If Not IO.Directory.Exists(sFolder) Then Return
        Dim pFiles As List(Of String) = GetSubFolderFileList(sFolder, "*.JPG", "*.CSV", iFolderCount)
        progressFileList.Maximum = pFiles.Count
        progressFileList.Value = 0
        For Each sFile As String In pFiles
            Dim sPanoJFL As String = ""
            progressFileList.Value += 1
            If IO.Path.GetExtension(sFile).ToUpper = ".CSV" And Not sFile.ToLower.Contains("trajectory") Then
                sPanoJFL = ConvertMXToJFL(sFile, sCompany)
                IntegrateNetworkRoadNames(sPanoJFL, sFolder)
            Else
                If IO.Path.GetExtension(sFile).ToUpper = ".JPG" Then
                    Dim iSize As Long = GetFileLength(sFile)
                    ' Empty JPGs are deleted and skipped, so they are never uploaded.
                    If iSize = 0 Then
                        DeleteFile(sFile)
                        Continue For
                    End If
                    ' Files over 1,000,000 bytes are halved in each dimension. For example, a
                    ' 2,400,000-byte file is resampled, while a 900,000-byte file is left as is.
                    If iSize > 1000000 Then
                        ' The original is moved aside first so the resampled copy can take its
                        ' name. If resampling fails, the move is undone and the full-size file is
                        ' uploaded.
                        Dim sTmpFile As String = IO.Path.ChangeExtension(sFile, ".TMP")
                        RenameFile(sFile, sTmpFile)
                        If ResampleJPG(sTmpFile, sFile, 0.5) Then
                            DeleteFile(sTmpFile)
                        Else
                            RenameFile(sTmpFile, sFile)
                        End If
                    End If
                    ' The preview is loaded without locking the file, so the upload and delete
                    ' below can still use it.
                    Me.picPreview.Image = LoadImageFromFileNoLocking(sFile)
                End If
            End If
            If UploadToKstore(sFile, sCompany & sSuffix, True) Then
                If Not _bIsDebugging Then DeleteFile(sFile)
            End If
            sPanoJFL = ""
            If sPanoJFL <> "" Then
                If IO.File.Exists(sPanoJFL) Then
                    Dim sKPortalFolder = "\MasterConsoleData\MxDots DaldaRix\TransferQueue\inbox"
                    If UploadToKPortal(sPanoJFL, sCompany, sKPortalFolder) Then
                        If Not _bIsDebugging Then DeleteFile(sPanoJFL)
                    End If
                End If
            End If


            ' Remaining count is Maximum minus Value; 40 files after 3 steps shows "37 images".
            Me.lblCount.Text = CStr(progressFileList.Maximum - progressFileList.Value) + " images"
            pauseForMilliSecs(100)
            If _bAbort Then
                Exit For
            End If
        Next
        picPreview.Image = Nothing
    End Sub

    ''' <summary>
    ''' Uploads each listed file with DeepUploadToKstore and deletes it on success unless debugging.
    ''' sRoot is only checked for existence; upload keys are always relative to txtFolder.Text, so
    ''' AerialWMS files are keyed as "company\AerialWMS\...".
    ''' </summary>
    Private Sub ProcessSimpleFileList(sRoot As String, sFiles As List(Of String))
        If Not IO.Directory.Exists(sRoot) Then Return
        progressFileList.Maximum = sFiles.Count
        progressFileList.Value = 0
        For Each sFile As String In sFiles
            progressFileList.Value += 1
            lblProcessingFile.Text = sFile
            If DeepUploadToKstore(sFile) Then
                If Not _bIsDebugging Then DeleteFile(sFile)
            End If
            Me.lblSimpleFileCount.Text = CStr(progressFileList.Maximum - progressFileList.Value) + " files"
            pauseForMilliSecs(100)
            If _bAbort Then
                Exit For
            End If
        Next
        picPreview.Image = Nothing
    End Sub

    ''' <summary>
    ''' Uploads only the top-level ZIPs under company plus "-pc", keyed by file name alone, and
    ''' deletes each one on success unless debugging.
    ''' </summary>
    Private Sub TransferPotreeZipFiles(sCompany As String, sFolder As String)
        If Not IO.Directory.Exists(sFolder) Then Return
        Dim asZips() As String = IO.Directory.GetFiles(sFolder, "*.ZIP")
        progressFileList.Maximum = asZips.Length
        progressFileList.Value = 0
        For Each sZip As String In asZips
            If UploadToKstore(sZip, sCompany & "-pc", False) Then
                If Not _bIsDebugging Then DeleteFile(sZip)
            End If
            progressFileList.Value += 1
            Me.lblPotreeZips.Text = CStr(progressFileList.Maximum - progressFileList.Value) + " processed clouds"
            pauseForMilliSecs(100)
            If _bAbort Then Return

        Next
    End Sub

    ''' <summary>
    ''' The pattern "*.la?" takes any extension of ".la" plus one character, such as .las and .laz.
    ''' Each file is converted in turn.
    ''' </summary>
    Private Sub ProcessLASFolder(sCompany As String, sFolder As String, bAsColor As Boolean, bAsElev As Boolean)
        If Not IO.Directory.Exists(sFolder) Then Return
        Dim asLASs() As String = IO.Directory.GetFiles(sFolder, "*.la?")
        progressFileList.Maximum = asLASs.Length
        progressFileList.Value = 0
        For Each sLAS As String In asLASs
            progressFileList.Value += 1
            ConvertSingleLAS(sLAS, bAsColor, bAsElev)
            Me.lblLAScount.Text = CStr(progressFileList.Maximum - progressFileList.Value) + " clouds"
            pauseForMilliSecs(100)
            If _bAbort Then Return

        Next
    End Sub

    ''' <summary>
    ''' Zips each direct subfolder and removes it, unless debugging, once at least one part was
    ''' written. ZipPotreeFolder names the parts Name~000.ZIP and so on next to the folder, and
    ''' TransferPotreeZipFiles later picks them up with "*.ZIP".
    ''' </summary>
    Private Sub ProcessPotreeFolder(sCompany As String, sFolder As String)
        If Not IO.Directory.Exists(sFolder) Then Return
        Dim asPotrees() As String = IO.Directory.GetDirectories(sFolder)
        progressFileList.Maximum = asPotrees.Length
        progressFileList.Value = 0
        For Each sPotree As String In asPotrees
            ' Set before Value is incremented, so the count includes the folder about to be
            ' zipped.
            Me.lblLAScount.Text = CStr(progressFileList.Maximum - progressFileList.Value) + " clouds to zip"
            progressFileList.Value += 1
            Dim sZipName As String = sPotree & ".ZIP"
            If ZipPotreeFolder(sPotree, sZipName) Then
                If Not _bIsDebugging Then PruneFolder(sPotree)
            End If
            pauseForMilliSecs(100)
            If _bAbort Then Return
        Next
    End Sub

    ''' <summary>
    ''' Imagery job: root\company\Imagery, uploaded under the company plus "-mx".
    ''' </summary>
    Private Sub lnkStart_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkStart.LinkClicked
        EnableUI(False)
        lblFunction.Text = "Uploading imagery..."
        pauseForMilliSecs(100)
        Dim sFolder As String = txtFolder.Text & "\" & txtCompany.Text & "\Imagery"
        ProcessImageryFolder(txtCompany.Text, sFolder, "-mx")
        EnableUI(True)
    End Sub

    ''' <summary>
    ''' Called on form closing, so folder and company persist between runs.
    ''' </summary>
    Private Sub SaveConfigs()
        SetConfigSetting("mxsynxroot", txtFolder.Text)
        SetConfigSetting("mxsynxcompany", txtCompany.Text)
    End Sub

    ''' <summary>
    ''' Both panels stay hidden until UpdateAdvancedUI shows one of them. Empty folder and company
    ''' settings fall back to fixed defaults.
    ''' </summary>
    Private Sub LoadConfigs()
        PanelAdvanced.Visible = False
        PanelSimple.Visible = False
        txtFolder.Text = GetConfigSetting("mxsynxroot")
        txtCompany.Text = GetConfigSetting("mxsynxcompany")
        If GetConfigSetting("mxadvancedmode") = "1" Then _bAdvanced = True Else _bAdvanced = False
        If GetConfigSetting("COLORLAS") = "1" Then _bColorLas = True Else _bColorLas = False
        If GetConfigSetting("ELEVLAS") = "1" Then _bElevLas = True Else _bElevLas = False
        If GetConfigSetting("DOLAS") = "1" Then _bLASsync = True Else _bLASsync = False
        If GetConfigSetting("mxavisync") = "1" Then _bAVIsync = True Else _bAVIsync = False
        If GetConfigSetting("tifsync") = "1" Then _bTIFsync = True Else _bTIFsync = False

        ' Setting these texts raises TextChanged. Form1_Load disables the boxes first, so the
        ' handlers return without recounting.
        If txtFolder.Text = "" Then txtFolder.Text = "c:\my mx exports"
        If txtCompany.Text = "" Then txtCompany.Text = "mycompany"
        If getAppPath.Contains("\Debug") Then _bIsDebugging = True

    End Sub


    ''' <summary>
    ''' The boxes stay disabled while settings load, so their TextChanged handlers skip the recount.
    ''' Counting then happens once, after both are enabled again.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtCompany.Enabled = False
        txtFolder.Enabled = False
        LoadConfigs()
        ' Both panels share the same top position, so whichever is visible sits in the same place.
        PanelSimple.Top = PanelAdvanced.Top
        UpdateAdvancedUI(_bAdvanced)
        txtCompany.Enabled = True
        txtFolder.Enabled = True
        RefreshAllCounts()
    End Sub

    ''' <summary>
    ''' Only raises the flag; the running loop stops after its current item.
    ''' </summary>
    Private Sub lnkAbort_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkAbort.LinkClicked
        lnkAbort.Text = "Aborted"
        _bAbort = True
    End Sub

    ''' <summary>
    ''' Adds all files under the folder, deepest subfolders first, with no existence check on the
    ''' starting folder.
    ''' </summary>
    Private Sub GetAllSubFiles(sSourceFolder As String, sAllFiles As List(Of String))
        Dim sSubs() As String = IO.Directory.GetDirectories(sSourceFolder)
        For Each sSub As String In sSubs
            GetAllSubFiles(sSub, sAllFiles)
        Next
        Dim sFiles As String() = IO.Directory.GetFiles(sSourceFolder, "*.*")
        For Each sFile As String In sFiles
            sAllFiles.Add(sFile)
        Next
    End Sub

    ''' <summary>
    ''' Zips the folder's whole tree into numbered parts next to sTargetZipFile. A new part starts
    ''' when the current one already holds more than 200 files, so a part holds up to 201. For
    ''' example, 450 files give ~000 with 201, ~001 with 201 and ~002 with 48. Returns False only
    ''' when the folder had no files.
    ''' </summary>
    Private Function ZipPotreeFolder(sSourceFolder As String, sTargetZipFile As String) As Boolean
        Dim sAllFiles As New List(Of String)
        GetAllSubFiles(sSourceFolder, sAllFiles)

        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sTargetZipFile))
        Dim bNewZipRequired As Boolean = True
        Dim pZ As ZipFile = Nothing
        Dim bIsZipFile As Boolean = False
        Dim iFiles As Integer = 0
        Dim iFilePart As Integer = 0
        For Each sFile As String In sAllFiles
            bNewZipRequired = False
            If Not bIsZipFile Or iFiles > 200 Then bNewZipRequired = True
            If bNewZipRequired Then
                If bIsZipFile Then
                    pZ.Save()
                    bIsZipFile = False
                    pZ = Nothing
                End If
                Dim sNewZipPart As String = IO.Path.GetDirectoryName(sTargetZipFile) & "\" & IO.Path.GetFileNameWithoutExtension(sTargetZipFile) & "~" & iFilePart.ToString("000") & ".ZIP"
                ' Any part left from an earlier run is deleted, so old entries are not carried
                ' into the new archive.
                DeleteFile(sNewZipPart)
                pZ = New ZipFile(sNewZipPart)
                bIsZipFile = True
                iFilePart += 1
                iFiles = 0
            End If
            ' Entry folder inside the archive: for source C:\P\cloud and file
            ' C:\P\cloud\data\r\x.bin, the Substring gives "\data\r\x.bin" and the directory part
            ' is "\data\r".
            Dim sRelFileName As String = IO.Path.GetDirectoryName(sFile.Substring(sSourceFolder.Length))
            pZ.AddFile(sFile, sRelFileName)
            iFiles += 1
        Next
        ' The last part is saved here, because the loop saves a part only when it opens the next.
        If pZ IsNot Nothing Then pZ.Save()
        pZ = Nothing
        If iFilePart <= 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Writes the whole folder into one new archive, replacing any old one. Any exception gives
    ''' False.
    ''' </summary>
    Private Function ZipCompleteFolder(sSourceFolder As String, sTargetZipFile As String) As Boolean
        Try
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sTargetZipFile))
            DeleteFile(sTargetZipFile)
            Dim pZip As New ZipFile(sTargetZipFile)
            pZip.AddDirectory(sSourceFolder)
            pZip.Save()
            pZip = Nothing
        Catch
            Return False
        End Try
        Return True
    End Function

    Private Sub PruneFolder(sFolder As String)
        IO.Directory.Delete(sFolder, True)
    End Sub

    ''' <summary>
    ''' Writes q.bat next to the LAS file to run the converter into Potree\&lt;name&gt; beside the
    ''' LAS folder, then runs it. root\acme\LAS PointClouds\run1_ts.las goes to
    ''' root\acme\Potree\run1. Color takes precedence over elevation, and elevation over intensity.
    ''' Returns False only when the old batch file can't be deleted, even if the conversion fails.
    ''' </summary>
    Private Function ConvertSingleLAS(sLAS As String, bAsColor As Boolean, bAsElev As Boolean) As Boolean
        Dim sBat As String = IO.Path.GetDirectoryName(sLAS) & "\q.bat"
        Dim sPotreeExe As String = getAppPath() & "\PotreeConverter\PotreeConverter.exe"
        Dim sFileCore As String = IO.Path.GetFileNameWithoutExtension(sLAS)
        ' Every "_ts" in the name is removed, not just a trailing one.
        sFileCore = sFileCore.Replace("_ts", "")
        Dim sPotreeFolder As String = IO.Path.GetDirectoryName(IO.Path.GetDirectoryName(sLAS)) + "\Potree\" + sFileCore
        Dim sPotreeIndexHTML As String = sPotreeFolder + "\index.html"

        ' Paths are quoted so folders with spaces, such as "LAS PointClouds", reach the converter
        ' intact.
        Dim sCommand As String = """" + sLAS + """ -o """ + sPotreeFolder + """"
        If bAsColor Then
            sCommand += " -p index -a RGB --intensity-range 0 65535 --overwrite --material RGB --title K-Cloud --show-skybox --edl-enabled"
        Else
            If bAsElev Then
                sCommand += " -p index -a ELEVATION --intensity-range 0 65535 --overwrite --material ELEVATION --title K-Cloud --show-skybox --edl-enabled"
            Else
                sCommand += " -p index -a INTENSITY --intensity-range 0 65535 --overwrite --material INTENSITY --title K-Cloud --show-skybox --edl-enabled"
            End If
        End If
        If Not DeleteFile(sBat) Then
            MessageBox.Show("Prob Rewrite BAT")
            Return False
        End If
        WriteCompleteFile(sBat, """" + sPotreeExe + """ " + sCommand)
        IO.Directory.CreateDirectory(sPotreeFolder)
        Dim bProceed As Boolean = True
        If _bIsDebugging Then
            If MessageBox.Show("Convert " + sPotreeFolder, "", MessageBoxButtons.YesNo) = DialogResult.No Then bProceed = False
        End If
        If bProceed Then
            ' The old page is removed so that its presence afterwards shows this run succeeded.
            DeleteFile(sPotreeIndexHTML)
            StartNewApp(sBat, "", True, True, False)
            ' The page is there only when the converter made it, so a failed cloud is kept.
            If Not _bIsDebugging And IO.File.Exists(sPotreeIndexHTML) Then DeleteFile(sLAS)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Sets _iNextOp to 1 whenever any imagery file exists, whatever value it had before.
    ''' </summary>
    Private Sub RefreshJPGCount()
        Dim iFolderCount As Integer = 0
        Dim sFolder As String = txtFolder.Text & "\" & txtCompany.Text & "\Imagery"
        Dim pFiles As List(Of String) = GetSubFolderFileList(sFolder, "*.JPG", "*.CSV", iFolderCount)
        lblFolderCount.Text = CStr(iFolderCount) + " folders"
        lblCount.Text = CStr(pFiles.Count) + " images"
        If pFiles.Count > 0 Then _iNextOp = 1
    End Sub

    Private Sub RefreshLASCount()
        Dim sFolder As String = txtFolder.Text & "\" & txtCompany.Text & "\LAS PointClouds"
        Dim iFiles As Integer = GetFileCount(sFolder, "*.la?")
        lblLAScount.Text = CStr(iFiles) + " raw clouds"
        ' Claims the next operation only when no earlier count has.
        If iFiles > 0 And _iNextOp = 0 Then _iNextOp = 2
    End Sub

    Private Sub RefreshPotreeZipCount()
        Dim sFolder As String = txtFolder.Text & "\" & txtCompany.Text & "\Potree"
        Dim iFiles As Integer = GetFileCount(sFolder, "*.zip")
        lblPotreeZips.Text = CStr(iFiles) + " processed clouds"
        If iFiles > 0 And _iNextOp = 0 Then _iNextOp = 3
    End Sub
    Private Sub RefreshSideVideoCount()
        Dim sFolder As String = txtFolder.Text & "\" & txtCompany.Text & "\SideVideos"
        Dim iFiles As Integer = GetFileCount(sFolder, "*.avi")
        lblSideVideoCount.Text = CStr(iFiles) + " videos"
        If iFiles > 0 And _iNextOp = 0 Then _iNextOp = 4
    End Sub
    Private Sub RefreshSideImagesCount()
        Dim iFolderCount As Integer = 0
        Dim sFolder As String = txtFolder.Text & "\" & txtCompany.Text & "\SideImages"
        Dim pFiles As List(Of String) = GetSubFolderFileList(sFolder, "*.JPG", "*.CSV", iFolderCount)
        lblSideImageCount.Text = CStr(pFiles.Count) + " images"
        ' Side images also set 1, which the timer maps to the main imagery job.
        If pFiles.Count > 0 Then _iNextOp = 1
    End Sub

    Private Sub RefreshSimpleCount()
        Dim iFolderCount As Integer = 0
        Dim sBaseFolder As String = txtFolder.Text & "\" & txtCompany.Text
        Dim pFiles As New List(Of String)
        GetAllFolderFileList(sBaseFolder, "*.*", iFolderCount, pFiles)
        lblSimpleFolderCount.Text = CStr(iFolderCount) + " folders"
        lblSimpleFileCount.Text = CStr(pFiles.Count) + " files"
        ' The value 10 is never acted on by the timer.
        If pFiles.Count > 0 Then _iNextOp = 10
    End Sub
    Private Sub RefreshWMSFileCount()
        Dim iFolderCount As Integer = 0
        Dim sBaseFolder As String = txtFolder.Text & "\" & txtCompany.Text & "\AerialWMS"
        Dim pFiles As New List(Of String)
        GetAllFolderFileList(sBaseFolder, "*.*", iFolderCount, pFiles)
        lblWMSFileCount.Text = CStr(pFiles.Count) + " files"
        If pFiles.Count > 0 Then _iNextOp = 10
    End Sub

    ''' <summary>
    ''' In advanced mode the call order decides _iNextOp: imagery sets 1, clouds and videos claim
    ''' only an unset value, and side images and WMS overwrite it. This method never resets
    ''' _iNextOp; only RefreshAllLabels does.
    ''' </summary>
    Private Sub RefreshAllCounts()
        If _bAdvanced Then
            RefreshJPGCount()
            RefreshLASCount()
            RefreshPotreeZipCount()
            RefreshSideVideoCount()
            RefreshSideImagesCount()
            RefreshWMSFileCount()
        Else
            RefreshSimpleCount()
        End If
    End Sub

    ''' <summary>
    ''' The Enabled check keeps programmatic text changes during loading from triggering a recount.
    ''' </summary>
    Private Sub txtFolder_TextChanged(sender As Object, e As EventArgs) Handles txtFolder.TextChanged
        If txtFolder.Enabled = False Then Return
        RefreshAllCounts()
    End Sub

    Private Sub progressFileList_Click(sender As Object, e As EventArgs) Handles progressFileList.Click

    End Sub

    Private Sub txtCompany_TextChanged(sender As Object, e As EventArgs) Handles txtCompany.TextChanged
        If txtCompany.Enabled = False Then Return
        RefreshAllCounts()
    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        SaveConfigs()
    End Sub

    Private Sub RefreshAllLabels()
        _iNextOp = 0
        RefreshAllCounts()
    End Sub

    ''' <summary>
    ''' Passing False clears _bAbort before a job, shows the abort link and disables the job links.
    ''' Passing True recounts, resets the progress bar and restores the links.
    ''' </summary>
    Private Sub EnableUI(bEnabled As Boolean)
        If Not bEnabled Then
            _bAbort = False
            lnkAbort.Visible = True
            lnkAbort.Text = "Abort"
            lnkStart.Enabled = False
            lnkStartLasConv.Enabled = False
            lnkStartZIPupload.Enabled = False
            pauseForMilliSecs(100)
        Else
            pauseForMilliSecs(100)
            RefreshAllCounts()
            progressFileList.Value = 0
            lnkStart.Enabled = True
            lnkStartLasConv.Enabled = True
            lnkStartZIPupload.Enabled = True
            lnkAbort.Visible = False
            lblFunction.Text = ""
        End If
    End Sub

    Private Sub lnkStartLasConv_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkStartLasConv.LinkClicked
        EnableUI(False)
        lblFunction.Text = "Cloud conversion..."
        pauseForMilliSecs(100)
        Dim sFolder As String = txtFolder.Text & "\" & txtCompany.Text & "\LAS PointClouds"
        ProcessLASFolder(txtCompany.Text, sFolder, _bColorLas, _bElevLas)

        lblFunction.Text = "Preping clouds..."
        pauseForMilliSecs(100)
        Dim sFolderPotree As String = txtFolder.Text & "\" & txtCompany.Text & "\Potree"
        ProcessPotreeFolder(txtCompany.Text, sFolderPotree)
        EnableUI(True)
    End Sub

    Private Sub lnkStartZIPupload_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkStartZIPupload.LinkClicked
        EnableUI(False)
        lblFunction.Text = "Uploading clouds..."
        pauseForMilliSecs(100)
        Dim sFolder As String = txtFolder.Text & "\" & txtCompany.Text & "\Potree"
        TransferPotreeZipFiles(txtCompany.Text, sFolder)
        EnableUI(True)
    End Sub

    Private Sub chkAuto_CheckedChanged(sender As Object, e As EventArgs) Handles chkAuto.CheckedChanged
        ' Running automatic jobs is tied directly to the check box.
        TimerAutoMate.Enabled = chkAuto.Checked
    End Sub

    Private Sub lnkRefresh_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkRefresh.LinkClicked
        RefreshAllLabels()
    End Sub

    ''' <summary>
    ''' Disables itself so no tick arrives while a job runs, then recounts from a reset _iNextOp.
    ''' After a job, refreshes only set 1 or 10 or keep the value, so at most one of the three jobs
    ''' runs per tick. It re-enables only if auto is still checked.
    ''' </summary>
    Private Sub TimerAutoMate_Tick(sender As Object, e As EventArgs) Handles TimerAutoMate.Tick
        TimerAutoMate.Enabled = False
        RefreshAllLabels()
        If _iNextOp = 1 Then lnkStart_LinkClicked(Nothing, Nothing)
        If _iNextOp = 2 Then lnkStartLasConv_LinkClicked(Nothing, Nothing)
        If _iNextOp = 3 Then lnkStartZIPupload_LinkClicked(Nothing, Nothing)
        If chkAuto.Checked Then TimerAutoMate.Enabled = True
    End Sub

    ''' <summary>
    ''' The argument chooses the panel, while the rows inside the advanced panel follow the LAS, AVI
    ''' and TIF flags.
    ''' </summary>
    Private Sub UpdateAdvancedUI(bAdvanced As Boolean)
        PanelAdvanced.Visible = bAdvanced
        PanelSimple.Visible = Not bAdvanced
        Label5.Visible = _bLASsync
        lblLAScount.Visible = _bLASsync
        lnkStartLasConv.Visible = _bLASsync
        Label7.Visible = _bLASsync
        lblPotreeZips.Visible = _bLASsync
        lnkStartZIPupload.Visible = _bLASsync
        Label10.Visible = _bAVIsync
        lblSideImageCount.Visible = _bAVIsync
        lnkStartVideoConversion.Visible = _bAVIsync
        Label3.Visible = _bAVIsync
        lblSideVideoCount.Visible = _bAVIsync
        LinkLabel2.Visible = _bAVIsync
        Label12.Visible = _bTIFsync
        Label11.Visible = _bTIFsync
        LinkLabel1.Visible = _bTIFsync
        Label6.Visible = _bTIFsync
        lblWMSFileCount.Visible = _bTIFsync
        lnkWMSUpload.Visible = _bTIFsync
    End Sub


    Private Sub chkAdvanced_CheckedChanged(sender As Object, e As EventArgs)
        UpdateAdvancedUI(_bAdvanced)
    End Sub

    Private Sub PanelAdvanced_Paint(sender As Object, e As PaintEventArgs) Handles PanelAdvanced.Paint

    End Sub

    ''' <summary>
    ''' Uploads every file under root\company, recursively.
    ''' </summary>
    Private Sub lnkSimpleUpload_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkSimpleUpload.LinkClicked
        EnableUI(False)
        lblFunction.Text = "Uploading Files..."
        pauseForMilliSecs(100)
        Dim sFolder As String = txtFolder.Text & "\" & txtCompany.Text
        Dim iFileCount As Integer
        Dim pAllFiles As New List(Of String)
        GetAllFolderFileList(sFolder, "*.*", iFileCount, pAllFiles)
        ProcessSimpleFileList(sFolder, pAllFiles)
        EnableUI(True)
    End Sub

    ''' <summary>
    ''' Writes a batch file in the app's ffmpeg folder that extracts frames to SideImages\&lt;video
    ''' name&gt;, after clearing older JPGs there. The video is renamed to .bakavi, which "*.avi" no
    ''' longer matches, only when more than five frames appeared.
    ''' </summary>
    Private Sub ConvertSingleAVI(sAVI As String)
        Dim sFFmpeg As String = getAppPath() & "\ffmpeg\q.bat"
        Dim sImageFolder As String = txtFolder.Text & "\" & txtCompany.Text & "\SideImages\" & IO.Path.GetFileNameWithoutExtension(sAVI)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sFFmpeg))
        IO.Directory.CreateDirectory(sImageFolder)
        ' %% is needed inside a batch file; it reaches the tool as %04d, which numbers frames
        ' 0001.jpg, 0002.jpg and so on.
        Dim sArg As String = " -i """ + sAVI + """ -q:v 2.5 """ + sImageFolder + "\%%04d.jpg"""
        DeleteFiles(sImageFolder, "*.jpg")

        IO.File.WriteAllText(sFFmpeg, """" + IO.Path.GetDirectoryName(sFFmpeg) + "\ffmpeg.exe""" + sArg)
        StartNewApp(sFFmpeg, "", True, True, False)
        If GetFileCount(sImageFolder, "*.jpg") > 5 Then RenameFile(sAVI, IO.Path.ChangeExtension(sAVI, ".bakavi"))
    End Sub

    ''' <summary>
    ''' Converts each .avi directly in the folder, updating the remaining count and checking abort
    ''' after each.
    ''' </summary>
    Private Sub ProcessVideoFolder(sCompany As String, sVideoFolder As String)
        If Not IO.Directory.Exists(sVideoFolder) Then Return
        Dim asVideos() As String = IO.Directory.GetFiles(sVideoFolder, "*.avi")
        progressFileList.Maximum = asVideos.Length
        progressFileList.Value = 0
        For Each sVideo As String In asVideos
            progressFileList.Value += 1
            ConvertSingleAVI(sVideo)
            Me.lblSideVideoCount.Text = CStr(progressFileList.Maximum - progressFileList.Value) + " videos"
            pauseForMilliSecs(100)
            If _bAbort Then Return
        Next
    End Sub

    Private Sub lnkStartVideoConversion_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkStartVideoConversion.LinkClicked
        EnableUI(False)
        lblFunction.Text = "Video conversion..."
        pauseForMilliSecs(100)
        Dim sFolder As String = txtFolder.Text & "\" & txtCompany.Text & "\SideVideos"
        ProcessVideoFolder(txtCompany.Text, sFolder)
        EnableUI(True)
    End Sub

    ''' <summary>
    ''' Side imagery takes the same path as the main imagery, uploaded under the company plus
    ''' "-side".
    ''' </summary>
    Private Sub LinkLabel2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        EnableUI(False)
        lblFunction.Text = "Uploading side imagery..."
        pauseForMilliSecs(100)
        Dim sFolder As String = txtFolder.Text & "\" & txtCompany.Text & "\SideImages"
        ProcessImageryFolder(txtCompany.Text, sFolder, "-side")
        EnableUI(True)
    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

    End Sub

    ''' <summary>
    ''' A double-click opens the utilities dialog modally and disposes it once it closes.
    ''' </summary>
    Private Sub Label1_DoubleClick(sender As Object, e As EventArgs) Handles Label1.DoubleClick
        Dim utils As New frmUtils
        utils.ShowDialog()
        utils.Dispose()
    End Sub

    ''' <summary>
    ''' Uploads everything under root\company\AerialWMS, recursively, keyed relative to the root
    ''' folder.
    ''' </summary>
    Private Sub lnkWMSUpload_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkWMSUpload.LinkClicked
        EnableUI(False)
        lblFunction.Text = "Uploading WMS..."
        pauseForMilliSecs(100)
        Dim sBaseFolder As String = txtFolder.Text & "\" & txtCompany.Text & "\AerialWMS"
        Dim iFileCount As Integer
        Dim pAllFiles As New List(Of String)
        GetAllFolderFileList(sBaseFolder, "*.*", iFileCount, pAllFiles)
        ProcessSimpleFileList(sBaseFolder, pAllFiles)
        EnableUI(True)
    End Sub

    ''' <summary>
    ''' Settings are reloaded and the panels redrawn after the dialog closes, so changed flags take
    ''' effect at once; any error is shown in a message box.
    ''' </summary>
    Private Sub lnkSettings_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkSettings.LinkClicked
        Dim pO As New frmOptions
        Try
            pO.ShowDialog()
            LoadConfigs()
            UpdateAdvancedUI(_bAdvanced)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        pO.Dispose()

    End Sub

    Private Sub PicPreview_Click(sender As Object, e As EventArgs) Handles picPreview.Click

    End Sub
End Class
