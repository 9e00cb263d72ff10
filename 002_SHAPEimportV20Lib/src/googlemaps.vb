' These are CAD commands that turn a point picked in the drawing into a web map view or an
' inserted map image, plus three polyline and text tools. A picked point goes through
' EOVtoLATLONG, which treats it as EOV projected coordinates and gives latitude and longitude in
' degrees. bursawolf then applies a seven-parameter Helmert shift to reach the target ellipsoid,
' and STringVesszo formats the result for a URL. Every command except the help command first runs
' the same sequence of calls on a protect object, and returns early when some of those calls
' return False. The selection helpers delete any set with the same name before adding it again,
' and they get the document through AcadThisDrawing.
Imports System
Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Text
Imports System.Threading
Imports System.IO
Imports System.IO.Directory
Imports System.Diagnostics
Imports System.Management
Imports System.Math
Imports System.Net
Imports System.Reflection


''' <summary>
''' The class has no fields. Each member reads the active document again through AcadThisDrawing, so
''' the members share no state between calls.
''' </summary>
Public Class googlemaps
#Disable Warning BC42105 ' A Function has no return value
    ''' <summary>
    ''' Builds a copy of the input one character at a time and turns each comma into a period. For
    ''' example, "47,52" becomes "47.52", and an empty string gives "". Callers pass Double values
    ''' here, so the implicit conversion to String can produce a decimal comma that would break the
    ''' coordinates in a URL.
    ''' </summary>
    Public Function STringVesszo(ByVal SzamBe2 As String)

