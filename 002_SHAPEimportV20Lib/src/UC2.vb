' Imports shapefile records into the active drawing as polylines or block inserts, and shows the
' extended data stored on them in a grid. ReadShapeEkozmu reads a layer-naming CSV and
' METAADAT.csv from the csv folder next to the assembly, using adatokbeolvasaALTCSV. For each
' shapefile record it matches field names against those tables, then draws the geometry with two
' XData strings built by xdatamake and written by ObjSetXData. The button handlers read those
' XData strings back from one object the user picks and split them into grid rows. Nearly every
' method gets the active document through AcadThisDrawing, and the selection helpers reuse fixed
' selection set names that are deleted before each use.
Imports System.IO
Imports GcadVbaLib

Public Class UC2
    ''' <summary>
    ''' Returns a four-element array: lower-left corner, upper-right corner, view centre and view
    ''' height. The width comes from the screen aspect ratio: with VIEWSIZE 100, SCREENSIZE 1600x800
    ''' and centre (50,50), the width is 200, so the corners are (-50,0) and (150,100).
    ''' </summary>
    Private Function fViewExtents()
        Dim GcadDoc As GcadDocument
        GcadDoc = AcadThisDrawing()
        Dim center As Object
        center = GcadDoc.GetVariable("VIEWCTR")
        Dim screensize As Object
        screensize = GcadDoc.GetVariable("SCREENSIZE")
        Dim viewsize As Double
        viewsize = GcadDoc.GetVariable("VIEWSIZE")
        Dim viewwidth As Double
        ' VIEWSIZE is the view height in drawing units, so scaling it by the screen's pixel
        ' width/height ratio gives the visible width.
        viewwidth = viewsize * (screensize(0) / screensize(1))
        Dim leftbottom(2) As Double
        Dim rightupper(2) As Double
        leftbottom(0) = center(0) - (viewwidth / 2)
        leftbottom(1) = center(1) - (viewsize / 2)
        rightupper(0) = center(0) + (viewwidth / 2)
        rightupper(1) = center(1) + (viewsize / 2)
        ' Untyped array so that callers can take points and the scalar height out of one return
        ' value by index.
        Dim a(3)
        a(0) = leftbottom
        a(1) = rightupper
        a(2) = center
        a(3) = viewsize
        fViewExtents = a
    End Function

    ''' <summary>
    ''' Asks the user to pick exactly one object and returns its handle as a hex string. It returns
    ''' an empty string when the prompt is cancelled or does not yield a single object. Callers pass
    ''' the handle to HandleToObject.
    ''' </summary>
    Public Function objektumkivalasztasa2(promptszoveg As String)
        Dim kivalasztottSS As String
        Dim GcadDoc As GcadVbaLib.GcadDocument
        Dim editor As GrxCAD.EditorInput.Editor
        Dim trans As GrxCAD.DatabaseServices.Transaction
        Dim afViewExtents As Object
        Dim leftbottom(2) As Double
        Dim righttopper(2) As Double
        Dim kozep(2) As Double
        Dim meret As Double
        editor = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        ' The transaction is only opened and then disposed at End Using; nothing is committed,
        ' because the method only reads the selection.
        trans = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
        Dim kirhteresz As String
        kirhteresz = "NEM"
        kivalasztottSS = ""
        Using trans
            ' Create new selection prompt object with neccessary properties and display it to user.
            Dim prompt As New GrxCAD.EditorInput.PromptSelectionOptions
            GcadDoc = AcadThisDrawing()
            prompt.MessageForAdding = promptszoveg
            ' SingleOnly ends the prompt after the first pick, so at most one object comes back;
            ' the Count check below still guards the result.
            prompt.SingleOnly = True
            Dim results1 As GrxCAD.EditorInput.PromptSelectionResult = editor.GetSelection(prompt)
            If results1.Status = GrxCAD.EditorInput.PromptStatus.OK Then
                Dim selSet As GrxCAD.EditorInput.SelectionSet = results1.Value
                If selSet.Count = 1 Then
                    ' The Handle text is the same hexadecimal form that
                    ' GcadDocument.HandleToObject accepts in the button handlers.
                    kivalasztottSS = results1.Value(0).ObjectId.Handle.ToString()
                Else

                End If
            End If
            ' Reached only when nothing inside the Using block threw. An exception from
            ' GetSelection propagates to the caller, after the transaction is disposed and without
            ' the zoom below.
            kirhteresz = "OK"
            ' The view is measured after the selection prompt has returned, and that same centre
            ' and height are then applied with ZoomCenter.
            afViewExtents = fViewExtents()
        End Using
        If kirhteresz = "OK" Then
            leftbottom = afViewExtents(0)
            righttopper = afViewExtents(1)
            kozep = afViewExtents(2)
            meret = afViewExtents(3)
            ' ZoomCenter takes the centre point and the view height, the two values fViewExtents
            ' returned at indexes 2 and 3.
            GcadDoc.Application.ZoomCenter(kozep, meret)
        End If
        objektumkivalasztasa2 = kivalasztottSS
    End Function

    ''' <summary>
    ''' Lets the user pick any objects on screen into the selection set "SSSZOVEG11". Any failure is
    ''' swallowed, so the result is Nothing if Add failed, or a possibly empty set otherwise.
    ''' </summary>
    Public Function objektumkivalasztasa()
        Dim GcadDoc As GcadVbaLib.GcadDocument
        GcadDoc = AcadThisDrawing()
        Dim SelectionSet1 As GcadVbaLib.GcadSelectionSet
        Dim FilterType(0) As Short
        Dim FilterData(0) As Object
        ' Connect to the active AutoCAD drawing.
        GcadDoc = AcadThisDrawing()
        SelectionSet1 = Nothing
        Try
            ' Named selection sets must have unique names in the collection, so the old set is
            ' removed before Add reuses the name.
            SelectionSetdelete("SSSZOVEG11")
            SelectionSet1 = GcadDoc.SelectionSets.Add("SSSZOVEG11")
            GcadDoc.Utility.Prompt("Válassza ki a Modell térben az objektumot :")
            SelectionSet1.SelectOnScreen()
        Catch ex As Exception

        End Try
        objektumkivalasztasa = SelectionSet1
    End Function

    ''' <summary>
    ''' Same flow as objektumkivalasztasa, but the on-screen pick keeps only LINE entities. The set
    ''' is named "SSSZOVEG", which it shares with altalanos_kivalasztasa and blockkivalasztasa, so
    ''' each call replaces the set the others returned.
    ''' </summary>
    Public Function vonalkivalasztasa()
        Dim GcadDoc As GcadVbaLib.GcadDocument
        GcadDoc = AcadThisDrawing()
        Dim selMode As GcadVbaLib.GcSelect
        Dim index As Integer
        Dim propname As String
        Dim gcobj As GcadVbaLib.GcadObject
        Dim SelectionSet1 As GcadVbaLib.GcadSelectionSet
        Dim FilterType(0) As Short
        Dim FilterData(0) As Object
        ' Connect to the active AutoCAD drawing.
        GcadDoc = AcadThisDrawing()
        ' Get the selected line.
        SelectionSet1 = Nothing
        ' DXF group code 0 filters on entity type, so the value in FilterData(0) is the entity
        ' name to keep.
        FilterType(0) = 0
        FilterData(0) = "LINE"
        Try
            SelectionSetdelete("SSSZOVEG")
            SelectionSet1 = GcadDoc.SelectionSets.Add("SSSZOVEG")
            GcadDoc.Utility.Prompt("Válassza ki a Modell térben a vonalat :")
            SelectionSet1.SelectOnScreen(FilterType, FilterData)
        Catch ex As Exception

        End Try
        vonalkivalasztasa = SelectionSet1
    End Function

    ''' <summary>
    ''' Selects entities of type acadOb that cross a square of half-width ktav centred on (kpontX,
    ''' kpontY), and returns them in the selection set named kivhalm.
    ''' </summary>
    Public Function ssselectCPkozeppont(acadOb As String, kivhalm As String, kpontX As Double, kpontY As Double, ktav As Double)
        Dim GcadDoc As GcadVbaLib.GcadDocument
        Dim FilterType(0) As Short
        Dim FilterData(0) As Object
        Dim selMode As GcSelect
        Dim crossWinPoints(11) As Double, set2 As GcadSelectionSet
        Dim matrix2(2) As Double
        GcadDoc = AcadThisDrawing()
        'A kozeppont objektumok kerese
        matrix2(0) = kpontX
        matrix2(1) = kpontY
        matrix2(2) = 0
        FilterType(0) = 0
        FilterData(0) = acadOb
        selMode = GcSelect.gcSelectionSetCrossingPolygon
        ' Corners are given counter-clockwise as x,y,z triples. For centre (10,20) and ktav 1 they
        ' are (9,19), (11,19), (11,21) and (9,21).
        crossWinPoints(0) = kpontX - ktav
        crossWinPoints(1) = kpontY - ktav
        crossWinPoints(2) = 0
        crossWinPoints(3) = kpontX + ktav
        crossWinPoints(4) = kpontY - ktav
        crossWinPoints(5) = 0
        crossWinPoints(6) = kpontX + ktav
        crossWinPoints(7) = kpontY + ktav
        crossWinPoints(8) = 0
        crossWinPoints(9) = kpontX - ktav
        crossWinPoints(10) = kpontY + ktav
        crossWinPoints(11) = 0
        ' Any existing set called kivhalm is dropped first so that Add can create it again.
        ' Calling this twice with the same name invalidates the set returned earlier.
        SelectionSetdelete(kivhalm)
        set2 = GcadDoc.SelectionSets.Add(kivhalm)
        ' A crossing polygon takes objects that are inside or touch the boundary; the filter
        ' limits them to type acadOb.
        set2.SelectByPolygon(selMode, crossWinPoints, FilterType, FilterData)
        ssselectCPkozeppont = set2
    End Function

    ''' <summary>
    ''' Selects objects of type acadOb that cross the quadrilateral formed by the first four
    ''' vertices of polykiv. The polyline therefore needs at least four vertices, or the indexing
    ''' below throws.
    ''' </summary>
    Public Function ssselectCPpoly(acadOb As String, kivhalm As String, polykiv As GcadLWPolyline)
        Dim GcadDoc As GcadVbaLib.GcadDocument
        Dim FilterType(0) As Short
        Dim FilterData(0) As Object
        Dim PtOSNAP As Object
        Dim selMode As GcSelect
        Dim crossWinPoints(11) As Double, set2 As GcadSelectionSet
        Dim matrix2(2) As Double
        GcadDoc = AcadThisDrawing()
        FilterType(0) = 0
        FilterData(0) = acadOb
        ' Coordinates of a lightweight polyline is a flat x,y array, so vertex n sits at indexes
        ' 2n and 2n+1.
        PtOSNAP = polykiv.Coordinates
        selMode = GcSelect.gcSelectionSetCrossingPolygon
        matrix2(0) = PtOSNAP(0)
        matrix2(1) = PtOSNAP(1)
        ' Zooms to a view 20 units high centred on the first vertex before the polygon selection
        ' is run.
        GcadDoc.Application.ZoomCenter(matrix2, 20)
        ' Each 2D vertex is widened to an x,y,z triple with z = 0, which is the layout
        ' SelectByPolygon takes.
        crossWinPoints(0) = PtOSNAP(0)
        crossWinPoints(1) = PtOSNAP(1)
        crossWinPoints(2) = 0
        crossWinPoints(3) = PtOSNAP(2)
        crossWinPoints(4) = PtOSNAP(3)
        crossWinPoints(5) = 0
        crossWinPoints(6) = PtOSNAP(4)
        crossWinPoints(7) = PtOSNAP(5)
        crossWinPoints(8) = 0
        crossWinPoints(9) = PtOSNAP(6)
        crossWinPoints(10) = PtOSNAP(7)
        crossWinPoints(11) = 0
        SelectionSetdelete(kivhalm)
        set2 = GcadDoc.SelectionSets.Add(kivhalm)
        set2.SelectByPolygon(selMode, crossWinPoints, FilterType, FilterData)
        ssselectCPpoly = set2
    End Function


    ''' <summary>
    ''' Generic form of vonalkivalasztasa: the user picks on screen, keeping only entities whose
    ''' type name equals objtipus. The result goes into the shared "SSSZOVEG" set.
    ''' </summary>
    Public Function altalanos_kivalasztasa(objtipus As String)
        Dim GcadDoc As GcadVbaLib.GcadDocument
        GcadDoc = AcadThisDrawing()
        Dim selMode As GcadVbaLib.GcSelect
        Dim index As Integer
        Dim propname As String
        Dim gcobj As GcadVbaLib.GcadObject
        Dim SelectionSet1 As GcadVbaLib.GcadSelectionSet
        Dim FilterType(0) As Short
        Dim FilterData(0) As Object
        ' Connect to the active AutoCAD drawing.
        GcadDoc = AcadThisDrawing()
        SelectionSet1 = Nothing
        FilterType(0) = 0
        FilterData(0) = objtipus
        Try
            SelectionSetdelete("SSSZOVEG")
            SelectionSet1 = GcadDoc.SelectionSets.Add("SSSZOVEG")
            GcadDoc.Utility.Prompt("Válassza ki a Modell térben a következő objektumokat " & objtipus & " :")
            SelectionSet1.SelectOnScreen(FilterType, FilterData)
        Catch ex As Exception

        End Try
        altalanos_kivalasztasa = SelectionSet1
    End Function

    ''' <summary>
    ''' Like altalanos_kivalasztasa with the type fixed to INSERT, so only block references are kept
    ''' from the on-screen pick.
    ''' </summary>
    Public Function blockkivalasztasa()
        Dim GcadDoc As GcadVbaLib.GcadDocument
        GcadDoc = AcadThisDrawing()
        Dim selMode As GcadVbaLib.GcSelect
        Dim index As Integer
        Dim propname As String
        Dim gcobj As GcadVbaLib.GcadObject
        Dim SelectionSet1 As GcadVbaLib.GcadSelectionSet
        Dim FilterType(0) As Short
        Dim FilterData(0) As Object
        ' Connect to the active AutoCAD drawing.
        GcadDoc = AcadThisDrawing()
        SelectionSet1 = Nothing
        FilterType(0) = 0
        FilterData(0) = "INSERT"
        Try
            SelectionSetdelete("SSSZOVEG")
            SelectionSet1 = GcadDoc.SelectionSets.Add("SSSZOVEG")
            GcadDoc.Utility.Prompt("Válassza ki a Modell térben a blockokat :")
            SelectionSet1.SelectOnScreen(FilterType, FilterData)
        Catch ex As Exception

        End Try
        blockkivalasztasa = SelectionSet1
    End Function

    ''' <summary>
    ''' Without prompting, collects every block reference in the drawing whose block name equals
    ''' bnameX, using the separate set "SSSZOVEGX".
    ''' </summary>
    Public Function blockkivalasztasa2(bnameX As String)
        Dim GcadDoc As GcadVbaLib.GcadDocument
        GcadDoc = AcadThisDrawing()
        Dim selMode As GcadVbaLib.GcSelect
        Dim index As Integer
        Dim propname As String
        Dim gcobj As GcadVbaLib.GcadObject
        Dim SelectionSet2 As GcadVbaLib.GcadSelectionSet
        Dim FilterType(1) As Short
        Dim FilterData(1) As Object
        ' Connect to the active AutoCAD drawing.
        GcadDoc = AcadThisDrawing()
        SelectionSet2 = Nothing
        FilterType(0) = 0
        FilterData(0) = "INSERT"
        ' DXF group code 2 holds the block name of an INSERT, so both filter entries must match.
        FilterType(1) = 2
        FilterData(1) = bnameX
        ' gcSelectionSetAll scans the whole database, so the two point arguments of Select are
        ' left out.
        selMode = GcSelect.gcSelectionSetAll
        Try
            SelectionSetdelete("SSSZOVEGX")
            SelectionSet2 = GcadDoc.SelectionSets.Add("SSSZOVEGX")
            SelectionSet2.Select(selMode, , , FilterType, FilterData)
        Catch ex As Exception

        End Try
        blockkivalasztasa2 = SelectionSet2
    End Function

    ''' <summary>
    ''' Calls TheApp.Initialize, then returns the active document of the host application and tries
    ''' to bring its main window to the front.
    ''' </summary>
    Public Function AcadThisDrawing()
        TheApp.Initialize()
        Dim GcadDoc As GcadVbaLib.GcadDocument
        GcadDoc = TheApp.Acad.Application.ActiveDocument
        Try
            ' AppActivate finds the window by its caption text. Failure, for example if no window
            ' has that caption, is ignored so the document is still returned.
            AppActivate(TheApp.Acad.Application.Caption)
        Catch ex As Exception

        End Try
        AcadThisDrawing = GcadDoc

    End Function

    ''' <summary>
    ''' Deletes the selection set named ssname if it exists. Missing names and errors are silently
    ''' ignored, so callers can always call it before SelectionSets.Add.
    ''' </summary>
    Public Sub SelectionSetdelete(ssname As String)
        Dim GcadDoc As GcadVbaLib.GcadDocument
        Dim gcSSet As GcadSelectionSet
        GcadDoc = AcadThisDrawing()
        Try
            For Each gcSSet In GcadDoc.SelectionSets
                If gcSSet.Name = ssname Then
                    gcSSet.delete()
                    ' Leaves the loop right after the deletion, so iteration does not continue
                    ' over the collection that was just changed.
                    GoTo kihagyass
                End If
            Next
