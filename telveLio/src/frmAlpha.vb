' Watches a root folder for survey output and handles one task per pass, either when the link is
' clicked or on each timer tick while auto mode is on. GetNextTask searches the tree in a fixed
' priority order and returns a "VERB,path" string. ProcessNextTask dispatches that string to a
' converter or uploader, which archives or deletes its inputs once it succeeds, so a finished file
' is not found again. An ".inprogress" marker beside the file being handled makes FindFirstMatch
' skip it. Laser files move through CONVERTLAS, then ZIPPOTREE on the marker the conversion
' writes, then UPLOADZIP on the resulting zip parts.
Imports System.Drawing.Imaging
Imports Ionic.Zip
Imports fenveNia.pelritoUtils
Imports fenveNia.JFLtoSHP

Public Class frmAlpha
    Private Sub AddLogEntry(ByVal sMsg As String)
        Try
            lblFunction.Text = sMsg
            logtofile(sMsg)
        Catch ex As Exception
            ' If showing or logging the message fails, the temp folder is created so that later
            ' log writes can succeed; the failed entry itself is not written again.
            IO.Directory.CreateDirectory(GetTempFolder())
        End Try
    End Sub
    Private Function ArchiveFile(ByVal sFile As String) As Boolean
        Dim sTgtF As String
        Dim sRoot As String


        ' The first backslash field is taken as the root, so "D:\Data\a\b.txt" gives root "D:" and
        ' target "D:\TMXArchive\Data\a\b.txt", which keeps the relative path under the archive
        ' folder.
        sRoot = getCSVField(0, sFile, "\")
        sTgtF = sRoot & "\TMXArchive\" & sFile.Substring(sRoot.Length + 1)
        ' The mirrored subfolder may not exist yet, and the rename needs it in place.
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sTgtF))
        If RenameFile(sFile, sTgtF) = False Then
            Return False
        End If
        Return True

    End Function
    ''' <summary>
    ''' Adds to the caller's list depth-first, so every subfolder's files come before the files that
    ''' sit directly in sSourceFolder.
    ''' </summary>
    Private Sub GetAllSubFiles(ByVal sSourceFolder As String, ByVal sAllFiles As List(Of String))
        Dim asSubFolders() As String
        Dim asFiles() As String
        Dim sSBF As String
        'get the subfolders
        asSubFolders = IO.Directory.GetDirectories(sSourceFolder)
        For Each sSBF In asSubFolders
            GetAllSubFiles(sSBF, sAllFiles)
        Next
        'get the files
        asFiles = IO.Directory.GetFiles(sSourceFolder, "*.*")
        For Each sFile In asFiles
            sAllFiles.Add(sFile)
        Next
    End Sub
    Private Sub PruneFolder(ByVal sFolder As String)
        ' Deletes recursively, so the folder goes even when it still holds files.
        IO.Directory.Delete(sFolder, True)
    End Sub
    Private Function DeepUploadToKstore(ByVal sFile As String, ByVal sCompany As String, ByVal sPortalSubFolder As String) As Boolean
        Dim sURL As String
        Dim sFName As String
        Dim bContents() As Byte
        Dim r As Net.Http.HttpResponseMessage
        Dim os As Threading.Tasks.Task(Of String)
        Try
            ' The result counts as success only when the response body contains the literal text
            ' "success":"true"; a different response body, a failed post or a read error all end
            ' in False.
            sURL = ServerURL("https://store.example/admin/asset/UploadImage/")

            sFName = IO.Path.GetFileName(sFile)

            bContents = IO.File.ReadAllBytes(sFile)
            Using content = New Net.Http.MultipartFormDataContent()
                ' Make a collection of your properties and iterate through it instead of
                ' adding them one-by-one.
                Dim props As KeyValuePair(Of String, String)() = _
                New KeyValuePair(Of String, String)() _
                {
             New KeyValuePair(Of String, String)("company", sCompany),
             New KeyValuePair(Of String, String)("msgId", "121212"),
             New KeyValuePair(Of String, String)("fileName", sPortalSubFolder & "\" & sFName),
             New KeyValuePair(Of String, String)("filesize", bContents.Length.ToString),
             New KeyValuePair(Of String, String)("file", Convert.ToBase64String(bContents))
                }

                ' Every property becomes a separate string part of the multipart form, named by
                ' its key.
                For Each item In props
                    content.Add(New Net.Http.StringContent(item.Value), item.Key)
                Next

                Dim httpClient = New Net.Http.HttpClient()
                r = httpClient.PostAsync(New Uri(sURL), content).Result
                os = r.Content.ReadAsStringAsync()

                If os.Result.Contains("""success"":""true""") Then
                    Return True
                End If
                AddLogEntry("Fail DeepUploadToKstore:" & sFName)
            End Using
        Catch ex As Exception
            AddLogEntry("Err DeepUploadToKstore:" & IO.Path.GetFileName(sFile) & ex.Message)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Sends the same kind of form as DeepUploadToKstore, but it gives the file name alone and puts
    ''' the target folder in its own "fileLocation" field. It can route the request through a
    ''' configured proxy.
    ''' </summary>
    Private Function UploadToKPortal(ByVal sFile As String, ByVal sCompany As String, ByVal sPortalFolder As String) As Boolean
        Dim sURL As String
        Dim sFName As String
        Dim bContents() As Byte
        Dim r As Net.Http.HttpResponseMessage
        Dim os As Threading.Tasks.Task(Of String)
        Dim httpClientHandler As Net.Http.HttpClientHandler
        sURL = ServerURL("https://portal.example/development-mvclocation/tracker/UploadImage/")


        sFName = IO.Path.GetFileName(sFile)
        bContents = IO.File.ReadAllBytes(sFile)
        Try
            Using content = New Net.Http.MultipartFormDataContent()
                ' Make a collection of your properties and iterate through it instead of
                ' adding them one-by-one.
                Dim props As KeyValuePair(Of String, String)() = _
                New KeyValuePair(Of String, String)() _
                {
             New KeyValuePair(Of String, String)("company", sCompany),
             New KeyValuePair(Of String, String)("msgId", "121212"),
             New KeyValuePair(Of String, String)("fileName", sFName),
             New KeyValuePair(Of String, String)("filesize", bContents.Length.ToString),
             New KeyValuePair(Of String, String)("file", Convert.ToBase64String(bContents)),
             New KeyValuePair(Of String, String)("fileLocation", sPortalFolder)
                }

                For Each item In props
                    content.Add(New Net.Http.StringContent(item.Value), item.Key)
                Next

                Dim httpClient = New Net.Http.HttpClient()
                ' With no "proxyaddress" setting, the plain client created above is used
                ' unchanged.
                Dim sProxy As String = GetConfigSetting("proxyaddress")
                httpClientHandler = New Net.Http.HttpClientHandler()
                If sProxy <> "" Then
                    Dim proxy As New Net.WebProxy()
                    proxy.Address = New Uri(sProxy)
                    proxy.BypassProxyOnLocal = False
                    Dim sProxyUser As String = GetConfigSetting("proxyusername")
                    Dim sProxyPassword As String = GetConfigSetting("proxypassword")
                    ' An empty proxy user name means the default credentials of the current
                    ' account are sent to the proxy instead of an explicit name and password.
                    If sProxyUser <> "" Then
                        proxy.UseDefaultCredentials = False
                        proxy.Credentials = New Net.NetworkCredential(sProxyUser, sProxyPassword)
                    Else
                        proxy.UseDefaultCredentials = True
                    End If
                    httpClientHandler.UseProxy = True
                    httpClientHandler.Proxy = proxy
                    httpClient = New Net.Http.HttpClient(httpClientHandler)
                End If
                r = httpClient.PostAsync(New Uri(sURL), content).Result
                os = r.Content.ReadAsStringAsync()

                If os.Result.Contains("""success"":""true""") Then
                    Return True
                End If
            End Using
            Return False
        Catch ex As Exception
            AddLogEntry("Err UploadToKPortal:" & ex.Message)
            Exit Try
        End Try

    End Function
    Private Sub TransferPotreeZipFile(ByVal sZIP As String, ByVal sCompany As String)
        ' Zip parts go to the store under the company name with "-pc" appended, and each part is
        ' deleted only after its upload succeeds, so a failed part is found again on the next
        ' pass.
        If DeepUploadToKstore(sZIP, sCompany & "-pc", "") = True Then
            DeleteFile(sZIP)
        End If

    End Sub
    Private Function ConvertSingleLAS(ByVal sLAS As String, ByVal bAsColor As Boolean, ByVal bAsElev As Boolean) As Boolean
        Dim sBatch As String
        Dim sConvertEXE As String
        Dim sFileCore As String
        Dim sCommand As String
        Dim sTgtFolder As String
        Dim sIdx As String


        ' The batch file is written beside the LAS file, and its name is reused for every
        ' conversion in that folder.
        sBatch = IO.Path.GetDirectoryName(sLAS) & "\q.bat"
        sConvertEXE = getAppPath() & "\PotreeConverter\PotreeConverter.exe"

        sFileCore = IO.Path.GetFileNameWithoutExtension(sLAS)
        ' The "_ts" marker is dropped from the output name, and the output goes into a Potree
        ' folder beside the LAS file's own folder: "X\Survey\Lasers\run_ts.las" gives
        ' "X\Survey\Potree\run".
        sFileCore = sFileCore.Replace("_ts", "")
        sTgtFolder = IO.Path.GetDirectoryName(IO.Path.GetDirectoryName(sLAS)) & "\Potree\" & sFileCore
        sIdx = sTgtFolder & "\index.html"

        sCommand = """" & sLAS & """" & " -o " & """" & sTgtFolder & """"
        ' Colour takes precedence over elevation, and intensity is used only when neither setting
        ' is on.
        If bAsColor = True Then
            sCommand &= " -p index -a RGB --intensity-range 0 65535 --overwrite --material RGB --title K-Cloud --show-skybox --edl-enabled"
        ElseIf bAsElev = True Then
            sCommand &= " -p index -a ELEVATION --intensity-range 0 65535 --overwrite --material ELEVATION --title K-Cloud --show-skybox --edl-enabled"
        Else
            sCommand &= " -p index -a INTENSITY --intensity-range 0 65535 --overwrite --material INTENSITY --title K-Cloud --show-skybox --edl-enabled"
        End If
        ' If the old batch file can't be removed, the conversion is not run and False is returned,
        ' so the caller neither archives nor deletes the LAS.
        If DeleteFile(sBatch) = False Then
            MessageBox.Show("Prob Rewrite BAT")
            Return False
        End If
        WriteCompleteFile(sBatch, sConvertEXE & " " & sCommand)

        IO.Directory.CreateDirectory(sTgtFolder)
        DeleteFile(sIdx)
        StartNewApp(sBatch, "", True, True, False)
        ' GetNextTask looks for this marker to queue ZIPPOTREE. It is written after StartNewApp
        ' returns.
        WriteCompleteFile(sTgtFolder & "\convertcomplete.mrk", StandardDate(Date.Now, True))

        Return True
    End Function
    Private Sub ConvertSHPAndUpload(ByVal sFile As String, ByVal sCompany As String)
        Dim sJFL As String
        Dim oConv As New JFLtoSHP
        Dim sTag As String
        Dim sTarget As String

        ' The tag and the JFL name identify this output as Extractor data for the company; the JFL
        ' is built from GetFolderLevel(2, ...) of the shapefile's folder and the shapefile's base
        ' name, and it sits beside the source.
        sTag = "Extractor~" & sCompany
        sJFL = IO.Path.GetDirectoryName(sFile) & "\" & GetFolderLevel(2, IO.Path.GetDirectoryName(sFile)) & "-" & IO.Path.GetFileNameWithoutExtension(sFile) & ".JFL"
        ' A stale JFL is removed first, so the existence test below reflects only this conversion.
        DeleteFile(sJFL)

        oConv.ConvertSHPtoJFL(sFile, sJFL, sTag)

        ' If the converter produced no JFL, nothing is archived, and the shapefile is picked up
        ' again on a later pass.
        If IO.File.Exists(sJFL) = False Then Exit Sub
        sTarget = "\Digitiser\JFLQueue"
        If UploadToKPortal(sJFL, sCompany, sTarget) = True Then


            ' The three sibling shapefile parts are archived by changing the extension of the
            ' found file; the JFL goes with them only after a successful upload.
            ArchiveFile(IO.Path.ChangeExtension(sFile, ".SHP"))
            ArchiveFile(IO.Path.ChangeExtension(sFile, ".DBF"))
            ArchiveFile(IO.Path.ChangeExtension(sFile, ".SHX"))
            ArchiveFile(sJFL)
        End If


    End Sub
    ''' <summary>
    ''' Returns the name, without extension, of the first LAS file whose path contains both "_" plus
    ''' the date and "_" plus the run number padded to four digits. Run 7 gives "_0007". The result
    ''' is "" when nothing matches.
    ''' </summary>
    Private Function FindBestLASMatch(ByVal sLASFolder As String, ByVal sLASDate As String, ByVal iLASRunNo As Integer) As String
        Dim asFiles() As String
        Dim sRunPart As String

        ' A survey without laser scans has no Lasers folder, and so no match.
        If IO.Directory.Exists(sLASFolder) = False Then Return ""
        asFiles = IO.Directory.GetFiles(sLASFolder, "*.LAS")
        sRunPart = "_" & iLASRunNo.ToString("0000")
        sLASDate = "_" & sLASDate

        For Each sF In asFiles
            If sF.Contains(sLASDate) = True And sF.Contains(sRunPart) = True Then
                Return IO.Path.GetFileNameWithoutExtension(sF)
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Rewrites the JFL in place, setting CloudID on each MX line for which a matching LAS file
    ''' exists; every other line is copied back unchanged.
    ''' </summary>
    Private Sub IntegrateCloudIDs(ByVal sJFL As String)
        Dim asLines() As String
        Dim oW As IO.StreamWriter
        Dim sLn As String
        Dim dT1980 As New Date(1980, 1, 6, 0, 0, 0)
        Dim dT As Date
        Dim sFOID As String
        Dim sPanoBatch As String
        Dim iRun As Integer
        Dim sLASDate As String
        Dim sLASFName As String

        ' All lines are read into memory before the writer opens the same path, because opening
        ' the writer empties the file.
        asLines = IO.File.ReadAllLines(sJFL)
        oW = New IO.StreamWriter(sJFL)
        ' Closed also when a line fails, so the file is not left open.
        Try
            For Each sLn In asLines
                If ExtractJSONfield("_CLASS", sLn) = "MX" Then
                    sFOID = ExtractJSONfield("_FOID", sLn)
                    sPanoBatch = ExtractJSONfield("PanoBatch", sLn)
                    ' _FOID is read as seconds after the fixed epoch in dT1980, less 17 seconds;
                    ' only the calendar day of the result is used, to match LAS file names.
                    dT = dT1980.AddSeconds(ToDouble(sFOID) - 17)
                    sLASDate = dT.ToString("yyyyMMdd")
                    ' Takes the field whose index is the underscore count, so with fields counted
                    ' from zero, "A_B_7" gives 2 underscores, field 2, and run 7.
                    iRun = getCSVFieldI(getCharCount(sPanoBatch, "_"), sPanoBatch, "_")
                    ' The Lasers folder is looked for beside the folder that holds the JFL, i.e.
                    ' two directory levels up from the JFL itself.
                    sLASFName = FindBestLASMatch(IO.Path.GetDirectoryName(IO.Path.GetDirectoryName(sJFL)) & "\Lasers", sLASDate, iRun)
                    If sLASFName <> "" Then

                        sLn = ReplaceJSONfield("CloudID", sLASFName, sLn)

                    End If
                End If
                oW.WriteLine(sLn)
            Next
        Finally
            oW.Close()
        End Try

    End Sub
    Private Function ConvertTXTtoJFLAndUpload(ByVal sFile As String, ByVal sCompany As String) As Boolean
        Dim sJFL As String
        Dim oConv As New JFLtoASCII
        Dim sTag As String
        Dim sTgt As String
        Dim sMX7 As String

        sTag = "MX~" & sCompany
        ' Both the JFL and the CSV copy are named from GetFolderLevel(1, ...) of the source's
        ' folder and placed beside the source; the copy is what the converter reads.
        sJFL = IO.Path.GetDirectoryName(sFile) & "\" & GetFolderLevel(1, IO.Path.GetDirectoryName(sFile)) & "-MX.JFL"
        sMX7 = IO.Path.GetDirectoryName(sFile) & "\" & GetFolderLevel(1, IO.Path.GetDirectoryName(sFile)) & ".CSV"

        CopyFile(sFile, sMX7)

        oConv.ConvertMX7toJFL(sMX7, sJFL, sTag, False)
        IntegrateCloudIDs(sJFL)
        ' A JFL under 80 bytes is taken as empty, so False is returned and nothing is uploaded or
        ' archived. A failed upload still returns True, and leaves the files in place for a later
        ' pass.
        If GetFileLength(sJFL) < 80 Then Return False
        sTgt = "\MasterConsoleData\MxDots Contoso\TransferQueue\inbox"
        If UploadToKPortal(sJFL, sCompany, sTgt) = True Then
            ArchiveFile(sMX7)
            ArchiveFile(sJFL)
            ArchiveFile(sFile)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns the first codec whose FormatID equals the format's Guid, or Nothing if no codec
    ''' matches.
    ''' </summary>
    Private Function GetEncoder(format As ImageFormat) As ImageCodecInfo

        Dim codecs As ImageCodecInfo() = ImageCodecInfo.GetImageDecoders()

        Dim codec As ImageCodecInfo
        For Each codec In codecs
            If codec.FormatID = format.Guid Then
                Return codec
            End If
        Next
        Return Nothing

    End Function
    Private Function ResampleJPG(ByVal sSource As String, ByVal sTarget As String, ByVal dRatio As Double) As Boolean
        If IO.File.Exists(sSource) = False Then
            Return False
        End If
        ' The target folder is created and any old target deleted, so an existing file after Save
        ' can only come from this call.
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sTarget))
        pelritoUtils.DeleteFile(sTarget)
        Dim bm As Bitmap
        ' An image that can't be read gives False, so the caller keeps the source.
        Try
            bm = New Bitmap(IO.Path.GetFullPath(sSource))
        Catch
            Return False
        End Try

        ' Both sides are scaled by dRatio and rounded by CInt, so 4000x3000 at 0.5 gives
        ' 2000x1500.
        Dim smallBitmap = New Bitmap(bm, New Size(CInt(bm.Width * dRatio), CInt(bm.Height * dRatio)))
        Dim myImageCodecInfo As ImageCodecInfo
        Dim myEncoder As System.Drawing.Imaging.Encoder
        Dim myEncoderParameters As EncoderParameters
        Dim myEncoderParameter As EncoderParameter

        myImageCodecInfo = GetEncoder(ImageFormat.Jpeg)
        myEncoder = System.Drawing.Imaging.Encoder.Quality

        myEncoderParameters = New EncoderParameters(1)


        ' Save the bitmap as a JPG file with quality level 90.
        myEncoderParameter = New EncoderParameter(myEncoder, 90&)
        myEncoderParameters.Param(0) = myEncoderParameter
        smallBitmap.Save(IO.Path.GetFullPath(sTarget), myImageCodecInfo, myEncoderParameters)

        ' Both bitmaps are released before the existence check, so the source file is no longer
        ' held open when the caller deletes or renames it.
        smallBitmap.Dispose()
        bm.Dispose()
        smallBitmap = Nothing
        bm = Nothing
        If IO.File.Exists(sTarget) = False Then Return False
        GC.Collect()
        Return True

    End Function
    Private Sub MinimiseJPGSAndUpload(ByVal sJPG As String, ByVal sCompany As String)
        Dim sFolder As String
        Dim sTmp As String


        ' The JPG's parent folder level becomes the portal subfolder in the upload.
        sFolder = GetFolderLevel(1, IO.Path.GetDirectoryName(sJPG))

        ' Files over 2,000,000 bytes are shrunk to half size in place: the original is renamed to
        ' .TMP and resampled back to the original name, and on failure the rename is undone so the
        ' full-size image is uploaded instead.
        If GetFileLength(sJPG) > 2000000 Then
            sTmp = IO.Path.ChangeExtension(sJPG, ".TMP")
            RenameFile(sJPG, sTmp)
            If ResampleJPG(sTmp, sJPG, 0.5) = True Then
                DeleteFile(sTmp)
            Else
                RenameFile(sTmp, sJPG)
            End If
        End If
        ' JPGs go to the store under the company name with "-mx" appended, and the source is
        ' archived only after the upload succeeds.
        If DeepUploadToKstore(sJPG, sCompany & "-mx", sFolder) = True Then
            ArchiveFile(sJPG)
        End If

    End Sub
    ''' <summary>
    ''' Splits the folder's files across numbered zips named from the target: "P\run.ZIP" gives
    ''' "P\run~000.ZIP", "P\run~001.ZIP" and so on. It returns True once at least one part was made.
    ''' </summary>
    Private Function ZipPotreeFolder(ByVal sSourceFolder As String, ByVal sTargetZipFile As String) As Boolean
        Dim tfiles As New List(Of String)
        Dim sFile As String
        Dim sSubFolder As String
        Dim bNewZipRequired As Boolean
        Dim zp As Ionic.Zip.ZipFile
        Dim bZipped As Boolean
        Dim iCountTogether As Integer
        Dim iZipCount As Integer


        GetAllSubFiles(sSourceFolder, tfiles)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sTargetZipFile))
        bNewZipRequired = True
        zp = Nothing
        bZipped = False
        iCountTogether = 0
        iZipCount = 0


        For Each sFile In tfiles
            bNewZipRequired = False
            ' A part is closed and a new one started once more than 200 files were added, so each
            ' part holds at most 201 files.
            If bZipped = False Or iCountTogether > 200 Then
                bNewZipRequired = True
            End If
            If bNewZipRequired Then
                If bZipped = True Then
                    zp.Save()
                    bZipped = False
                    zp = Nothing
                End If
                ' Any part left by an earlier run under the same name is removed first, so the zip
                ' starts empty.
                DeleteFile(IO.Path.GetDirectoryName(sTargetZipFile) & "\" & IO.Path.GetFileNameWithoutExtension(sTargetZipFile) & "~" & iZipCount.ToString("000") & ".ZIP")
                zp = New ZipFile(IO.Path.GetDirectoryName(sTargetZipFile) & "\" & IO.Path.GetFileNameWithoutExtension(sTargetZipFile) & "~" & iZipCount.ToString("000") & ".ZIP")
                bZipped = True
                iZipCount += 1
                iCountTogether = 0

            End If
            ' Entries keep their folder relative to the source: with source "S", "S\a\b.bin" is
            ' stored under "\a".
            sSubFolder = IO.Path.GetDirectoryName(sFile.Substring(sSourceFolder.Length))
            zp.AddFile(sFile, sSubFolder)
            iCountTogether += 1
        Next
        zp.Save()
        zp = Nothing
        If iZipCount <= 0 Then Return False
        Return True
    End Function
    Private Sub ConvertLASToPotree(ByVal sLAS As String, ByVal sCompany As String)
        Dim bColorLAS As Boolean
        Dim bELEVLAS As Boolean
        Dim sLocalCopy As String
        Dim sConvertLAS As String
        Dim sTgtLAS As String

        bColorLAS = False
        bELEVLAS = False
        If GetConfigSetting("COLORLAS") = "1" Then bColorLAS = True
        If GetConfigSetting("ELEVLAS") = "1" Then bELEVLAS = True

        sLocalCopy = GetConfigSetting("LOCALPOTREEFOLDER")

        sConvertLAS = sLAS

        ' With a local Potree folder set, the LAS is copied into its Lasers subfolder, so the
        ' Potree output and its marker land under that local folder, which GetNextTask also
        ' searches.
        If sLocalCopy <> "" Then
            IO.Directory.CreateDirectory(sLocalCopy & "\Lasers")
            sTgtLAS = sLocalCopy & "\Lasers\" & IO.Path.GetFileName(sLAS)
            CopyFile(sLAS, sTgtLAS)
            sConvertLAS = sTgtLAS
        End If

        If ConvertSingleLAS(sConvertLAS, bColorLAS, bELEVLAS) = True Then
            ' The source LAS is archived and the converted copy deleted only when ConvertSingleLAS
            ' reports success.
            ArchiveFile(sLAS)
            DeleteFile(sConvertLAS)
        End If

    End Sub
    Private Sub ZipPotree(ByVal sPotreeMarker As String, ByVal sCompany As String)
        Dim sPotreeFolder As String
        Dim sZIP As String

        ' The folder holding the marker is zipped into parts beside it, and the folder is removed
        ' only if zipping succeeded; those zip paths still contain "potree", so UPLOADZIP finds
        ' them.
        sPotreeFolder = IO.Path.GetDirectoryName(sPotreeMarker)
        sZIP = sPotreeFolder & ".ZIP"
        If ZipPotreeFolder(sPotreeFolder, sZIP) = True Then
            DeleteFile(sPotreeMarker)
            PruneFolder(sPotreeFolder)
        End If
    End Sub
    ''' <summary>
    ''' The marker shares the file's path with the extension changed to ".inprogress". TEST gives
    ''' False only when no marker exists, and any other verb gives True.
    ''' </summary>
    Private Function DropProcessingFile(ByVal sFile As String, ByVal sFunc As String) As Boolean
        Dim sMarker As String

        sMarker = IO.Path.ChangeExtension(sFile, ".inprogress")
        Select Case sFunc
            Case "CREATE"
                WriteCompleteFile(sMarker, StandardDate(Date.Now, True))
            Case "DELETE"
                DeleteFile(sMarker)
            Case "TEST"
                If IO.File.Exists(sMarker) = False Then Return False
        End Select
        Return True
    End Function
    Private Sub ProcessNextTask(ByVal sTask As String)

        If sTask = "" Then
            lblFunction.Text = "Nothing To Do " & StandardDate(Date.Now, True)
            Exit Sub
        End If

        ' The task string is "VERB,path": field 0 picks the handler and field 1 is the file it
        ' works on.
        lblFunction.Text = getCSVField(0, sTask, ",")
        lblFunction.Refresh()
        lblProcessingFile.Text = getCSVField(1, sTask, ",")
        lblProcessingFile.Refresh()
        ' The marker exists while the handler runs, so FindFirstMatch skips this file during that
        ' time; it is removed after the handler returns.
        DropProcessingFile(lblProcessingFile.Text, "CREATE")
        Select Case lblFunction.Text
            Case "UPLOADTXT"
                ConvertTXTtoJFLAndUpload(getCSVField(1, sTask, ","), txtCompany.Text)
            Case "UPLOADSHP"
                ConvertSHPAndUpload(getCSVField(1, sTask, ","), txtCompany.Text)
            Case "UPLOADJPG"
                MinimiseJPGSAndUpload(getCSVField(1, sTask, ","), txtCompany.Text)
            Case "CONVERTLAS"
                ConvertLASToPotree(getCSVField(1, sTask, ","), txtCompany.Text)
            Case "ZIPPOTREE"
                ZipPotree(getCSVField(1, sTask, ","), txtCompany.Text)
            Case "UPLOADZIP"
                TransferPotreeZipFile(getCSVField(1, sTask, ","), txtCompany.Text)
        End Select
        DropProcessingFile(lblProcessingFile.Text, "DELETE")
        lblFunction.Text &= " Complete"
        lblFunction.Refresh()
    End Sub
    ''' <summary>
    ''' Searches depth-first and returns the first file in any subfolder before the files of sFolder
    ''' itself. It skips files that carry an in-progress marker, and it requires the lower-cased
    ''' path to contain sMustInclude, so that argument must be lower case.
    ''' </summary>
    Private Function FindFirstMatch(ByVal sFolder As String, ByVal sWild As String, ByVal sMustInclude As String) As String
        Dim asSubFolders() As String
        Dim asFiles() As String
        Dim sSBF As String
        Dim sMatch As String

        If IO.Directory.Exists(sFolder) = False Then Return ""
        'get the subfolders
        asSubFolders = IO.Directory.GetDirectories(sFolder)
        For Each sSBF In asSubFolders
            sMatch = FindFirstMatch(sSBF, sWild, sMustInclude)
            If sMatch <> "" Then Return sMatch
        Next
        'get the files
        asFiles = IO.Directory.GetFiles(sFolder, sWild)
        For Each sFile In asFiles
            If DropProcessingFile(sFile, "TEST") = False Then
                If sFile.ToLower.Contains(sMustInclude) = True Then
                    Return sFile
                End If
            End If
        Next
        Return ""
    End Function
    Private Function GetNextTask() As String
        Dim sWorkF As String

        ' The checks run in fixed priority: panorama CSV, panorama JPG, asset shapefile, Potree
        ' zip, conversion marker, then laser file. The first match wins, and "" means there is
        ' nothing to do.
        If GetConfigSetting("DOPANO") = "1" Then
            sWorkF = FindFirstMatch(txtFolder.Text, "reference.csv", "panorama")
            If sWorkF <> "" Then Return "UPLOADTXT," & sWorkF
        End If

        If GetConfigSetting("DOPANO") = "1" Then
            sWorkF = FindFirstMatch(txtFolder.Text, "*.JPG", "panorama")
            If sWorkF <> "" Then Return "UPLOADJPG," & sWorkF
        End If
        If GetConfigSetting("DOASSET") = "1" Then
            sWorkF = FindFirstMatch(txtFolder.Text, "*.SHP", "asset")
            If sWorkF <> "" Then Return "UPLOADSHP," & sWorkF
        End If

        If GetConfigSetting("DOLAS") = "1" Then
            sWorkF = FindFirstMatch(txtFolder.Text, "*.zip", "potree")
            If sWorkF <> "" Then Return "UPLOADZIP," & sWorkF
            ' Zips and markers are also searched for under the local Potree folder, because
            ' ConvertLASToPotree writes its output there when that setting is present.
            Dim sLocalCopy = GetConfigSetting("LOCALPOTREEFOLDER")
            If sLocalCopy <> "" Then
                sWorkF = FindFirstMatch(sLocalCopy, "*.zip", "potree")
                If sWorkF <> "" Then Return "UPLOADZIP," & sWorkF
            End If

        End If
        If GetConfigSetting("DOLAS") = "1" Then
            sWorkF = FindFirstMatch(txtFolder.Text, "convertcomplete.mrk", "potree")
            If sWorkF <> "" Then Return "ZIPPOTREE," & sWorkF
            Dim sLocalCopy = GetConfigSetting("LOCALPOTREEFOLDER")
            If sLocalCopy <> "" Then
                sWorkF = FindFirstMatch(sLocalCopy, "convertcomplete.mrk", "potree")
                If sWorkF <> "" Then Return "ZIPPOTREE," & sWorkF
            End If
        End If

        If GetConfigSetting("DOLAS") = "1" Then
            ' "*.LA?" lets extensions other than .LAS through, while FindBestLASMatch looks only
            ' for "*.LAS".
            sWorkF = FindFirstMatch(txtFolder.Text, "*.LA?", "lasers")
            If sWorkF <> "" Then Return "CONVERTLAS," & sWorkF
        End If


        Return ""
    End Function

    Private Sub LnkNext_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkNext.LinkClicked
        Dim sTask As String

        sTask = GetNextTask()
        ProcessNextTask(sTask)
    End Sub
    Private Sub LoadConfigs()
        txtFolder.Text = GetConfigSetting("mxsynxroot")
        txtCompany.Text = GetConfigSetting("mxsynxcompany")

    End Sub
    Private Sub SaveConfigs()
        SetConfigSetting("mxsynxroot", txtFolder.Text)
        SetConfigSetting("mxsynxcompany", txtCompany.Text)
    End Sub

    Private Sub FrmAlpha_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        LoadConfigs()
    End Sub

    Private Sub FrmAlpha_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        SaveConfigs()
    End Sub

    Private Sub LblFunction_Click(sender As System.Object, e As System.EventArgs) Handles lblFunction.Click

    End Sub

    Private Sub ChkAuto_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAuto.CheckedChanged
        ' The manual link is disabled while auto mode runs, so a click can't start a second task
        ' alongside the timer.
        TimerAutoMate.Enabled = chkAuto.Checked
        lnkNext.Enabled = Not (chkAuto.Checked)
    End Sub

    Private Sub TimerAutoMate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAutoMate.Tick
        Dim sTask As String
        ' The timer stops while a task runs, so a tick can't start another task before this one
        ' ends; it restarts only if auto mode is still on.
        TimerAutoMate.Enabled = False
        lblFunction.Text = "Checking.."
        lblProcessingFile.Text = ""

        sTask = GetNextTask()
        ProcessNextTask(sTask)
        pauseForSecs(1)

        If chkAuto.Checked = True Then
            TimerAutoMate.Enabled = True
        End If
    End Sub

    Private Sub LnkSettings_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSettings.LinkClicked

        Dim fs As New frmOptions
        fs.ShowDialog()
        fs.Dispose()
        ' Settings are reloaded after the dialog closes, so edits made there appear in the folder
        ' and company boxes.
        LoadConfigs()

    End Sub
End Class
