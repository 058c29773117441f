Imports System.Text.RegularExpressions

''' <summary>
''' A grid coordinate; New(sWKT) reads "POINT (x y z)", z being 0 when absent.
''' </summary>
Public Class Point3D
    Public X As Double
    Public Y As Double
    Public Z As Double

    Public Sub New(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double)
        X = dX
        Y = dY
        Z = dZ
    End Sub

    Public Sub New(ByVal sWKT As String)
        Dim pts As New List(Of Point3D)
        WKTtoPTS(sWKT, pts)
        If pts.Count = 0 Then Return
        X = pts(0).X
        Y = pts(0).Y
        Z = pts(0).Z
    End Sub
End Class

Public Structure dRECT3d
    Public pLL As Point3D
    Public pUR As Point3D
End Structure

''' <summary>
''' JFL lines are flat JSON objects of string values, one feature a line; _GEOM holds WKT.
''' </summary>
Public Module pelritoJFL

    Private Function FieldPattern(ByVal sField As String) As String
        Return """" & Regex.Escape(sField) & """\s*:\s*""((?:[^""\\]|\\.)*)"""
    End Function

    Public Function ExtractJSONfield(ByVal sField As String, ByVal sLine As String) As String
        Dim pMatch As Match = Regex.Match(sLine, FieldPattern(sField))
        If Not pMatch.Success Then Return ""
        Return Regex.Replace(pMatch.Groups(1).Value, "\\(.)", "$1")
    End Function

    ''' <summary>
    ''' The line with sField set to sValue; the field is added at the end when absent.
    ''' </summary>
    Public Function ReplaceJSONfield(ByVal sField As String, ByVal sValue As String, ByVal sLine As String) As String
        Dim sEscaped As String = sValue.Replace("\", "\\").Replace("""", "\""")
        Dim pMatch As Match = Regex.Match(sLine, FieldPattern(sField))
        If pMatch.Success Then
            Dim pGroup As Group = pMatch.Groups(1)
            Return sLine.Substring(0, pGroup.Index) & sEscaped & sLine.Substring(pGroup.Index + pGroup.Length)
        End If
        Dim iEnd As Integer = sLine.LastIndexOf("}")
        Dim sNew As String = """" & sField & """:""" & sEscaped & """"
        If sLine.Substring(0, iEnd).Trim.EndsWith("{") = False Then sNew = "," & sNew
        Return sLine.Substring(0, iEnd) & sNew & sLine.Substring(iEnd)
    End Function

    ''' <summary>
    ''' One feature's JFL line: _CLASS and _OWNER from the text before and after the tag's first
    ''' "~" or ",", then _FOID, _GEOM and the feature's own fields.
    ''' </summary>
    Friend Function MakeJFLLine(ByVal sTag As String, ByVal sFOID As String, ByVal sGeom As String, ByVal pFields As IEnumerable(Of KeyValuePair(Of String, String))) As String
        Dim iSep As Integer = sTag.IndexOfAny(New Char() {"~"c, ","c})
        Dim sLine As String = ReplaceJSONfield("_CLASS", If(iSep < 0, sTag, sTag.Substring(0, iSep)), "{}")
        sLine = ReplaceJSONfield("_OWNER", If(iSep < 0, "", sTag.Substring(iSep + 1)), sLine)
        sLine = ReplaceJSONfield("_FOID", sFOID, sLine)
        sLine = ReplaceJSONfield("_GEOM", sGeom, sLine)
        For Each pField As KeyValuePair(Of String, String) In pFields
            sLine = ReplaceJSONfield(pField.Key, pField.Value, sLine)
        Next
        Return sLine
    End Function

    ''' <summary>
    ''' Appends every coordinate of a POINT, LINESTRING, MULTILINESTRING or POLYGON to pts.
    ''' </summary>
    Public Sub WKTtoPTS(ByVal sGeom As String, ByVal pts As List(Of Point3D))
        Dim iStart As Integer = sGeom.IndexOf("(")
        If iStart < 0 Then Return
        Dim sCoords As String = sGeom.Substring(iStart).Replace("(", ",").Replace(")", ",")
        For Each sCoord As String In sCoords.Split(","c)
            Dim asOrd() As String = sCoord.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If asOrd.Length < 2 Then Continue For
            pts.Add(New Point3D(ToDouble(asOrd(0)), ToDouble(asOrd(1)), If(asOrd.Length > 2, ToDouble(asOrd(2)), 0)))
        Next
    End Sub

    Public Function GetNodeListRectangle(ByVal pts As List(Of Point3D)) As dRECT3d
        Dim pRect As dRECT3d
        pRect.pLL = New Point3D(Double.MaxValue, Double.MaxValue, Double.MaxValue)
        pRect.pUR = New Point3D(Double.MinValue, Double.MinValue, Double.MinValue)
        For Each pt As Point3D In pts
            pRect.pLL.X = Math.Min(pRect.pLL.X, pt.X)
            pRect.pLL.Y = Math.Min(pRect.pLL.Y, pt.Y)
            pRect.pLL.Z = Math.Min(pRect.pLL.Z, pt.Z)
            pRect.pUR.X = Math.Max(pRect.pUR.X, pt.X)
            pRect.pUR.Y = Math.Max(pRect.pUR.Y, pt.Y)
            pRect.pUR.Z = Math.Max(pRect.pUR.Z, pt.Z)
        Next
        Return pRect
    End Function

    ' Edges count as inside; only X and Y are tested.
    Public Function is_between(ByVal pt As Point3D, ByVal pLL As Point3D, ByVal pUR As Point3D) As Boolean
        Return pt.X >= pLL.X And pt.X <= pUR.X And pt.Y >= pLL.Y And pt.Y <= pUR.Y
    End Function

    Public Function GetDist(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        Return Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
    End Function

    Public Function CalcTotalLength(ByVal pts As List(Of Point3D), ByVal b3D As Boolean) As Double
        Dim dLength As Double = 0
        For i As Integer = 1 To pts.Count - 1
            Dim dPlan As Double = GetDist(pts(i - 1).X, pts(i - 1).Y, pts(i).X, pts(i).Y)
            If b3D Then dPlan = Math.Sqrt(dPlan ^ 2 + (pts(i).Z - pts(i - 1).Z) ^ 2)
            dLength += dPlan
        Next
        Return dLength
    End Function

    ''' <summary>
    ''' Drops pt onto the nearest segment: dA gets the distance along the line to the foot,
    ''' dB the distance from the line, positive on the left of the line's direction.
    ''' </summary>
    Public Function CalcChainageDownLine(ByVal pts As List(Of Point3D), ByVal pt As Point3D, ByRef dA As Double, ByRef dB As Double) As Boolean
        If pts.Count < 2 Then Return False
        Dim dBest As Double = Double.MaxValue
        Dim dStart As Double = 0
        For i As Integer = 1 To pts.Count - 1
            Dim dDX As Double = pts(i).X - pts(i - 1).X
            Dim dDY As Double = pts(i).Y - pts(i - 1).Y
            Dim dSeg As Double = GetDist(0, 0, dDX, dDY)
            Dim dT As Double = 0
            If dSeg > 0 Then dT = Math.Max(0, Math.Min(1, ((pt.X - pts(i - 1).X) * dDX + (pt.Y - pts(i - 1).Y) * dDY) / (dSeg * dSeg)))
            Dim dFootX As Double = pts(i - 1).X + dT * dDX
            Dim dFootY As Double = pts(i - 1).Y + dT * dDY
            Dim dOff As Double = GetDist(dFootX, dFootY, pt.X, pt.Y)
            If dOff < dBest Then
                dBest = dOff
                dA = dStart + dT * dSeg
                dB = If(dDX * (pt.Y - pts(i - 1).Y) - dDY * (pt.X - pts(i - 1).X) < 0, -dOff, dOff)
            End If
            dStart += dSeg
        Next
        Return True
    End Function

End Module