kihagyass:

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Returns the string with every comma replaced by a period, for example "12,5" becomes "12.5";
    ''' all other characters are copied unchanged.
    ''' </summary>
    Public Function STringVesszo(SzamBe2 As String)
        Dim SzamKi3 As String
        Dim i As Integer : Dim vesszo As String
        SzamKi3 = "" : vesszo = ","
        For i = 1 To SzamBe2.Length
            ' Mid is 1-based and takes one character per step, so i runs from 1 to the length. An
            ' empty input gives an empty result.
            If (vesszo.Contains(Mid(SzamBe2, i, 1))) Then : SzamKi3 = SzamKi3 + "." : Else : SzamKi3 = SzamKi3 + Mid(SzamBe2, i, 1) : End If
        Next
        STringVesszo = SzamKi3
    End Function

    ''' <summary>
    ''' Replaces the object's XData with one application-name entry and one string entry. ObjXdata
    ''' must expose SetXData, which is late-bound here because the parameter is untyped.
    ''' </summary>
    Public Sub ObjSetXData(ObjXdata, XDataType, XDataValue)
        Dim ObjXDataType(1) As Short
        Dim ObjXDataValue(1) As Object
        ObjXDataType(0) = 1001 ' app name
        ObjXDataValue(0) = XDataType
        ObjXDataType(1) = 1000 ' The object type
        ObjXDataValue(1) = XDataValue
        ObjXdata.SetXData(ObjXDataType, ObjXDataValue)
    End Sub

    ''' <summary>
    ''' Reads a semicolon-separated file into a 2D array indexed (column, row). The column count
    ''' comes from the first line: "a;b;c" has two semicolons, so oszlop = 2 and three columns are
    ''' stored. Row indexes follow line numbers, so an empty line leaves an empty row slot.
    ''' </summary>
    Public Function adatokbeolvas(txtpath As String)
        Dim myData As Object
        Dim reader As New StreamReader(txtpath, System.Text.Encoding.GetEncoding("iso-8859-2"))
        Dim olvhal As String
        Dim i As Integer
        Dim j As Integer
        Dim oszlop As Integer
        oszlop = 0
        olvhal = reader.ReadLine() : Dim txtalt1 As Object
        Dim poz As Integer
        ' Only the first line fixes the column count. Later lines with fewer fields throw inside
        ' the loop, and lines with extra fields lose the extras.
        For i = 1 To olvhal.Length
            If Mid(olvhal, i, 1) = ";" Then
                oszlop = oszlop + 1
            End If
        Next
        i = 0
        ' Preallocates 70001 rows. Only the last dimension can be resized with Preserve, which is
        ' why the rows are the second index.
        ReDim myData(oszlop, 70000)
        Try
            Do While Not olvhal Is Nothing
                If Not olvhal Is Nothing Then
                    poz = 0
                    ' Empty lines are skipped but still count in i, so row indexes match line
                    ' numbers.
                    If olvhal <> "" Then
                        poz = 1
                        txtalt1 = olvhal.Split(";")
                        poz = 2
                        poz = 3
                        For j = 0 To oszlop
                            ' A line with fewer than oszlop+1 fields throws here. The poz markers
                            ' record how far the current line got, for the error message.
                            myData(j, i) = txtalt1(j)
                        Next
                        poz = 4
                    End If
                End If
                poz = 5
                ' i counts every line read, so after the loop it equals the number of rows to
                ' keep.
                i = i + 1
                olvhal = reader.ReadLine()
                poz = 6
                txtalt1 = Nothing
            Loop
            reader.Close()
        Catch ex As Exception
            ' After a bad line, the rows already read are still returned, because the trim below
            ' runs in either case.
            MsgBox("Hibás bementi file !!! " & txtpath & "-" & i.ToString & "-" & txtalt1.length & "-X=" & poz & "-" & olvhal)
            reader.Close()
        End Try
        ' Trims the preallocated array to rows 0..i-1. After an error this also drops the row that
        ' failed.
        ReDim Preserve myData(oszlop, i - 1)
        adatokbeolvas = myData
    End Function

    ''' <summary>
    ''' Same (column, row) layout as adatokbeolvas, but the array grows one row at a time with ReDim
    ''' Preserve, so any number of rows fits. If no line is non-empty the result stays Nothing.
    ''' Trailing empty lines add no rows, while empty lines in between leave empty row slots.
    ''' </summary>
    Public Function adatokbeolvasaALTCSV(txtpath As String)
        Dim myData As Object
        Dim reader As New StreamReader(txtpath, System.Text.Encoding.GetEncoding("iso-8859-2"))
        Dim olvhal As String
        Dim i As Integer
        Dim j As Integer
        Dim oszlop As Integer
        oszlop = 0
        olvhal = reader.ReadLine()
        For i = 1 To olvhal.Length
            If Mid(olvhal, i, 1) = ";" Then
                oszlop = oszlop + 1
            End If
        Next
        i = 0
        Try
            Dim txtalt1 As Object
            Do While Not olvhal Is Nothing
                If Not olvhal Is Nothing Then
                    If olvhal <> "" Then
                        txtalt1 = olvhal.Split(";")
                        ' Only the last dimension is grown, which Preserve allows. The row index
                        ' is i, so a gap left by empty lines keeps Nothing entries.
                        ReDim Preserve myData(oszlop, i)
                        For j = 0 To oszlop
                            myData(j, i) = txtalt1(j)
                        Next

                    End If
                End If
                i = i + 1
                olvhal = reader.ReadLine()
            Loop
            reader.Close()
        Catch ex As Exception
            MsgBox("Hibás bementi file !!!" & olvhal)
            reader.Close()
        End Try
        adatokbeolvasaALTCSV = myData
    End Function

    ''' <summary>
    ''' Returns the folder of the executing assembly with a trailing slash, taken from its file:
    ''' URL, so that callers can append "csv/…" directly.
    ''' </summary>
    Public Function folderpath()
        Dim url As String : Dim itrk As String
        Dim a As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        url = a.CodeBase : itrk = Mid(url, 9, (url.LastIndexOf("/") - 7)) : folderpath = itrk
    End Function

    ''' <summary>
    ''' Joins columns of a (6, n) string array into "label;value;" pairs, taking row 2 as the label
    ''' and row 3 as the value. Columns where either is empty are left out, so an array with no
    ''' matched fields gives an empty string.
    ''' </summary>
    Public Function xdatamake(betomb)
        Dim merethossz As Integer : Dim i As Integer : Dim xdatastring As String
        xdatastring = ""
        ' Length divided by the size of the first dimension gives the column count: a (5,2) array
        ' has 18 elements and 6 rows, so 3 columns.
        merethossz = betomb.Length / (UBound(betomb) + 1)
        For i = 0 To merethossz - 1
            ' Both tests must pass, so a pair is written only when both the label and the value
            ' are present.
            If betomb(2, i) <> "" Then
                If betomb(3, i) <> "" Then
                    xdatastring = xdatastring & betomb(2, i) & ";" & betomb(3, i) & ";"
                End If
            End If
        Next
        xdatamake = xdatastring

    End Function

    ''' <summary>
    ''' Imports one shapefile. The layer name and value mappings come from csvname in the csv
    ''' folder, and a second set of field labels comes from METAADAT.csv. In the config, rows 0–1
    ''' are skipped, row 2 supplies the layer prefix and geometry type, and each later row maps one
    ''' shapefile field. Each record becomes polylines (one per part) or, for point data, a block
    ''' insert. Either way it is placed on its computed layer and carries XData under EKOZMU_T and
    ''' EKOZMU_META.
    ''' </summary>
    Public Sub ReadShapeEkozmu(shapekonyvtar As String, csvname As String)
        Dim myPath As String
        Dim obj As Object
        Dim obj2 As Object
        Dim sorhossz As Integer
        Dim sorhossz2 As Integer
        Dim adatok(5, 0) As String
        Dim adatok2(5, 0) As String
        Dim ikszamvesszo As Integer
        Dim ikszamvesszo2 As Integer
        Dim adatokvege As Integer
        Dim adatokvege2 As Integer
        Dim i As Integer
        Dim ertekoszlop As Integer
        Dim igenoszlop As Integer
        Dim tipusoszlop As Integer
        Dim GcadDoc As GcadVbaLib.GcadDocument
        Dim shpfilename As String
        Dim shpfilename2 As String
        GcadDoc = AcadThisDrawing()
        myPath = folderpath()
        Dim isparam As Integer
        Dim j As Integer
        Dim poly(0) As Double
        Dim k As Integer
        Dim GcadLwp As GcadLWPolyline
        Dim Gcadobj As GcadVbaLib.GcadBlockReference
        Dim iksize As String
        Dim polypont(2) As Double
        Dim XXdta3 As String
        iksize = "ISMERETLEN"
        XXdta3 = ""
        ' Config column indexes: 5 holds the shapefile field name to match, 4 the label written to
        ' XData, 6 starts the value/replacement groups, 3 the IGEN flag and 2 the geometry type.
        adatokvege = 5
        adatokvege2 = 4
        ertekoszlop = 6
        igenoszlop = 3
        tipusoszlop = 2

        ' Both CSV files must exist before anything is read; a missing one stops the import with a
        ' message.
        If System.IO.File.Exists(myPath & "csv/" & csvname) = True Then

        Else
            MsgBox("Hiányzó file : " & csvname)
            Exit Sub
        End If
        If System.IO.File.Exists(myPath & "csv/METAADAT.csv") = True Then

        Else
            MsgBox("Hiányzó file : METAADAT.csv")
            Exit Sub
        End If
        obj = adatokbeolvasaALTCSV(myPath & "csv/" & csvname)
        ' Row count of the config, using the same Length / first-dimension-size rule as xdatamake.
        sorhossz = obj.Length / (UBound(obj) + 1)
        obj2 = adatokbeolvasaALTCSV(myPath & "csv/METAADAT.csv")
        sorhossz2 = obj2.Length / (UBound(obj2) + 1)
        ' Base layer name from the first two columns of config row 2. Fields flagged IGEN add "_"
        ' and their mapped value to it for each record.
        shpfilename = obj(0, 2) & "_" & obj(1, 2)
        isparam = 2
        ' "Pont" marks point data. Value groups then have three columns (value, replacement, block
        ' name) instead of two, and records are inserted as blocks.
        If obj(tipusoszlop, 2) = "Pont" Then
            isparam = 3
        End If
        ' Read Shapefile
        Dim myShape As New ArcShapeFileDLL.ShapeFiles
        With myShape
            Try
                .ReadDataOnMove = ArcShapeFileDLL.ShapeFiles.eReadMode.rmEnable
                .OpenShape(shapekonyvtar, ArcShapeFileDLL.ShapeFiles.eNew.ReadMode)
                ' Records are numbered from 1, and MoveNext at the end of each pass loads the next
                ' one, because ReadDataOnMove is enabled.
                For k = 1 To .RecordCount
                    Dim field As ArcShapeFileDLL.ShapeField
                    Dim misa As String
                    Dim m As Integer
                    ikszamvesszo = 0
                    ' Both arrays are reset to a single empty column per record, so column 0 stays
                    ' empty and xdatamake skips it when nothing matched.
                    adatok = New String(5, ikszamvesszo) {}
                    ikszamvesszo2 = 0
                    adatok2 = New String(5, ikszamvesszo) {}
                    shpfilename2 = shpfilename
                    ' The block name starts unknown for each record. For point data it is filled
                    ' from the "0000" default row or from a matched value group.
                    iksize = "ISMERETLEN"
                    For Each field In myShape.ShapeFields
                        Try
                            ' A config row matches when its column 5 equals the field name,
                            ' ignoring case. A field can match several rows, and each match adds
                            ' one column to adatok.
                            For i = 2 To sorhossz - 1
                                If isparam = 3 Then
                                    ' The row whose first value column holds "0000" gives the
                                    ' default block name at column 8. It is taken only while no
                                    ' block name has been set for this record.
                                    If obj(ertekoszlop, i) = "0000" And iksize = "ISMERETLEN" Then
                                        iksize = obj(ertekoszlop + 2, i)
                                    End If
                                End If
                                misa = field.Value.ToString
                                ' adatok stores, for each match: the field name, the raw value,
                                ' the label, and the mapped value, which defaults to the raw
                                ' value. For point data it also stores the block name.
                                If field.FieldName.ToString.ToUpper = obj(adatokvege, i).ToString.ToUpper Then
                                    ReDim Preserve adatok(5, ikszamvesszo)
                                    adatok(0, ikszamvesszo) = obj(adatokvege, i)
                                    adatok(1, ikszamvesszo) = misa
                                    adatok(2, ikszamvesszo) = obj(adatokvege2, i)
                                    adatok(3, ikszamvesszo) = misa
                                    ' The loop steps through value groups while a whole group
                                    ' fits. With 12 columns and isparam 3, m takes 6 and 9, so m+2
                                    ' reaches at most 11.
                                    For m = ertekoszlop To UBound(obj) - isparam + 1 Step isparam
                                        If obj(m, i) = misa Then
                                            adatok(3, ikszamvesszo) = obj(m + 1, i)
                                            If isparam = 3 Then
                                                adatok(4, ikszamvesszo) = obj(m + 2, i)
                                                ' A matched value with a non-empty block name
                                                ' overrides the default block for this record's
                                                ' insert.
                                                If obj(m + 2, i) <> "" Then iksize = obj(m + 2, i)
                                            End If
                                        End If
                                    Next

                                    ' IGEN rows put the mapped value into the layer name, so
                                    ' records with different values land on different layers.
                                    If obj(igenoszlop, i) = "IGEN" Then
                                        shpfilename2 = shpfilename2 & "_" & adatok(3, ikszamvesszo)
                                    End If
                                    ikszamvesszo = ikszamvesszo + 1
                                End If
                            Next

                            ' Same matching against METAADAT.csv, always with two-column value
                            ' groups and without layer or block handling. The results go to
                            ' adatok2 for the EKOZMU_META XData.
                            For i = 2 To sorhossz2 - 1
                                misa = field.Value.ToString
                                If field.FieldName.ToString.ToUpper = obj2(adatokvege, i).ToString.ToUpper Then
                                    ReDim Preserve adatok2(5, ikszamvesszo2)
                                    adatok2(0, ikszamvesszo2) = obj2(adatokvege, i)
                                    adatok2(1, ikszamvesszo2) = misa
                                    adatok2(2, ikszamvesszo2) = obj2(adatokvege2, i)
                                    adatok2(3, ikszamvesszo2) = misa
                                    ' Each group is m = value and m+1 = replacement. The bound
                                    ' keeps m+1 within the last column.
                                    For m = ertekoszlop To UBound(obj2) - 2 + 1 Step 2
                                        If obj2(m, i) = misa Then
                                            adatok2(3, ikszamvesszo2) = obj2(m + 1, i)
                                        End If
                                    Next
                                    ikszamvesszo2 = ikszamvesszo2 + 1
                                End If
                            Next
                        Catch ex As Exception

                        End Try
                    Next

                    ' The layer is added before any entity is drawn on it, so setting .Layer below
                    ' refers to an existing name.
                    GcadDoc.Layers.Add(shpfilename2)

                    j = 0
                    poly = New Double(0) {}
                    ' Each part of a line becomes its own polyline; a point takes its first
                    ' vertex. Parts are numbered from 1.
                    For part As Integer = 1 To .Parts.Count
                        If isparam = 2 Then
                            j = 0
                            poly = New Double(0) {}
                        End If
                        ' Begins and Ends index the record's shared vertex list. Each vertex adds
                        ' x then y to poly, which is the flat layout AddLightWeightPolyline
                        ' expects.
                        For vertex As Integer = .Parts(part).Begins To .Parts(part).Ends
                            ReDim Preserve poly(j + 1)
                            poly(j) = .Vertices(vertex).X_Cord
                            poly(j + 1) = .Vertices(vertex).Y_Cord
                            j = j + 2
                        Next
                        If isparam = 2 Then
                            ' Each part gets its own polyline with its own copy of both XData
                            ' strings, so a multi-part line becomes several entities.
                            GcadLwp = GcadDoc.ModelSpace.AddLightWeightPolyline(poly)
                            GcadLwp.Layer = shpfilename2
                            XXdta3 = xdatamake(adatok)
                            ObjSetXData(GcadLwp, "EKOZMU_T", XXdta3)
                            XXdta3 = xdatamake(adatok2)
                            ObjSetXData(GcadLwp, "EKOZMU_META", XXdta3)
                        End If
                    Next
                    ' For point data j is never reset, so poly collects every vertex of the record
                    ' and only the first one is used as the insert point.
                    If isparam = 3 Then

                        Try
                            ' polypont(2) stays 0, so the block is placed at z = 0.
                            polypont(0) = poly(0)
                            polypont(1) = poly(1)
                            ' Inserts block iksize at scale 1 with rotation 0. If the block cannot
                            ' be inserted, for example when no block of that name is defined, the
                            ' record is skipped without a message.
                            Gcadobj = GcadDoc.ModelSpace.InsertBlock(polypont, iksize, 1, 1, 1, 0, )
                            Gcadobj.Layer = shpfilename2
                            XXdta3 = xdatamake(adatok)
                            ObjSetXData(Gcadobj, "EKOZMU_T", XXdta3)
                            XXdta3 = xdatamake(adatok2)
                            ObjSetXData(Gcadobj, "EKOZMU_META", XXdta3)
                        Catch ex As Exception
                        End Try
                    End If
                    ' An exception outside the per-field and insert handlers leaves the With block
                    ' through the outer Catch, and the remaining records are not imported.
                    myShape.MoveNext()
                Next
            Catch ex As Exception

            End Try
        End With
    End Sub

    ''' <summary>
    ''' Opens one shapefile at a fixed path and shows, in message boxes, each record's number, field
    ''' names and values, shape type, and every part's vertex coordinates.
    ''' </summary>
    Public Sub ReadShape()

        ' Read Shapefile 
        Dim myShape As New ArcShapeFileDLL.ShapeFiles
        With myShape
            .ReadDataOnMove = ArcShapeFileDLL.ShapeFiles.eReadMode.rmEnable
            .OpenShape("c:\TalririxZrt\shp\VE6.shp", ArcShapeFileDLL.ShapeFiles.eNew.ReadMode)
            For x As Integer = 1 To .RecordCount
                MsgBox("Record Number: " + x.ToString)
                Dim field As ArcShapeFileDLL.ShapeField
                For Each field In myShape.ShapeFields
                    Try
                        MsgBox(field.FieldName + " " + field.Value.ToString)
                    Catch ex As Exception

                    End Try

                Next

                MsgBox(myShape.ShapeType.ToString)
                For Each part In myShape.Parts
                    For vertex = part.Begins To part.Ends
                        MsgBox(myShape.Vertices(vertex).X_Cord.ToString + ", " _
                          + myShape.Vertices(vertex).Y_Cord.ToString)
                    Next
                Next

                myShape.MoveNext()
            Next

        End With
        ' Dispose of object.
        myShape = Nothing
    End Sub

    ''' <summary>
    ''' Lets the user pick a folder, then derives a CSV name for every .shp file in it from a code
    ''' found in the file's path. The codes are VE1–VE20, VI1–VI20, SZ1–SZ20, EL1–EL20, TH1–TH20 and
    ''' HI1–HI20, and "METADATA.csv" is used when no code is found.
    ''' </summary>
    Public Sub beolvaskonyvtar()
        Dim adattipusok(5) As String
        Dim adatokison(500) As String
        Dim ikje As Integer
        Dim ikje2 As Integer
        Dim ikje1 As Integer
        Dim actacadxdata As String
        Dim atad
        Dim csvactfilename As String
        Dim sortorh As Integer
        adattipusok(0) = "VE"
        adattipusok(1) = "VI"
        adattipusok(2) = "SZ"
        adattipusok(3) = "EL"
        adattipusok(4) = "TH"
        adattipusok(5) = "HI"
        ikje = 0
        ' Six prefixes times 20 numbers fill adatokison(0..119). The array has room for 501
        ' entries.
        For ikje2 = 0 To 5
            For ikje1 = 1 To 20
                adatokison(ikje) = adattipusok(ikje2) & ikje1.ToString
                ikje = ikje + 1
            Next
        Next
        ' ikje now indexes the last code, 119, and is used as the inclusive upper bound of the
        ' searches.
        ikje = ikje - 1
        Dim fbd As New System.Windows.Forms.FolderBrowserDialog ' létrehozunk egy FolderBrowserDialog-ot
        fbd.ShowNewFolderButton = True ' lehetővé tesszük, hogy a felhasználó üres könyvtár nevét adja meg
        If fbd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim di As New DirectoryInfo(fbd.SelectedPath & "/")
            Dim fia As FileInfo() = di.GetFiles()
            Dim fi As FileInfo
            For Each fi In fia
                ' Only the last three characters of the file name are checked, ignoring case, so
                ' "a.shp" and "a.SHP" both qualify.
                If Microsoft.VisualBasic.Right(fi.ToString, 3).ToUpper = "SHP" Then

                    actacadxdata = "METADATA"
                    csvactfilename = fi.FullName.ToString
                    ' The whole uppercased path is split on "_". An exact token match has
                    ' priority, and later matches override earlier ones: "C:\D\VE_VE3_A.shp" gives
                    ' the token "VE3".
                    atad = csvactfilename.ToUpper.Split("_")
                    sortorh = atad.length - 1
                    For ikje2 = 0 To sortorh
                        For ikje1 = 0 To ikje
                            If atad(ikje2) = adatokison(ikje1) Then
                                actacadxdata = adatokison(ikje1)
                            End If
                        Next
                    Next

                    ' Substring fallback. Later codes in list order win, so "...\VE12.SHP" matches
                    ' VE1 and then VE12, and ends as VE12.
                    If actacadxdata = "METADATA" Then
                        For ikje1 = 0 To ikje
                            If csvactfilename.ToUpper.Contains(adatokison(ikje1)) Then
                                actacadxdata = adatokison(ikje1)
                            End If
                        Next
                    End If
                    ' For example VE12 becomes "VE12.csv", and no code at all gives
                    ' "METADATA.csv".
                    actacadxdata = actacadxdata & ".csv"
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Colours every layer whose name begins with a table prefix, starting from a base RGB and
    ''' adding a step after each matching layer. The table columns are: prefix, base R, G, B and
    ''' step R, G, B. For VE the first layer gets 165,42,42 and the next 175,48,48.
    ''' </summary>
    Private Sub probass()
        Dim VE(,) As String
        ReDim VE(6, 2)
        Dim itr As GcadVbaLib.GcadAcCmColor
        Dim PUreg As Integer
        Dim PUgreg As Integer
        Dim PUbreg As Integer
        Dim itrstep As Integer
        Dim GcadDoc As GcadVbaLib.GcadDocument
        GcadDoc = AcadThisDrawing()
        ' Prefixes are compared with the first two characters of the layer name, case-sensitively.
        VE(0, 0) = "VE"
        VE(1, 0) = "165"
        VE(2, 0) = "42"
        VE(3, 0) = "42"
        VE(4, 0) = "10"
        VE(5, 0) = "6"
        VE(6, 0) = "6"
        VE(0, 1) = "VI"
        VE(1, 1) = "0"
        VE(2, 1) = "0"
        VE(3, 1) = "255"
        VE(4, 1) = "15"
        VE(5, 1) = "15"
        VE(6, 1) = "0"
        VE(0, 2) = "SZ"
        VE(1, 2) = "255"
        VE(2, 2) = "255"
        VE(3, 2) = "0"
        VE(4, 2) = "0"
        VE(5, 2) = "0"
        VE(6, 2) = "15"

        ' Column count of the (6,2) table: 21 elements divided by 7 gives 3 prefixes.
        itrstep = (VE.Length / (UBound(VE) + 1))

        Dim ik As Integer
        Dim ik2 As Integer
        For ik2 = 0 To itrstep - 1
            PUreg = CInt(Int(VE(1, ik2)))
            PUgreg = CInt(Int(VE(2, ik2)))
            PUbreg = CInt(Int(VE(3, ik2)))
            For ik = 0 To GcadDoc.Layers.Count - 1
                If Mid(GcadDoc.Layers.Item(ik).Name, 1, 2) = VE(0, ik2) Then
                    itr = GcadDoc.Layers.Item(ik).TrueColor
                    itr.SetRGB(PUreg, PUgreg, PUbreg)
                    GcadDoc.Layers.Item(ik).TrueColor = itr
                    ' The colour advances only after a matching layer, so shades follow the order
                    ' of the layers collection.
                    PUreg = PUreg + Int(VE(4, ik2))
                    PUgreg = PUgreg + Int(VE(5, ik2))
                    PUbreg = PUbreg + Int(VE(6, ik2))
                    ' Each channel is capped at 255 once the steps push it past the top of the RGB
                    ' range.
                    If PUreg > 255 Then
                        PUreg = 255
                        If PUreg < 0 Then PUreg = 0
                    End If
                    If PUgreg > 255 Then
                        PUgreg = 255
                        If PUgreg < 0 Then PUgreg = 0
                    End If
                    If PUbreg > 255 Then
                        PUbreg = 255
                        If PUbreg < 0 Then PUbreg = 0
                    End If
                End If
            Next
        Next
        MsgBox("VÉGE")

    End Sub

    ''' <summary>
    ''' Shows the EKOZMU_T XData of one object the user picks as label/value rows in DataGridView1.
    ''' </summary>
    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        Dim k As Integer
        Try
            Dim xData2(1) As Short
            Dim xData2X(1) As Object
            Dim XXdta As String
            Dim XXdta2 As String
            Dim XXdta3 As Object
            Dim i As Integer
            Dim GcadDoc As GcadVbaLib.GcadDocument
            Dim gcset As GcadSelectionSet
            Dim gcobj As GcadObject
            Dim merethossz As Integer
            Dim datagridszoveg As String
            Dim ektipusnev As String
            ektipusnev = "EKOZMU_T"
            GcadDoc = AcadThisDrawing()
            Try
                ' Removes row 0 once per existing row, so the grid is emptied. Any error here is
                ' ignored.
                For i = 0 To DataGridView1.RowCount - 1
                    DataGridView1.Rows.RemoveAt(0)
                Next
            Catch ex As Exception

            End Try
            Try
                datagridszoveg = objektumkivalasztasa2("Válassza ki a Modell térben az importált e-közmű objektumot :")
            Catch ex As Exception
                datagridszoveg = ""
            End Try
            If datagridszoveg <> "" Then
                gcobj = GcadDoc.HandleToObject(datagridszoveg)
                XXdta2 = ""
                Try
                    ' First tries the app names EKOZMU_T0 to EKOZMU_T4, joining their string
                    ' values in order. The first missing name throws and stops the loop, keeping
                    ' what was read so far.
                    For i = 0 To 4
                        XXdta = ektipusnev & i.ToString
                        gcobj.GetXData(XXdta, xData2, xData2X)
                        XXdta2 = XXdta2 & xData2X(1)
                    Next
                Catch ex As Exception
                End Try
                ' Fallback to the single app name that ReadShapeEkozmu writes. xData2X(1) is the
                ' 1000 string entry that follows the 1001 app name.
                If XXdta2 = "" Then
                    Try
                        gcobj.GetXData(ektipusnev, xData2, xData2X)
                        XXdta2 = xData2X(1)
                    Catch ex As Exception

                    End Try
                End If
                Try
                    XXdta3 = XXdta2.Split(";")
                Catch ex As Exception

                End Try
                Try
                    ' The string ends in ";", so n pairs split into 2n+1 parts, and (2n+2)/2 − 2 =
                    ' n − 1 means rows 0..n−1 are added. For "A;1;B;2;": 5 parts, so merethossz 1
                    ' and 2 rows.
                    merethossz = (XXdta3.length + 1) / 2 - 2
                    If merethossz < 0 Then merethossz = 0
                    For i = 0 To merethossz
                        DataGridView1.Rows.Add()
                    Next
                    k = 0
                    ' Parts are consumed in pairs: the even index is the label for column 0, and
                    ' the next is the value for column 1.
                    For i = 0 To XXdta3.length - 1 Step 2
                        DataGridView1.Rows(k).Cells(0).Value = XXdta3(i)
                        DataGridView1.Rows(k).Cells(1).Value = XXdta3(i + 1)
                        k = k + 1
                    Next

                Catch ex As Exception
                    DataGridView1.Rows(k).Cells(0).Value = CObj(gcobj).layer
                End Try
            Else
                MsgBox("Kérem egy importált e-közmű objektumot válasszon !!!")
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same as Button1_Click_1, but reads the EKOZMU_META XData, EKOZMU_META0–4 first and then the
    ''' plain name. An error while filling rows leaves the grid as it is.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Try
            Dim xData2(1) As Short
            Dim xData2X(1) As Object
            Dim XXdta As String
            Dim XXdta2 As String
            Dim XXdta3 As Object
            Dim i As Integer
            Dim GcadDoc As GcadVbaLib.GcadDocument
            Dim gcset As GcadSelectionSet
            Dim gcobj As GcadObject
            Dim merethossz As Integer
            Dim datagridszoveg As String
            Dim ektipusnev As String
            ektipusnev = "EKOZMU_META"
            GcadDoc = AcadThisDrawing()
            Try
                For i = 0 To DataGridView1.RowCount - 1
                    DataGridView1.Rows.RemoveAt(0)
                Next
            Catch ex As Exception

            End Try
            Try
                datagridszoveg = objektumkivalasztasa2("Válassza ki a Modell térben az importált e-közmű objektumot :")
            Catch ex As Exception
                datagridszoveg = ""
            End Try
            If datagridszoveg <> "" Then
                gcobj = GcadDoc.HandleToObject(datagridszoveg)
                XXdta2 = ""
                Try
                    For i = 0 To 4
                        XXdta = ektipusnev & i.ToString
                        gcobj.GetXData(XXdta, xData2, xData2X)
                        XXdta2 = XXdta2 & xData2X(1)
                    Next
                Catch ex As Exception
                End Try
                If XXdta2 = "" Then
                    Try
                        gcobj.GetXData(ektipusnev, xData2, xData2X)
                        XXdta2 = xData2X(1)
                    Catch ex As Exception

                    End Try
                End If
                Try
                    XXdta3 = XXdta2.Split(";")
                Catch ex As Exception

                End Try
                Try
                    merethossz = (XXdta3.length + 1) / 2 - 2
                    If merethossz < 0 Then merethossz = 0
                    For i = 0 To merethossz
                        DataGridView1.Rows.Add()
                    Next
                    Dim k As Integer
                    k = 0
                    For i = 0 To XXdta3.length - 1 Step 2
                        DataGridView1.Rows(k).Cells(0).Value = XXdta3(i)
                        DataGridView1.Rows(k).Cells(1).Value = XXdta3(i + 1)
                        k = k + 1
                    Next

                Catch ex As Exception

                End Try
            Else
                MsgBox("Kérem egy importált e-közmű objektumot válasszon !!!")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the point at distance tavolsag from (x, y) in direction szog, measured in radians
    ''' from the positive x axis. From (0,0) with distance 10 and angle π/2 it gives about (0,10,0);
    ''' the z element stays 0.
    ''' </summary>
    Public Function pontvisszafromszogtavolsag(x As Double, y As Double, tavolsag As Double, szog As Double)
        Dim a(2) As Double
        a(0) = x + Math.Cos(szog) * tavolsag
        a(1) = y + Math.Sin(szog) * tavolsag
        pontvisszafromszogtavolsag = a
    End Function

    ''' <summary>
    ''' Returns the direction from kpont to vpont in radians in the range [0, 2π), measured
    ''' counter-clockwise from the positive x axis.
    ''' </summary>
    Public Function vonalszogfromtwopoints(kpont, vpont)
        Dim a As Double
        a = Math.Atan2(vpont(1) - kpont(1), vpont(0) - kpont(0))
        ' Atan2 returns values in (−π, π], so negative results are shifted by 2π: (0,0)→(0,−1)
        ' gives −π/2, which becomes 3π/2.
        If a < 0 Then : a = 2 * Math.PI + a : End If
        vonalszogfromtwopoints = a
    End Function
End Class
