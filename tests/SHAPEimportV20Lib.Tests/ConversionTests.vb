''' <summary>
''' J11: googlemaps and googlemapsWEB turn a picked EOV point (the drawing's X is the EOV easting,
''' its Y the northing) into latitude and longitude. Reference values: PROJ 9 (cs2cs), EPSG:23700
''' (EOV) to EPSG:4237 (HD72 geographic) for EOVtoLATLONG, and to EPSG:4326 (WGS 84, operation
''' "HD72 to WGS 84 (4)", accurate to 1 m) for EOVtoLATLONG followed by bursawolf.
''' </summary>
Public Class ConversionTests
    ''' <summary>About 2 m; a wrong constant or sign moves the point far more.</summary>
    Private Const Tolerance = 0.00002

    Public Shared ReadOnly Points As New TheoryData(Of Double, Double, Double, Double, Double, Double) From {
        {650000, 240000, 47.50420138, 19.04857178, 47.50393211, 19.04744467},
        {800000, 100000, 46.22801853, 20.9930599, 46.22776935, 20.99194845},
        {530000, 170000, 46.86365247, 17.47459367, 46.86336858, 17.47348979}}

    <Theory>
    <MemberData(NameOf(Points))>
    Public Sub BothClassesConvertAnEovPointToHd72AndWgs84(easting As Double, northing As Double, hd72Lat As Double, hd72Lon As Double, wgsLat As Double, wgsLon As Double)
        For Each converter As Object In {New googlemaps(), New googlemapsWEB()}
            Dim hd72 = converter.EOVtoLATLONG(northing, easting)
            Assert.Equal(hd72Lat, hd72(0), Tolerance)
            Assert.Equal(hd72Lon, hd72(1), Tolerance)
            Dim wgs = converter.bursawolf(hd72(0), hd72(1), 0)
            Assert.Equal(wgsLat, wgs(0), Tolerance)
            Assert.Equal(wgsLon, wgs(1), Tolerance)
        Next
    End Sub
End Class
