Imports System.Globalization
Imports NetTopologySuite.Features

''' <summary>
''' Turns asset shapefiles into JFL feature files.
''' </summary>
Public Class JFLtoSHP

    ''' <summary>
    ''' One JFL line a record: every DBF attribute, _FOID the record's number, _GEOM the shape.
    ''' </summary>
    Public Sub ConvertSHPtoJFL(ByVal sSHP As String, ByVal sJFL As String, ByVal sTag As String)
        Dim pFeatures() As Feature
        ' The DBF is opened by the name the upload task archives; the library's own lookup only
        ' tries ".dbf", which misses "X.DBF" where names match case.
        Using pSHPStream As IO.Stream = IO.File.OpenRead(sSHP), pDBFStream As IO.Stream = IO.File.OpenRead(IO.Path.ChangeExtension(sSHP, ".DBF"))
            pFeatures = NetTopologySuite.IO.Esri.Shapefile.ReadAllFeatures(pSHPStream, pDBFStream)
        End Using
        Using pWriter As New IO.StreamWriter(sJFL, False)
            For i As Integer = 0 To pFeatures.Length - 1
                Dim pAttributes As IAttributesTable = pFeatures(i).Attributes
                pWriter.WriteLine(MakeJFLLine(sTag, CStr(i + 1), pFeatures(i).Geometry.AsText,
                                              pAttributes.GetNames.Select(Function(sName) New KeyValuePair(Of String, String)(sName, Convert.ToString(pAttributes(sName), CultureInfo.InvariantCulture)))))
            Next
        End Using
    End Sub

End Class
