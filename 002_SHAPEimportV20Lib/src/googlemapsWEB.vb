' Converts a point picked in the drawing from projected grid coordinates into geographic latitude
' and longitude, then requests a static map image for that spot from the Bing Maps imagery REST
' service. The command googleimageBING drives the whole flow. It runs the licence gate, finds the
' next free raster file number in the drawing's folder, and asks for a point, an image type and a
' zoom. It then chains EOVtoLATLONG into bursawolf to get degrees on the target ellipsoid.
' STringVesszo makes the numbers fit for a URL, and the link, target path, picked point and scale
' factor reach a WebBING dialog through its labels.
Imports System.Runtime.InteropServices.Marshal

Imports GmSoft.gmMAP
Imports GmSoft.gmSecure
Imports ACGIS.r1503
Imports ACGIS.r1703
Imports System.IO
Imports GrxCAD
Imports GrxCAD.Core
Imports GrxCAD.LayerTable
Imports GrxCAD.Colors
Imports GrxCAD.EditorInput
Imports GrxCAD.ApplicationServices
Imports GrxCAD.GraphicsInterface
Imports GrxCAD.DatabaseServices
Imports GrxCAD.Geometry
Imports GrxCAD.Runtime
Imports GrxCAD.Windows
Imports GrxCAD.Interop
Imports GrxCAD.Interop.Common

