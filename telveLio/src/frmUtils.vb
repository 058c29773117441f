' On a link click, asks for an input file and a distance tolerance, then writes a copy with a
' "-dedup" suffix beside it. A line is dropped when its POINT geometry lies within the tolerance
' of a line already kept, so the first line of any close group wins, and the number dropped is
' shown.
Imports System.IO
Public Class frmUtils
    ''' <summary>
    ''' Returns -1 if the input is missing, otherwise the count of dropped lines; the output file is
    ''' overwritten. Each point is compared against every kept line.
    ''' </summary>
    Private Function ReduceJFL(sOriginalJFL As String,
                               sNewJFL As String,
                               dTol As Double) As Integer

        Dim nRemoved As Integer = 0

        If Not File.Exists(sOriginalJFL) Then Return -1


        Dim aLines() As String = File.ReadAllLines(sOriginalJFL)
        Dim lLinesIsOK As New List(Of String)

        Dim oWriter As New StreamWriter(sNewJFL)

        ' Closed also when a line fails, so the file is not left open.
        Try
            For Each JFL As String In aLines
                Dim dPt As Point3D = Nothing
                Dim bDuplicate As Boolean = False
                Dim sGeom = ExtractJSONfield("_GEOM", JFL)
                ' Lines without POINT geometry are always written and never block later lines.
                If sGeom.StartsWith("POINT") Then
                    dPt = New Point3D(sGeom)

                    For Each okLine As String In lLinesIsOK
                        Dim sGeom2 = ExtractJSONfield("_GEOM", okLine)
                        If sGeom2.StartsWith("POINT") Then
                            Dim dPtJ = New Point3D(sGeom2)
                            ' Only X and Y are compared, and the test is strict: with tolerance 3,
                            ' a point 2 units away is dropped but one 3 units away stays.
                            If GetDist(dPt.X, dPt.Y, dPtJ.X, dPtJ.Y) < dTol Then
                                nRemoved += 1
                                bDuplicate = True
                                Exit For
                            End If
                        End If
                    Next
                End If
                If Not bDuplicate Then
                    oWriter.WriteLine(JFL)
                    lLinesIsOK.Add(JFL)
                End If
            Next
        Finally
            oWriter.Close()
        End Try
        Return nRemoved
    End Function

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        Dim sJFL As String = InputBox("JFL to Reduce", , "D:\my MX Exports\Project\Imagery\20180726_Manc\20180726_Manc.JFL")
        If sJFL = "" Then Return

        Dim sDedup = InputBox("Dedup Tol", , "3")
        If sDedup = "" Then Return

        ' For example, C:\a\b.JFL becomes C:\a\b-dedup.JFL.
        Dim sNewJFL = Path.GetDirectoryName(sJFL) & "\" & Path.GetFileNameWithoutExtension(sJFL) & "-dedup" & Path.GetExtension(sJFL)

        Dim nRemoved = ReduceJFL(sJFL, sNewJFL, ToDouble(sDedup))

        ' A missing input file shows as "-1 Removed".
        MessageBox.Show(nRemoved & " Removed")


    End Sub
End Class
