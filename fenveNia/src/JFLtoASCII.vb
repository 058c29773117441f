''' <summary>
''' Turns survey CSV exports into JFL feature files.
''' </summary>
Public Class JFLtoASCII

    ''' <summary>
    ''' The CSV's first row names its columns; each later row becomes one JFL line holding every
    ''' column, with _FOID from Time and _GEOM from Easting, Northing and Height.
    ''' </summary>
    Public Sub ConvertMX7toJFL(ByVal sCSV As String, ByVal sJFL As String, ByVal sTag As String, ByVal bAppend As Boolean)
        Dim asLines() As String = IO.File.ReadAllLines(sCSV)
        If asLines.Length = 0 Then Return
        Dim asNames() As String = asLines(0).Split(","c).Select(Function(s) s.Trim.Trim(""""c)).ToArray
        Dim sSep As String = ","
        Dim iTime As Integer = Array.IndexOf(asNames, "Time")
        Dim iEasting As Integer = Array.IndexOf(asNames, "Easting")
        Dim iNorthing As Integer = Array.IndexOf(asNames, "Northing")
        Dim iHeight As Integer = Array.IndexOf(asNames, "Height")
        Using pWriter As New IO.StreamWriter(sJFL, bAppend)
            For i As Integer = 1 To asLines.Length - 1
                Dim sRow As String = asLines(i)
                If sRow.Trim = "" Then Continue For
                Dim sGeom As String = "POINT (" & getCSVField(iEasting, sRow, sSep).Trim & " " & getCSVField(iNorthing, sRow, sSep).Trim & " " & getCSVField(iHeight, sRow, sSep).Trim & ")"
                pWriter.WriteLine(MakeJFLLine(sTag, getCSVField(iTime, sRow, sSep).Trim, sGeom,
                                              asNames.Select(Function(sName, j) New KeyValuePair(Of String, String)(sName, getCSVField(j, sRow, sSep).Trim.Trim(""""c)))))
            Next
        End Using
    End Sub

End Class