#Enable Warning BC42105 ' A Function has no return value
        Dim i As Integer

        Dim SzamKi As String
        Dim SZKarak As String
        SzamKi = ""

        ' Any character listed in SZKarak is swapped. Mid is 1-based, so the loop runs from 1 to
        ' Length.
        SZKarak = ","


        For i = 1 To SzamBe2.Length
            If SZKarak.Contains(Mid(SzamBe2, i, 1)) Then
                SzamKi = SzamKi & "."
            Else
                SzamKi = SzamKi & Mid(SzamBe2, i, 1)
            End If

        Next

        Return SzamKi


    End Function

    ''' <summary>
    ''' Converts degrees to radians; for example, rad(180) = PI. fok below is the inverse.
    ''' </summary>
    Public Function rad(ByVal bemegy As Double) As Double

        Return bemegy * PI / 180
    End Function

    Public Function fok(ByVal bemegy As Double) As Double

        Return bemegy * 180 / PI
    End Function

    ''' <summary>
    ''' The argument order is X, then Y, and the result is Atan(Y/X). Only the ratio is used, so the
    ''' result lies in −π/2..π/2: for example, Atan_2(1, 1) and Atan_2(−1, −1) both give π/4. When X
    ''' is 0 the function returns 0.
    ''' </summary>
    Public Function Atan_2(ByVal X As Double, ByVal Y As Double) As Double

        If Not X = 0 Then
            Return Atan(Y / X)
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Calls TheApp.Initialize and returns the active document as an Object. The failure of
    ''' AppActivate is swallowed, so the document is still returned when the application window
    ''' can't be brought to the front.
    ''' </summary>
    Public Function AcadThisDrawing()
        ' Hozzáférés a rajzhoz

        TheApp.Initialize()
#Disable Warning BC42016 ' Konvertálás a következőből: 'GcadDocument' a következőre: 'Object'.
        Dim PalyaAdat As GcadVbaLib.GcadDocument

#Enable Warning BC42016 ' Konvertálás a következőből: 'GcadDocument' a következőre: 'Object'.
        PalyaAdat = TheApp.Acad.Application.ActiveDocument
        Try
            AppActivate(TheApp.Acad.Application.Name)
        Catch ex As Exception

        End Try

        Return PalyaAdat
    End Function

    ''' <summary>
    ''' B4 and C4 are latitude and longitude in degrees, and D4 is height. The point goes to
    ''' geocentric X/Y/Z on an ellipsoid with semi-major axis 6378160 and flattening WGS84e. It then
    ''' gets three translations, three small rotations given in arcseconds and the scale m_, and
    ''' returns to geodetic form on the 6378137 / 6356752.3142 axes. The result is a three-element
    ''' Double array of latitude, longitude and height.
    ''' </summary>
    Public Function bursawolf(ByVal B4 As Double, ByVal C4 As Double, ByVal D4 As Double)
        Dim _eov(2) As Double

        'Helmert-transzformáció (Bursa-Wolf)
        Dim WGS84e As Double
        Dim ahWGS84 As Double
        Dim v As Double
        Dim B4rad As Double
        Dim C4rad As Double

        Dim x_be As Double
        Dim y_be As Double
        Dim z_be As Double

        WGS84e = 0.0033529237272191623 'Lapultság
        ' This is the squared eccentricity, e² = 2f − f², built from the flattening above.
        ahWGS84 = 2 * WGS84e - WGS84e * WGS84e  'ECCENTRITÁS

        B4rad = (B4) * PI / 180
        C4rad = (C4) * PI / 180

        ' v is the prime-vertical radius of curvature, a / sqrt(1 − e² sin²φ), at the input
        ' latitude.
        v = 6378160 / Sqrt(1 - ahWGS84 * Sin(B4rad) * Sin(B4rad))

        x_be = (v + D4) * Cos(B4rad) * Cos(C4rad)
        y_be = (v + D4) * Cos(B4rad) * Sin(C4rad)
        ' On the Z axis the radius is shortened by (1 − e²), as the geodetic-to-geocentric formula
        ' requires.
        z_be = (v * (1 - ahWGS84) + D4) * Sin(B4rad)

        Dim Dx As Double = 52.684
        Dim Dy As Double = -71.194
        Dim Dz As Double = -13.975


        ' The rotations are in arcseconds. Each one is divided by 3600 to give degrees and passed
        ' through rad, so it enters the matrix below in radians.
        Dim EPSz As Double = 0.312
        Dim EPSy As Double = 0.1063
        Dim EPSx As Double = 0.3729

        Dim m_ As Double = 0.0000010191

        ' The rotation uses the small-angle linear form: each angle appears only once, and there
        ' are no sine or cosine terms. The whole rotated vector is scaled by (1 + m_) before the
        ' translation is added.
        Dim x As Double = Dx + (1 + m_) * (x_be + rad(EPSx / 3600) * y_be - rad(EPSy / 3600) * z_be)
        Dim y As Double = Dy + (1 + m_) * ((-x_be * rad(EPSx / 3600)) + y_be + z_be * rad(EPSz / 3600))
        Dim z As Double = Dz + (1 + m_) * (x_be * rad(EPSy / 3600) - y_be * rad(EPSz / 3600) + z_be)

        Dim WGS84 As Double = 0.0033528106718309896
        Dim ah As Double = 2 * WGS84 - WGS84 * WGS84  'A GRS 80-as ELIPSZIS ECCENTRITÁSA
        ' u is the second eccentricity squared of the target axes, (a² − b²) / b², with a =
        ' 6378137 and b = 6356752.3142.
        Dim u As Double = 0.006739496756586904

        Dim N As Double, p As Double, theta As Double, phi As Double
        ' From here on, the geocentric point is converted back to geodetic coordinates with
        ' Bowring's closed-form approximation, and no iteration is done. p is the distance from
        ' the Z axis.
        p = Sqrt(x * x + y * y)
        ' Atan_2 returns Atan(Y/X), so this gives theta = atan(z·a / (p·b)), the parametric
        ' latitude.
        theta = Atan_2(p * 6356752.3142, z * 6378137)
        ' phi = atan((z + e'²·b·sin³θ) / (p − e²·a·cos³θ)), which is the geodetic latitude.
        phi = Atan_2(p - ah * 6378137 * Cos(theta) * Cos(theta) * Cos(theta), z + u * 6356752.3142 * Sin(theta) * Sin(theta) * Sin(theta))
        N = 6378137 / Sqrt(1 - ah * Sin(phi) * Sin(phi))
        ' The longitude is atan(y/x). Through Atan_2 it stays within −90..90 degrees.
        Dim lambd As Double = Atan_2(x, y)
        Dim fokB As Double = fok(phi)
        Dim fokC As Double = fok(lambd)
        ' The ellipsoidal height is p / cos(phi) − N. The callers pass height 0 and do not use
        ' this value.
        Dim fokD As Double = p / Cos(phi) - N

        _eov(0) = fokB
        _eov(1) = fokC
        _eov(2) = fokD

        Return _eov
    End Function

    ''' <summary>
    ''' A1 is a northing and B1 an easting: the callers pass the drawing's Y, then its X. The
    ''' function shifts both by fixed offsets and divides them by 6379296.419 to get angles on a
    ''' sphere. It rotates the oblique spherical system back with l0 and fi0, then turns the
    ''' spherical latitude into an ellipsoidal one with a cubic series around b0. It returns
    ''' [latitude, longitude, 0] in degrees, and element 2 is never set.
    ''' </summary>
    Public Function EOVtoLATLONG(ByVal A1 As Double, ByVal B1 As Double)
        Dim _eov(2) As Double

        'EOV koordináták átszámítása földrajzi koordinátákká
        Dim l0 As Double
        Dim fi0 As Double
        Dim fi0fok As Double
        Dim fiN As Double
        Dim bsi As Double
        Dim x0 As Double
        Dim Bn As Double
        Dim ln As Double
        Dim b0fok As Double
        Dim fi As Double
        Dim la As Double
        Dim dfi As Double
        Dim b0 As Double
        Dim e4 As Double
        Dim B5 As Double
        Dim n As Double
        Dim b03 As Double
        Dim l As Double
        Dim lam As Double
        Dim LAT1 As Double
        Dim LONG1 As Double

        l0 = 0.33246029532857035
        fi0 = 0.8220500776893291
        fi0fok = 47.122238277777775
        fiN = fi0fok * PI / 180
        ' A point at A1 = 200000 and B1 = 650000 gives bsi = 0 and x0 = 0. Then Bn = 0 and ln = 0,
        ' so fi = fi0 and la = 0, and the longitude comes out as l0 in degrees.
        bsi = A1 - 200000
        x0 = B1 - 650000

        ' E is Math.E here, imported from System.Math. This is the inverse of the spherical
        ' Mercator northing.
        Bn = 2 * (Atan(E ^ (bsi / 6379296.419)) - 0.7853981633974483)
        ln = x0 / 6379296.419
        b0fok = 47.166666666666664
        fi = Asin(Cos(fi0) * Sin(Bn) + Sin(fi0) * Cos(Bn) * Cos(ln))
        la = Asin(Sin(ln) * Cos(Bn) / Cos(fi))
        ' dfi is the latitude difference from fiN, scaled by 206264.80624709636. Each term of the
        ' series below divides by that same factor again, so its powers stay consistent.
        dfi = (fi - fiN) * 206264.80624709636
        b0 = b0fok * PI / 180

        e4 = 2.7234273833296875E+11 * Cos(b0) * Cos(b0) / 6356774.516 / 6356774.516
        B5 = Sqrt(1 + e4)
        n = 1.5 * e4 * Tan(b0) / 206264.80624709636
        b03 = 0.5 * e4 * (-1 + Tan(b0) * Tan(b0) - e4 + 5 * e4 * Tan(b0) * Tan(b0)) / B5 / 206264.80624709636 / 206264.80624709636

        ' This is the cubic series in dfi around b0, with coefficients B5, n and b03 computed
        ' above.
        l = b0 + dfi * B5 / 206264.80624709636 - dfi * dfi * n / 206264.80624709636 + dfi * dfi * dfi * b03 / 206264.80624709636
        lam = l0 + la / 1.0007197049

        LAT1 = l * 180 / PI
        LONG1 = lam * 180 / PI

        _eov(0) = LAT1
        _eov(1) = LONG1


        Return _eov
    End Function

    <GrxCAD.Runtime.CommandMethod("SpShapeHelp")>
    Public Sub geodsugo()

        Dim PalyaAdat As GcadVbaLib.GcadDocument
        PalyaAdat = AcadThisDrawing()
        MsgBox(PalyaAdat.Name)
        Dim connstring As String
        Dim fajl As String
        Dim executingAssembly As Assembly = Assembly.GetExecutingAssembly()
        Dim path As String = executingAssembly.CodeBase


        connstring = Mid(path, 9, path.LastIndexOf("/") - 7)

        ' Cutting five characters removes a four-character folder name and its slash. For example,
        ' "C:/Tool/App1/" becomes "C:/Tool/", which leads to "C:/Tool/help/index.html".
        connstring = Mid(connstring, 1, connstring.Length - 5)
        connstring = connstring & "help/"

        fajl = "index"

        System.Diagnostics.Process.Start(connstring & fajl & ".html")
    End Sub


    <GrxCAD.Runtime.CommandMethod("SpShGoogleMAPs")>
    Public Sub googlemapspontra()
        ' The command continues only if this sequence does not exit. When KG_ellenorok returns
        ' False, KG_SYSF matches the given value, and KG_ellenorokNET returns False, merendelo
        ' runs and the command ends. It also ends when KG_ellenorokNETkill returns False. The same
        ' block opens every other command here except the help one.
        Dim protectobj As New protect
        'licenc kulcs hívása KGsys fv.--------------------------------------------------
        If protectobj.KG_ellenorok("SeriShape.lic") = True Then
            protectobj.KG_SYS("LOFASZ")
        End If
        If protectobj.KG_ellenorok("SeriShape.lic") = False Then
            If protectobj.KG_SYSF().ToString = "KACSAMADAR" Then
                If protectobj.KG_ellenorokNET() = False Then
                    protectobj.merendelo()
                    Exit Sub
                End If
            End If

        End If
        If protectobj.KG_ellenorokNETkill() = False Then Exit Sub
        protectobj.phprequestki()


        '*************************GOOGLEMAPS KIIRATÁS*****************************

        ' Kiszámolás GPS WGS84-re, Ellipszoid (LONG-LAT) transz
        Dim bursaEOV(2) As Double
        Dim _eov

        Dim PalyaAdat As GcadVbaLib.GcadDocument
        PalyaAdat = AcadThisDrawing()
        Try
            ' Any exception, whether from the pick, the conversion or Process.Start, ends the
            ' command silently through the empty Catch.
            bursaEOV = PalyaAdat.Utility.GetPoint(, "Kérem bökjön egy pontot a rajzban:")

            ' Drawing Y goes in as the northing and X as the easting. bursawolf gets height 0, and
            ' the height it returns is ignored.
            _eov = EOVtoLATLONG(bursaEOV(1), bursaEOV(0))
            _eov = bursawolf(_eov(0), _eov(1), 0)

            Dim Long_ As String
            ' Long_ holds element 0 of bursawolf's result, which is the latitude, and lat_ holds
            ' the longitude. The ll parameter therefore gets them in latitude, longitude order.
            Long_ = STringVesszo(_eov(0))
            Dim lat_ As String
            lat_ = STringVesszo(_eov(1))

            Dim kiirstr As String
            ' z=20 sets the zoom level. The browser or shell opens the address through
            ' Process.Start.
            kiirstr = "http://maps.google.com/maps?&z=20&ll=" + Long_ + "," + lat_
            Process.Start(kiirstr)
        Catch ex As Exception

        End Try
    End Sub

    <GrxCAD.Runtime.CommandMethod("SpShGoogleMAPsSJ")>
    Public Sub googlemapspontra2()
        Dim protectobj As New protect
        'licenc kulcs hívása KGsys fv.--------------------------------------------------
        If protectobj.KG_ellenorok("SeriShape.lic") = True Then
            protectobj.KG_SYS("LOFASZ")
        End If
        If protectobj.KG_ellenorok("SeriShape.lic") = False Then
            If protectobj.KG_SYSF().ToString = "KACSAMADAR" Then
                If protectobj.KG_ellenorokNET() = False Then
                    protectobj.merendelo()
                    Exit Sub
                End If
            End If

        End If
        If protectobj.KG_ellenorokNETkill() = False Then Exit Sub
        protectobj.phprequestki()


        '*************************GOOGLEMAPS KIIRATÁS*****************************

        ' Kiszámolás GPS WGS84-re, Ellipszoid (LONG-LAT) transz
        Dim bursaEOV(2) As Double
        Dim _eov

        Dim PalyaAdat As GcadVbaLib.GcadDocument

        PalyaAdat = AcadThisDrawing()
        Try
            bursaEOV = PalyaAdat.Utility.GetPoint(, "Kérem bökjön egy pontot a rajzban:")
            _eov = EOVtoLATLONG(bursaEOV(1), bursaEOV(0))
            _eov = bursawolf(_eov(0), _eov(1), 0)

            Dim Long_ As String
            Long_ = STringVesszo(_eov(0))
            Dim lat_ As String
            lat_ = STringVesszo(_eov(1))

            Dim kiirstr As String
            ' Same as googlemapspontra. Here the coordinates are also sent as the q search term,
            ' and t selects the map type.
            kiirstr = "http://maps.google.com/maps?&z=20&ll=" & Long_ & "," & lat_ & "&q=" & Long_ & "," & lat_ & "&t=k"
            Process.Start(kiirstr)

        Catch ex As Exception

        End Try

    End Sub


#Disable Warning BC42105 ' A Function has no return value
    <GrxCAD.Runtime.CommandMethod("SpShGoogleStreetView")>
    Public Sub googleswpontra()

#Enable Warning BC42105 ' A Function has no return value
        Dim protectobj As New protect
        'licenc kulcs hívása KGsys fv.--------------------------------------------------
        If protectobj.KG_ellenorok("SeriShape.lic") = True Then
            protectobj.KG_SYS("LOFASZ")
        End If
        If protectobj.KG_ellenorok("SeriShape.lic") = False Then
            If protectobj.KG_SYSF().ToString = "KACSAMADAR" Then
                If protectobj.KG_ellenorokNET() = False Then
                    protectobj.merendelo()
                    Exit Sub
                End If
            End If
        End If
        If protectobj.KG_ellenorokNETkill() = False Then Exit Sub
        protectobj.phprequestki()

        '*************************GOOGLEMAPS KIIRATÁS*****************************

        ' Kiszámolás GPS WGS84-re, Ellipszoid (LONG-LAT) transz
        Dim bursaEOV(2) As Double
        Dim _eov
        Dim PalyaAdat As GcadVbaLib.GcadDocument

        PalyaAdat = AcadThisDrawing()
        Try

            bursaEOV = PalyaAdat.Utility.GetPoint(, "Kérem bökjön egy pontot a rajzban:")
            _eov = EOVtoLATLONG(bursaEOV(1), bursaEOV(0))
            _eov = bursawolf(_eov(0), _eov(1), 0)

            Dim Long_ As String
            Long_ = STringVesszo(_eov(0))
            Dim lat_ As String
            lat_ = STringVesszo(_eov(1))

            Dim kiirstr As String
            ' layer=c with cbll opens Street View at the converted point. The spn, ctz and cbp
            ' values are fixed, so every call opens with the same view settings.
            kiirstr = "https://maps.google.com/maps?spn=0.008443,0.022767&ctz=-60&t=h&z=16&layer=c&cbll=" & Long_ & "," & lat_ & "&cbp=12,44.85,,0,18.41"
            Dim exefile As String
            exefile = "c:\Program Files (x86)\Mozilla Firefox\firefox.exe"

            Process.Start(kiirstr)
        Catch ex As Exception


        End Try
    End Sub

    ''' <summary>
    ''' Reads the whole HTTP response into memory and writes it to konyvtar &amp; kepnev. The two
    ''' are joined directly, so konyvtar must end with a separator. FileMode.Create overwrites an
    ''' existing file. All errors are swallowed, so the caller detects failure only by checking
    ''' whether the file exists afterwards.
    ''' </summary>
    Private Sub bytesjpgNET(ByVal url As String, ByVal konyvtar As String, ByVal kepnev As String)
        Dim myHttpWebResponse As WebResponse = Nothing
        Dim WriteStream As FileStream = Nothing
        Try

            'Creating the HttpWebRequest.
            Dim myHttpWebRequest As HttpWebRequest = WebRequest.Create(url)
            myHttpWebResponse = myHttpWebRequest.GetResponse()
            Dim receiveStream As Stream = myHttpWebResponse.GetResponseStream()

            Dim bytesFromURL As Byte()

            Dim myBinaryReader As New BinaryReader(receiveStream)

            ' The whole response is read, however large.
            Dim kep As New MemoryStream
            myBinaryReader.BaseStream.CopyTo(kep)
            bytesFromURL = kep.ToArray()
            myBinaryReader.Close()

            WriteStream = New FileStream(konyvtar & kepnev, FileMode.Create)
            Dim myBinaryWriter As New BinaryWriter(WriteStream)
            myBinaryWriter.Write(bytesFromURL)
            WriteStream.Close()
            myBinaryWriter.Close()

            ' After the write, the method waits two seconds before returning to the caller's file
            ' check.
            Thread.Sleep(2000)

        Catch ex As Exception

        Finally
            ' Finally releases the response and the stream on both the success path and the
            ' failure path.
            If myHttpWebResponse IsNot Nothing Then myHttpWebResponse.Close()
            If WriteStream IsNot Nothing Then WriteStream.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Starts BingImageImport.exe from the assembly's folder. The folder comes from the same
    ''' CodeBase trimming as in geodsugo, without the extra cut. The URL, folder and file name are
    ''' joined with semicolons into one argument string. The method returns right after starting the
    ''' process, so the caller has to wait and poll for the file.
    ''' </summary>
    Private Sub bytesjpgNETexe(ByVal url As String, ByVal konyvtar As String, ByVal kepnev As String)

        Dim startInfo As New ProcessStartInfo

        Dim executingAssembly As Assembly = Assembly.GetExecutingAssembly()
        Dim path As String = executingAssembly.CodeBase
        path = Mid(path, 9, path.LastIndexOf("/") - 7)

        'URL - le tölt formája
        startInfo.FileName = path & "BingImageImport.exe"
        startInfo.Arguments = url & ";" & konyvtar & ";" & kepnev
        Dim myProcess As Process
        myProcess = Process.Start(startInfo)

    End Sub


    ''' <summary>
    ''' Picks a free file number, asks for a point, map type and zoom, downloads a 640×640 PNG into
    ''' the drawing's folder, then inserts it centred on the point and sends it behind other
    ''' objects.
    ''' </summary>
    <GrxCAD.Runtime.CommandMethod("SpShGoogleImage")>
    Public Sub googleimage()
        Dim protectobj As New protect
        'licenc kulcs hívása KGsys fv.--------------------------------------------------
        If protectobj.KG_ellenorok("SeriShape.lic") = True Then
            protectobj.KG_SYS("LOFASZ")
        End If
        If protectobj.KG_ellenorok("SeriShape.lic") = False Then
            If protectobj.KG_SYSF().ToString = "KACSAMADAR" Then
                If protectobj.KG_ellenorokNET() = False Then
                    protectobj.merendelo()
                    Exit Sub
                End If
            End If

        End If
        If protectobj.KG_ellenorokNETkill() = False Then Exit Sub
        protectobj.phprequestki()
        ' Sets TLS 1.2 process-wide before the HTTPS download in bytesjpgNET.
        Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
        ' *************************GOOGLEMAPS KIIRATÁS*****************************

        ' Kiszámolás GPS WGS84-re, Ellipszoid (LONG-LAT) transz
        Dim bursaEOV(2) As Double
        Dim _eov
        Dim PalyaAdat As GcadVbaLib.GcadDocument

        PalyaAdat = AcadThisDrawing()

        '******************************RASTER BETÖLTÉS****************************
        Dim konyvtar As String
        Dim tar As String
        Dim tar2
        Dim filenev As String
        Dim rasztervegéhezjo As String
        Dim p As Double
        Dim mappa As String
        Dim nagyitas As String
        Dim nagyitas_ As String
        Dim insPtRaster(2) As Double
        filenev = "0"
        p = 263
        Dim raszterVAKCI As GcadVbaLib.GcadRasterImage
        Dim rtOrder2 As String

        Try
            tar = "googleraster"
            ' The drawing's folder is FullName with Name cut off. If the folder can't be derived
            ' or listed, for example when the drawing has no saved path, the Catch below asks the
            ' user to save and stops.
            konyvtar = Mid(PalyaAdat.FullName, 1, PalyaAdat.FullName.Length - PalyaAdat.Name.Length)
            ' Get the directory.
            ' Put any file names into the fileEntries array.
            Dim dirinfo As New DirectoryInfo(konyvtar)
            Dim fi As FileInfo()

            fi = dirinfo.GetFiles("*.png")
            ' Loop through each file

            For Each file As FileInfo In fi
                ' Takes the text after the first underscore. Val reads its leading number, so
                ' "googleraster_4.png" gives 4, and the largest number found is kept. A matching
                ' name with no underscore makes tar2(1) throw, which also lands in the Catch.
                If file.Name.Contains(tar) Then
                    tar2 = file.Name.Split("_"c)
                    rasztervegéhezjo = tar2(1)

                    If Val(rasztervegéhezjo) > Val(filenev) Then
                        filenev = rasztervegéhezjo
                    End If
                End If
            Next

            ' With files _1 and _4 present, the new file is googleraster_5.png. With none present,
            ' filenev starts at "0" and becomes "1".
            filenev = (Val(filenev) + 1).ToString
        Catch ex As Exception
            MsgBox("Mentse el a rajzot !!!")
            Exit Sub

        End Try

        Try

            bursaEOV = PalyaAdat.Utility.GetPoint(, "Kérem bökjön egy pontot a rajzban:")

            mappa = PalyaAdat.Utility.GetString(0, "Kérem a kép típusát: [1]Aerial with a road overlay <[2]Aerial> [3]Roads ")

            Dim rastertipusDIO As String
            rastertipusDIO = "Aerial"
            ' "1" selects AerialWithLabels and "3" selects Road. Any other answer, including empty
            ' input, keeps Aerial.
            If mappa = "1" Then rastertipusDIO = "AerialWithLabels"
            If mappa = "2" Then rastertipusDIO = "Aerial"
            If mappa = "3" Then rastertipusDIO = "Road"


            nagyitas = PalyaAdat.Utility.GetString(0, "Kérem a nagyítást: [1],<[2]>,[3],[4],[5],[6]: ")
            ' p is the width of the inserted image in drawing units. It doubles for each zoom
            ' level down, from 131.5 at level 19 to 4208 at level 14. Any answer other than 1–6
            ' keeps level 18 with p = 263. With a 640-pixel image, 263 gives 263 / 640 ≈ 0.41
            ' units per pixel.
            nagyitas_ = "18"
            p = 263
            If nagyitas = "1" Then
                nagyitas_ = "19"
                p = 131.5
            End If
            If nagyitas = "2" Then
                nagyitas_ = "18"
                p = 263
            End If
            If nagyitas = "3" Then
                nagyitas_ = "17"
                p = 526
            End If
            If nagyitas = "4" Then
                nagyitas_ = "16"
                p = 1052
            End If
            If nagyitas = "5" Then
                nagyitas_ = "15"
                p = 2104
            End If
            If nagyitas = "6" Then
                nagyitas_ = "14"
                p = 4208
            End If

            _eov = EOVtoLATLONG(bursaEOV(1), bursaEOV(0))
            _eov = bursawolf(_eov(0), _eov(1), 0)

            Dim Long_ As String
            Long_ = STringVesszo(_eov(0))
            Dim lat_ As String
            lat_ = STringVesszo(_eov(1))

            ' https://dev.virtualearth.net/REST/v1/Imagery/Map/{imagerySet}/{mapArea}/{zoomLevel}?mapSize={mapSize}&mapLayer=TrafficFlow&format={imageFormat}&key={BingMapsKey}
            '{imagerySet}Required string-Specifies the type of map to return. (See Map Types in the Imagery Services topic.) 
            '*{mapSize} Required string-The width and height of the requested map image in the format{width}, {height}. The maximum width and height values supported vary based on attributes of the imagery set requested; see the documentation for more information on those constraints. 
            '{zoomLevel}Required number-Level of detail of the map ranging from 1 (the whole world) up to 19(maximum street-level detail). This level of detail is limited by the supported imagery sets and  regions; see Imagery coverage for more info on resolution availability.

            Dim urlt As String = "https://dev.virtualearth.net/REST/V1/Imagery/Map/" & rastertipusDIO & "/" & Long_ & "," & lat_ & "/" & nagyitas_ & "?mapSize=640,640&format=png&key=YOUR_BING_MAPS_KEY"
            ' The map service centres the image on the given point. The file name combines the
            ' prefix, the new number and ".png".
            bytesjpgNET(urlt, konyvtar, tar & "_" & filenev & ".png")

            Dim filevan As String
            filevan = "NEM"
            konyvtar = Mid(PalyaAdat.FullName, 1, PalyaAdat.FullName.Length - PalyaAdat.Name.Length)

            Dim dirinfotar As New DirectoryInfo(konyvtar)
            Dim fitar As FileInfo()

            ' The folder is listed again for each check, because a FileInfo array is a snapshot
            ' and would not show a file written later. The first check runs right after
            ' bytesjpgNET. If the file is missing, there is one more check 2.5 s later. After
            ' that, the external helper gets two checks, each after another 2.5 s.
            fitar = dirinfotar.GetFiles("*.png")

            ' mindaddig megvárja amíg elkészül a kép
            For Each filete In fitar
                If filete.Name.Contains(tar & "_" & filenev & ".png") Then
                    filevan = "IGEN"
                End If
            Next
            If filevan = "NEM" Then
                Thread.Sleep(2500)
            End If

            Dim fitarp As FileInfo()
            fitarp = dirinfotar.GetFiles("*.png")

            ' mindaddig megvárja amíg elkészül a kép
            For Each filetep In fitarp
                If filetep.Name.Contains(tar & "_" & filenev & ".png") Then
                    filevan = "IGEN"
                End If
            Next
            If filevan = "NEM" Then
                ' The direct download did not produce the file, so the same URL and target go to
                ' the external program.
                bytesjpgNETexe(urlt, konyvtar, tar & "_" & filenev & ".png")
                Thread.Sleep(2500)

                Dim fitarpp As FileInfo()
                fitarpp = dirinfotar.GetFiles("*.png")

                ' mindaddig megvárja amíg elkészül a kép
                For Each fileteh In fitarpp
                    If fileteh.Name.Contains(tar & "_" & filenev & ".png") Then
                        filevan = "IGEN"
                    End If
                Next

                If filevan = "NEM" Then
                    Thread.Sleep(2500)
                    Dim fitarppp As FileInfo()
                    fitarppp = dirinfotar.GetFiles("*.png")

                    ' mindaddig megvárja amíg elkészül a kép
                    For Each filett In fitarppp
                        If filett.Name.Contains(tar & "_" & filenev & ".png") Then
                            filevan = "IGEN"
                        End If
                    Next
                End If


            End If


            If filevan = "IGEN" Then

                '************************************SCRIPTELÉS*******************************

                Dim X As Double
                Dim Y As Double

                X = 0.0#
                Y = 0.0#

                ' Subtracting half the width on both axes places the picture's lower-left corner
                ' so that the picture is centred on the picked point. The code treats p as both
                ' the width passed to AddRaster and the image's extent.
                insPtRaster(0) = bursaEOV(0) - p / 2 + X
                insPtRaster(1) = bursaEOV(1) - p / 2 + Y
                raszterVAKCI = PalyaAdat.ModelSpace.AddRaster(konyvtar & tar & "_" & filenev & ".png", insPtRaster, p, 0.0)
                ' _DRAWORDER is given _L, the last object, which is the raster just added, then
                ' _BACK. Each vbCr acts as an Enter in the command line.
                rtOrder2 = "_DRAWORDER" & vbCr & "_L" & vbCr & vbCr & "_BACK" & vbCr
                PalyaAdat.Application.ActiveDocument.SendCommand(rtOrder2)

            Else
                ' The file never appeared, so two messages list possible causes and remedies, and
                ' nothing is inserted.
                MsgBox("Lehetséges hibák:" & vbCrLf & "1. Könyvtár névben üres karakter van  !!!" & vbCrLf & "2. A Windows tűzfal vagy az AutoCAD blokkolja a képletöltést !!!")
                MsgBox("Lehetséges megoldások:" & vbCrLf & "1. Másolja a rajzot a C:\TESZT könyvtárba és futtassa újra a parancsot !!!" & vbCrLf & "2. Írja be a parancssorba: SpShBingImageWeb (itt, ha megjelenik az ablak kérem nézze meg a súgót, súgó ikon jobb felső sarok.")
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Removes the first set with the given name. This lets the helpers below add a set under the
    ''' same name again. Errors, including a missing document, are ignored.
    ''' </summary>
    Public Sub SelectionSetdelete(ByVal ssname As String)
        'Azt a kiválasztási halmazt, amely a paraméterben megadott névvel, kitörölni
        Dim PalyaAdat As GcadVbaLib.GcadDocument
        PalyaAdat = AcadThisDrawing()

        Dim SS As GcadVbaLib.GcadSelectionSet

        Try
            For Each SS In PalyaAdat.SelectionSets
                If SS.Name = ssname Then
                    SS.Delete()
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub
#Disable Warning BC42105 ' A Function has no return value
    ''' <summary>
    ''' Group code 0 filters by entity type, so only objects of type dataValStr can be picked. If
    ''' Add fails, the result is Nothing. If the on-screen pick fails, the new set is returned as it
    ''' stands. Callers read Count straight away.
    ''' </summary>
    Public Function ssselectSCR(ByVal dataValStr As String, ByVal kivhalm As String)

#Enable Warning BC42105 ' A Function has no return value
        Dim PalyaAdat As GcadVbaLib.GcadDocument
        Dim kivhalmz As GcadVbaLib.GcadSelectionSet
        Dim FilterTypes(0) As Short
        Dim filterData(0) As Object
        PalyaAdat = AcadThisDrawing()

        FilterTypes(0) = 0

        filterData(0) = dataValStr

        kivhalmz = Nothing
        Try
            SelectionSetdelete(kivhalm)
            kivhalmz = PalyaAdat.SelectionSets.Add(kivhalm)
            PalyaAdat.Utility.Prompt("Válassza ki a védőcső tengelyvonalakat (vonallánc):")
            kivhalmz.SelectOnScreen(FilterTypes, filterData)

        Catch ex As Exception

        End Try


        Return (kivhalmz)
    End Function

#Disable Warning BC42105 ' A Function has no return value
    ''' <summary>
    ''' Works like ssselectSCR, but the prompt comes from the caller.
    ''' </summary>
    Public Function ssselectSCR_ALT(ByVal dataValStr As String, ByVal kivhalm As String, ByVal promptSZ As String)

