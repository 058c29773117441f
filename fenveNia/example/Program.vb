Imports fenveNia

''' <summary>
''' Converts one point each way with every built-in ("Integrated") setting. The OSTN setting
''' needs OSTN02.TRN in Documents\Daldarix\Resources and prints its failure without it.
''' </summary>
Module Program

    Sub Main()
        ' Caister water tower for the British settings, the Spire of Dublin for the Irish ones.
        Dim asSettings() As String = {"Integrated", "Integrated OSTN", "Integrated 75", "Integrated ITM"}
        Dim adLat() As Double = {52.6580078, 52.6580078, 53.34979, 53.34979}
        Dim adLng() As Double = {1.716074, 1.716074, -6.26025, -6.26025}
        For i As Integer = 0 To asSettings.Length - 1
            Dim pConverter As New DesktopCoordSysConverter(asSettings(i))
            Dim dE, dN, dZ, dLat, dLng, dAlt As Double
            If Not pConverter.LatLngAlttoENZ(adLat(i), adLng(i), 100, dE, dN, dZ) Then
                Console.WriteLine("{0}: conversion failed", asSettings(i))
                Continue For
            End If
            pConverter.ENZtoLatLngAlt(dE, dN, dZ, dLat, dLng, dAlt)
            Console.WriteLine("{0}: {1}, {2}, 100 -> E {3:F3} N {4:F3} Z {5:F3} -> {6:F8}, {7:F8}, {8:F3}", _
                              asSettings(i), adLat(i), adLng(i), dE, dN, dZ, dLat, dLng, dAlt)
        Next
    End Sub

End Module
