Imports System.Reflection
Imports System.Math
Imports System.IO
Imports GcadVbaLib

Public Class UCuzem

#Region "VBCAD alap függvények"
    ''' <summary>
    ''' Prompts for an unfiltered on-screen pick into the set SSSZOVEG11; any exception is
    ''' swallowed, so the caller can get Nothing when the set could not be created.
    ''' </summary>
    Public Function objektumkivalasztasa()

        Dim acadDoc As GcadDocument = AcadThisDrawing()
        Dim filterType(0) As Short
        Dim filterData(0) As Object
        Dim selectionSet As GcadSelectionSet

        acadDoc = AcadThisDrawing()
        selectionSet = Nothing

        Try
            ' An existing set of the same name is removed first so that Add is given a name not
            ' already in the collection.
            Call SelectionSetdelete("SSSZOVEG11")
            selectionSet = acadDoc.SelectionSets.Add("SSSZOVEG11")
            acadDoc.Utility.Prompt("Válassza ki a Modell térben a vezetékeket :")
            selectionSet.SelectOnScreen()
        Catch ex As System.Exception
        End Try

        Return selectionSet
    End Function
    Public Function vonalkivalasztasa()

        Dim acadDoc As GcadDocument = AcadThisDrawing()
        Dim filterType(0) As Short
        Dim filterData(0) As Object
        Dim selectionSet As GcadSelectionSet

        acadDoc = AcadThisDrawing()
        selectionSet = Nothing

        ' Filter group code 0 matches the entity type name, so only LINE entities are accepted by
        ' the pick.
        filterType(0) = 0
        filterData(0) = "LINE"

        Try
            Call SelectionSetdelete("SSSZOVEG")
            selectionSet = acadDoc.SelectionSets.Add("SSSZOVEG")
            acadDoc.Utility.Prompt("Válassza ki a Modell térben a vonalat :")
            selectionSet.SelectOnScreen(filterType, filterData)
        Catch ex As System.Exception
        End Try

        Return selectionSet
    End Function
    ''' <summary>
    ''' Lets the user pick lightweight polylines and returns the distinct layer names of the picked
    ''' objects, in first-seen order, as a String array; e.g. picks on layers A, B, A give
    ''' {"A","B"}. With nothing picked the result is a one-element array whose element is Nothing.
    ''' Button2 enumerates this array to decide which layers to scan.
    ''' </summary>
    Public Function vonallanckivalasztasa()

        Dim acadDoc As GcadDocument = AcadThisDrawing()
        Dim filterType(0) As Short
        Dim filterData(0) As Object
        Dim selectionSet As GcadSelectionSet
        Dim polyobj As GcadLWPolyline
        Dim fC1 As String
        Dim vonalosztaly1(0) As String
        Dim i1, i3 As Integer
        Dim ksz As Integer

        acadDoc = AcadThisDrawing()
        selectionSet = Nothing

        filterType(0) = 0
        filterData(0) = "LWPOLYLINE"
        Try
            Call SelectionSetdelete("SSSZOVEG")
            selectionSet = acadDoc.SelectionSets.Add("SSSZOVEG")
            acadDoc.Utility.Prompt("Válassza ki a Modell térben a vezetéket a fóliák kijelöléséhez :")
            selectionSet.SelectOnScreen(filterType, filterData)
        Catch ex As System.Exception
        End Try

        ' ksz starts at -1 so the first new layer overwrites the empty slot 0 that the array was
        ' declared with, instead of leaving a blank first entry.
        ksz = -1

        For Each polyobj In selectionSet
            fC1 = "IGEN"
            ' Linear duplicate check against every layer collected so far; IGEN marks the layer as
            ' new, NEM as already seen.
            For i1 = 0 To vonalosztaly1.Length - 1
                If vonalosztaly1(i1) = polyobj.Layer Then
                    fC1 = "NEM"
                End If
            Next
            If (fC1 = "IGEN") Then
                ksz = ksz + 1
                ReDim Preserve vonalosztaly1(ksz)
                vonalosztaly1(ksz) = polyobj.Layer
            End If
        Next

        Return vonalosztaly1
    End Function
    ''' <summary>
    ''' Selects objects of type acadOb that cross an axis-aligned square of half-width ktav centred
    ''' on (kpontX, kpontY), into a set named kivhalm. E.g. centre (100, 50) and ktav 2 give corners
    ''' (98,48), (102,48), (102,52), (98,52). There is no Try here, so a failing Add or selection
    ''' raises to the caller.
    ''' </summary>
    Public Function ssselectCPkozeppont(ByVal acadOb As String, ByVal kivhalm As String, ByVal kpontX As Double, ByVal kpontY As Double, ByVal ktav As Double)
        Dim acadDoc As GcadDocument
        Dim sSet As GcadSelectionSet

        Dim FilterType(0) As Short
        Dim FilterData(0) As Object
        Dim acSelect As GcSelect

        Dim PolyPoints(11) As Double
        Dim rpont(2) As Double

        acadDoc = AcadThisDrawing()

        rpont(0) = kpontX
        rpont(1) = kpontY
        rpont(2) = 0

        FilterType(0) = 0
        FilterData(0) = acadOb
        acSelect = GcSelect.gcSelectionSetCrossingPolygon

        ' Polygon points are passed as x, y, z triples with z fixed at 0, four corners in
        ' counter-clockwise order.
        PolyPoints(0) = kpontX - ktav
        PolyPoints(1) = kpontY - ktav
        PolyPoints(2) = 0
        PolyPoints(3) = kpontX + ktav
        PolyPoints(4) = kpontY - ktav
        PolyPoints(5) = 0
        PolyPoints(6) = kpontX + ktav
        PolyPoints(7) = kpontY + ktav
        PolyPoints(8) = 0
        PolyPoints(9) = kpontX - ktav
        PolyPoints(10) = kpontY + ktav
        PolyPoints(11) = 0

        SelectionSetdelete(kivhalm)
        sSet = acadDoc.SelectionSets.Add(kivhalm)
        sSet.SelectByPolygon(acSelect, PolyPoints, FilterType, FilterData)
        Return sSet
    End Function
    ''' <summary>
    ''' Selects objects of type acadOb that cross the quadrilateral formed by the first four
    ''' vertices of polykiv. The polyline needs at least four vertices, since coordinates up to
    ''' index 7 are read. Lightweight polyline coordinates come as a flat x, y list, so vertex n
    ''' sits at indices 2n and 2n+1.
    ''' </summary>
    Public Function ssselectCPpoly(ByVal acadOb As String, ByVal kivhalm As String, ByVal polykiv As GcadLWPolyline)
        Dim acadDoc As GcadDocument
        Dim sSet As GcadSelectionSet

        Dim FilterType(0) As Short
        Dim FilterData(0) As Object
        Dim acSelect As GcSelect

        Dim PolyPoints(11) As Double
        Dim rpont(2) As Double

        acadDoc = AcadThisDrawing()

        FilterType(0) = 0
        FilterData(0) = acadOb
        Dim coord As Object
        coord = polykiv.Coordinates
        acSelect = GcSelect.gcSelectionSetCrossingPolygon


        rpont(0) = coord(0)
        rpont(1) = coord(1)
        ' The view is centred on the first vertex with a zoom value of 20 before the polygon
        ' selection runs.
        acadDoc.Application.ZoomCenter(rpont, 20)

        PolyPoints(0) = coord(0)
        PolyPoints(1) = coord(1)
        PolyPoints(2) = 0
        PolyPoints(3) = coord(2)
        PolyPoints(4) = coord(3)
        PolyPoints(5) = 0
        PolyPoints(6) = coord(4)
        PolyPoints(7) = coord(5)
        PolyPoints(8) = 0
        PolyPoints(9) = coord(6)
        PolyPoints(10) = coord(7)
        PolyPoints(11) = 0

        SelectionSetdelete(kivhalm)
        sSet = acadDoc.SelectionSets.Add(kivhalm)
        sSet.SelectByPolygon(acSelect, PolyPoints, FilterType, FilterData)
        Return sSet
    End Function
    ''' <summary>
    ''' Same prompt-and-filter pick as the other helpers, with the entity type name supplied by the
    ''' caller, e.g. "CIRCLE". It shares the set name SSSZOVEG with vonalkivalasztasa,
    ''' vonallanckivalasztasa and blockkivalasztasa, so each of these calls deletes the set the
    ''' previous one returned.
    ''' </summary>
    Public Function altalanos_kivalasztasa(ByVal objtipus As String)

        Dim acadDoc As GcadDocument = AcadThisDrawing()
        Dim filterType(0) As Short
        Dim filterData(0) As Object
        Dim selectionSet As GcadSelectionSet

        acadDoc = AcadThisDrawing()
        selectionSet = Nothing

        filterType(0) = 0
        filterData(0) = objtipus

        Try
            Call SelectionSetdelete("SSSZOVEG")
            selectionSet = acadDoc.SelectionSets.Add("SSSZOVEG")
            acadDoc.Utility.Prompt("Válassza ki a Modell térben a következő objektumokat " & objtipus & " :")
            selectionSet.SelectOnScreen(filterType, filterData)
        Catch ex As System.Exception
        End Try

        Return selectionSet
    End Function
    ''' <summary>
    ''' On-screen pick restricted to block references (entity type INSERT).
    ''' </summary>
    Public Function blockkivalasztasa()

        Dim acadDoc As GcadDocument = AcadThisDrawing()
        Dim filterType(0) As Short
        Dim filterData(0) As Object
        Dim selectionSet As GcadSelectionSet

        acadDoc = AcadThisDrawing()
        selectionSet = Nothing

        filterType(0) = 0
        filterData(0) = "INSERT"

        Try
            Call SelectionSetdelete("SSSZOVEG")
            selectionSet = acadDoc.SelectionSets.Add("SSSZOVEG")
            acadDoc.Utility.Prompt("Válassza ki a Modell térben a blockokat :")
            selectionSet.SelectOnScreen(filterType, filterData)
        Catch ex As System.Exception
        End Try

        Return selectionSet

    End Function
    ''' <summary>
    ''' Selects, without prompting, every block reference in the drawing whose block name equals
    ''' bnameX; group code 2 carries the block name, and both filter entries must match.
    ''' </summary>
    Public Function blockkivalasztasa2(ByVal bnameX As String)

        Dim acadDoc As GcadDocument = AcadThisDrawing()
        Dim acSelect As GcSelect
        Dim filterType(1) As Short
        Dim filterData(1) As Object
        Dim selectionSet As GcadSelectionSet

        acadDoc = AcadThisDrawing()
        selectionSet = Nothing

        filterType(0) = 0
        filterData(0) = "INSERT"
        filterType(1) = 2
        filterData(1) = bnameX
        acSelect = GcSelect.gcSelectionSetAll

        Try
            Call SelectionSetdelete("SSSZOVEGX")
            selectionSet = acadDoc.SelectionSets.Add("SSSZOVEGX")
            ' The point arguments are left out because the select-all mode needs no area.
            selectionSet.Select(acSelect, , , filterType, filterData)
        Catch ex As System.Exception
        End Try
        Return selectionSet
    End Function
    ''' <summary>
    ''' Selects, without prompting, every lightweight polyline in the drawing on layer foliaBE
    ''' (group code 8 is the layer). Button1 and Button2 call this once per layer, and each call
    ''' replaces the previous set of the same name.
    ''' </summary>
    Public Function vonallanckivalasztasa2(ByVal foliaBE As String)

        Dim acadDoc As GcadDocument = AcadThisDrawing()
        Dim acSelect As GcSelect
        Dim filterType(1) As Short
        Dim filterData(1) As Object
        Dim selectionSet As GcadSelectionSet

        acadDoc = AcadThisDrawing()
        selectionSet = Nothing

        filterType(0) = 0
        filterData(0) = "LWPOLYLINE"
        filterType(1) = 8
        filterData(1) = foliaBE
        acSelect = GcSelect.gcSelectionSetAll

        Try
            Call SelectionSetdelete("SSPOLY_BAZMEG")
            selectionSet = acadDoc.SelectionSets.Add("SSPOLY_BAZMEG")
            selectionSet.Select(acSelect, , , filterType, filterData)
        Catch ex As System.Exception
        End Try
        Return selectionSet
    End Function
    ''' <summary>
    ''' Returns the active document and brings the CAD application window to the foreground by its
    ''' caption; TheApp.Initialize runs on every call, and a failed activation is ignored. Every
    ''' selection helper calls this, so each one re-focuses the CAD window.
    ''' </summary>
    Public Function AcadThisDrawing()
        Dim tmpAcDoc As GcadDocument

        Call TheApp.Initialize()

        tmpAcDoc = TheApp.Acad.Application.ActiveDocument

        Try
            AppActivate(TheApp.Acad.Application.Caption)
        Catch ex As Exception
        End Try

        Return tmpAcDoc
    End Function
    ''' <summary>
    ''' Deletes the first selection set named ssname, if there is one; a missing name does nothing
    ''' and errors are swallowed. Leaving the loop right after Delete avoids continuing an
    ''' enumeration over a collection that has just changed.
    ''' </summary>
    Public Sub SelectionSetdelete(ByVal ssname As String)
        Dim acadDoc As GcadDocument = AcadThisDrawing()
        Dim selectionSet As GcadSelectionSet

        Try
            For Each selectionSet In acadDoc.SelectionSets
                If selectionSet.Name = ssname Then
                    selectionSet.Delete()
                    Exit For
                End If
            Next
        Catch ex As System.Exception
        End Try

    End Sub