#Enable Warning BC42105 ' A Function has no return value
        Dim PalyaAdat As GcadVbaLib.GcadDocument
        Dim kivhalmz As GcadVbaLib.GcadSelectionSet
        Dim FilterTypes(0) As Short
        Dim filterData(0) As Object
        PalyaAdat = AcadThisDrawing()

        FilterTypes(0) = 0

        filterData(0) = dataValStr

        kivhalmz = Nothing
        Try
            SelectionSetdelete(kivhalm)
            kivhalmz = PalyaAdat.SelectionSets.Add(kivhalm)
            PalyaAdat.Utility.Prompt(promptSZ)
            kivhalmz.SelectOnScreen(FilterTypes, filterData)

        Catch ex As Exception

        End Try


        Return (kivhalmz)
    End Function


    ''' <summary>
    ''' Turns each selected polyline into a closed outline of width vedoszel around it. The polyline
    ''' is offset by half the width to each side, the vertices and bulges of both offsets are copied
    ''' and the temporary offsets deleted. The original is then rewritten as side one forward plus
    ''' side two backward. Polylines that fail are listed afterwards in a report grid.
    ''' </summary>
    <GrxCAD.Runtime.CommandMethod("SpShVedocso")>
    Public Sub shvedocso()
        Dim protectobj As New protect
        'licenc kulcs hívása KGsys fv.--------------------------------------------------
        If protectobj.KG_ellenorok("SeriShape.lic") = True Then
            protectobj.KG_SYS("LOFASZ")
        End If
        If protectobj.KG_ellenorok("SeriShape.lic") = False Then
            If protectobj.KG_SYSF().ToString = "KACSAMADAR" Then
                If protectobj.KG_ellenorokNET() = False Then
                    protectobj.merendelo()
                    Exit Sub
                End If
            End If

        End If
        If protectobj.KG_ellenorokNETkill() = False Then Exit Sub
        protectobj.phprequestki()

        Dim kivhalm1 As GcadVbaLib.GcadSelectionSet
        Dim pl As GcadVbaLib.GcadLWPolyline
        Dim pl1 As GcadVbaLib.GcadLWPolyline
        Dim pl2 As GcadVbaLib.GcadLWPolyline
        Dim PalyaAdat As GcadVbaLib.GcadDocument

        Dim Coordinates1
        Dim Coordinates2
        Dim wl As String
        Dim vedoszel As Double
        Dim elm As Object
        Dim i As Integer
        Dim hossz As Integer
        Dim szamcu1 As Object = 0
        Dim tombillesz(0) As Double
        Dim pointTombi_veg(0) As Double
        Dim rlayers(0) As GcadVbaLib.GcadLayer
        Dim layeri As GcadVbaLib.GcadLayer


        Dim tool(4, 0) As String
        Dim tcount As Integer
        tcount = 0

        PalyaAdat = AcadThisDrawing()
        kivhalm1 = ssselectSCR("LWPOLYLINE", "K001")
        ' The width is asked only when something was selected. Empty input gives 1, and text that
        ' Val can't read gives 0, which the check below also turns into 1. For example, "0.5"
        ' gives an offset of 0.25 on each side. Cancelling the prompt ends the command.
        If kivhalm1.Count > 0 Then
            vedoszel = 1
            Try
                wl = PalyaAdat.Utility.GetString(1, "Kérem a védőcső szélességét <1.00>:")

                If wl = "" Then
                    vedoszel = 1
                Else
                    vedoszel = Val(wl)
                End If
            Catch ex As Exception
                Exit Sub
            End Try

            If vedoszel <= 0 Then

                vedoszel = 1
            End If
        End If

        Dim laycott As Integer
        ' The layers are copied into an array once, so that each polyline's layer can be matched
        ' by name in the loop.
        For laycott = 0 To PalyaAdat.Layers.Count - 1
            ReDim Preserve rlayers(laycott)
            rlayers(laycott) = PalyaAdat.Layers.Item(laycott)
        Next


        ' The polyline's layer is unlocked first, since objects on a locked layer cannot be
        ' modified; such layers are locked again at the end.
        Dim feloldott As New List(Of GcadVbaLib.GcadLayer)
        For Each pl In kivhalm1
            For laycott = 0 To rlayers.Length - 1
                layeri = rlayers(laycott)
                If pl.Layer = layeri.Name Then
                    If layeri.Lock = True Then
                        layeri.Lock = False
                        feloldott.Add(layeri)
                    End If
                End If
            Next

            Try
                ' Offset returns an array of new objects, and only the first is used. A negative
                ' distance goes to one side and a positive one to the other. Coordinates is a flat
                ' x, y list, so the vertex count, and with it the bulge count, is half its length.
                elm = pl.Offset(-1 * (vedoszel / 2))
                pl1 = elm(0)
                Coordinates1 = pl1.Coordinates
                Dim domborulat1(Coordinates1.length \ 2 - 1) As Double
                For i = 0 To UBound(domborulat1)
                    domborulat1(i) = pl1.GetBulge(i)
                Next
                ' The offset copies are needed only for their geometry, so they are deleted once
                ' their coordinates and bulges have been read.
                pl1.Delete()

                elm = pl.Offset(1 * (vedoszel / 2))
                pl2 = elm(0)
                Coordinates2 = pl2.Coordinates
                Dim domborulat2(Coordinates2.length \ 2 - 1) As Double
                For i = 0 To UBound(domborulat2)
                    domborulat2(i) = pl2.GetBulge(i)
                Next
                pl2.Delete()

                ' tombillesz holds both coordinate lists: Coordinates1 in order from index 0, then
                ' Coordinates2 with its vertex pairs reversed from index Coordinates1.length on.
                ' For example, offsets [a0, a1] and [b0, b1] give a0, a1, b1, b0.
                hossz = Coordinates1.length + Coordinates2.length - 1

                ReDim tombillesz(hossz)

                For i = 0 To Coordinates1.length - 1
                    tombillesz(i) = Coordinates1(i)
                Next

                szamcu1 = 0
                For i = Coordinates2.length - 1 To 0 Step -2
                    tombillesz(szamcu1 + Coordinates1.length) = Coordinates2(i - 1)
                    tombillesz(szamcu1 + Coordinates1.length + 1) = Coordinates2(i)
                    szamcu1 = szamcu1 + 2
                Next
                szamcu1 = 1

                ' Vertices at exactly (0, 0) are skipped, and the rest are packed as pairs. For
                ' example, [1, 2, 0, 0, 3, 4] becomes [1, 2, 3, 4]. szamcu1 indexes the Y of each
                ' pair. Its first ReDim cuts the array left from an earlier polyline down to two
                ' slots, so the final length always equals the number of values kept.
                For i = 0 To tombillesz.Length - 1 Step 2
                    If (tombillesz(i) = 0 And tombillesz(i + 1) = 0) Then GoTo tov
                    ReDim Preserve pointTombi_veg(szamcu1)
                    pointTombi_veg(szamcu1 - 1) = tombillesz(i)
                    pointTombi_veg(szamcu1) = tombillesz(i + 1)
                    szamcu1 = szamcu1 + 2
