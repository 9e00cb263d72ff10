' Holds a user control that works on the active CAD drawing in two ways. Its first action rotates
' the selected block references along the polyline they sit on, using metadata stored in extended
' data. Its second action builds 3D polylines from 2D polylines by reading start and end heights
' from their extended data. Shared helpers activate the drawing and manage named selection sets.
' Other helpers read a semicolon-separated table, measure distances and check typed angles. The
' rotation action needs the per-block angle table to exist in the program folder before it does
' anything.
Imports Gma.CoordinateSystems
Imports GmapProvidersExample
Imports System.IO
Imports System.IO.StreamReader
Imports System.IO.StreamWriter                              'txt file


Public Class UCblockRotate

    ''' <summary>
    ''' Returns the active document. TheApp.Initialize runs on every call, so each helper below that
    ''' calls this works on whatever drawing is active at that moment.
    ''' </summary>
    Public Function AcadThisDrawing()
        Dim acadobjekt As GcadVbaLib.GcadDocument
        Call TheApp.Initialize
        With TheApp.Acad
            acadobjekt = .Application.ActiveDocument
            ' Attempt to Activate AutoCAD Drawing Window
        End With
        ' Bringing the CAD window to the front is optional; any failure is ignored, so the
        ' document is still returned.
        Try
            AppActivate(TheApp.Acad.Application.Caption)
        Catch ex As Exception
            ' do nothing
        End Try
        AcadThisDrawing = acadobjekt
    End Function

    ''' <summary>
    ''' Deletes the first selection set with the given name. Adding a set whose name already exists
    ''' fails in the CAD object model, so every caller runs this before SelectionSets.Add. Errors
    ''' are swallowed, so a missing set is not an error.
    ''' </summary>
    Public Sub SelectionSetdelete(ssname As String)                                                               ' kijelölési halmaz törlése
        Dim acadobjekt As GcadVbaLib.GcadDocument
        Dim gcadselectset As GcadVbaLib.GcadSelectionSet

        acadobjekt = AcadThisDrawing()                                                                          ' activ document
        Try
            ' The loop stops after the first match because set names are unique within a document.
            For Each gcadselectset In acadobjekt.SelectionSets
                If gcadselectset.Name = ssname Then
                    gcadselectset.Delete()
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds a copy of the text with every comma turned into a dot and all other characters kept.
    ''' For example, "12,5" becomes "12.5". This lets Val, which reads only a dot as the decimal
    ''' separator, parse numbers typed with a comma.
    ''' </summary>
    Public Function STringVesszo(SzamBe2 As String)                                                             ' sztringben a "," cseréje pontra
        Dim i As Integer
        Dim veszo As String
        Dim SzamKi As String

        SzamKi = ""
        veszo = ","
        For i = 1 To SzamBe2.Length()
            If veszo.Contains(Mid(SzamBe2, i, 1)) Then
                SzamKi = SzamKi + "."
            Else
                SzamKi = SzamKi + Mid(SzamBe2, i, 1)
            End If
        Next i
        STringVesszo = SzamKi
    End Function

    ''' <summary>
    ''' Asks the user to pick objects on screen and returns the set, filtered to block references.
    ''' It returns Nothing if creating the set failed, and a possibly empty set if the pick itself
    ''' failed.
    ''' </summary>
    Public Function blockkivalasztasa()                                                           ' block kiválasztása
        Dim acadobjekt As GcadVbaLib.GcadDocument = AcadThisDrawing()
        Dim AutoCADapp As Object
        Dim acadselectobjekt As GcadVbaLib.GcSelect
        Dim colCnt As Integer
        Dim prompt As String
        Dim polyxy As Double(,)
        Dim ptr As GcadVbaLib.GcadObject
        Dim gcadselectset As GcadVbaLib.GcadSelectionSet
        Dim sset1Name As String
        Dim gcadselectspoint As GcadVbaLib.GcadSelectionSet
        Dim test As Object
        Dim test1 As Object
        Dim codes1(0) As Short
        Dim datas1(0) As Object

        acadobjekt = AcadThisDrawing()                                                                          ' activ document
        gcadselectset = Nothing                                                                                 ' selctionset 
        ' Group code 0 filters on entity type, so only INSERT objects end up in the set.
        codes1(0) = 0
        datas1(0) = "INSERT"
        Try
            ' Both on-screen selection functions share the set name "SSSZOVEG", so calling one
            ' discards the set made by the other.
            SelectionSetdelete("SSSZOVEG")
            gcadselectset = acadobjekt.SelectionSets.Add("SSSZOVEG")
            acadobjekt.Utility.Prompt("Válassza ki a Modell térben a blockokat :")
            gcadselectset.SelectOnScreen(codes1, datas1)
        Catch ex As Exception

        End Try

        blockkivalasztasa = gcadselectset
    End Function

    ''' <summary>
    ''' Same flow as the block selection above, but the type filter keeps only lightweight
    ''' polylines.
    ''' </summary>
    Public Function vonallanckivalasztasa()                                                           ' vonallánc kiválasztása
        Dim acadobjekt As GcadVbaLib.GcadDocument = AcadThisDrawing()
        Dim AutoCADapp As Object
        Dim acadselectobjekt As GcadVbaLib.GcSelect
        Dim colCnt As Integer
        Dim prompt As String
        Dim polyxy As Double(,)
        Dim ptr As GcadVbaLib.GcadObject
        Dim gcadselectset As GcadVbaLib.GcadSelectionSet
        Dim sset1Name As String
        Dim gcadselectspoint As GcadVbaLib.GcadSelectionSet
        Dim test As Object
        Dim test1 As Object
        Dim codes1(0) As Short
        Dim datas1(0) As Object

        acadobjekt = AcadThisDrawing()                                                                          ' activ document
        gcadselectset = Nothing                                                                                 ' selctionset 
        codes1(0) = 0
        datas1(0) = "LWPOLYLINE"
        Try
            SelectionSetdelete("SSSZOVEG")
            gcadselectset = acadobjekt.SelectionSets.Add("SSSZOVEG")
            acadobjekt.Utility.Prompt("Válassza ki a Modell térben a 2D e-közmű vonalláncokat :")
            gcadselectset.SelectOnScreen(codes1, datas1)
        Catch ex As Exception

        End Try

        vonallanckivalasztasa = gcadselectset
    End Function

    ''' <summary>
    ''' Selects objects of type acadOb that cross a square of half-width ktav centred on (kpontX,
    ''' kpontY). The result is stored under the set name kivhalm, which replaces any earlier set of
    ''' that name. Unlike the on-screen pickers, errors here are not caught and reach the caller.
    ''' </summary>
    Public Function ssselectCP(acadOb As String, kivhalm As String, kpontX As Double, kpontY As Double, ktav As Double)                    'shape objektumok kijelölése
        Dim acadobjekt As GcadVbaLib.GcadDocument
        Dim AutoCADHatch As GcadVbaLib.GcadSelectionSet                                                           ' The AutoCAD SelectionSet object
        Dim codes(0) As Short                                                                                   ' The group codes to be used
        Dim datas(0) As Object                                                                                  ' The filter data to be used
        Dim acadselectobjekt As GcadVbaLib.GcSelect                                                                    ' The selection mode
        Dim Poly1Vert(11) As Double
        Dim ptnVerts(2) As Double                                    'acadpoint      Point that user wants to zoom in to

        acadobjekt = AcadThisDrawing()
        ptnVerts(0) = kpontX
        ptnVerts(1) = kpontY
        ptnVerts(2) = 0

        codes(0) = 0
        datas(0) = acadOb
        acadselectobjekt = GcadVbaLib.GcSelect.gcSelectionSetCrossingPolygon
        ' Centres the view on the point with a view height of 20 times ktav. For ktav 0.5 the view
        ' is 10 units high.
        acadobjekt.Application.ZoomCenter(ptnVerts, 20 * ktav)


        ' The four corners run counter-clockwise with Z 0. For centre (100, 200) and ktav 0.5 the
        ' square spans x 99.5 to 100.5 and y 199.5 to 200.5.
        Poly1Vert(0) = kpontX - ktav                 ' Bottom left
        Poly1Vert(1) = kpontY - ktav
        Poly1Vert(2) = 0#

        Poly1Vert(3) = kpontX + ktav                    ' Bottom right
        Poly1Vert(4) = kpontY - ktav
        Poly1Vert(5) = 0#

        Poly1Vert(6) = kpontX + ktav                        ' Top Right
        Poly1Vert(7) = kpontY + ktav
        Poly1Vert(8) = 0#

        Poly1Vert(9) = kpontX - ktav                          ' Top Left
        Poly1Vert(10) = kpontY + ktav
        Poly1Vert(11) = 0#
        ' The rotation loop calls this once per block with the same name "LWKIV", so each call
        ' replaces the previous block's set, while the outer "SSSZOVEG" set stays intact.
        Call SelectionSetdelete(kivhalm)                                                                        ' selectionset delete
        AutoCADHatch = acadobjekt.SelectionSets.Add(kivhalm)                                                   ' selection name 
        AutoCADHatch.SelectByPolygon(acadselectobjekt, Poly1Vert, codes, datas)
        ssselectCP = AutoCADHatch
    End Function

    ''' <summary>
    ''' Plane distance that uses only indices 0 and 1 and ignores Z. For example, (0,0) and (3,4)
    ''' give 5.
    ''' </summary>
    Public Function tavketpont(pont1 As Object, pont2 As Object)                                              'két pont távolsága
        Dim tav As Double
        tav = Math.Sqrt((pont1(0) - pont2(0)) * (pont1(0) - pont2(0)) + (pont1(1) - pont2(1)) * (pont1(1) - pont2(1)))
        tavketpont = tav
        Return tav
    End Function

    ''' <summary>
    ''' Finds the polyline vertex nearest to pont. It returns a two-element array: index 0 is the
    ''' distance and index 1 is an X, Y, 0 array for that vertex.
    ''' </summary>
    Private Function polykoordlegkozelebbi(poly As GcadVbaLib.GcadLWPolyline, pont As Object)
        Dim varray(2) As Double
        Dim i As Integer
        Dim mpont As Double
        Dim masodkit As Double
        Dim d_coord As Object
        Dim poligonp(2) As Object
        Dim massay(1) As Object

        ' 1000000 is the starting "no vertex yet" distance. If no vertex is closer than that, the
        ' result keeps this distance with the point (0,0,0).
        mpont = 1000000
        d_coord = poly.Coordinates
        varray(0) = 0
        varray(1) = 0
        varray(2) = 0
        massay(0) = mpont
        massay(1) = varray
        ' Coordinates of a lightweight polyline is a flat X, Y list, so stepping by 2 visits one
        ' vertex per pass.
        For i = 0 To d_coord.length - 1 Step 2                                                              'vonallánc koordinátái
            poligonp(0) = d_coord(i)
            poligonp(1) = d_coord(i + 1)
            masodkit = tavketpont(poligonp, pont)
            If masodkit < mpont Then
                varray(0) = poligonp(0)
                varray(1) = poligonp(1)
                mpont = masodkit
                massay(0) = mpont
                massay(1) = varray
            End If
        Next i
        polykoordlegkozelebbi = massay
    End Function

    ''' <summary>
    ''' Gets the direction from kpont to vpont by adding a temporary line, reading its Angle and
    ''' deleting the line again. The line briefly exists in model space.
    ''' </summary>
    Private Function vonalforg(kpont As Object, vpont As Object)                                      ' a vonal szög amivel el kell forgatnia a blokkot 
        Dim rota As Double
        Dim currentDoc As GcadVbaLib.GcadDocument                                                                 ' set the current document
        Dim newLine As GcadVbaLib.GcadLine
        Dim rvonal As GcadVbaLib.GcadObject

        currentDoc = AcadThisDrawing()
        newLine = currentDoc.ModelSpace.AddLine(kpont, vpont)
        rota = newLine.Angle
        ' Angles strictly between 90° and 270° are turned by 180°, which gives the direction of
        ' the reversed line. For example, 200° becomes 20°, while 80° and 300° are kept.
        If rota > (Math.PI / 2) And rota < (Math.PI * 1.5) Then
            rota = rota - Math.PI
        End If
        newLine.Delete()
        Return rota
    End Function

    ''' <summary>
    ''' Reads a semicolon-separated text file into a two-dimensional array indexed (column, row).
    ''' The first line is treated as data as well as setting the column count.
    ''' </summary>
    Public Function adatokbeolvasaALTCSV(txtpath As String)                                         ' TXT-ből adatok beolvasása egy tömbbe
        Dim objreader As StreamReader
        Dim sane As String
        Dim txtdata As Object                                                                           ' kiirandó szöveg
        Dim txtdata1 As Object
        Dim i As Integer
        Dim vez As Integer
        Dim k As Integer

        ' The file is decoded as ISO-8859-2, so Central European accented letters read correctly.
        objreader = New StreamReader(txtpath, System.Text.Encoding.GetEncoding("iso-8859-2"))            ' ÉK
        vez = 0
        sane = objreader.ReadLine()
        ' The number of semicolons in the first line fixes the column count at vez + 1. For
        ' example, "BLK1;90" gives vez 1 and two columns.
        For i = 1 To Len(sane)                                                                           ' oszlopszám 
            If Mid(sane, i, 1) = ";" Then
                vez = vez + 1
            End If
        Next i
        k = 0
        Try
            Do While Not sane Is Nothing
                If Not sane Is Nothing Then
                    If Not sane = "" Then
                        txtdata = sane.Split(";")
                        ' ReDim Preserve may only grow the last dimension, which is why rows are
                        ' the second index and columns the first.
                        ReDim Preserve txtdata1(vez, k)
                        ' Only the first vez + 1 fields are copied, so extra fields on a line are
                        ' ignored. A line with fewer fields throws here and lands in the Catch.
                        For i = 0 To vez
                            txtdata1(i, k) = txtdata(i)
                        Next i
                        ' Empty lines take no row.
                        k = k + 1
                    End If
                End If
                sane = objreader.ReadLine()
            Loop
            objreader.Close()
        Catch ex As Exception
            ' On a bad line, the user sees that line and the rows read before it are still
            ' returned.
            MsgBox("Hibás bementi file !!!" & sane)
            objreader.Close()
        End Try
        ' A file that is empty or holds only blank lines never dimensions the array, so Nothing is
        ' returned.
        adatokbeolvasaALTCSV = txtdata1
    End Function

    ''' <summary>
    ''' Derives the program folder from the assembly CodeBase URI. The result uses forward slashes
    ''' and ends with one.
    ''' </summary>
    Public Function folderpath() As Object
        Dim Path As String
        Dim codebasestr As String
        Dim execAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim codebase As String = execAssembly.CodeBase
        Path = Mid(codebase, 9, codebase.LastIndexOf("/") - 7)
        folderpath = Path
        Return folderpath
    End Function 'returns the folder of the program
    ''' <summary>
    ''' Rotates each selected block that carries metadata so it follows the polyline passing through
    ''' its insertion point. It then adds either a per-block angle from the table file or the typed
    ''' angle.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim acadobjekt As GcadVbaLib.GcadDocument
        Dim codes1(1) As Short
        Dim datas1(1) As Object
        Dim XDataTypeSize As String
        Dim XDataType As String
        Dim XDataValueSize As String
        Dim XDataValue As String
        Dim selectionset As GcadVbaLib.GcadSelectionSet
        Dim blockinser As GcadVbaLib.GcadBlockReference
        Dim vpoli As GcadVbaLib.GcadLWPolyline
        Dim pointselectionset As GcadVbaLib.GcadSelectionSet
        Dim metaadatok As Object

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim XDataTypeSize1 As String
        Dim XDataType1 As String
        Dim XDataValue1 As String
        Dim kpont(2) As Double
        Dim masodkit As Object
        Dim poligonp As Object
        Dim cir1 As GcadVbaLib.GcadCircle
        Dim azon As String
        Dim azonvona As Object
        Dim vonallhossz As Double
        Dim hosszuvonalhandle As Object
        Dim hosszuvonalhandletext As String
        Dim hoszvonalhossz As Double
        Dim hosszuvon As Object
        Dim pontar(2) As Double

        XDataType1 = "EKOZMU_META"
        acadobjekt = AcadThisDrawing()                 ' activ document
        Dim rota1 As Double

        Dim datum As String


        ' The typed angle is in degrees and is converted to radians. Val stops at the first
        ' character it cannot parse and gives 0 for text it cannot read at all.
        Dim rota As Double = Val(TextBox10.Text.ToString) / 180 * Math.PI


        Dim txtdata As Object                                           ' beolvasott adatok
        Dim vez As Integer                                              ' sorok száma
        Dim datumfile As String                                  ' blokk forgatási adat file
        Dim codebasestr1 As String

        datumfile = "blokkforgat.txt"
        codebasestr1 = folderpath()           ' Program mappája

        ' The table must exist as blokk/blokkforgat.txt under the program folder even when the
        ' per-block table option is off.
        If IO.File.Exists(codebasestr1 & "blokk/" & datumfile) = True Then
        Else
            MsgBox("Hiányzó file : " & datumfile)
            Exit Sub
        End If
        vez = 0
        txtdata = adatokbeolvasaALTCSV(codebasestr1 & "blokk/" & datumfile)
        ' UBound without a dimension gives the last column index, so this is the row count.
        ' Example: 2 columns and 5 rows give Length 10, UBound 1, vez = 5.
        ' An empty file gives no rows.
        If txtdata IsNot Nothing Then vez = txtdata.Length / (UBound(txtdata) + 1)


        Try
            selectionset = blockkivalasztasa()
        Catch ex As Exception
            Exit Sub
        End Try

        ProgressBar1.Value() = 0
        ProgressBar1.Maximum() = selectionset.Count + 1
        k = 0

        For Each blockinser In selectionset                                         'kiválasztott objektumok

            azon = ""

            datum = ""
            vonallhossz = 0
            hosszuvonalhandletext = ""
            Try
                ' Metadata may be split over the app names EKOZMU_META0 to EKOZMU_META4, the
                ' layout ObjSetXData writes. The pieces are joined in order, and the first missing
                ' piece ends the loop through the Catch.
                For i = 0 To 4
                    XDataType = XDataType1 & i.ToString
                    blockinser.GetXData(XDataType, codes1, datas1)
                    datum = datum & datas1(1)
                Next i
            Catch ex As Exception
            End Try
            ' Falls back to a single unnumbered EKOZMU_META entry when no numbered pieces were
            ' found.
            If datum = "" Then
                Try
                    blockinser.GetXData(XDataType1, codes1, datas1)
                    datum = CStr(datas1(1))
                Catch ex2 As Exception

                End Try
            End If

            If datum <> "" Then                                                             ' van metaadat
                pontar = blockinser.InsertionPoint
                ' Looks for polylines crossing a 1 × 1 square around the insertion point, since
                ' 0.5 is the half-width.
                pointselectionset = ssselectCP("LWPOLYLINE", "LWKIV", pontar(0), pontar(1), 0.5)
                If pointselectionset.Count > 0 Then
                    For Each vpoli In pointselectionset                                        ' a legközelibb polyvonal kiszedése

                        poligonp = polykoordlegkozelebbi(vpoli, blockinser.InsertionPoint)

                        ' A polyline counts as passing through the block only if one of its
                        ' vertices lies within 0.01 of the insertion point. Handles are collected
                        ' as "h1;h2;".
                        If poligonp(0) < 0.01 Then
                            azon = azon + vpoli.Handle & ";"
                        End If
                    Next

                    ' Among the matching polylines, the longest one sets the direction. On equal
                    ' lengths the first one found is kept.
                    If azon <> "" Then
                        azonvona = azon.Split(";")
                        For i = 0 To azonvona.length - 1
                            If azonvona(i).ToString <> "" Then
                                vpoli = acadobjekt.HandleToObject(azonvona(i).ToString)
                                If vpoli.Length > vonallhossz Then
                                    hosszuvonalhandletext = vpoli.Handle()
                                    vonallhossz = vpoli.Length()
                                End If
                            End If
                        Next i
                    End If

                    If hosszuvonalhandletext <> "" Then                                       ' van hosszú poli

                        vpoli = acadobjekt.HandleToObject(hosszuvonalhandletext)
                        ' A temporary circle of radius 0.1 around the insertion point is
                        ' intersected with that polyline, giving a point on the polyline 0.1 away.
                        ' The circle is removed straight after.
                        cir1 = acadobjekt.ModelSpace.AddCircle(blockinser.InsertionPoint, 0.1)
                        hosszuvon = vpoli.IntersectWith(cir1, GcadVbaLib.GcExtendOption.gcExtendNone)
                        cir1.Delete()
                        ' IntersectWith returns a flat X, Y, Z list, so indices 0 and 1 are the
                        ' first intersection point. If there is no intersection, the block is left
                        ' unrotated.
                        If hosszuvon.length > 0 Then
                            kpont(0) = hosszuvon(0)
                            kpont(1) = hosszuvon(1)
                            rota1 = vonalforg(blockinser.InsertionPoint, kpont)
                            If CheckBox10.Checked Then
                                Dim rotaha As Double = 0
                                ' The block name is matched against column 0, ignoring case, and
                                ' column 1 holds degrees. If several rows match, the last one
                                ' wins. If none matches, the offset stays 0.
                                For i = 0 To vez - 1
                                    If blockinser.Name.ToUpper = txtdata(0, i).ToString.ToUpper Then
                                        rotaha = Val(txtdata(1, i).ToString) / 180 * Math.PI
                                    End If
                                Next i
                                blockinser.Rotation = rota1 + rotaha
                            Else
                                blockinser.Rotation = rota1 + rota
                            End If
                        End If
                    End If
                End If
            End If
            ' The maximum was set to the count plus 1, so the bar never reaches its end inside the
            ' loop.
            ProgressBar1.Value() = k
            k = k + 1
        Next

        If CheckBox1.Checked Then
            MsgBox("A kiválasztott e-közmű blokkok elforgatva !!!")
        End If

        ProgressBar1.Value() = 0
    End Sub

    ''' <summary>
    ''' Checks the typed angle offset when focus leaves the box. It allows only digits, "." "," "+"
    ''' "-". It accepts at most one decimal separator, which may not be first or last, and at most
    ''' two digits after it. For example, "12,5" passes and becomes "12.5", while "1.234" and
    ''' "1.2,3" fail.
    ''' </summary>
    Private Sub TextBox10_Leave(sender As Object, e As EventArgs) Handles TextBox10.Leave
        Dim Dontes As String
        Dim i As Integer
        Dim kar As String
        Dim digit As String                          ' megengedett karakterek
        Dim kek_var As Color

        Dontes = "OK"
        kar = "OK"
        digit = "0123456789.,+-"
        If TextBox10.Text.ToString = "" Then
            Dontes = "NEM"
        End If

        If Dontes = "OK" Then
            If Mid(TextBox10.Text, 1, 1) = "." Then Dontes = "NEM"
            If Mid(TextBox10.Text, 1, 1) = "," Then Dontes = "NEM"
            If Mid(TextBox10.Text, TextBox10.Text.Length, 1) = "," Then Dontes = "NEM"
            If Mid(TextBox10.Text, TextBox10.Text.Length, 1) = "." Then Dontes = "NEM"
            Dim i_vesszoszam As Integer = 0
            Dim i_pontszam As Integer = 0
            Dim wavai
            ' Splitting on "." gives 2 parts when there is exactly one dot, and part 1 is the
            ' decimals.
            wavai = TextBox10.Text.Split(".")
            i_pontszam = wavai.length()
            If i_pontszam > 2 Then Dontes = "NEM"
            If i_pontszam = 2 Then
                If wavai(1).ToString.Length > 2 Then Dontes = "NEM"
            End If
            wavai = TextBox10.Text.Split(",")
            i_vesszoszam = wavai.length()
            If i_vesszoszam > 2 Then Dontes = "NEM"
            If i_vesszoszam = 2 Then
                If wavai(1).ToString.Length > 2 Then Dontes = "NEM"
            End If
            ' With one dot and one comma the part counts are 2 + 2 = 4, so mixing both separators
            ' is rejected.
            If i_pontszam + i_vesszoszam > 3 Then Dontes = "NEM"

            For i = 1 To Len(TextBox10.Text)                              ' végigmegy az össze karakteren és ellenőrzi hogy szerepel-e a sztirngben tiltott karakter
                kar = Mid(TextBox10.Text, i, 1)
                If InStr(digit, kar, CompareMethod.Text) > 0 Then
                Else
                    Dontes = "NEM"
                End If
            Next i
            ' The comma is swapped for a dot whenever the text was non-empty, even if a check
            ' above already failed.
            TextBox10.Text = STringVesszo(TextBox10.Text)
        End If

        ' On failure the box turns red only while the message is shown, then gets its colour back
        ' and takes focus again.
        If Dontes = "NEM" Then
            kek_var = TextBox10.BackColor                                     ' beolvasott background color
            TextBox10.BackColor = Color.Red
            MsgBox("A forgatási szög -+ nem megfelelő értéket tartalmaz !!!")
            TextBox10.BackColor = kek_var
            TextBox10.Focus()
            TextBox10.Select()
        End If
    End Sub
    ''' <summary>
    ''' Hands over to rotobject.trr; this control passes it no data.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim rotobj As New rotobject
        rotobj.trr()
    End Sub
    ''' <summary>
    ''' Passes the raw TextBox1 text to rotobject.trr2.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim rotobj As New rotobject
        rotobj.trr2(TextBox1.Text)
    End Sub
    ''' <summary>
    ''' Applies the same angle checks and comma-to-dot change as the TextBox10 handler, but to
    ''' TextBox1.
    ''' </summary>
    Private Sub TextBox1_Leave(sender As Object, e As EventArgs) Handles TextBox1.Leave
        Dim Dontes As String
        Dim i As Integer
        Dim kar As String
        Dim digit As String                          ' megengedett karakterek
        Dim kek_var As Color

        Dontes = "OK"
        kar = "OK"
        digit = "0123456789.,+-"
        If TextBox1.Text.ToString = "" Then
            Dontes = "NEM"
        End If

        If Dontes = "OK" Then
            If Mid(TextBox1.Text, 1, 1) = "." Then Dontes = "NEM"
            If Mid(TextBox1.Text, 1, 1) = "," Then Dontes = "NEM"
            If Mid(TextBox1.Text, TextBox1.Text.Length, 1) = "," Then Dontes = "NEM"
            If Mid(TextBox1.Text, TextBox1.Text.Length, 1) = "." Then Dontes = "NEM"
            Dim i_vesszoszam As Integer = 0
            Dim i_pontszam As Integer = 0
            Dim wavai
            wavai = TextBox1.Text.Split(".")
            i_pontszam = wavai.length()
            If i_pontszam > 2 Then Dontes = "NEM"
            If i_pontszam = 2 Then
                If wavai(1).ToString.Length > 2 Then Dontes = "NEM"
            End If
            wavai = TextBox1.Text.Split(",")
            i_vesszoszam = wavai.length()
            If i_vesszoszam > 2 Then Dontes = "NEM"
            If i_vesszoszam = 2 Then
                If wavai(1).ToString.Length > 2 Then Dontes = "NEM"
            End If
            If i_pontszam + i_vesszoszam > 3 Then Dontes = "NEM"

            For i = 1 To Len(TextBox1.Text)                              ' végigmegy az össze karakteren és ellenőrzi hogy szerepel-e a sztirngben tiltott karakter
                kar = Mid(TextBox1.Text, i, 1)
                If InStr(digit, kar, CompareMethod.Text) > 0 Then
                Else
                    Dontes = "NEM"
                End If
            Next i
            TextBox1.Text = STringVesszo(TextBox1.Text)
        End If

        If Dontes = "NEM" Then
            kek_var = TextBox1.BackColor                                     ' beolvasott background color
            TextBox1.BackColor = Color.Red
            MsgBox("A forgatási szög -+ nem megfelelő értéket tartalmaz !!!")
            TextBox1.BackColor = kek_var
            TextBox1.Focus()
            TextBox1.Select()
        End If
    End Sub

    ''' <summary>
    ''' Writes XDataValue onto the object as five string entries under the app names XDataType0 to
    ''' XDataType4. These are the numbered pieces that the reading loops in this control join again.
    ''' </summary>
    Public Sub ObjSetXData(ObjXdata, XDataType, XDataValue)
        Dim textXDatas(1) As Object
        Dim textXDatac(1) As Short
        Dim XDataTypes As Object
        Dim XDataValues As Object
        Dim i As Integer

        For i = 0 To 4
            XDataTypes = XDataType.ToString & i.ToString
            ' Each piece is 250 characters. A 600-character value gives pieces of 250, 250 and
            ' 100, then two empty ones. Anything past 1250 characters is not stored.
            XDataValues = Mid(XDataValue.ToString, i * 250 + 1, 250)

            ' Group 1001 names the application and group 1000 holds the string.
            textXDatac(0) = 1001                                                    'appid
            textXDatas(0) = XDataTypes

            textXDatac(1) = 1000
            textXDatas(1) = XDataValues                                  'metaadatok

            ObjXdata.SetXData(textXDatac, textXDatas)
        Next i

    End Sub

    ''' <summary>
    ''' Builds a 3D polyline for each selected 2D polyline whose metadata has a start and an end
    ''' height. Z is interpolated along the line, and the new polyline gets a suffixed layer and
    ''' copies of both metadata blocks.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click

        Dim acadobjekt As GcadVbaLib.GcadDocument
        Dim codes1(1) As Short
        Dim datas1(1) As Object
        Dim codesA(1) As Short
        Dim datasA(1) As Object
        Dim XDataTypeSize As String
        Dim XDataType As String
        Dim XDataValueSize As String
        Dim XDataValue As String
        Dim selectionset As GcadVbaLib.GcadSelectionSet
        Dim vpoli As GcadVbaLib.GcadLWPolyline
        Dim pointselectionset As GcadVbaLib.GcadSelectionSet
        Dim metaadatok As Object
        Dim poliobjekt3d As GcadVbaLib.Gcad3DPolyline
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim XDataTypeSize1 As String
        Dim XDataType1 As String
        Dim XDataValue1 As String
        Dim kpont(2) As Double
        Dim masodkit As Object
        Dim poligonp As Object
        Dim cir1 As GcadVbaLib.GcadCircle
        Dim azon As String
        Dim azonvona As Object
        Dim vonallhossz As Double
        Dim hosszuvonalhandle As Object
        Dim hosszuvonalhandletext As String
        Dim hoszvonalhossz As Double
        Dim hosszuvon As Object
        Dim mag As Double
        Dim vlancpont(0) As Double
        Dim vlancszovege As String
        Dim vlancszover As Object

        Dim ujlayer As GcadVbaLib.GcadLayer
        Dim layek As GcadVbaLib.GcadLayer
        Dim korvnev As String

        Dim kezdomag As Double          ' kezdőmag
        Dim vegmag As Double            ' végmag
        Dim vezertavolsag As Double     ' magasság különbség
        Dim ossztav As Double      ' összesített távolság
        Dim ossztavp(1) As Double
        Dim pontp(1) As Double
        Dim vectorcoor As Object
        Dim tav1 As Integer
        Dim darab As Integer            ' létrehozott 3D vonalláncok száma

        Dim curv1(2) As Double


        XDataType1 = "VLANC"
        korvnev = "EKOZMU_T"
        acadobjekt = AcadThisDrawing()                 ' activ document
        Try
            selectionset = vonallanckivalasztasa()
        Catch ex As Exception
            Exit Sub
        End Try

        darab = 0
        For Each vpoli In selectionset
            korvnev = "EKOZMU_T"
            vlancszovege = ""
            XDataType = ""
            hoszvonalhossz = 0
            vlancszover = ""
            Try
                ' Joins the numbered EKOZMU_T0 to EKOZMU_T4 pieces and falls back to a single
                ' EKOZMU_T entry, in the same way as the block metadata.
                For i = 0 To 4
                    XDataType1 = korvnev & i.ToString
                    vpoli.GetXData(XDataType1, codes1, datas1)
                    vlancszovege = vlancszovege & datas1(1)
                Next i
            Catch ex As Exception
            End Try
            If vlancszovege = "" Then
                Try
                    vpoli.GetXData(korvnev, codes1, datas1)
                    vlancszovege = CStr(datas1(1))
                Catch ex2 As Exception
                End Try
            End If

            If vlancszovege <> "" Then
                ' The metadata is read as alternating key;value items. The value comes right after
                ' an item containing "kezdőmag" (start) or "végmag" (end), compared in lower case.
                ' The loop stops one short so that i + 1 stays in range.
                vlancszover = vlancszovege.Split(";")
                Dim elso As String = ""
                Dim masodik As String = ""
                For i = 0 To vlancszover.length - 2
                    If vlancszover(i).ToString.ToLower.Contains("kezdőmag") Then
                        elso = vlancszover(i + 1).ToString
                    End If
                    If vlancszover(i).ToString.ToLower.Contains("végmag") Then
                        masodik = vlancszover(i + 1).ToString
                    End If
                Next
                Try
                    Dim tdata As String
                    Dim codesV(1) As Short
                    Dim datasV(1) As Object

                    ' A VLANC extended-data value of "1" swaps the start and end heights, which
                    ' covers polylines drawn in the other direction. A missing VLANC entry leaves
                    ' them as they are.
                    vpoli.GetXData("VLANC", codesV, datasV)
                    tdata = datasV(1).ToString
                    If tdata = "1" Then
                        Dim waya As String = elso
                        elso = masodik
                        masodik = waya
                    End If
                Catch ex As Exception
                End Try

                ' When this is checked, a single known height is used for both ends, which gives a
                ' flat 3D line. Otherwise a polyline with one height is skipped.
                If CheckBox2.Checked Then       ' egy magasság esetén is emelés
                    If elso = "" And masodik <> "" Then             'csak egy magasság van meg
                        elso = masodik
                    End If
                    If masodik = "" And elso <> "" Then             'csak egy magasság van meg
                        masodik = elso
                    End If
                End If
                ' tav1 is the index of the last Z written. It starts at −1 so that the first
                ' vertex fills indices 0 to 2, and each later vertex adds 3.
                ReDim vlancpont(0)
                tav1 = -1
                If masodik <> "" And elso <> "" Then
                    kezdomag = Val(STringVesszo(elso))
                    vegmag = Val(STringVesszo(masodik))

                    vezertavolsag = vegmag - kezdomag
                    ossztav = 0

                    vectorcoor = vpoli.Coordinates
                    ' Each 2D vertex X, Y becomes a 3D vertex X, Y, Z, so a polyline with n
                    ' vertices gives 3n values.
                    For i = 0 To vectorcoor.length - 1 Step 2                                                              'vonallánc koordinátái
                        If i = 0 Then
                            tav1 = tav1 + 3
                            ReDim Preserve vlancpont(tav1)
                            vlancpont(tav1 - 2) = vectorcoor(i)
                            vlancpont(tav1 - 1) = vectorcoor(i + 1)
                            vlancpont(tav1) = kezdomag
                        End If
                        If i > 1 Then
                            tav1 = tav1 + 3
                            ossztavp(0) = vectorcoor(i - 2)                                                    ' előző töréspont
                            ossztavp(1) = vectorcoor(i - 1)
                            pontp(0) = vectorcoor(i)                             ' aktuális töréspont
                            pontp(1) = vectorcoor(i + 1)
                            ossztav = ossztav + tavketpont(ossztavp, pontp)
                            ReDim Preserve vlancpont(tav1)
                            vlancpont(tav1 - 2) = vectorcoor(i)
                            vlancpont(tav1 - 1) = vectorcoor(i + 1)
                            ' Z grows in proportion to the distance walked so far over the
                            ' polyline Length. For example, start 100, end 102 and length 50 give
                            ' Z 101 at a vertex 25 along.
                            vlancpont(tav1) = kezdomag + vezertavolsag * ossztav / vpoli.length
                        End If
                    Next

                    ' The 3D polyline is only added when both heights are known, and darab counts
                    ' only these.
                    poliobjekt3d = acadobjekt.ModelSpace.Add3DPoly(vlancpont)                                    '3dvonal rajz
                    darab = darab + 1

                    Try
                        ' The new layer name is the source layer name plus the TextBox2 suffix.
                        ' Linetype and colour are copied from the layer whose name matches the
                        ' source layer. Any failure here leaves the 3D polyline on its default
                        ' layer.
                        ujlayer = acadobjekt.Layers.Add(vpoli.Layer.ToString & TextBox2.Text)        'réteg létrehozása
                        poliobjekt3d.Layer = vpoli.Layer.ToString & TextBox2.Text                   'beállítja a 3D vonal layerét
                        For i = 0 To acadobjekt.Layers.Count - 1
                            layek = acadobjekt.Layers.Item(i)
                            If layek.Name = vpoli.Layer Then
                                ujlayer.Linetype = layek.Linetype       'vonaltipus beallitasa
                                ujlayer.TrueColor = layek.TrueColor
                            End If
                        Next
                    Catch ex As Exception
                    End Try
                    Try
                        ' The height metadata is copied in the numbered five-piece layout,
                        ' whichever of the two layouts it was read from.
                        ObjSetXData(poliobjekt3d, korvnev, vlancszovege)                            '3dvonalhoz metaadatok hozzáírása
                    Catch ex As Exception

                    End Try

                    XDataValue = ""

                    ' The general EKOZMU_META metadata is read in the same two layouts and copied
                    ' across as well. An empty value still writes five empty pieces.
                    XDataType1 = "EKOZMU_META"
                    Try
                        For i = 0 To 4
                            XDataType = XDataType1 & i.ToString
                            vpoli.GetXData(XDataType, codesA, datasA)
                            XDataValue = XDataValue & datasA(1)
                        Next i
                    Catch ex As Exception

                    End Try
                    If XDataValue = "" Then
                        Try

                            vpoli.GetXData(XDataType1, codesA, datasA)
                            XDataValue = CStr(datasA(1))
                        Catch ex2 As Exception
                        End Try
                    End If
                    Try
                        ObjSetXData(poliobjekt3d, XDataType1, XDataValue)                            '3dvonalhoz metaadatok hozzáírása
                    Catch ex As Exception

                    End Try
                    ' The source 2D polyline is deleted only after its 3D copy and metadata have
                    ' been written.
                    If CheckBox3.Checked Then
                        vpoli.Delete()
                    End If

                End If
            End If
        Next
        ' The message reports the count of created 3D polylines, or says that no height data was
        ' found.
        If darab > 0 Then
            MsgBox(darab.ToString & " darab 3D vonallánc létrehozva a magassági adatok alapján !!!")
        Else
            MsgBox("Nincs magassági adat !!!")
        End If

    End Sub

    ''' <summary>
    ''' Rejects a layer suffix that contains any of the characters / \ ? : . , * &lt; &gt;. An empty
    ''' suffix is accepted.
    ''' </summary>
    Private Sub TextBox2_Leave(sender As Object, e As EventArgs) Handles TextBox2.Leave
        Dim tiltott As String
        Dim digit As String
        Dim kek_var As Color
        Dim kar As String
        Dim Dontes As String
        Dim i As Integer

        tiltott = "/\?:.,*<>"
        Dontes = "IGEN"
        For i = 1 To Len(TextBox2.Text)                              ' végigmegy az össze karakteren és ellenőrzi hogy szerepel-e a sztirngben tiltott karakter
            kar = Mid(TextBox2.Text, i, 1)
            If InStr(tiltott, kar, CompareMethod.Text) > 0 Then         'tiltott karakter
                Dontes = "NEM"
            End If
        Next i

        If Dontes = "NEM" Then
            kek_var = TextBox2.BackColor                                     ' beolvasott background color
            TextBox2.BackColor = Color.Red
            MsgBox("A fólia utótag nem megfelelő értéket tartalmaz !!!")
            TextBox2.BackColor = kek_var
            TextBox2.Focus()
            TextBox2.Select()
        End If
    End Sub


    ''' <summary>
    ''' Opens a fixed web address with the system's default handler.
    ''' </summary>
    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        Process.Start("https://youtu.be/yFsJYPBXv48")
    End Sub
End Class