#End Region

#Region "Objektumkezelés-jelskonfig+alterObjTulaj"

    ''' <summary>
    ''' Mid is 1-based, so the loop runs from 1 to Length; e.g. "12,5" becomes "12.5", and an empty
    ''' input gives an empty result.
    ''' </summary>
    Public Function STringVesszo(ByVal SzamBe2 As String)
        'csak SzamBe2-ben lévő vesszöt pontra cseréli!

        Dim i1, i3 As Integer
        Dim SzamBe As String = ""
        Dim Vkarak1 As String = ","

        For i1 = 1 To SzamBe2.Length
            If Vkarak1.Contains(Mid(SzamBe2, i1, 1)) Then
                SzamBe = SzamBe & "."
            Else
                SzamBe = SzamBe & Mid(SzamBe2, i1, 1)
            End If
        Next
        Return (SzamBe)
    End Function
    ''' <summary>
    ''' Attaches one string under application name XDataType to the object. The object is
    ''' late-bound, so both the polylines and the block references from ReadShapeEkozmu can be
    ''' passed. xdatavissza reads the string back at index 1 of the returned data.
    ''' </summary>
    Public Sub ObjSetXData(ByVal ObjXdata As Object, ByVal XDataType As Object, ByVal XDataValue As Object)
        Dim retType(1) As Short
        Dim retData(1) As Object

        retType(0) = 1001 'Registered application name
        retData(0) = XDataType
        retType(1) = 1000 'Extended data string
        retData(1) = XDataValue

        ObjXdata.SetXData(retType, retData)

    End Sub
    ''' <summary>
    ''' Reads an ISO-8859-2 semicolon file into a two-dimensional array indexed (column, row). The
    ''' first line fixes the column count: n semicolons there give columns 0 to n, e.g. "a;b;c"
    ''' gives three. Rows are the last dimension because ReDim Preserve can only resize the last
    ''' one; the array is pre-sized to rows 0 to 70000 and trimmed to the rows read at the end. A
    ''' line with fewer fields than the first raises inside the Try, and the message box reports the
    ''' file, row index, field count and the stage counter testAdat.
    ''' </summary>
    Public Function adatokbeolvas(ByVal txtpath As String)
        Dim reader As System.IO.StreamReader
        Dim adato As Object
        Dim s1 As String
        Dim z1, i2, i3, i4 As Integer
        Dim i1 As Integer
        Dim os As String
        Dim pontosv As Integer


        os = ";"
        ' Create an instance of StreamReader to read from a file.
        reader = New StreamReader(txtpath, System.Text.Encoding.GetEncoding("iso-8859-2"))
        pontosv = 0
        ' Read the first line from the file.
        s1 = reader.ReadLine
        ' An empty file leaves s1 Nothing here, and s1.Length then raises outside the Try, so the
        ' caller gets the exception.
        For i1 = 1 To s1.Length
            If Mid(s1, i1, 1) = os Then
                pontosv = pontosv + 1
            End If
        Next
        i1 = 0
        ReDim adato(pontosv, 70000)
        Dim b1 As Object
        Dim testAdat As Integer
        ' Read lines from the file until the end of the file is reached.
        Try
            Do Until s1 Is Nothing
                If s1 Is Nothing Then
                Else
                    Dim b3 As Integer
                    testAdat = 0

                    ' Blank lines store nothing but still advance the row counter i1, which leaves
                    ' a row of Nothing values in the result.
                    If s1 <> "" Then
                        testAdat = 1
                        b1 = s1.Split(CChar(os))
                        testAdat = 2
                        testAdat = 3

                        ' Fields beyond the first line's count are ignored.
                        For i2 = 0 To pontosv
                            adato(i2, i1) = b1(i2)
                        Next
                        testAdat = 4

                    End If
                End If
                testAdat = 5
                i1 = i1 + 1
                s1 = reader.ReadLine

                testAdat = 6
                b1 = Nothing
            Loop
            reader.Close()
        Catch ex As System.Exception
            MsgBox("Hibás bementi file !!! " & txtpath & "-" & i1.ToString & "-" & b1.length & "-X=" & testAdat & "-" & s1)
            reader.Close()
        End Try

        'tömb redim preserve
        ReDim Preserve adato(pontosv, i1 - 1)

        Return adato

    End Function
    ''' <summary>
    ''' Same file format and (column, row) layout as adatokbeolvas, but the array grows one row at a
    ''' time with ReDim Preserve, so there is no fixed row limit. Callers get the row count as
    ''' Length / (UBound(first dimension) + 1); e.g. 3 columns and 4 rows give 12 / 3 = 4. A blank
    ''' line in the middle leaves a row of Nothing, while trailing blank lines add no rows. On a
    ''' short line the message box fires and the rows read so far are returned, the last one
    ''' possibly partial.
    ''' </summary>
    Public Function adatokbeolvasaALTCSV(ByVal txtpath As String)
        Dim reader As System.IO.StreamReader
        Dim s1 As String
        Dim z1, i2, i3, i4 As Integer
        Dim i1 As Integer
        Dim os As String
        Dim pontosv As Integer
        Dim b1, adato As Object

        os = ";"
        ' Create an instance of StreamReader to read from a file.
        reader = New StreamReader(txtpath, System.Text.Encoding.GetEncoding("iso-8859-2"))
        pontosv = 0
        ' Read the first line from the file.
        s1 = reader.ReadLine
        For i1 = 1 To s1.Length
            If Mid(s1, i1, 1) = os Then
                pontosv = pontosv + 1
            End If
        Next
        i1 = 0

        ' Read lines from the file until the end of the file is reached.
        Try
            Do Until s1 Is Nothing
                If s1 Is Nothing Then
                Else
                    If s1 <> "" Then
                        b1 = s1.Split(CChar(os))
                        ReDim Preserve adato(pontosv, i1)

                        For i2 = 0 To pontosv
                            adato(i2, i1) = b1(i2)
                        Next

                    End If
                End If
                i1 = i1 + 1
                s1 = reader.ReadLine
            Loop
            reader.Close()
        Catch ex As System.Exception
            MsgBox("Hibás bementi file !!!" & s1)
            reader.Close()
        End Try


        Return adato

    End Function
    Public Function folderpath()

        Dim executingAssembly As Assembly = Assembly.GetExecutingAssembly()
        ' file path is computed using the location of the assembly
        Dim appPath As String = executingAssembly.CodeBase
        ' remove the file name and the “file protocol” reference from the file path
        Dim folderpathStr As String = Mid(appPath, 9, appPath.LastIndexOf("/") - 7)

        Return folderpathStr

    End Function
    ''' <summary>
    ''' Packs a (field, record) array shaped like VAL1/VAL2 into "key;value;" pairs taken from rows
    ''' 2 and 3, skipping records where either entry is empty. The record count is Length /
    ''' (UBound(first dimension) + 1); with six rows and three records that is 18 / 6 = 3. E.g.
    ''' records (A, 12) and (B, empty) give "A;12;". The trailing semicolon leaves an empty last
    ''' element when xdatavissza splits the string.
    ''' </summary>
    Public Function xdatamake(ByVal betomb)
        Dim i2 As Integer
        Dim ossz As Integer
        Dim ossz_xdata As String = ""

        ossz = CInt(betomb.Length / (UBound(betomb) + 1))
        For i2 = 0 To ossz - 1
            If Not betomb(2, i2) = "" Then
                If Not betomb(3, i2) = "" Then
                    ossz_xdata = ossz_xdata & betomb(2, i2) & ";" & betomb(3, i2) & ";"
                End If
            End If
        Next
        xdatamake = ossz_xdata
    End Function