tov:
                Next

                pl.Coordinates = pointTombi_veg
                pl.Closed = True
                ' The first side keeps its arcs; the second runs backwards, so each of its bulges
                ' goes to the mirrored segment with its sign turned. The two ends are straight.
                For i = 0 To pointTombi_veg.Length \ 2 - 1
                    ' All bulges are cleared first, because the rewritten polyline would otherwise
                    ' keep arcs from its old vertex layout.
                    pl.SetBulge(i, 0)
                Next
                ' Stopping at UBound − 1 skips the last vertex of the open offset, which has no
                ' following segment.
                For i = 0 To UBound(domborulat1) - 1
                    pl.SetBulge(i, domborulat1(i))
                Next
                For i = 0 To UBound(domborulat2) - 1
                    ' For example, with three vertices on each side, segment 3 gets
                    ' −domborulat2(1) and segment 4 gets −domborulat2(0). Segment 2, between the
                    ' sides, and segment 5, the closing one, stay 0.
                    pl.SetBulge(UBound(domborulat1) + 1 + i, -domborulat2(UBound(domborulat2) - 1 - i))
                Next


            Catch ex As Exception
                ' A failed polyline is recorded with its layer and its first vertex, formatted to
                ' two decimals with a period. tool grows along its second dimension, because ReDim
                ' Preserve can only resize the last dimension.
                Coordinates1 = pl.Coordinates
                ReDim Preserve tool(4, tcount)
                tool(0, tcount) = pl.Layer

                tool(1, tcount) = STringVesszo(Format(Coordinates1(0), "###0.00"))
                tool(2, tcount) = STringVesszo(Format(Coordinates1(1), "###0.00"))
                tcount = tcount + 1
            End Try


        Next


        If tcount > 0 Then

            ' All rows are added first and then filled by index. Column 0 holds a fixed label, and
            ' columns 1–3 hold the layer, X and Y.
            MsgBox(tcount.ToString + " darab vonallánc nem alakítható át védőcsővé, geometriai hiba, kérem módosítson a vonalláncon !!!")
            Dim Riport As New RiportStation
            Dim rccc As Integer
            For rccc = 0 To tcount - 1
                Riport.DataGridView1.Rows.Add()
            Next
            For rccc = 0 To tcount - 1
                Riport.DataGridView1.Rows(rccc).Cells(0).Value = "Vonallánc"
                Riport.DataGridView1.Rows(rccc).Cells(1).Value = tool(0, rccc)
                Riport.DataGridView1.Rows(rccc).Cells(2).Value = tool(1, rccc)
                Riport.DataGridView1.Rows(rccc).Cells(3).Value = tool(2, rccc)
            Next
            Riport.Show()
        End If
        ' Only the layers this command unlocked are locked again. Layers that were unlocked before
        ' keep their state.
        For Each layeri In feloldott
            layeri.Lock = True
        Next


    End Sub

    ''' <summary>
    ''' Writes two XData records to ObjXdata: code 1001 with the application name XDataType and code
    ''' 1000 with the string XDataValue. It first reads polyXD's "VLANC" data, and if that value is
    ''' "1" it writes "0" instead. Repeated calls with "1" therefore alternate: 1, 0, 1 and so on.
    ''' If the read fails, the value passes through unchanged.
    ''' </summary>
    Public Sub ObjSetXData(ByVal ObjXdata As Object, ByVal XDataType As Object, ByVal XDataValue As Object, ByVal polyXD As GcadVbaLib.GcadLWPolyline)
        Dim xdatatI As Short()
        Dim xdataV As Object()

        Dim AppNameSH2 As String

        '*ALKXDATA_SET**********************************************************

        Try
            Dim XDataTypeSHT(1) As Short
            Dim XDataValueSHV(1)

            polyXD.GetXData("VLANC", XDataTypeSHT, XDataValueSHV)

            AppNameSH2 = XDataValueSHV(1).ToString

            If AppNameSH2 = "1" Then XDataValue = "0"
        Catch ex As Exception
        End Try
        '************************************************************************
        xdatatI = New Short(1) {}
        xdataV = New Object(1) {}

        xdatatI(0) = 1001
        xdataV(0) = XDataType

        xdatatI(1) = 1000
        xdataV(1) = XDataValue

        ObjXdata.SetXData(xdatatI, xdataV)


    End Sub

    ''' <summary>
    ''' Reverses every selected polyline whose segments mostly run against the reference direction
    ''' hat. hat is 0 for the world X axis, or the angle of one selected line. Each reversed
    ''' polyline is counted and gets its "VLANC" XData toggled.
    ''' </summary>
    <GrxCAD.Runtime.CommandMethod("SpShVlancIgazit")>
    Public Sub shvonallancigazit()
        Dim protectobj As New protect
        'licenc kulcs hívása KGsys fv.--------------------------------------------------
        If protectobj.KG_ellenorok("SeriShape.lic") = True Then
            protectobj.KG_SYS("LOFASZ")
        End If
        If protectobj.KG_ellenorok("SeriShape.lic") = False Then
            If protectobj.KG_SYSF().ToString = "KACSAMADAR" Then
                If protectobj.KG_ellenorokNET() = False Then
                    protectobj.merendelo()
                    Exit Sub
                End If
            End If

        End If
        If protectobj.KG_ellenorokNETkill() = False Then Exit Sub
        protectobj.phprequestki()

        Dim kivhalm1 As GcadVbaLib.GcadSelectionSet
        Dim kivhalmX16 As GcadVbaLib.GcadSelectionSet
        Dim pl As GcadVbaLib.GcadLWPolyline
        Dim li1 As GcadVbaLib.GcadLine
        Dim PalyaAdat As GcadVbaLib.GcadDocument

        Dim Coordinates1
        Dim rt As Integer
        Dim spac As Integer
        Dim fcount = 0
        Dim szamcu1 As Object = 0
        Dim dumy(2) As Double
        Dim dumz(2) As Double
        Dim hossz As Double
        Dim irany As Double

        Dim hat As Double
        Dim iranyancs As String
        Dim tombszam(0) As Double

        PalyaAdat = AcadThisDrawing()
        hat = 0
        Try
            iranyancs = PalyaAdat.Utility.GetString(0, "Vonalláncok olvashatósághoz igazítása [Világ]/X tengely kijelölés: ")

            ' An answer starting with V, or an empty answer, keeps the world X axis. Any other
            ' answer asks for exactly one line, and a different count ends the command.
            If Mid(iranyancs.ToUpper, 1, 1) = "V" Or iranyancs = "" Then
                hat = 0
            Else
                kivhalmX16 = ssselectSCR_ALT("LINE", "K016", "Kérem válassza ki a koordinátarendszer X tengelyét (vonal) :")
                If kivhalmX16.Count = 1 Then
                    li1 = kivhalmX16.Item(0)
                    hat = li1.Angle
                Else
                    Exit Sub

                End If
            End If
        Catch ex As Exception
            Exit Sub
        End Try


        kivhalm1 = ssselectSCR_ALT("LWPOLYLINE", "K001", "Kérem válassza ki a módosítandó vonalláncokat :")


        For Each pl In kivhalm1
            Coordinates1 = pl.Coordinates

            irany = 0
            ' Each pair of neighbouring vertices becomes a temporary Line, used only for its Angle
            ' in 0..2π and its chord Length. Bulges and the closing segment of a closed polyline
            ' are not counted.
            For rt = 0 To Coordinates1.length - 3 Step +2
                dumy(0) = Coordinates1(rt)
                dumy(1) = Coordinates1(rt + 1)
                dumz(0) = Coordinates1(rt + 2)
                dumz(1) = Coordinates1(rt + 3)

                li1 = PalyaAdat.ModelSpace.AddLine(dumy, dumz)

                hossz = li1.Angle
                spac = -1

                ' Together, the two blocks set spac to 1 when the segment's angle is within 90°
                ' either side of hat, including the wrap at 0/2π. For hat = 0, that covers [0,
                ' π/2] and (3π/2, 2π). So π/2 counts +1 and 3π/2 counts −1.
                If hat - (PI / 2) <= 0 Then
                    If hossz > hat - (PI / 2) + (2 * PI) Then spac = 1
                    If hossz >= 0 And hossz <= hat Then spac = 1
                Else
                    If hossz > hat - (PI / 2) And hossz <= hat Then spac = 1

                End If


                If hat + (PI / 2) > 2 * PI Then
                    If hossz <= hat + (PI / 2) - (2 * PI) Then spac = 1
                    If hossz >= hat Then spac = 1
                Else
                    If hossz <= hat + (PI / 2) And hossz >= hat Then spac = 1
                End If

                ' irany is the running signed length. For example, with hat = 0, a 10-unit westward
                ' segment and a 4-unit eastward one give −10 + 4 = −6, and the polyline is
                ' reversed.
                irany = irany + (spac * li1.Length)
                li1.Delete()

            Next


            ReDim tombszam(Coordinates1.length - 1)
            If irany < 0 Then
                fcount = fcount + 1

                szamcu1 = 0
                ' Writes the vertex pairs in reverse order, keeping each x, y pair intact.
                For rt = Coordinates1.length - 1 To 0 Step -2
                    tombszam(szamcu1) = Coordinates1(rt - 1)
                    tombszam(szamcu1 + 1) = Coordinates1(rt)
                    szamcu1 = szamcu1 + 2
                Next
                ' Each segment's bulge goes with it, its sign turned: of n vertices, the new segment
                ' k is the old segment n - 2 - k, and a closing segment stays the closing one.
                Dim domborulat(Coordinates1.length \ 2 - 1) As Double
                ' The bulges are read before Coordinates is replaced, because they belong to the
                ' old vertex order.
                For rt = 0 To UBound(domborulat)
                    domborulat(rt) = pl.GetBulge(rt)
                Next
                pl.Coordinates = tombszam
                For rt = 0 To UBound(domborulat)
                    ' For example, with four vertices (UBound 3), the new segments 0, 1 and 2 take
                    ' old segments 2, 1 and 0, and segment 3 takes old segment 3.
                    pl.SetBulge(rt, -domborulat((2 * UBound(domborulat) - rt) Mod (UBound(domborulat) + 1)))
                Next
                ObjSetXData(pl, "VLANC", "1", pl)
            End If

        Next
        MsgBox(fcount.ToString + " darab vonallánc iránya megfordítva.")
    End Sub

#Disable Warning BC42105 ' A Function has no return value
    ''' <summary>
    ''' The -4 "&lt;OR" / "OR&gt;" pair brackets the two type tests, so the on-screen pick accepts
    ''' TEXT or MTEXT. The set is always created under the name "kivhalm".
    ''' </summary>
    Public Function szoveg_mszoveg_kiv(ByVal kivhalm As String)
#Enable Warning BC42105 ' A Function has no return value
        Dim PalyaAdat As GcadVbaLib.GcadDocument = AcadThisDrawing()
        Dim kivhalmz As GcadVbaLib.GcadSelectionSet
        Dim FilterTypes(3) As Short
        Dim filterData(3) As Object
        PalyaAdat = AcadThisDrawing()

        kivhalmz = Nothing
        FilterTypes(0) = -4
        filterData(0) = "<OR"

        FilterTypes(1) = 0
        filterData(1) = "TEXT"

        FilterTypes(2) = 0
        filterData(2) = "MTEXT"

        FilterTypes(3) = -4
        filterData(3) = "OR>"

        Try
            SelectionSetdelete("kivhalm")
            kivhalmz = PalyaAdat.SelectionSets.Add("kivhalm")
            PalyaAdat.Utility.Prompt("Kérem válassza ki a módosítandó szövegeket :")
            kivhalmz.SelectOnScreen(FilterTypes, filterData)

        Catch ex As Exception

        End Try

        Return (kivhalmz)
    End Function

    ''' <summary>
    ''' Turns every selected text or multiline text whose rotation lies outside the half-plane
    ''' around hat by 180°, so that it reads the right way up. Each object turns about its own
    ''' bounding-box centre and stays where it was.
    ''' </summary>
    <GrxCAD.Runtime.CommandMethod("SpShSzovegIgazit")>
    Public Sub shszovegigazit()
        Dim protectobj As New protect
        'licenc kulcs hívása KGsys fv.--------------------------------------------------
        If protectobj.KG_ellenorok("SeriShape.lic") = True Then
            protectobj.KG_SYS("LOFASZ")
        End If
        If protectobj.KG_ellenorok("SeriShape.lic") = False Then
            If protectobj.KG_SYSF().ToString = "KACSAMADAR" Then
                If protectobj.KG_ellenorokNET() = False Then
                    protectobj.merendelo()
                    Exit Sub
                End If
            End If

        End If
        If protectobj.KG_ellenorokNETkill() = False Then Exit Sub
        protectobj.phprequestki()

        Dim kivhalm1 As GcadVbaLib.GcadSelectionSet
        Dim kivhalmX16 As GcadVbaLib.GcadSelectionSet
        Dim text1 As GcadVbaLib.GcadObject

        Dim text As GcadVbaLib.GcadText
        Dim mtext As GcadVbaLib.GcadMText
        Dim li1 As GcadVbaLib.GcadLine
        Dim PalyaAdat As GcadVbaLib.GcadDocument

        Dim hat As Double
        Dim iranyancs As String

        PalyaAdat = AcadThisDrawing()
        hat = 0
        Try
            iranyancs = PalyaAdat.Utility.GetString(0, "Vonalláncok olvashatósághoz igazítása [Világ]/X tengely kijelölés: ")

            If Mid(iranyancs.ToUpper, 1, 1) = "V" Or iranyancs = "" Then
                hat = 0
            Else
                kivhalmX16 = ssselectSCR_ALT("LINE", "K016", "Kérem válassza ki a koordinátarendszer X tengelyét (vonal) :")
                If kivhalmX16.Count = 1 Then
                    li1 = kivhalmX16.Item(0)
                    hat = li1.Angle
                Else
                    Exit Sub

                End If
            End If
        Catch ex As Exception
            Exit Sub
        End Try


        kivhalm1 = szoveg_mszoveg_kiv("K001")

        Dim kiszoveg(2) As Double
        Dim kimarad As Integer
        Dim szciklus As Integer
        Dim hatkisz As Double
        Dim kibmin(2) As Double
        Dim kibmax(2) As Double
        kimarad = 0
        For Each text1 In kivhalm1

            If text1.ObjectName = "AcDbText" Then
                text = text1
                hatkisz = text.Rotation
            Else
                mtext = text1
                hatkisz = mtext.Rotation
            End If
            szciklus = -1
            ' Uses the same ±90° test as shvonallancigazit, applied to the text's rotation.
            If hat - (PI / 2) <= 0 Then
                If hatkisz > hat - (PI / 2) + (2 * PI) Then szciklus = 1
                If hatkisz >= 0 And hatkisz <= hat Then szciklus = 1
            Else
                If hatkisz > hat - (PI / 2) And hatkisz <= hat Then szciklus = 1
            End If


            If hat + (PI / 2) > 2 * PI Then
                If hatkisz <= hat + (PI / 2) - (2 * PI) Then szciklus = 1
                If hatkisz >= hat Then szciklus = 1
            Else
                If hatkisz <= hat + (PI / 2) And hatkisz >= hat Then szciklus = 1
            End If

            If szciklus = -1 Then
                kimarad = kimarad + 1

                If text1.ObjectName = "AcDbText" Then
                    text = text1
                    text.GetBoundingBox(kibmin, kibmax)
                    kiszoveg(0) = (kibmin(0) + kibmax(0)) / 2
                    kiszoveg(1) = (kibmin(1) + kibmax(1)) / 2
                    ' Rotating about the box centre keeps the text in place. For example, with hat
                    ' = 0, a text at 200° is outside the range and ends up facing as a 20° text
                    ' would.
                    text.Rotate(kiszoveg, PI)
                Else
                    mtext = text1
                    mtext.GetBoundingBox(kibmin, kibmax)
                    kiszoveg(0) = (kibmin(0) + kibmax(0)) / 2
                    kiszoveg(1) = (kibmin(1) + kibmax(1)) / 2
                    mtext.Rotate(kiszoveg, PI)
                End If

            End If

        Next

        ' kimarad counts the texts that were turned, not the ones left alone.
        MsgBox(kimarad.ToString + " darab szöveg 180°-al megforgatva.")

    End Sub

End Class
