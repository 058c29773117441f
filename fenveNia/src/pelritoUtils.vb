Imports System.Globalization

''' <summary>
''' Settings, log, file, pause, text-field and process helpers shared by the forms and the
''' coordinate converter.
''' </summary>
Public Module pelritoUtils

    Public Function GetMyDaldarixFolder() As String
        Dim sFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\Daldarix"
        IO.Directory.CreateDirectory(sFolder)
        Return sFolder
    End Function

    Private Function GetConfigFile() As String
        Return GetMyDaldarixFolder() & "\settings.txt"
    End Function

    ''' <summary>
    ''' One "key=value" a line; a missing key or file reads "".
    ''' </summary>
    Public Function GetConfigSetting(ByVal sKey As String) As String
        Dim sFile As String = GetConfigFile()
        If Not IO.File.Exists(sFile) Then Return ""
        For Each sLine As String In IO.File.ReadAllLines(sFile)
            If sLine.StartsWith(sKey & "=") Then Return sLine.Substring(sKey.Length + 1)
        Next
        Return ""
    End Function

    Public Sub SetConfigSetting(ByVal sKey As String, ByVal sValue As String)
        Dim sFile As String = GetConfigFile()
        Dim pLines As New List(Of String)
        If IO.File.Exists(sFile) Then pLines.AddRange(IO.File.ReadAllLines(sFile))
        Dim iLine As Integer = pLines.FindIndex(Function(s) s.StartsWith(sKey & "="))
        If iLine >= 0 Then
            pLines(iLine) = sKey & "=" & sValue
        Else
            pLines.Add(sKey & "=" & sValue)
        End If
        IO.File.WriteAllLines(sFile, pLines)
    End Sub

    ''' <summary>
    ''' With "serverurl" set, its value replaces the scheme and host of sURL, so the uploads can
    ''' be pointed at another server.
    ''' </summary>
    Public Function ServerURL(ByVal sURL As String) As String
        Dim sServer As String = GetConfigSetting("serverurl")
        If sServer = "" Then Return sURL
        Return sServer.TrimEnd("/"c) & New Uri(sURL).PathAndQuery
    End Function

    Public Function GetTempFolder() As String
        Return GetMyDaldarixFolder() & "\Temp"
    End Function

    ' The Temp folder is not created here: AddLogEntry creates it when this throws.
    Public Sub logtofile(ByVal sMsg As String)
        IO.File.AppendAllText(GetTempFolder() & "\log.txt", StandardDate(Date.Now, True) & " " & sMsg & Environment.NewLine)
    End Sub

    Public Function getAppPath() As String
        Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c, "/"c)
    End Function

    ' Events keep being handled while waiting, so the window stays responsive.
    Public Sub pauseForMilliSecs(ByVal n As Integer)
        Dim pWatch As Stopwatch = Stopwatch.StartNew()
        Do While pWatch.ElapsedMilliseconds < n
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Public Sub pauseForSecs(ByVal n As Integer)
        pauseForMilliSecs(n * 1000)
    End Sub

    ''' <summary>
    ''' True when the file is gone afterwards, also when there was none.
    ''' </summary>
    Public Function DeleteFile(ByVal s As String) As Boolean
        Try
            If IO.File.Exists(s) Then IO.File.Delete(s)
        Catch
        End Try
        Return Not IO.File.Exists(s)
    End Function

    Public Sub DeleteFiles(ByVal sFolder As String, ByVal sWild As String)
        If Not IO.Directory.Exists(sFolder) Then Return
        For Each sFile As String In IO.Directory.GetFiles(sFolder, sWild)
            DeleteFile(sFile)
        Next
    End Sub

    ''' <summary>
    ''' Replaces an existing target; False when the move fails.
    ''' </summary>
    Public Function RenameFile(ByVal sFrom As String, ByVal sTo As String) As Boolean
        Try
            If IO.File.Exists(sTo) Then IO.File.Delete(sTo)
            IO.File.Move(sFrom, sTo)
        Catch
            Return False
        End Try
        Return True
    End Function

    Public Sub CopyFile(ByVal sFrom As String, ByVal sTo As String)
        IO.File.Copy(sFrom, sTo, True)
    End Sub

    Public Sub WriteCompleteFile(ByVal sFile As String, ByVal sText As String)
        IO.File.WriteAllText(sFile, sText)
    End Sub

    Public Function GetFileLength(ByVal s As String) As Long
        If Not IO.File.Exists(s) Then Return 0
        Return New IO.FileInfo(s).Length
    End Function

    ''' <summary>
    ''' Names are matched ignoring case, as Windows does, so "*.zip" also counts "a~000.ZIP".
    ''' </summary>
    Public Function GetFileCount(ByVal sFolder As String, ByVal sWild As String) As Integer
        If Not IO.Directory.Exists(sFolder) Then Return 0
        Dim iCount As Integer = 0
        For Each sFile As String In IO.Directory.GetFiles(sFolder)
            If IO.Path.GetFileName(sFile).ToUpper Like sWild.ToUpper Then iCount += 1
        Next
        Return iCount
    End Function

    ''' <summary>
    ''' The picture is copied out of a memory stream, so the file is not held open. Nothing when
    ''' the file can't be read as an image, so a preview never stops the caller.
    ''' </summary>
    Public Function LoadImageFromFileNoLocking(ByVal s As String) As Image
        Try
            Using pStream As New IO.MemoryStream(IO.File.ReadAllBytes(s))
                Using pImage As Image = Image.FromStream(pStream)
                    Return New Bitmap(pImage)
                End Using
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    Public Function StandardDate(ByVal dDate As Date, ByVal bWithTime As Boolean) As String
        If bWithTime Then Return dDate.ToString("yyyy-MM-dd HH:mm:ss")
        Return dDate.ToString("yyyy-MM-dd")
    End Function

    ''' <summary>
    ''' The field at 0-based index i; "" past the end.
    ''' </summary>
    Public Function getCSVField(ByVal i As Integer, ByVal s As String, ByVal sSep As String) As String
        Dim asFields() As String = Split(s, sSep)
        If i < 0 Or i >= asFields.Length Then Return ""
        Return asFields(i)
    End Function

    Public Function getCSVFieldI(ByVal i As Integer, ByVal s As String, ByVal sSep As String) As Integer
        Dim iValue As Integer = 0
        Integer.TryParse(getCSVField(i, s, sSep), iValue)
        Return iValue
    End Function

    Public Function getCharCount(ByVal s As String, ByVal sChar As String) As Integer
        Return Split(s, sChar).Length - 1
    End Function

    ''' <summary>
    ''' The nth folder name from the end of sPath, 1 being the last.
    ''' </summary>
    Public Function GetFolderLevel(ByVal n As Integer, ByVal sPath As String) As String
        Dim asParts() As String = sPath.Split(New Char() {"\"c, "/"c}, StringSplitOptions.RemoveEmptyEntries)
        If n < 1 Or n > asParts.Length Then Return ""
        Return asParts(asParts.Length - n)
    End Function

    Public Function ToDouble(ByVal s As String) As Double
        Dim dValue As Double = 0
        Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, dValue)
        Return dValue
    End Function

    ''' <summary>
    ''' sApp is a batch file, so it runs through the command interpreter that ComSpec names.
    ''' </summary>
    Public Sub StartNewApp(ByVal sApp As String, ByVal sArgs As String, ByVal bWait As Boolean, ByVal bHidden As Boolean, ByVal bMaximised As Boolean)
        Dim pInfo As New ProcessStartInfo(Environment.GetEnvironmentVariable("ComSpec"), "/c """ & sApp & """ " & sArgs)
        pInfo.UseShellExecute = False
        pInfo.CreateNoWindow = bHidden
        If bHidden Then
            pInfo.WindowStyle = ProcessWindowStyle.Hidden
        ElseIf bMaximised Then
            pInfo.WindowStyle = ProcessWindowStyle.Maximized
        End If
        Dim pProcess As Process = Process.Start(pInfo)
        If bWait Then pProcess.WaitForExit()
    End Sub

End Module