#End Region

#Region "Shape-Import"

    ''' <summary>
    ''' Walks the records of the shapefile at shapekonyvtar and adds them to model space, using the
    ''' mapping table csvname and METAADAT.csv from the csv folder beside the assembly. In both
    ''' tables rows 0 and 1 are not read, and data starts at row 2. Line data gives one polyline per
    ''' part. Point data, marked by "Pont" in column 2 of row 2 of the mapping table, gives one
    ''' block reference per record. Each object goes on a layer named from the table and gets packed
    ''' VAL1 under EKOZMU_T and packed VAL2 under EKOZMU_META.
    ''' </summary>
    Public Sub ReadShapeEkozmu(ByVal shapekonyvtar As String, ByVal csvname As String)
        '///ARC KÓD METAADAT///
        Dim folder_path As String
        Dim alldat, OKmetadat As Object
        Dim oksor, oknumber As Integer
        Dim mi_sor, mi_oszlop As Integer
        Dim metanumber As Integer
        Dim acadDoc As GcadDocument
        Dim Fv1, FAD As String
        Dim V1data As String
        Dim VAL1(5, 0) As String
        Dim VAL2(5, 0) As String
        Dim i1, i2, ik, ok_fejlec, msi, msk As Integer
        Dim VAL1_1, VAL2_2 As ArcShapeFileDLL.ShapeField
        Dim VAL12() As ArcShapeFileDLL.ShapeField
        Dim vonalszam, fksz As Integer
        Dim sz1, sz2 As Double
        Dim sohelyek(0) As Double
        Dim pontobj As GcadLWPolyline
        Dim blockObj As GcadBlockReference
        Dim BlockNameFS, xDatMetaTomb As String
        Dim BP1(2) As Double
        Dim kitoltesi_esz As Integer
        Dim oszlop_db As Integer

        Dim ek_t As String = "EKOZMU_T"
        Dim ek_meta As String = "EKOZMU_META"
        Dim eszloktur As String
        Dim olap_mezo As Integer
        Dim cp_fixedzm_mezo As Integer
        Dim ho_fixzm_mezo As Integer

        ' ISMERETLEN is the block name used in point mode when no table row supplies one.
        eszloktur = "ISMERETLEN"
        xDatMetaTomb = ""
        ' Table column indices: msi (5) holds the shapefile field name, and msk (4) the key
        ' written to the extended data. cp_fixedzm_mezo (3) holds an IGEN flag that adds the
        ' mapped value to the layer name, and ho_fixzm_mezo (2) the point/line switch. From
        ' olap_mezo (6) onward the value/replacement groups start.
        msi = 5

        msk = 4
        olap_mezo = 6
        cp_fixedzm_mezo = 3
        ho_fixzm_mezo = 2

        acadDoc = AcadThisDrawing()
        folder_path = folderpath()
        ' Both CSV files must exist; otherwise a message names the missing one and nothing is
        ' imported.
        If System.IO.File.Exists(folder_path & "csv/" & csvname) Then
        Else
            MsgBox("Hiányzó file : " & csvname)
            Return
        End If
        If System.IO.File.Exists(folder_path & "csv/METAADAT.csv") Then
        Else
            MsgBox("Hiányzó file : METAADAT.csv")
            Return
        End If
        alldat = adatokbeolvasaALTCSV(folder_path & "csv/" & csvname)
        ' Row count of the (column, row) table, derived as in adatokbeolvasaALTCSV.
        oksor = alldat.Length / (UBound(alldat) + 1)
        OKmetadat = adatokbeolvasaALTCSV(folder_path & "csv/METAADAT.csv")
        metanumber = OKmetadat.Length / (UBound(OKmetadat) + 1)

        ' Base layer name from the first two columns of row 2, e.g. "A" and "B" give "A_B".
        Fv1 = alldat(0, 2) & "_" & alldat(1, 2)

        ' oszlop_db is the width of each value group from column 6 onward: 2 for line data (value,
        ' replacement) and 3 for point data (value, replacement, block name).
        oszlop_db = 2

        If alldat(ho_fixzm_mezo, 2) = "Pont" Then
            oszlop_db = 3
        End If

        Dim Reader1 As ArcShapeFileDLL.ShapeFiles
        Reader1 = New ArcShapeFileDLL.ShapeFiles

        With Reader1
            ' Any exception that escapes the record loop ends the import silently, and objects
            ' created before it stay in the drawing.
            Try
                .ReadDataOnMove = ArcShapeFileDLL.ShapeFiles.eReadMode.ALLDATA
                .OpenShape(shapekonyvtar, ArcShapeFileDLL.ShapeFiles.eNew.ALL)

                ' The loop reads Reader1's current record and advances with MoveNext at its end.
                For i1 = 1 To .RecordCount
                    vonalszam = 0
                    ' The per-record arrays restart with one empty column; records are columns so
                    ' that ReDim Preserve can grow them. FAD restarts from the base name so layer
                    ' suffixes do not carry over between records.
                    VAL1 = New String(5, vonalszam) {}
                    fksz = 0
                    VAL2 = New String(5, vonalszam) {}
                    FAD = Fv1

                    eszloktur = "ISMERETLEN"
                    ' For each field of the current record, every mapping row whose field-name
                    ' column matches case-insensitively adds a column to VAL1, and every matching
                    ' metadata row adds one to VAL2.
                    For Each VAL12_1 As ArcShapeFileDLL.ShapeField In Reader1.ShapeFields
                        ' A field whose Value is Nothing makes ToString raise, and the Catch skips
                        ' the rest of that field's processing in both tables.
                        Try
                            For i2 = 2 To oksor - 1
                                If oszlop_db = 3 Then
                                    ' In point mode the first row with "0000" in column 6 supplies
                                    ' the default block name from column 8. The check repeats for
                                    ' each field but only fills eszloktur while it is still
                                    ' ISMERETLEN.
                                    If alldat(olap_mezo, i2) = "0000" And eszloktur = "ISMERETLEN" Then
                                        eszloktur = alldat(olap_mezo + 2, i2)
                                    End If
                                End If

                                V1data = VAL12_1.Value.ToString()
                                If VAL12_1.FieldName.ToString.ToUpper = alldat(msi, i2).ToString.ToUpper Then

                                    ReDim Preserve VAL1(5, vonalszam)
                                    ' VAL1 rows: 0 is the field name and 1 the raw value. Row 2 is
                                    ' the key from column 4, and row 3 the replacement for the
                                    ' value, or the raw value if none matches. Row 4 is the third
                                    ' group entry in point mode.
                                    VAL1(0, vonalszam) = alldat(msi, i2)
                                    VAL1(1, vonalszam) = V1data

                                    VAL1(2, vonalszam) = alldat(msk, i2) 'KATKÓD-szolgáltatói kód
                                    VAL1(3, vonalszam) = V1data
                                    ' ik stops at UBound − oszlop_db + 1 so the whole group stays
                                    ' in range. E.g. line mode with columns 0 to 9 visits ik = 6
                                    ' and 8 (pairs 6–7 and 8–9); point mode with columns 0 to 11
                                    ' visits ik = 6 and 9 (triples 6–8 and 9–11). If several
                                    ' groups match, the last one wins.
                                    For ik = olap_mezo To UBound(alldat, 1) - oszlop_db + 1 Step oszlop_db
                                        If alldat(ik, i2) = V1data Then
                                            VAL1(3, vonalszam) = alldat(ik + 1, i2)
                                            If oszlop_db = 3 Then
                                                VAL1(4, vonalszam) = alldat(ik + 2, i2) 'ÜzemeltetőiKÓD

                                                If Not alldat(ik + 2, i2) = "" Then
                                                    ' A non-empty block name from a matching triple
                                                    ' overrides the default, and a later matching field
                                                    ' can override it again.
                                                    eszloktur = alldat(ik + 2, i2)
                                                End If
                                            End If
                                        End If
                                    Next
                                    ' E.g. base "A_B" and mapped value "X" give layer "A_B_X";
                                    ' several flagged fields append in field order.
                                    If alldat(cp_fixedzm_mezo, i2) = "IGEN" Then
                                        FAD = FAD & "_" & VAL1(3, vonalszam)
                                    End If

                                    vonalszam = vonalszam + 1
                                End If
                            Next
                            'Színdefiniálások'
                            For i2 = 2 To metanumber - 1
                                V1data = VAL12_1.Value.ToString
                                If VAL12_1.FieldName.ToString.ToUpper = OKmetadat(msi, i2).ToString.ToUpper Then

                                    ReDim Preserve VAL2(5, fksz)
                                    VAL2(0, fksz) = OKmetadat(msi, i2)
                                    VAL2(1, fksz) = V1data
                                    VAL2(2, fksz) = OKmetadat(msk, i2)
                                    VAL2(3, fksz) = V1data
                                    For ik = olap_mezo To UBound(OKmetadat, 1) - 2 + 1 Step 2
                                        If OKmetadat(ik, i2) = V1data Then
                                            VAL2(3, fksz) = OKmetadat(ik + 1, i2)
                                        End If

                                    Next
                                    fksz = fksz + 1
                                End If
                            Next

                        Catch ex As System.Exception
                        End Try

                    Next
                    ' The layer is created from the final name before any object of this record is
                    ' placed on it.
                    acadDoc.Layers.Add(FAD)

                    i2 = 0
                    ReDim sohelyek(0)
                    ' Each part of a line becomes its own polyline; a point takes its first vertex.
                    ' Three vertices give sohelyek(0) to sohelyek(5).
                    For vp As Integer = 1 To .Parts.Count ' 1 to total # of parts
                        ' In line mode the coordinate buffer restarts for every part, so each part
                        ' becomes its own polyline. In point mode it accumulates across parts and
                        ' only its first vertex is used.
                        If oszlop_db = 2 Then
                            i2 = 0
                            ReDim sohelyek(0)
                        End If
                        For vonp As Integer = .Parts.Item(vp).Begins To .Parts.Item(vp).Ends Step 1 'count to the begin and the end of each part (verticies are incrimented by 1)
                            ReDim Preserve sohelyek(i2 + 1)
                            sohelyek(i2) = .Vertices.Item(vonp).X_Cord
                            sohelyek(i2 + 1) = .Vertices.Item(vonp).Y_Cord
                            i2 = i2 + 2
                        Next
                        If oszlop_db = 2 Then ' ARC POLY EKOZ
                            pontobj = acadDoc.ModelSpace.AddLightWeightPolyline(sohelyek)
                            pontobj.Layer = FAD
                            ' Every part of a record carries the same two packed strings.
                            xDatMetaTomb = xdatamake(VAL1)
                            Call ObjSetXData(pontobj, ek_t, xDatMetaTomb)
                            xDatMetaTomb = xdatamake(VAL2)
                            Call ObjSetXData(pontobj, ek_meta, xDatMetaTomb)
                        End If
                    Next

                    If oszlop_db = 3 Then ' ARC PONT EKOZ
                        Try
                            ' The block is inserted at the first vertex with unit scale and zero
                            ' rotation. A failure is swallowed for this record only, and the loop
                            ' moves on to the next record.
                            BP1(0) = sohelyek(0)
                            BP1(1) = sohelyek(1)

                            blockObj = acadDoc.ModelSpace.InsertBlock(BP1, eszloktur, 1, 1, 1, 0)
                            blockObj.Layer = FAD
                            xDatMetaTomb = xdatamake(VAL1)
                            Call ObjSetXData(blockObj, ek_t, xDatMetaTomb)
                            xDatMetaTomb = xdatamake(VAL2)
                            Call ObjSetXData(blockObj, ek_meta, xDatMetaTomb)
                        Catch ex As System.Exception
                        End Try
                    End If
                    Reader1.MoveNext()
                Next i1
            Catch ex As System.Exception
            End Try
        End With
    End Sub
    ''' <summary>
    ''' Diagnostic walk over a fixed shapefile path that shows, in message boxes, each record
    ''' number, every field name and value, the shape type and every vertex. A field whose value
    ''' cannot be turned into text is skipped.
    ''' </summary>
    Public Sub ReadShape()
        '///ARC KÓD METAADAT///
        Dim reader1 As ArcShapeFileDLL.ShapeFiles

        reader1 = New ArcShapeFileDLL.ShapeFiles

        With reader1
            .ReadDataOnMove = ArcShapeFileDLL.ShapeFiles.eReadMode.ALLDATA
            .OpenShape("c:\QuaveTra\shp\VE6.shp", ArcShapeFileDLL.ShapeFiles.eNew.ALL)

            Dim i As Integer
            For i = 1 To .RecordCount
                MsgBox("Record Number: " & i.ToString)
                For Each field As ArcShapeFileDLL.ShapeField In reader1.ShapeFields
                    Try
                        MsgBox(field.FieldName & " " & field.Value.ToString())
                    Catch ex As Exception
                        'field.Value probably null
                    End Try
                Next
                MsgBox(reader1.ShapeType.ToString)
                Dim j, k As Integer
                For j = 1 To .Parts.Count ' 1 to total # of parts
                    For k = .Parts.Item(j).Begins To .Parts.Item(j).Ends 'count to the begin and the end of each part (verticies are incrimented by 1)
                        MsgBox(.Vertices.Item(k).X_Cord.ToString & ", " & .Vertices.Item(k).Y_Cord.ToString())
                    Next
                Next
                reader1.MoveNext()
            Next
        End With
    End Sub
    ''' <summary>
    ''' Builds 120 codes from six two-letter prefixes and the numbers 1 to 20, e.g. "VE1" to "VE20",
    ''' then lets the user pick a folder. For each file ending in SHP it works out which code the
    ''' path contains, defaulting to METADATA, and forms a .csv name from it.
    ''' </summary>
    Public Sub beolvaskonyvtar()
        '1. Könyvtárral végigmegy, beolvassa kódok névadását, vagyis az adat neveket!
        '2. Megkeresi a METADATA.csv file-t

        '///1 rész///'
        Dim sz1(5), EA As String
        Dim i1, i2, i3, i4, i5 As Integer
        Dim fo1, fn1, vancsvfile As String
        Dim sn() As String

        sz1(0) = "VE"
        sz1(1) = "VI"
        sz1(2) = "SZ"
        sz1(3) = "EL"
        sz1(4) = "TH"
        sz1(5) = "HI"
        ReDim sn(500)

        ' i4 ends at 119, the last filled index of sn; entries beyond it stay Nothing and are not
        ' scanned.
        i4 = 0
        For i1 = 0 To 5
            For i2 = 1 To 20
                sn(i4) = sz1(i1) & i2.ToString
                i4 = i4 + 1
            Next
        Next
        i4 = i4 - 1

        Dim fo1c As Object
        ' declare a FolderBrowserDialog
        Dim FolderBrowserDialog1 As New FolderBrowserDialog
        FolderBrowserDialog1.ShowNewFolderButton = True

        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then

            Dim X As New System.IO.DirectoryInfo(FolderBrowserDialog1.SelectedPath & "/")
            Dim fil1 As System.IO.FileInfo()

            fil1 = X.GetFiles()
            Dim fiX2 As System.IO.FileInfo

            For Each fiX2 In fil1
                If Microsoft.VisualBasic.Right(fiX2.ToString, 3).ToUpper = "SHP" Then
                    fn1 = "METADATA"
                    fo1 = fiX2.FullName.ToString
                    ' The upper-cased full path is split on underscores, so directory parts count
                    ' as segments and the last segment still carries the extension. E.g. a path
                    ' ending in "X_VE3.SHP" has "VE3.SHP" as its last segment, which is no exact
                    ' match, so the substring pass below finds VE3.
                    fo1c = fo1.ToUpper.Split("_"c)

                    For i1 = 0 To fo1c.length - 1
                        For i2 = 0 To i4
                            If fo1c(i1) = sn(i2) Then
                                fn1 = sn(i2)
                            End If
                        Next
                    Next

                    ' Substring matching runs in code order and the last hit wins, so a path
                    ' containing VE12 ends on VE12 even though VE1 also matches.
                    If fn1 = "METADATA" Then
                        For i2 = 0 To i4
                            If fo1.ToUpper.Contains(sn(i2)) Then
                                fn1 = sn(i2)
                            End If
                        Next
                    End If
                    fn1 = fn1 & ".csv"

                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Colours each layer whose name starts with one of the prefixes in row 0 of sz1. Rows 1 to 3
    ''' give the starting red, green and blue, and rows 4 to 6 the step added after each matching
    ''' layer, capped at 255. E.g. for VI (0, 0, 255 with step 15, 15, 0), the first VI layer in
    ''' collection order gets 0,0,255, the second 15,15,255 and the third 30,30,255.
    ''' </summary>
    Private Sub probass()
        Dim c1 As Integer
        Dim probaobj As Object

        Dim sz1(6, 2) As String
        Dim sz1_r As Integer
        Dim sz1_c As Integer
        Dim acadDoc As GcadDocument
        Dim acColor1 As GcadAcCmColor
        Dim i1, i2, i3, i4 As Integer
        Dim rg1, gg1, bg1 As Integer
        Dim rg1i, gg1i, bg1i As Integer

        acadDoc = AcadThisDrawing()

        sz1(0, 0) = "VE"
        sz1(1, 0) = "165"
        sz1(2, 0) = "42"
        sz1(3, 0) = "42"
        sz1(4, 0) = "10"
        sz1(5, 0) = "6"
        sz1(6, 0) = "6"
        sz1(0, 1) = "VI"
        sz1(1, 1) = "0"
        sz1(2, 1) = "0"
        sz1(3, 1) = "255"
        sz1(4, 1) = "15"
        sz1(5, 1) = "15"
        sz1(6, 1) = "0"
        sz1(0, 2) = "SZ"
        sz1(1, 2) = "255"
        sz1(2, 2) = "255"
        sz1(3, 2) = "0"
        sz1(4, 2) = "0"
        sz1(5, 2) = "0"
        sz1(6, 2) = "15"
        '//oszloptömb konvertalása Int. konverzio
        sz1_c = CInt(sz1.Length / (UBound(sz1) + 1))

        For i2 = 0 To sz1_c - 1
            rg1 = Int(sz1(1, i2))
            gg1 = Int(sz1(2, i2))
            bg1 = Int(sz1(3, i2))

            For i1 = 0 To acadDoc.Layers.Count - 1
                If Mid(acadDoc.Layers.Item(i1).Name, 1, 2) = sz1(0, i2) Then
                    acColor1 = acadDoc.Layers.Item(i1).TrueColor
                    acColor1.SetRGB(rg1, gg1, bg1)
                    acadDoc.Layers.Item(i1).TrueColor = acColor1
                    rg1 = rg1 + Int(sz1(4, i2))
                    gg1 = gg1 + Int(sz1(5, i2))
                    bg1 = bg1 + Int(sz1(6, i2))
                    If rg1 > 255 Then
                        rg1 = 255
                        If rg1 < 0 Then
                            rg1 = 0
                        End If
                    End If
                    If gg1 > 255 Then
                        gg1 = 255
                        If gg1 < 0 Then
                            gg1 = 0
                        End If
                    End If
                    If bg1 > 255 Then
                        bg1 = 255
                        If bg1 < 0 Then
                            bg1 = 0
                        End If
                    End If
                End If

            Next

        Next

        MsgBox("VÉGE")
    End Sub

