' Converts between local easting/northing/height and WGS84 latitude/longitude/altitude through one
' of two backends, chosen once in the constructor. The backends are the PFTCoordinateTransformer
' library, loaded from a settings file, or the pelrito UKCoordSys converter. The constructor sets
' _bUsePFTools and creates at most one converter. Both conversion methods branch on that flag and
' return False when the chosen converter is Nothing or throws.
Imports PFTCoordinateTransformer
Imports System.IO


Public Class DesktopCoordSysConverter
    Private myTrimbleConverter As PFTCoordinateTransformer.CoordinateTransformer
    Private myPELRITOConvertor As pelrito.UKCoordSys
    Private _bUsePFTools As Boolean = True
    Public Sub New(ByVal sDAT As String)
        ' A descriptor containing "Integrated" selects the pelrito converter; any other value is
        ' treated as the path of a settings file.
        If sDAT.Contains("Integrated") Then
            _bUsePFTools = False

            myPELRITOConvertor = New pelrito.UKCoordSys
            Dim sPath As String = pelritoUtils.GetMyDaldarixFolder + "\Resources\OSTN02.TRN"
            Dim nMethod As Integer = 0
            ' Later checks override earlier ones, so "Integrated OSTN ITM" gives method 3, and a
            ' descriptor with none of the keywords leaves 0. The OSTN02.TRN path is passed
            ' whichever method is chosen.
            If sDAT.Contains("OSTN") Then nMethod = 1
            If sDAT.Contains("75") Then nMethod = 2
            If sDAT.Contains("ITM") Then nMethod = 3

            ' If the setup is refused, the converter is discarded so conversions return False
            ' instead of calling it.
            If myPELRITOConvertor.SetCoordSystem(nMethod, sPath) = False Then
                myPELRITOConvertor = Nothing
            End If

        Else
            _bUsePFTools = True
            ' A missing file leaves no transformer, so every conversion returns False.
            If File.Exists(sDAT) = False Then Exit Sub

            Dim myReader As New System.IO.StreamReader(sDAT)
            Dim sConversionString As String = myReader.ReadToEnd()
            myReader.Close()

            Try
                Me.myTrimbleConverter = New PFTCoordinateTransformer.CoordinateTransformerClass
                Dim retval As PFTCoordinateTransformer.CoordinateTransformerErrorCode
                retval = Me.myTrimbleConverter.LoadTransformerSettings(sConversionString)
                ' A non-zero error code offers the coordinate system dialog, and an accepted
                ' choice overwrites the file so the next load reads it. Whether the dialog is
                ' accepted or cancelled, the constructor exits with the transformer still
                ' assigned.
                If retval <> 0 Then
                    If Me.myTrimbleConverter.ShowCoordinateSystemDialog() Then

                        ''get new transformer settings
                        Me.myTrimbleConverter.GetTransformerSettings(sConversionString)

                        ''...and save
                        Dim myWriter As New System.IO.StreamWriter(sDAT)
                        myWriter.Write(sConversionString)
                        myWriter.Close()
                    Else
                        Exit Sub
                    End If
                    Exit Sub
                End If
            Catch ex As Exception
                ' Settings that fail to load leave no transformer, so every conversion returns False.
                Me.myTrimbleConverter = Nothing
            End Try
        End If
    End Sub
    Public Function ENZtoLatLngAlt(ByVal dE As Double, ByVal dN As Double, ByVal dZ As Double, _
                                   ByRef dLat As Double, ByRef dLng As Double, ByRef dAlt As Double) As Boolean
        Try
            ' Outputs are zeroed before any check, so each early False from the guards leaves 0,
            ' 0, 0.
            dLat = 0
            dLng = 0
            dAlt = 0
            If _bUsePFTools Then
                If Me.myTrimbleConverter Is Nothing Then Return False
                Me.myTrimbleConverter.TransformToWGS84(dE, dN, dZ, dLat, dLng, dAlt)
            Else
                If Me.myPELRITOConvertor Is Nothing Then Return False
                Me.myPELRITOConvertor.ENZToLatLngAlt(dE, dN, dZ, dLat, dLng, dAlt)
            End If
        Catch
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Inverse of ENZtoLatLngAlt, with the same backend choice, zeroing and False-on-failure rules.
    ''' </summary>
    Public Function LatLngAlttoENZ(ByVal dLat As Double, ByVal dLng As Double, ByVal dAlt As Double, _
                                  ByRef dE As Double, ByRef dN As Double, ByRef dZ As Double) As Boolean
        Try
            dE = 0
            dN = 0
            dZ = 0
            If _bUsePFTools Then
                If Me.myTrimbleConverter Is Nothing Then Return False
                Me.myTrimbleConverter.TransformFromWGS84(dLat, dLng, dAlt, dE, dN, dZ)
            Else
                If Me.myPELRITOConvertor Is Nothing Then Return False
                Me.myPELRITOConvertor.LatLngAltToENZ(dLat, dLng, dAlt, dE, dN, dZ)
            End If
        Catch
            Return False
        End Try
        Return True
    End Function


End Class
