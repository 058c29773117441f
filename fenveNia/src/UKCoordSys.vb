Imports System.Globalization

Namespace pelrito

    ''' <summary>
    ''' The built-in conversions between WGS84 latitude/longitude/height (decimal degrees, metres)
    ''' and the British National Grid (Helmert or OSTN02), the Irish Grid and Irish Transverse
    ''' Mercator. A point that cannot be converted throws.
    ''' </summary>
    Public Class UKCoordSys
        ' WGS84 is the side every Helmert starts from; GRS80 is taken as the same datum (ETRS89).
        Private Const WGS84_A As Double = 6378137.0
        Private Const WGS84_B As Double = 6356752.314245
        Private Const GRS80_A As Double = 6378137.0
        Private Const GRS80_B As Double = 6356752.3141
        Private Const AIRY_A As Double = 6377563.396
        Private Const AIRY_B As Double = 6356256.909
        Private Const AIRYMOD_A As Double = 6377340.189
        Private Const AIRYMOD_B As Double = 6356034.447

        ' Ellipsoid and transverse Mercator constants of the selected grid (angles in radians).
        Private m_dA, m_dB, m_dF0, m_dLat0, m_dLng0, m_dE0, m_dN0 As Double
        ' WGS84 -> local datum: tx, ty, tz (m), rx, ry, rz (arc seconds), s (ppm); Nothing when
        ' the grid sits on WGS84/ETRS89 itself.
        Private m_adHelmert() As Double
        ' OSTN02 nodes keyed by (easting km, northing km): shift east, shift north, geoid height.
        Private m_pShifts As Dictionary(Of Long, Double())

        ''' <summary>
        ''' 0 National Grid by Helmert, 1 National Grid by the OSTN02 file sPath, 2 Irish Grid (TM75),
        ''' 3 ITM. False for any other method or an unreadable OSTN02 file.
        ''' </summary>
        Public Function SetCoordSystem(ByVal nMethod As Integer, ByVal sPath As String) As Boolean
            m_adHelmert = Nothing
            m_pShifts = Nothing
            Select Case nMethod
                Case 0
                    SetGrid(AIRY_A, AIRY_B, 0.9996012717, 49, -2, 400000, -100000)
                    m_adHelmert = New Double() {-446.448, 125.157, -542.06, -0.1502, -0.247, -0.8421, 20.4894}
                Case 1
                    ' OSTN02 shifts apply to ETRS89 projected with the National Grid's constants on GRS80.
                    SetGrid(GRS80_A, GRS80_B, 0.9996012717, 49, -2, 400000, -100000)
                    Dim pShifts As New Dictionary(Of Long, Double())
                    Try
                        For Each sLine As String In IO.File.ReadAllLines(sPath)
                            If sLine.Trim = "" Then Continue For
                            Dim asFields() As String = sLine.Split(","c)
                            Dim adValues(4) As Double
                            For i As Integer = 0 To 4
                                adValues(i) = Double.Parse(asFields(i), NumberStyles.Float, CultureInfo.InvariantCulture)
                            Next
                            pShifts(NodeKey(CInt(adValues(0) / 1000), CInt(adValues(1) / 1000))) = New Double() {adValues(2), adValues(3), adValues(4)}
                        Next
                    Catch
                        Return False
                    End Try
                    m_pShifts = pShifts
                Case 2
                    SetGrid(AIRYMOD_A, AIRYMOD_B, 1.000035, 53.5, -8, 200000, 250000)
                    m_adHelmert = New Double() {-482.53, 130.596, -564.557, 1.042, 0.214, 0.631, -8.15}
                Case 3
                    SetGrid(GRS80_A, GRS80_B, 0.99982, 53.5, -8, 600000, 750000)
                Case Else
                    Return False
            End Select
            Return True
        End Function

        Public Sub LatLngAltToENZ(ByVal dLat As Double, ByVal dLng As Double, ByVal dAlt As Double, _
                                  ByRef dE As Double, ByRef dN As Double, ByRef dZ As Double)
            Dim dGridLat As Double = dLat
            Dim dGridLng As Double = dLng
            Dim dH As Double = dAlt
            If m_adHelmert IsNot Nothing Then
                Dim dX, dY, dCZ As Double
                ToCartesian(dLat, dLng, dAlt, WGS84_A, WGS84_B, dX, dY, dCZ)
                Helmert(dX, dY, dCZ, 1)
                FromCartesian(dX, dY, dCZ, m_dA, m_dB, dGridLat, dGridLng, dH)
            End If
            Dim dGridE, dGridN As Double
            LatLngToGrid(dGridLat, dGridLng, dGridE, dGridN)
            If m_pShifts IsNot Nothing Then
                Dim adShift() As Double = ShiftAt(dGridE, dGridN)
                dGridE += adShift(0)
                dGridN += adShift(1)
                dH = dAlt - adShift(2)
            End If
            ' Outputs are written last, so a throw leaves the caller's values alone.
            dE = dGridE
            dN = dGridN
            dZ = dH
        End Sub

        Public Sub ENZToLatLngAlt(ByVal dE As Double, ByVal dN As Double, ByVal dZ As Double, _
                                  ByRef dLat As Double, ByRef dLng As Double, ByRef dAlt As Double)
            Dim dGridE As Double = dE
            Dim dGridN As Double = dN
            Dim dH As Double = dZ
            If m_pShifts IsNot Nothing Then
                ' The shifts belong to the unshifted point, which is found by iterating from the
                ' shifted one; they change by millimetres a metre, so a few rounds settle it.
                Dim adShift() As Double = ShiftAt(dE, dN)
                For iRound As Integer = 1 To 20
                    dGridE = dE - adShift(0)
                    dGridN = dN - adShift(1)
                    Dim adNext() As Double = ShiftAt(dGridE, dGridN)
                    Dim bSettled As Boolean = Math.Abs(adNext(0) - adShift(0)) < 0.0001 And Math.Abs(adNext(1) - adShift(1)) < 0.0001
                    adShift = adNext
                    If bSettled Then Exit For
                Next
                dGridE = dE - adShift(0)
                dGridN = dN - adShift(1)
                dH = dZ + adShift(2)
            End If
            Dim dGridLat, dGridLng As Double
            GridToLatLng(dGridE, dGridN, dGridLat, dGridLng)
            If m_adHelmert IsNot Nothing Then
                Dim dX, dY, dCZ As Double
                ToCartesian(dGridLat, dGridLng, dH, m_dA, m_dB, dX, dY, dCZ)
                ' The reverse Helmert is the forward one with every sign flipped; that is good to
                ' about a centimetre, far inside the few metres of the Helmert itself.
                Helmert(dX, dY, dCZ, -1)
                FromCartesian(dX, dY, dCZ, WGS84_A, WGS84_B, dGridLat, dGridLng, dH)
            End If
            dLat = dGridLat
            dLng = dGridLng
            dAlt = dH
        End Sub

        Private Sub SetGrid(ByVal dA As Double, ByVal dB As Double, ByVal dF0 As Double, ByVal dLat0 As Double, _
                            ByVal dLng0 As Double, ByVal dE0 As Double, ByVal dN0 As Double)
            m_dA = dA
            m_dB = dB
            m_dF0 = dF0
            m_dLat0 = dLat0 * Math.PI / 180
            m_dLng0 = dLng0 * Math.PI / 180
            m_dE0 = dE0
            m_dN0 = dN0
        End Sub

        Private Shared Function NodeKey(ByVal iEastKm As Integer, ByVal iNorthKm As Integer) As Long
            Return CLng(iEastKm) * 100000L + iNorthKm
        End Function

        ''' <summary>
        ''' Shifts bilinearly interpolated from the four nodes round the point; throws when one of
        ''' them is not loaded.
        ''' </summary>
        Private Function ShiftAt(ByVal dE As Double, ByVal dN As Double) As Double()
            Dim iEast As Integer = CInt(Math.Floor(dE / 1000))
            Dim iNorth As Integer = CInt(Math.Floor(dN / 1000))
            Dim dX As Double = dE / 1000 - iEast
            Dim dY As Double = dN / 1000 - iNorth
            Dim adSW() As Double = Nothing, adSE() As Double = Nothing, adNE() As Double = Nothing, adNW() As Double = Nothing
            If Not (m_pShifts.TryGetValue(NodeKey(iEast, iNorth), adSW) And m_pShifts.TryGetValue(NodeKey(iEast + 1, iNorth), adSE) _
                    And m_pShifts.TryGetValue(NodeKey(iEast + 1, iNorth + 1), adNE) And m_pShifts.TryGetValue(NodeKey(iEast, iNorth + 1), adNW)) Then
                Throw New ArgumentOutOfRangeException("dE", "Point " & dE & "," & dN & " is outside the OSTN02 grid")
            End If
            Dim adShift(2) As Double
            For i As Integer = 0 To 2
                adShift(i) = (1 - dX) * (1 - dY) * adSW(i) + dX * (1 - dY) * adSE(i) + dX * dY * adNE(i) + (1 - dX) * dY * adNW(i)
            Next
            Return adShift
        End Function

        ''' <summary>
        ''' The meridional arc from the origin latitude to dPhi (radians), scaled by F0.
        ''' </summary>
        Private Function MeridianArc(ByVal dPhi As Double) As Double
            Dim n As Double = (m_dA - m_dB) / (m_dA + m_dB)
            Dim dD As Double = dPhi - m_dLat0
            Dim dS As Double = dPhi + m_dLat0
            Return m_dB * m_dF0 * ((1 + n + 5 / 4 * n ^ 2 + 5 / 4 * n ^ 3) * dD _
                - (3 * n + 3 * n ^ 2 + 21 / 8 * n ^ 3) * Math.Sin(dD) * Math.Cos(dS) _
                + (15 / 8 * n ^ 2 + 15 / 8 * n ^ 3) * Math.Sin(2 * dD) * Math.Cos(2 * dS) _
                - 35 / 24 * n ^ 3 * Math.Sin(3 * dD) * Math.Cos(3 * dS))
        End Function

        ''' <summary>
        ''' Transverse Mercator, latitude/longitude in degrees on the grid's ellipsoid to easting/northing.
        ''' </summary>
        Private Sub LatLngToGrid(ByVal dLat As Double, ByVal dLng As Double, ByRef dE As Double, ByRef dN As Double)
            Dim dPhi As Double = dLat * Math.PI / 180
            Dim dL As Double = dLng * Math.PI / 180 - m_dLng0
            Dim dE2 As Double = 1 - (m_dB / m_dA) ^ 2
            Dim dSin As Double = Math.Sin(dPhi), dCos As Double = Math.Cos(dPhi), dTan2 As Double = Math.Tan(dPhi) ^ 2
            Dim dNu As Double = m_dA * m_dF0 / Math.Sqrt(1 - dE2 * dSin ^ 2)
            Dim dRho As Double = m_dA * m_dF0 * (1 - dE2) / (1 - dE2 * dSin ^ 2) ^ 1.5
            Dim dEta2 As Double = dNu / dRho - 1
            Dim dI As Double = MeridianArc(dPhi) + m_dN0
            Dim dII As Double = dNu / 2 * dSin * dCos
            Dim dIII As Double = dNu / 24 * dSin * dCos ^ 3 * (5 - dTan2 + 9 * dEta2)
            Dim dIIIA As Double = dNu / 720 * dSin * dCos ^ 5 * (61 - 58 * dTan2 + dTan2 ^ 2)
            Dim dIV As Double = dNu * dCos
            Dim dV As Double = dNu / 6 * dCos ^ 3 * (dNu / dRho - dTan2)
            Dim dVI As Double = dNu / 120 * dCos ^ 5 * (5 - 18 * dTan2 + dTan2 ^ 2 + 14 * dEta2 - 58 * dTan2 * dEta2)
            dN = dI + dII * dL ^ 2 + dIII * dL ^ 4 + dIIIA * dL ^ 6
            dE = m_dE0 + dIV * dL + dV * dL ^ 3 + dVI * dL ^ 5
        End Sub

        ''' <summary>
        ''' Inverse transverse Mercator, easting/northing to degrees on the grid's ellipsoid.
        ''' </summary>
        Private Sub GridToLatLng(ByVal dE As Double, ByVal dN As Double, ByRef dLat As Double, ByRef dLng As Double)
            ' The footpoint latitude is refined until its arc matches the northing to 0.01 mm.
            Dim dPhi As Double = (dN - m_dN0) / (m_dA * m_dF0) + m_dLat0
            Dim dM As Double = MeridianArc(dPhi)
            Do While Math.Abs(dN - m_dN0 - dM) >= 0.00001
                dPhi += (dN - m_dN0 - dM) / (m_dA * m_dF0)
                dM = MeridianArc(dPhi)
            Loop
            Dim dE2 As Double = 1 - (m_dB / m_dA) ^ 2
            Dim dSin As Double = Math.Sin(dPhi), dTan As Double = Math.Tan(dPhi), dSec As Double = 1 / Math.Cos(dPhi)
            Dim dNu As Double = m_dA * m_dF0 / Math.Sqrt(1 - dE2 * dSin ^ 2)
            Dim dRho As Double = m_dA * m_dF0 * (1 - dE2) / (1 - dE2 * dSin ^ 2) ^ 1.5
            Dim dEta2 As Double = dNu / dRho - 1
            Dim dVII As Double = dTan / (2 * dRho * dNu)
            Dim dVIII As Double = dTan / (24 * dRho * dNu ^ 3) * (5 + 3 * dTan ^ 2 + dEta2 - 9 * dTan ^ 2 * dEta2)
            Dim dIX As Double = dTan / (720 * dRho * dNu ^ 5) * (61 + 90 * dTan ^ 2 + 45 * dTan ^ 4)
            Dim dX As Double = dSec / dNu
            Dim dXI As Double = dSec / (6 * dNu ^ 3) * (dNu / dRho + 2 * dTan ^ 2)
            Dim dXII As Double = dSec / (120 * dNu ^ 5) * (5 + 28 * dTan ^ 2 + 24 * dTan ^ 4)
            Dim dXIIA As Double = dSec / (5040 * dNu ^ 7) * (61 + 662 * dTan ^ 2 + 1320 * dTan ^ 4 + 720 * dTan ^ 6)
            Dim dD As Double = dE - m_dE0
            dLat = (dPhi - dVII * dD ^ 2 + dVIII * dD ^ 4 - dIX * dD ^ 6) * 180 / Math.PI
            dLng = (m_dLng0 + dX * dD - dXI * dD ^ 3 + dXII * dD ^ 5 - dXIIA * dD ^ 7) * 180 / Math.PI
        End Sub

        Private Shared Sub ToCartesian(ByVal dLat As Double, ByVal dLng As Double, ByVal dH As Double, ByVal dA As Double, _
                                       ByVal dB As Double, ByRef dX As Double, ByRef dY As Double, ByRef dZ As Double)
            Dim dPhi As Double = dLat * Math.PI / 180
            Dim dLambda As Double = dLng * Math.PI / 180
            Dim dE2 As Double = 1 - (dB / dA) ^ 2
            Dim dNu As Double = dA / Math.Sqrt(1 - dE2 * Math.Sin(dPhi) ^ 2)
            dX = (dNu + dH) * Math.Cos(dPhi) * Math.Cos(dLambda)
            dY = (dNu + dH) * Math.Cos(dPhi) * Math.Sin(dLambda)
            dZ = ((1 - dE2) * dNu + dH) * Math.Sin(dPhi)
        End Sub

        Private Shared Sub FromCartesian(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double, ByVal dA As Double, _
                                         ByVal dB As Double, ByRef dLat As Double, ByRef dLng As Double, ByRef dH As Double)
            Dim dE2 As Double = 1 - (dB / dA) ^ 2
            Dim dP As Double = Math.Sqrt(dX ^ 2 + dY ^ 2)
            Dim dPhi As Double = Math.Atan2(dZ, dP * (1 - dE2))
            Dim dNu As Double
            ' Latitude and the prime vertical radius depend on each other; they settle in a few rounds.
            For iRound As Integer = 1 To 10
                dNu = dA / Math.Sqrt(1 - dE2 * Math.Sin(dPhi) ^ 2)
                dPhi = Math.Atan2(dZ + dE2 * dNu * Math.Sin(dPhi), dP)
            Next
            dNu = dA / Math.Sqrt(1 - dE2 * Math.Sin(dPhi) ^ 2)
            dLat = dPhi * 180 / Math.PI
            dLng = Math.Atan2(dY, dX) * 180 / Math.PI
            dH = dP / Math.Cos(dPhi) - dNu
        End Sub

        ''' <summary>
        ''' The 7-parameter (position vector) Helmert of m_adHelmert, applied in place; dSign -1 reverses it.
        ''' </summary>
        Private Sub Helmert(ByRef dX As Double, ByRef dY As Double, ByRef dZ As Double, ByVal dSign As Double)
            Dim dSecToRad As Double = Math.PI / (180 * 3600)
            Dim dTx As Double = dSign * m_adHelmert(0), dTy As Double = dSign * m_adHelmert(1), dTz As Double = dSign * m_adHelmert(2)
            Dim dRx As Double = dSign * m_adHelmert(3) * dSecToRad
            Dim dRy As Double = dSign * m_adHelmert(4) * dSecToRad
            Dim dRz As Double = dSign * m_adHelmert(5) * dSecToRad
            Dim dS As Double = 1 + dSign * m_adHelmert(6) / 1000000.0
            Dim dX2 As Double = dTx + dS * dX - dRz * dY + dRy * dZ
            Dim dY2 As Double = dTy + dRz * dX + dS * dY - dRx * dZ
            Dim dZ2 As Double = dTz - dRy * dX + dRx * dY + dS * dZ
            dX = dX2
            dY = dY2
            dZ = dZ2
        End Sub

    End Class

End Namespace