Public Class googlemapsWEB

    ''' <summary>
    ''' Returns a copy of the text with every comma turned into a dot, so a number formatted under a
    ''' culture with a decimal comma becomes valid in a URL: "47,5123" becomes "47.5123". An empty
    ''' input gives an empty string. The return type is implicit, so callers receive an Object.
    ''' </summary>
    Public Function STringVesszo(ByVal SzamBe2 As String)
        Dim SzamKi As String = ""
        Dim I2 As Integer
        Dim CHA2 As String = ","

        For I2 = 1 To SzamBe2.Length
            If CHA2.Contains(Mid(SzamBe2, I2, 1)) Then
                SzamKi = SzamKi & "."
            Else
                SzamKi = SzamKi & Mid(SzamBe2, I2, 1)
            End If
        Next I2
        Return SzamKi
    End Function
    ''' <summary>
    ''' rad and fok convert between degrees and radians. bursawolf uses rad to turn arc-second
    ''' rotations into radians: rad(0.312 / 3600) is about 1.51e-6.
    ''' </summary>
    Function rad(bemegy As Double) As Double
        rad = bemegy * Math.PI / 180
    End Function
    Function fok(bemegy As Double) As Double
        fok = bemegy * 180 / Math.PI
    End Function
    ''' <summary>
    ''' Returns Math.Atan(Y / X), so the result depends only on the ratio and always lies strictly
    ''' between -π/2 and π/2. X = 0 returns 0 instead of dividing by zero. X is the divisor:
    ''' Atan_2(2, 1) is Atan(0.5), about 0.4636 rad.
    ''' </summary>
    Function Atan_2(X As Double, Y As Double) As Double
        If (X <> 0) Then
            Atan_2 = Math.Atan(Y / X)
        Else
            Atan_2 = 0
        End If
    End Function

    ''' <summary>
    ''' Initialises TheApp and reads the active document through TheApp.Acad.Application, then tries
    ''' to bring the application window to the front. If AppActivate throws, the error is swallowed
    ''' and the document is still returned.
    ''' </summary>
    Function AcadThisDrawing()
        Call TheApp.Initialize()
        Dim ThisDrawing As GcadVbaLib.GcadDocument = TheApp.Acad.Application.ActiveDocument
        Try
            AppActivate(TheApp.Acad.Application.Caption)
        Catch ex As Exception

        End Try
        Return ThisDrawing
    End Function

    ''' <summary>
    ''' Moves geodetic latitude B4 and longitude C4 (degrees) and height D4 from the source
    ''' ellipsoid to the target one. It goes to earth-centred Cartesian X3, Y3, Z3, applies three
    ''' shifts, three small rotations and a scale change, then converts back. The Double(2) comes
    ''' back as an Object holding latitude, longitude in degrees, and height.
    ''' </summary>
    Public Function bursawolf(ByVal B4 As Double, ByVal C4 As Double, ByVal D4 As Double) As Object
        Dim magassagel(2) As Double

        Dim E As Double = 0.0033529237272191623                                  ' /* lapultsag (kiindulo ellipszoid) */
        Dim V As Double = 2 * E - E * E
        Dim B As Double = B4 * Math.PI / 180                                     '/* Geodez szelesseg */
        Dim L As Double = C4 * Math.PI / 180                                     '/* Geodez hosszusag */
        ' N is the prime vertical radius of curvature on the source ellipsoid; V is its squared
        ' eccentricity, derived from the flattening E as 2E − E².
        Dim N As Double = 6378160 / Math.Sqrt(1 - V * Math.Sin(B) * Math.Sin(B))

        Dim X3 As Double = (N + D4) * Math.Cos(B) * Math.Cos(L)
        Dim Y3 As Double = (N + D4) * Math.Cos(B) * Math.Sin(L)
        Dim Z3 As Double = (N * (1 - V) + D4) * Math.Sin(B)

        Dim DSZ As Double = 52.684                                               ' /* X tengely menti eltolas */
        Dim KSZ As Double = -71.194                                              ' /* Y tengely menti eltolas */
        Dim MSZ As Double = -13.975                                              ' /* Z tengely menti eltolas */
        Dim XFK As Double = 0.312                                                ' /* forgatas az X körül */
        Dim YFK As Double = 0.1063                                               ' /* forgatas az Y körül */
        Dim ZFK As Double = 0.3729                                               ' /* forgatas a Z körül */
        Dim DKF As Double = 0.0000010191                                         ' /* meretarany */

        ' Small-angle rotation: each rotation is given in arc-seconds, so it is divided by 3600
        ' and turned into radians, and products of two rotations are dropped. The whole rotated
        ' vector is multiplied by 1 + DKF before the shift is added.
        Dim X4 As Double = DSZ + (1 + DKF) * (X3 + rad(ZFK / 3600) * Y3 - rad(YFK / 3600) * Z3)
        Dim Y4 As Double = KSZ + (1 + DKF) * (-X3 * rad(ZFK / 3600) + Y3 + Z3 * rad(XFK / 3600))
        Dim Z4 As Double = MSZ + (1 + DKF) * (X3 * rad(YFK / 3600) - Y3 * rad(XFK / 3600) + Z3)

        Dim E2 As Double = 0.0033528106718309896                                 ' 1/298.257223563
        Dim V2 As Double = 2 * E2 - E2 * E2
        Dim II As Double = 0.006739496756586904                                  ' /* masodik numerikus excentricitas (négyzetének) */

        ' Back to geodetic in one step, without iteration. Z is the distance from the polar axis,
        ' HATARTELJESEN is an auxiliary angle from the ratio of the axes, and B2 corrects it with
        ' the cubed sine and cosine terms. Because Atan_2 returns the plain arctangent, B2 and L2
        ' stay within ±90°.
        Dim Z As Double = Math.Sqrt(X4 * X4 + Y4 * Y4)
        Dim HATARTELJESEN As Double = Atan_2(Z * 6356752.3142, Z4 * 6378137)
        Dim B2 As Double = Atan_2(Z - V2 * 6378137 * Math.Cos(HATARTELJESEN) * Math.Cos(HATARTELJESEN) * Math.Cos(HATARTELJESEN), Z4 + II * 6356752.3142 * Math.Sin(HATARTELJESEN) * Math.Sin(HATARTELJESEN) * Math.Sin(HATARTELJESEN))
        Dim L2 As Double = Atan_2(X4, Y4)
        Dim N2 As Double = 6378137 / Math.Sqrt(1 - V2 * Math.Sin(B2) * Math.Sin(B2))

        magassagel(0) = fok(B2)
        magassagel(1) = fok(L2)
        ' Height along the normal: the horizontal distance divided by cos B2, minus the prime
        ' vertical radius N2 of the target ellipsoid.
        magassagel(2) = Z / Math.Cos(B2) - N2
        bursawolf = magassagel

    End Function

    ''' <summary>
    ''' Inverts the projected grid. After the false offsets 200000 and 650000 are subtracted, A1
    ''' drives latitude and B1 drives longitude. The grid is unrolled onto a sphere, the sphere is
    ''' rotated back to its reference position, and a series in the latitude difference moves the
    ''' point to the ellipsoid. Only elements 0 and 1 (latitude, longitude in degrees) are set;
    ''' element 2 stays 0.
    ''' </summary>
    Public Function EOVtoLATLONG(ByVal A1 As Double, ByVal B1 As Double) As Object

        Dim magassagel(2) As Double

        Dim foldrajzih As Double = 0.33246029532857035   'hossz
        Dim foldrajzim As Double = 0.8220500776893291    'szel
        Dim vetSZEL As Double = 47.122238277777775
        Dim vetSZELrad As Double = vetSZEL * Math.PI / 180

        Dim ELLNAGYTEN As Double = 6379296.419

        Dim xeov As Double = A1 - 200000
        Dim yeov As Double = B1 - 650000
        ' Inverse Mercator on a sphere of radius ELLNAGYTEN: latitude is 2·(atan(e^(x/R)) − π/4),
        ' and longitude is simply y/R. For A1 = 200000 and B1 = 650000 both are 0, which the
        ' rotation below maps to latitude foldrajzim and longitude 0.
        Dim latrad As Double = 2 * (Math.Atan(Math.E ^ (xeov / ELLNAGYTEN)) - (Math.PI / 4))
        Dim lonrad As Double = yeov / ELLNAGYTEN

        Dim vetPSZEL As Double = 47.166666666666664      '47° 10'
        Dim vetPSZEL_RAD As Double = Math.Asin((Math.Cos(foldrajzim) * Math.Sin(latrad)) + (Math.Sin(foldrajzim) * Math.Cos(latrad) * Math.Cos(lonrad)))
        Dim vetPHOSSZ_RAD As Double = Math.Asin(Math.Sin(lonrad) * Math.Cos(latrad) / Math.Cos(vetPSZEL_RAD))

        ' dLat is the spherical latitude difference from vetSZEL in arc-seconds, since 206264.806…
        ' is the number of arc-seconds per radian. The series expands around the fixed latitude
        ' vetPSZEL and divides each term back to radians.
        Dim dLat As Double = (vetPSZEL_RAD - vetSZELrad) * 206264.80624709636
        Dim fiRAD As Double = vetPSZEL * Math.PI / 180
        Dim nuB2 As Double = 272342738332.96875 * Math.Cos(fiRAD) * Math.Cos(fiRAD) / 6356774.516 / 6356774.516
        Dim eta2 As Double = Math.Sqrt(1 + nuB2)
        Dim VII As Double = 1.5 * nuB2 * Math.Tan(fiRAD) / 206264.80624709636
        Dim VIII As Double = 0.5 * nuB2 * (-1 + Math.Tan(fiRAD) * Math.Tan(fiRAD) - nuB2 + 5 * nuB2 * Math.Tan(fiRAD) * Math.Tan(fiRAD)) / eta2 / 206264.80624709636 / 206264.80624709636
        Dim lat As Double = fiRAD + dLat * eta2 / 206264.80624709636 - dLat * dLat * VII / 206264.80624709636 + dLat * dLat * dLat * VIII / 206264.80624709636
        ' The final longitude adds the reference longitude foldrajzih to the spherical longitude
        ' divided by 1.0007197049.
        Dim lon As Double = foldrajzih + vetPHOSSZ_RAD / 1.0007197049

        magassagel(0) = lat * 180 / Math.PI
        magassagel(1) = lon * 180 / Math.PI
        EOVtoLATLONG = magassagel

    End Function

    <CommandMethod("SpShBingImageWeb")> _
    Public Sub googleimageBING()
        Dim Password As New protect
        ' KG_ellenorok is called twice with the same file name, once for each branch. merendelo
        ' runs and the command stops only when three things hold together: the first check is
        ' false, KG_SYSF equals the marker text, and KG_ellenorokNET also returns false.
        If Password.KG_ellenorok("SyteVik.lic") = True Then Password.KG_SYS("LOFASZ")
        If Password.KG_ellenorok("SyteVik.lic") = False Then
            If Password.KG_SYSF.ToString = "KACSAMADAR" Then
                If Password.KG_ellenorokNET() = False Then
                    Password.merendelo()
                    Exit Sub
                End If
            End If
        End If
        If Password.KG_ellenorokNETkill() = False Then Exit Sub

        Password.phprequestki()
        Dim pontwgs(2) As Double
        Dim coordinateslat As Object
        Dim AcadThisDrawing As GcadVbaLib.GcadDocument
        AcadThisDrawing = Me.AcadThisDrawing()

        Dim sLAT As String
        Dim sLONG As String
        Dim sUrlLat As String
        Dim sUrlSelect As String
        Dim sUrlGomb As String
        Dim seridatk(2) As Double

        Dim sFileINDEX As String = "0"
        Dim sFileDIR As String
        Dim sRasterName As String = "googleraster"
        Dim iKepszorzo As Double = 263

        Try
            ' The folder is the full path with the file name cut off. Each PNG whose name contains
            ' googleraster is split on underscores, and Val reads its second part up to the first
            ' non-digit: googleraster_3.png gives 3. The highest index plus one is used, so with
            ' _1 and _3 present the new file is googleraster_4.png, and with none it is _1. An
            ' unreadable folder, or a matching name with no underscore, lands in the Catch.
            sFileDIR = Mid(AcadThisDrawing.FullName, 1, AcadThisDrawing.FullName.Length - AcadThisDrawing.Name.Length)
            Dim di As New IO.DirectoryInfo(sFileDIR)
            Dim aryFi As IO.FileInfo() = di.GetFiles("*.png")
            Dim fi As IO.FileInfo
            For Each fi In aryFi
                If fi.Name.Contains(sRasterName) Then
                    Dim odi = fi.Name.Split("_")
                    Dim sINDEX As String = odi(1)
                    If Val(sINDEX) > Val(sFileINDEX) Then
                        sFileINDEX = sINDEX
                    End If
                End If
            Next
            sFileINDEX = (Val(sFileINDEX) + 1).ToString
        Catch ex As Exception
            MsgBox("Mentse el a rajzot !!!")
            Exit Sub
        End Try

        Try
            pontwgs = AcadThisDrawing.Utility.GetPoint(, "Kérem bökjön egy pontot a rajzban:")
            ' Any reply other than 1, 2 or 3, including an empty one, keeps Aerial.
            Dim sUrlKep As String = AcadThisDrawing.Utility.GetString(0, "Kérem a kép típusát: [1]Aerial with a road overlay <[2]Aerial> [3]Roads ")
            Dim sUrlKepTipus As String = "Aerial"
            If sUrlKep = "1" Then sUrlKepTipus = "AerialWithLabels"
            If sUrlKep = "2" Then sUrlKepTipus = "Aerial"
            If sUrlKep = "3" Then sUrlKepTipus = "Road"

            ' Each step lowers the map level by one and doubles iKepszorzo. Choice 1 is level 19
            ' with 131.5, and choice 4 is level 16 with 1052. Any other reply keeps level 18 and
            ' 263.
            Dim Kepnagyit As String = AcadThisDrawing.Utility.GetString(0, "Kérem a nagyítást: [1],<[2]>,[3],[4],[5],[6]: ")
            Dim sUrlKepNagy As String = "18"
            iKepszorzo = 263
            If Kepnagyit = "1" Then
                sUrlKepNagy = "19"
                iKepszorzo = 263.0 / 2
            End If
            If Kepnagyit = "2" Then
                sUrlKepNagy = "18"
                iKepszorzo = 263.0
            End If
            If Kepnagyit = "3" Then
                sUrlKepNagy = "17"
                iKepszorzo = 263.0 * 2
            End If
            If Kepnagyit = "4" Then
                sUrlKepNagy = "16"
                iKepszorzo = 263.0 * 4
            End If
            If Kepnagyit = "5" Then
                sUrlKepNagy = "15"
                iKepszorzo = 263.0 * 8
            End If
            If Kepnagyit = "6" Then
                sUrlKepNagy = "14"
                iKepszorzo = 263.0 * 16
            End If


            'NORD NORF KONVERT-->
            coordinateslat = Me.EOVtoLATLONG(pontwgs(1), pontwgs(0))
            ' The line above passes the picked point's Y as A1 and its X as B1. The result then
            ' moves to the target ellipsoid with height 0, and only its first two elements are
            ' used.
            coordinateslat = Me.bursawolf(coordinateslat(0), coordinateslat(1), 0.0)

            ' Element 0 (latitude) goes first into the URL's centre point and element 1
            ' (longitude) second. Turning a Double into text follows the current culture, which is
            ' why any decimal comma is swapped for a dot.
            sLONG = Me.STringVesszo((coordinateslat(0)))
            sLAT = Me.STringVesszo((coordinateslat(1)))

            ' Asks for a 640×640 PNG centred on that point at the chosen level and image type.
            sUrlLat = "https://dev.virtualearth.net/REST/V1/Imagery/Map/" & sUrlKepTipus & "/" & sLONG & "," & sLAT & "/" & sUrlKepNagy & "?mapSize=640,640&format=png&key=YOUR_BING_MAPS_KEY"

            Dim bingform As New WebBING()
            ' The dialog gets its inputs only through label texts. These are the target path
            ' (folder, raster name and new index), the URL, the picked X and Y with dots as
            ' decimal separators, and the scale factor.
            bingform.LabelFOLDER.Text = sFileDIR & sRasterName & "_" & sFileINDEX & ".png"
            bingform.LabelLINK.Text = sUrlLat
            bingform.LabelGETP_0.Text = Me.STringVesszo(pontwgs(0).ToString)
            bingform.LabelGETP_1.Text = Me.STringVesszo(pontwgs(1).ToString)
            bingform.LabelKepszorzo.Text = iKepszorzo
            bingform.WebBrowserBING.Navigate("https://www.mapviewer.example/")

            ' ShowDialog blocks until the form closes, and the form is disposed afterwards. Any
            ' exception from the prompts, the conversions or the form ends in the connection
            ' message below.
            bingform.ShowDialog()
            bingform.Dispose()
        Catch ex As Exception
            MsgBox("Nincs internet kapcsolat vagy a Windows blokkolja a hozzáférést a BING szerverhez !!!")
        End Try

    End Sub


End Class
