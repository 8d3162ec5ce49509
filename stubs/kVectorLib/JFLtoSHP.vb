' Stand-in for the maker's vector library (kVectorLib), which cannot be had: only the member that
' K-Snap calls. It reads a shapefile through NetTopologySuite.IO.Esri.Shapefile and writes it as
' JFL, one line a record.
Imports System.Globalization
Imports System.IO
Imports NetTopologySuite.IO.Esri

Public Class JFLtoSHP

    ''' <summary>
    ''' Writes one line per record of sSHP to sJFL: {_CLASS:"name",_GEOM:"WKT",FIELD:"value",...},
    ''' keys bare, values quoted with " and \ escaped, DBF fields in their order. On a failure no
    ''' JFL is left. The third argument is not used.
    ''' </summary>
    Public Function ConvertSHPtoJFL(ByVal sSHP As String, ByVal sJFL As String, ByVal sUnused As String) As Boolean
        Dim sClass As String = Path.GetFileNameWithoutExtension(sSHP)
        File.Delete(sJFL)
        Try
            Using oShp As Stream = File.OpenRead(sSHP), oDbf As Stream = File.OpenRead(FindBeside(sSHP, ".dbf")),
                  oReader As Shapefiles.Readers.ShapefileReader = Shapefile.OpenRead(oShp, oDbf),
                  oOut As New StreamWriter(sJFL)
                Do While oReader.Read()
                    ' A one-part line or point is written as itself, not as a collection of one.
                    Dim oGeom As NetTopologySuite.Geometries.Geometry = oReader.Geometry
                    If oGeom.NumGeometries = 1 Then oGeom = oGeom.GetGeometryN(0)
                    Dim sLine As String = "{_CLASS:" & Quote(sClass) & ",_GEOM:" & Quote(oGeom.AsText())
                    For Each oField As Dbf.Fields.DbfField In oReader.Fields
                        sLine = sLine & "," & oField.Name & ":" & Quote(AsText(oField.Value))
                    Next
                    oOut.WriteLine(sLine & "}")
                Loop
            End Using
        Catch ex As Exception
            File.Delete(sJFL)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' The file beside sFile with the extension sExt, found without regard to case (Signs.SHP
    ''' beside Signs.DBF).
    ''' </summary>
    Private Function FindBeside(ByVal sFile As String, ByVal sExt As String) As String
        Dim sWanted As String = Path.GetFileNameWithoutExtension(sFile) & sExt
        For Each sCandidate As String In Directory.GetFiles(Path.GetDirectoryName(sFile))
            If String.Equals(Path.GetFileName(sCandidate), sWanted, StringComparison.OrdinalIgnoreCase) Then Return sCandidate
        Next
        Return Path.ChangeExtension(sFile, sExt)
    End Function

    Private Function AsText(ByVal oValue As Object) As String
        If TypeOf oValue Is Date Then Return CDate(oValue).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        Return Convert.ToString(oValue, CultureInfo.InvariantCulture)
    End Function

    Private Function Quote(ByVal sValue As String) As String
        Return """" & sValue.Replace("\", "\\").Replace("""", "\""") & """"
    End Function

End Class