#End Region

#Region "Adat-mozgatás"

    ''' <summary>
    ''' Applies each checked grid row to the drawing. Every polyline on the row's layer (column 2)
    ''' whose value for the key in Label1.Text equals column 1 gets the linetype from column 3 and
    ''' the colour from column 4; ByLayer in either column leaves that property unchanged.
    ''' Label1.Text is set by Button2, so that has to run first.
    ''' </summary>
    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        '//vonallanc ki XDATA-t módosít, stílusadásoz hasonló a lekérdező rész!
        Button1.Enabled = False
        Dim OK_acaddoc As GcadDocument
        Dim filterType(1) As Short
        Dim filterData(1) As Object
        Dim selectionSet As GcadSelectionSet
        Dim polyobj As GcadLWPolyline
        Dim acColor1 As GcadAcCmColor
        Dim fC1, fC2, fC3, fC4 As String
        Dim vonallanctomb As Object
        Dim ij1 As Integer
        Dim ptipokeres, adatnev32 As String
        Dim folia, adatokKL As String
        Dim vonaltipus, szin As String
        Dim metaxdatastr As String
        Dim vonallanxdatm As String '//ezzel megy a vissza adatot olvas XDATA


        '//Polyline kiválasztás!
        acColor1 = New GcadAcCmColor()
        OK_acaddoc = AcadThisDrawing()


        For ij1 = 0 To DataGridView1.RowCount - 1
            adatokKL = DataGridView1.Rows(ij1).Cells(1).Value
            folia = DataGridView1.Rows(ij1).Cells(2).Value
            vonaltipus = DataGridView1.Rows(ij1).Cells(3).Value
            szin = DataGridView1.Rows(ij1).Cells(4).Value

            ' Column 0 is the apply checkbox; its value is read as text and converted, so "True"
            ' applies the row.
            If CBool(DataGridView1.Rows(ij1).Cells(0).Value.ToString) = True Then
                ptipokeres = Label1.Text
                metaxdatastr = "EKOZMU_META"
                ' All polylines on the row's layer are fetched, not only the ones picked in
                ' Button2, and the value match then filters them.
                selectionSet = vonallanckivalasztasa2(folia)
                For Each polyobj In selectionSet
                    vonallanxdatm = xdatavissza(ptipokeres, polyobj)

                    If vonallanxdatm = adatokKL Then
                        If vonaltipus <> "ByLayer" Then
                            polyobj.Linetype = vonaltipus
                        End If
                        If szin <> "ByLayer" Then
                            ' Colour is either exactly three comma-separated parts, each 0 to 255,
                            ' e.g. "255,0,0" for red, or a single colour index from 0 to 256. In
                            ' that index scheme 0 is ByBlock and 256 is ByLayer. Out-of-range
                            ' values and text that is no number change nothing.
                            Try
                                If szin.Contains(",") Then
                                    vonallanctomb = szin.Split(","c)
                                    If vonallanctomb.length = 3 Then
                                        Dim vr As Integer
                                        Dim vg As Integer
                                        Dim vb As Integer
                                        vr = Convert.ToInt32(vonallanctomb(0))
                                        vg = Convert.ToInt32(vonallanctomb(1))
                                        vb = Convert.ToInt32(vonallanctomb(2))

                                        If vr >= 0 And vr <= 255 Then
                                            If vg >= 0 And vg <= 255 Then
                                                If vb >= 0 And vb <= 255 Then
                                                    acColor1.SetRGB(vr, vg, vb)
                                                    polyobj.TrueColor = acColor1
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    If Convert.ToInt32(szin) >= 0 And Convert.ToInt32(szin) <= 256 Then
                                        acColor1.ColorIndex = Convert.ToInt32(szin)
                                        polyobj.TrueColor = acColor1
                                    End If
                                End If
                            Catch ex As Exception
                            End Try


                        End If
                    End If


                Next

            End If
        Next

        ' A regeneration command is sent so the new properties are redrawn before the final
        ' message.
        OK_acaddoc.SendCommand("_REGEN" & vbCr)
        Button1.Enabled = True
        MsgBox("Objektumok módosítva !!!" & vbCrLf & "Kérem regenerálja a rajzot !!!")

    End Sub
    ''' <summary>
    ''' Reads a polyline's packed "key;value;" string and returns the value of the last pair whose
    ''' key equals szolgaltatoVagyuzemVagyadatnev, or "" if there is none. E.g. "A;12;B;X;" splits
    ''' into A, 12, B, X, "", and key B gives "X".
    ''' </summary>
    Public Function xdatavissza(ByVal szolgaltatoVagyuzemVagyadatnev As String, ByVal vonallanc As GcadLWPolyline)

        Dim OKacaddoc As GcadDocument

        Dim xDataTyper(1) As Short
        Dim xDataVar(1) As Object
        Dim xdatauz As String
        Dim xdatanevP As String

        Dim xdatavon, xdatavon2 As String
        Dim ki1 As Integer
        Dim kitomb As Object
        Dim visszaErt As String

        OKacaddoc = AcadThisDrawing()
        visszaErt = ""
        xdatanevP = "EKOZMU_META" ' alapertelmezett vonallanc xdata neve
        xdatavon = ""

        kitomb = Nothing

        Try
            ' Application names EKOZMU_META0 to EKOZMU_META4 are tried first, and their strings
            ' are concatenated in order; the first name that raises ends the loop, keeping what
            ' was gathered. Index 1 holds the string and index 0 the application name.
            For ki1 = 0 To 4
                xdatauz = xdatanevP & ki1.ToString
                vonallanc.GetXData(xdatauz, xDataTyper, xDataVar)
                xdatavon = xdatavon & xDataVar(1)
            Next
        Catch ex As System.Exception
        End Try

        ' Only if nothing came from the numbered names is the single EKOZMU_META entry read, which
        ' is where ReadShapeEkozmu stores its data.
        If xdatavon = "" Then
            Try
                vonallanc.GetXData(xdatanevP, xDataTyper, xDataVar)
                xdatavon = xDataVar(1)
            Catch ex As System.Exception
            End Try
        End If
        Try
            kitomb = xdatavon.Split(";"c)
        Catch ex As System.Exception
        End Try
        Try
            ' Keys sit at even indices. If the final element is reached as a key, reading ki1 + 1
            ' raises and the Catch ends the scan, keeping any value already found.
            For ki1 = 0 To kitomb.length - 1 Step 2
                If kitomb(ki1) = szolgaltatoVagyuzemVagyadatnev Then
                    visszaErt = kitomb(ki1 + 1)
                End If
            Next

        Catch ex As System.Exception
        End Try

        Return visszaErt
    End Function

    ''' <summary>
    ''' Rebuilds the grid. It maps the combo text to the lower-case key stored in the extended data,
    ''' clears the rows and linetype choices, and refills the linetype lists. It then asks the user
    ''' to pick polylines and lists each distinct "value;layer" pair found on the layers of the
    ''' picked polylines.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Button2.Enabled = False
        Dim OK_acaddoc As GcadDocument
        Dim filterType(1) As Short
        Dim filterData(1) As Object
        Dim selectionSet As GcadSelectionSet
        Dim polyobj As GcadLWPolyline
        Dim fC1, fC2, fC3, fC4 As String
        Dim vonallanctomb As Object
        Dim xdatatomb As Object
        Dim ij1, ij2, ij3, pontossz1 As Integer
        Dim xdatav, adatokKL As String
        Dim adatl22 As String
        Dim sorfoliamb(0) As String

        ' The mapped key is also written to Label1.Text, which Button1 reads as the key to match.
        adatokKL = ComboBox1.SelectedItem.ToString
        If adatokKL = "Szolgáltató" Then
            adatokKL = "szolgáltató"
        End If
        If adatokKL = "Üzemeltető" Then
            adatokKL = "üzemeltető neve"
        End If
        If adatokKL = "Adat neve" Then
            adatokKL = "adat neve"
        End If
        Label1.Text = adatokKL
        fC4 = "EKOZMU_META"
        OK_acaddoc = AcadThisDrawing()
        Dim column As DataGridViewComboBoxColumn = DirectCast(DataGridView1.Columns(3), DataGridViewComboBoxColumn)
        ' Removing index 0 as many times as there were rows empties the grid; the loop bound is
        ' taken once, before the loop starts.
        Try
            For ij2 = 0 To DataGridView1.Rows.Count - 1
                DataGridView1.Rows.RemoveAt(0)
            Next
        Catch ex As System.Exception
        End Try

        Try
            For ij2 = 0 To column.Items.Count - 1
                column.Items.RemoveAt(0)
            Next
            DataGridView1.Columns(1).HeaderText = adatokKL.ToUpper
        Catch ex As System.Exception
        End Try
        Dim linetFoliak(0) As String
        ' The linetype names are sorted, then used both as the grid column choices and in
        ' ComboBox2, where ByLayer is preselected; if ByLayer is missing, index 0 is chosen.
        ReDim linetFoliak(0 To OK_acaddoc.Linetypes.Count - 1)

        For ij2 = 0 To OK_acaddoc.Linetypes.Count - 1
            linetFoliak(ij2) = OK_acaddoc.Linetypes.Item(ij2).Name
        Next
        Array.Sort(linetFoliak)
        For ij2 = 0 To OK_acaddoc.Linetypes.Count - 1
            Try
                column.Items.Add(linetFoliak(ij2))
            Catch ex As System.Exception
            End Try
        Next

        Dim hs1 As Integer = 0

        ComboBox2.Items.Clear()

        For ij2 = 0 To OK_acaddoc.Linetypes.Count - 1
            ComboBox2.Items.Add(linetFoliak(ij2))
            If linetFoliak(ij2) = "ByLayer" Then
                hs1 = ij2
            End If
        Next
        ComboBox2.SelectedIndex = hs1

        Try
            For ij2 = 0 To DataGridView1.RowCount - 1
                DataGridView1.Rows.RemoveAt(0)
            Next
        Catch ex As System.Exception
            Button2.Enabled = True
        End Try

        Try
            ' Returns the distinct layers of the picked polylines; an error here re-enables the
            ' button and ends the handler.
            vonallanctomb = vonallanckivalasztasa()
        Catch ex As System.Exception
            Button2.Enabled = True
            Return
        End Try

        ij2 = -1
        ' Each picked layer is scanned in full, and every polyline on it contributes its value for
        ' the key.
        For ij1 = 0 To vonallanctomb.length - 1
            Try
                selectionSet = vonallanckivalasztasa2(vonallanctomb(ij1))
                pontossz1 = 0
                If selectionSet.Count > 0 Then

                    'csoporthoz mezőadatok hozzáadása 'EKOZMU-meta'
                    For Each polyobj In selectionSet 'mezőadatok
                        xdatav = xdatavissza(adatokKL, polyobj)

                        ' Values of two characters or fewer are left out, e.g. "12" is skipped and
                        ' "123" kept. Kept values get the layer appended, giving "value;layer".
                        If Len(xdatav) > 2 Then
                            xdatav = xdatav & ";" & vonallanctomb(ij1)

                            adatl22 = "IGEN"
                            ' Duplicate check against the collected pairs; ij2 starts at -1 so the
                            ' first pair fills the empty slot 0.
                            For ij3 = 0 To sorfoliamb.Length - 1
                                If sorfoliamb(ij3) = xdatav Then
                                    adatl22 = "NEM"
                                End If
                            Next
                            If adatl22 = "IGEN" Then

                                ij2 = ij2 + 1
                                ReDim Preserve sorfoliamb(ij2)
                                sorfoliamb(ij2) = xdatav
                            End If

                        End If
                    Next
                End If
            Catch ex As System.Exception
                Button2.Enabled = True
            End Try
        Next

        Try
            ' Sorting the "value;layer" strings orders the grid by value and then by layer. Each
            ' row starts checked, with ByLayer linetype and colour.
            Array.Sort(sorfoliamb)

            For ij1 = 0 To sorfoliamb.Length - 1
                ' All rows are added before any is filled, so grid row ij1 matches element ij1 of
                ' the sorted array. If no pair was found, the single empty element makes Split
                ' raise after one blank row has been added.
                DataGridView1.Rows.Add()
            Next
            For ij1 = 0 To sorfoliamb.Length - 1
                xdatatomb = sorfoliamb(ij1).ToString.Split(";"c)
                DataGridView1.Rows(ij1).Cells(1).Value = xdatatomb(0)
                DataGridView1.Rows(ij1).Cells(2).Value = xdatatomb(1)
                DataGridView1.Rows(ij1).Cells(3).Value = "ByLayer"
                DataGridView1.Rows(ij1).Cells(4).Value = "ByLayer"
                Dim objCell3 As DataGridViewCheckBoxCell = CType(DataGridView1.Rows(ij1).Cells(0), DataGridViewCheckBoxCell)
                objCell3.Value = True
            Next
        Catch ex As System.Exception
            Button2.Enabled = True
        End Try
        Button2.Enabled = True
    End Sub
    ''' <summary>
    ''' Returns a three-element point at distance tavolsag from (x, y) in direction szog, measured
    ''' in radians; e.g. (10, 5), distance 2 and angle PI/2 give about (10, 7, 0).
    ''' </summary>
    Public Function pontvisszafromszogtavolsag(ByVal x As Double, ByVal y As Double, ByVal tavolsag As Double, ByVal szog As Double)
        Dim kszamp2(2) As Double

        kszamp2(0) = x + (Cos(szog) * tavolsag)
        kszamp2(1) = y + (Sin(szog) * tavolsag)

        pontvisszafromszogtavolsag = kszamp2

    End Function
    ''' <summary>
    ''' Returns the direction from kpont to vpont in radians, within 0 to 2π; identical points give
    ''' 0.
    ''' </summary>
    Public Function vonalszogfromtwopoints(ByVal kpont, ByVal vpont)
        Dim tavx As Double

        tavx = Atan2(vpont(1) - kpont(1), vpont(0) - kpont(0))
        ' Atan2 returns −π to π, so negative results are moved up by 2π; e.g. from (0, 0) to (0,
        ' −1) gives −π/2, which becomes 3π/2.
        If tavx < 0 Then
            tavx = 2 * PI + tavx
        End If
        vonalszogfromtwopoints = tavx
    End Function
    ''' <summary>
    ''' Fills the key choices; index 1 selects the second entry as the default.
    ''' </summary>
    Private Sub UCuzem_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ComboBox1.Items.Add("Szolgáltató")
        ComboBox1.Items.Add("Üzemeltető")
        ComboBox1.Items.Add("Adat neve")
        ComboBox1.SelectedIndex = 1
    End Sub

#End Region

#Region "Sablon Rend-Átadó"

    ''' <summary>
    ''' Creates or overwrites path and writes each element of adatok as one line, flushing after
    ''' every line.
    ''' </summary>
    Public Sub txtout(ByVal adatok As Object, path As String)

        Dim writer As System.IO.StreamWriter
        Dim output As String
        Dim i1 As Integer

        writer = System.IO.File.CreateText(path)

        For i1 = 0 To adatok.length - 1
            output = adatok(i1)
            writer.WriteLine(output)
            writer.Flush()
        Next
        writer.Close()

    End Sub
    ''' <summary>
    ''' Same as txtout, but appends to path and creates the file if it does not exist.
    ''' </summary>
    Public Sub txtoutFUZ(ByVal adatok As Object, path As String)

        Dim writer As System.IO.StreamWriter
        Dim output As String
        Dim i1 As Integer

        writer = System.IO.File.AppendText(path)

        For i1 = 0 To adatok.length - 1
            output = adatok(i1)
            writer.WriteLine(output)
            writer.Flush()
        Next
        writer.Close()

    End Sub
    ''' <summary>
    ''' Returns every line of fileOK as a String array. An empty file leaves the declared single
    ''' element at Nothing, which compares equal to "" in the check in Button3. A missing file
    ''' raises from the StreamReader constructor, outside the Try.
    ''' </summary>
    Public Function adatokbeolvasaALT(ByVal fileOK As String)

        '//ADATOK BEOLVASÁSA
        Dim reader As System.IO.StreamReader
        Dim ossz_pelda(0) As String
        Dim i_adatb As Integer

        reader = New StreamReader(fileOK)
        Dim strline As String

        strline = reader.ReadLine()
        i_adatb = 0

        Try
            While Not strline Is Nothing
                ReDim Preserve ossz_pelda(i_adatb) 'alapértelmezett módosításként visszaadott új Tömbméret beállítás
                ossz_pelda(i_adatb) = strline
                i_adatb = i_adatb + 1
                strline = reader.ReadLine()
            End While

        Catch ex As System.Exception
            MsgBox("Hibás bementi file !!!")
            reader.Close()
        End Try
        reader.Close()

        Return ossz_pelda
    End Function
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        Dim tomb_keres As String
        Dim tomb_meret As Integer
        Dim utvonal As String
        Dim sablonfilenev As String
        Dim i1, i2 As Integer
        Dim tomb_adatok(0) As String
        Dim mappa_eleres As String
        Dim sablon_adatok(0) As Object
        Dim fiX2 As Object
        Dim OK_csv As String
        Dim vanisor As String
        Dim i3, ib1 As Integer

        tomb_keres = ComboBox1.SelectedItem.ToString
        ' Templates live in a fixed folder, one file per combo selection, and the folder is
        ' created on the first save.
        sablonfilenev = "c:/SERISHAPE/" & tomb_keres & ".txt"
        mappa_eleres = "c:/SERISHAPE/"

        If Not System.IO.Directory.Exists(mappa_eleres) Then
            System.IO.Directory.CreateDirectory(mappa_eleres)
        End If


        ' If the template cannot be read, sablon_adatok keeps its single Nothing element and is
        ' treated as empty below.
        Try
            sablon_adatok = adatokbeolvasaALT(sablonfilenev)
        Catch ex As Exception

        End Try


        ' ib1 is the last used index in sablon_adatok, and -1 means the template has no lines yet.
        ib1 = sablon_adatok.Length - 1
        If sablon_adatok(0) = "" Then
            ib1 = -1
        End If

        ReDim tomb_adatok(DataGridView1.Rows.Count - 1)

        Dim vanvegen As String = "NEM"

        ' Each grid row becomes "checked;value;layer;linetype;colour". A template line with the
        ' same value and layer is replaced; otherwise the row is appended. E.g.
        ' "True;X;L1;ByLayer;ByLayer" in the file and a grid row X / L1 with colour 1 leave that
        ' line as "True;X;L1;ByLayer;1".
        For i2 = 0 To DataGridView1.Rows.Count - 1
            OK_csv = ""
            OK_csv = DataGridView1.Rows(i2).Cells(0).Value.ToString & ";" & DataGridView1.Rows(i2).Cells(1).Value & ";" &
                      DataGridView1.Rows(i2).Cells(2).Value & ";" & DataGridView1.Rows(i2).Cells(3).Value & ";" &
                       DataGridView1.Rows(i2).Cells(4).Value
            vanisor = "NEM"
            If ib1 >= 0 Then
                For i1 = 0 To ib1
                    fiX2 = sablon_adatok(i1).ToString.Split(";"c)
                    If fiX2(1) = DataGridView1.Rows(i2).Cells(1).Value And fiX2(2) = DataGridView1.Rows(i2).Cells(2).Value Then
                        sablon_adatok(i1) = OK_csv
                        vanisor = "IGEN"
                    End If
                Next
                If vanisor = "NEM" Then
                    ib1 = ib1 + 1

                    ReDim Preserve sablon_adatok(ib1)
                    sablon_adatok(ib1) = OK_csv
                End If
            Else
                sablon_adatok(0) = OK_csv ' az első
                ib1 = 0
            End If

            vanvegen = "OK"
        Next

        ' Nothing is written when the grid has no rows, because vanvegen then stays NEM.
        If vanvegen = "OK" Then
            Call txtout(sablon_adatok, sablonfilenev)
            MsgBox("Adatok mentve a következő könyvtárba :" & sablonfilenev)
        End If

    End Sub
    ''' <summary>
    ''' Loads the template for the current combo selection onto the existing grid rows. A line whose
    ''' value and layer match a row sets that row's checkbox from the text "True", its linetype and
    ''' its colour, and later matching lines override earlier ones.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim tomb_keres As String
        Dim tomb_meret, tomb_meret1 As Integer
        Dim tomb_adatok As Object
        Dim utvonal As String
        Dim sablonfilenev As String
        Dim i1, i2, i3 As Integer
        Dim adat4 As Object
        Dim objCell3 As DataGridViewCheckBoxCell
        Dim column As DataGridViewComboBoxColumn = DirectCast(DataGridView1.Columns(3), DataGridViewComboBoxColumn)

        tomb_keres = ComboBox1.SelectedItem.ToString

        sablonfilenev = "c:/SERISHAPE/" & tomb_keres & ".txt"

        Try
            If DataGridView1.Rows.Count > 0 Then
                tomb_adatok = adatokbeolvasaALT(sablonfilenev)
                For i2 = 0 To DataGridView1.Rows.Count - 1
                    For i1 = 0 To tomb_adatok.length - 1
                        adat4 = tomb_adatok(i1).ToString.Split(";"c)
                        If adat4(1) = DataGridView1.Rows(i2).Cells(1).Value And adat4(2) = DataGridView1.Rows(i2).Cells(2).Value Then
                            objCell3 = CType(DataGridView1.Rows(i2).Cells(0), DataGridViewCheckBoxCell)
                            ' Any text other than True, including False, clears the checkbox.
                            If adat4(0) = "True" Then
                                objCell3.Value = True
                            Else
                                objCell3.Value = False
                            End If
                            ' The linetype is copied only if it is one of the column's choices,
                            ' because a combo-box cell reports an error for a value outside its
                            ' items list; the colour is copied as it is.
                            For i3 = 0 To column.Items.Count - 1
                                If column.Items(i3).ToString = adat4(3) Then
                                    DataGridView1.Rows(i2).Cells(3).Value = adat4(3)
                                End If
                            Next
                            DataGridView1.Rows(i2).Cells(4).Value = adat4(4)
                        End If
                    Next
                Next
            Else
                'DataGrid üres lista, kéretik vonalláncok kijelölése !!!
                MsgBox("Kérem első lépésben válasszon vonalláncokat, után lehet a listára, a mentett adatokat rátölteni !!!")
            End If

        Catch ex As System.Exception
            MsgBox("Nem megfelelő adatok: " & sablonfilenev)
        End Try

        ' This message appears in every case, also after the empty-grid or error messages above.
        MsgBox("Adatok betöltve :" & sablonfilenev)


    End Sub
    ''' <summary>
    ''' Copies the checkbox state, the ComboBox2 linetype and the TextBox1 colour text to every row
    ''' that has a selected cell; a row with several selected cells is simply set several times. The
    ''' colour text is not checked here; Button1 parses it when applying.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        If DataGridView1.SelectedCells.Count > 0 Then
            Dim i1, i2 As Integer
            For i1 = 0 To DataGridView1.SelectedCells.Count - 1
                i2 = DataGridView1.SelectedCells(i1).RowIndex
                Dim objCell3 As DataGridViewCheckBoxCell = CType(DataGridView1.Rows(i2).Cells(0), DataGridViewCheckBoxCell)
                If CheckBox1.Checked = True Then
                    objCell3.Value = True
                Else
                    objCell3.Value = False
                End If
                DataGridView1.Rows(i2).Cells(4).Value = TextBox1.Text
                DataGridView1.Rows(i2).Cells(3).Value = ComboBox2.SelectedItem.ToString
            Next
            MsgBox("Vonaltípus, szín módosítva !!!")
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Opens a fixed web address with the system's default handler.
    ''' </summary>
    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        System.Diagnostics.Process.Start("https://www.youtube.com/watch?v=KM1wtqSJw9M")
    End Sub
End Class
