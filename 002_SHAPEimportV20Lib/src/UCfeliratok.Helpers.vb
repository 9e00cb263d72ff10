' Drives the active CAD drawing through GcadVbaLib. It reads a semicolon-separated layer table
' into the shared GLOB_LAYERS array and creates layers from it. It also builds named selection
' sets by on-screen pick, crossing polygon or filter, and supplies small geometry helpers for
' angles, polar points, text width and polyline midpoints. Every method that touches the drawing
' gets the document through AcadThisDrawing. Each selection helper first removes any set with the
' same name via SelectionSetdelete, so SelectionSets.Add can create a fresh set under that name.
' Readgloblayer must run before GLOB_LAYERS is read, and layerteszt calls it first for that
' reason.
Imports System.IO
Imports System.Reflection
Imports GcadVbaLib

Partial Public Class UCfeliratok
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Loads layers.csv from the "layers" subfolder beside the assembly into GLOB_LAYERS (columns ×
    ''' rows) and stores the row count in GLOB_LAYERS_hossz.
    ''' </summary>
    Public Sub Readgloblayer()
        Dim utvonal As String = folderpath()
        Dim layerfilename = "layers.csv"

        ' Comparing the Boolean to Nothing is the same as comparing it to False, so this branch
        ' runs when the file is missing.
        If System.IO.File.Exists(utvonal & "layers/" & layerfilename) = Nothing Then
            MsgBox("Hiányzó file : " & layerfilename)
            Exit Sub
        End If
        GLOB_LAYERS = adatokbeolvasaALTCSV(utvonal & "layers/" & layerfilename)
        ' UBound without a dimension gives the first (column) dimension, so Length divided by the
        ' column count is the row count, e.g. 4 columns and 10 rows: 40 / (3 + 1) = 10.
        GLOB_LAYERS_hossz = GLOB_LAYERS.Length / (UBound(GLOB_LAYERS) + 1)
    End Sub
    ''' <summary>
    ''' Creates one layer per table row, using column 0 as the name, column 2 as the linetype and
    ''' column 3 as the ACI color index; column 1 is not used here.
    ''' </summary>
    Public Sub layerteszt()
        Readgloblayer()



        Dim acaddoc As GcadDocument
        acaddoc = AcadThisDrawing()

        Dim layer As GcadLayer
        Dim z As Integer
        For z = 0 To GLOB_LAYERS_hossz - 1
            If GLOB_LAYERS(0, z) <> "" Then
                ' Any failure in a row, such as a non-numeric color or a rejected linetype, shows
                ' that layer's name and the loop continues with the next row.
                Try
                    layer = acaddoc.Layers.Add(GLOB_LAYERS(0, z))
                    Dim col4 As GcadAcCmColor
                    ' The color index is set on the TrueColor object, and the change takes effect
                    ' when the object is assigned back to the layer.
                    col4 = layer.TrueColor
                    col4.ColorIndex = Convert.ToInt32(GLOB_LAYERS(3, z))
                    layer.TrueColor = col4

                    If GLOB_LAYERS(2, z) <> "Continuous" Then
                        layer.Linetype = GLOB_LAYERS(2, z)
                    End If
                Catch ex As Exception
                    MsgBox(GLOB_LAYERS(0, z))
                End Try
            End If

        Next

    End Sub
    ''' <summary>
    ''' Unfiltered on-screen pick into the set "SSSZOVEG11". It returns Nothing if the set could not
    ''' be created, and errors from the pick itself are swallowed.
    ''' </summary>
    Function objektumkivalasztasa()
        Dim acaddoc As GcadDocument = AcadThisDrawing()
        Dim selectionobject As GcadSelectionSet
        Dim FlagsArray(0) As Short
        Dim CodesArray(0) As Object
        acaddoc = AcadThisDrawing()
        selectionobject = Nothing


        Try
            SelectionSetdelete("SSSZOVEG11")
            selectionobject = acaddoc.SelectionSets.Add("SSSZOVEG11")
            acaddoc.Utility.Prompt("Válassza ki a Modell térben az objektumot :")
            selectionobject.SelectOnScreen()
        Catch ex As Exception
        End Try
        Return selectionobject
    End Function
    ''' <summary>
    ''' On-screen pick filtered on DXF group code 0 = "LINE", so only line entities are kept.
    ''' </summary>
    Function vonalkivalasztasa()
        Dim acaddoc As GcadDocument = AcadThisDrawing()
        Dim selectionobject As GcadSelectionSet
        Dim FlagsArray(0) As Short
        Dim CodesArray(0) As Object
        acaddoc = AcadThisDrawing()
        selectionobject = Nothing
        FlagsArray(0) = 0
        CodesArray(0) = "LINE"


        Try
            ' "SSSZOVEG" is also the set name used by altalanos_kivalasztasa and
            ' blockkivalasztasa, so calling any of them deletes a set another one returned
            ' earlier.
            SelectionSetdelete("SSSZOVEG")
            selectionobject = acaddoc.SelectionSets.Add("SSSZOVEG")
            acaddoc.Utility.Prompt("Válassza ki a Modell térben a vonalat :")
            selectionobject.SelectOnScreen(FlagsArray, CodesArray)
        Catch ex As Exception
        End Try
        Return selectionobject
    End Function
    ''' <summary>
    ''' Selects objects of type acadOb that lie inside or cross a square of half-side ktav centred
    ''' on (kpontX, kpontY). There is no Try block here, so errors reach the caller.
    ''' </summary>
    Function ssselectCPkozeppont(acadOb As String, kivhalm As String, kpontX As Double, kpontY As Double, ktav As Double)
        Dim acaddoc As GcadDocument
        Dim selectionobject As GcadSelectionSet
        Dim FlagsArray(0) As Short
        Dim CodesArray(0) As Object
        Dim acadselect As GcSelect
        Dim points(11) As Double
        Dim myScreenSize(2) As Double

        acaddoc = AcadThisDrawing()

        myScreenSize(0) = kpontX
        myScreenSize(1) = kpontY
        myScreenSize(2) = 0

        FlagsArray(0) = 0
        CodesArray(0) = acadOb


        ' The square corners are listed counter-clockwise as x,y,z triples, e.g. centre (10,20)
        ' with ktav 2 gives (8,18), (12,18), (12,22), (8,22).
        acadselect = GcSelect.gcSelectionSetCrossingPolygon
        points(0) = kpontX - ktav
        points(1) = kpontY - ktav
        points(2) = 0
        points(3) = kpontX + ktav
        points(4) = kpontY - ktav
        points(5) = 0
        points(6) = kpontX + ktav
        points(7) = kpontY + ktav
        points(8) = 0
        points(9) = kpontX - ktav
        points(10) = kpontY + ktav
        points(11) = 0
        SelectionSetdelete(kivhalm)
        selectionobject = acaddoc.SelectionSets.Add(kivhalm)
        selectionobject.SelectByPolygon(acadselect, points, FlagsArray, CodesArray)
        Return selectionobject
    End Function

    ''' <summary>
    ''' Uses the first four vertices of the lightweight polyline as the crossing polygon.
    ''' Coordinates is a flat x,y list, so indices 0–7 are those four vertices and the polyline
    ''' needs at least four of them.
    ''' </summary>
    Function ssselectCPpoly(acadOb As String, kivhalm As String, polykiv As GcadLWPolyline)
        Dim acaddoc As GcadDocument
        Dim selectionobject As GcadSelectionSet
        Dim FlagsArray(0) As Short
        Dim CodesArray(0) As Object
        Dim acadselect As GcSelect
        Dim points(11) As Double

        Dim myScreenSize(2) As Double

        acaddoc = AcadThisDrawing()


        FlagsArray(0) = 0
        CodesArray(0) = acadOb


        Dim polykoord = polykiv.Coordinates

        acadselect = GcSelect.gcSelectionSetCrossingPolygon
        myScreenSize(0) = polykoord(0)
        myScreenSize(1) = polykoord(1)
        ' Centres the view on the first vertex with magnification 20 before the polygon selection
        ' runs.
        acaddoc.Application.ZoomCenter(myScreenSize, 20)
        points(0) = polykoord(0) '0,0 poin
        points(1) = polykoord(1)
        points(2) = 0

        points(3) = polykoord(2) 'nn pont(1)
        points(4) = polykoord(3)
        points(5) = 0

        points(6) = polykoord(4) 'nn pont(2)
        points(7) = polykoord(5)
        points(8) = 0

        points(9) = polykoord(6) 'nn pont(3)
        points(10) = polykoord(7)
        points(11) = 0
        SelectionSetdelete(kivhalm)
        selectionobject = acaddoc.SelectionSets.Add(kivhalm)
        selectionobject.SelectByPolygon(acadselect, points, FlagsArray, CodesArray)
        Return selectionobject
    End Function

    ''' <summary>
    ''' objtipus goes into the group 0 filter, so it must be a DXF entity type name such as
    ''' "LWPOLYLINE"; it is also shown in the prompt.
    ''' </summary>
    Function altalanos_kivalasztasa(objtipus As String)
        Dim acaddoc As GcadDocument = AcadThisDrawing()
        Dim selectionobject As GcadSelectionSet
        Dim FlagsArray(0) As Short
        Dim CodesArray(0) As Object
        acaddoc = AcadThisDrawing()
        selectionobject = Nothing
        FlagsArray(0) = 0
        CodesArray(0) = objtipus


        Try
            SelectionSetdelete("SSSZOVEG")
            selectionobject = acaddoc.SelectionSets.Add("SSSZOVEG")
            acaddoc.Utility.Prompt("Válassza ki a Modell térben a következő objektumokat " & objtipus & " :")
            selectionobject.SelectOnScreen(FlagsArray, CodesArray)
        Catch ex As Exception
        End Try

        Return selectionobject
    End Function

    ''' <summary>
    ''' On-screen pick limited to block references (DXF type "INSERT").
    ''' </summary>
    Function blockkivalasztasa()
        Dim acaddoc As GcadDocument = AcadThisDrawing()
        Dim selectionobject As GcadSelectionSet
        Dim FlagsArray(0) As Short
        Dim CodesArray(0) As Object
        acaddoc = AcadThisDrawing()
        selectionobject = Nothing
        FlagsArray(0) = 0
        CodesArray(0) = "INSERT"


        Try
            SelectionSetdelete("SSSZOVEG")
            selectionobject = acaddoc.SelectionSets.Add("SSSZOVEG")
            acaddoc.Utility.Prompt("Válassza ki a Modell térben a blockokat :")
            selectionobject.SelectOnScreen(FlagsArray, CodesArray)
        Catch ex As Exception
        End Try

        Return selectionobject
    End Function
    ''' <summary>
    ''' Selects every reference to block bnameX in the whole drawing without prompting. The group 0
    ''' filter keeps inserts and the group 2 filter keeps the block name; the set is named
    ''' "SSSZOVEGX" so it does not clash with "SSSZOVEG".
    ''' </summary>
    Function blockkivalasztasa2(bnameX As String)
        Dim acaddoc As GcadDocument = AcadThisDrawing()
        Dim selectionobject As GcadSelectionSet
        Dim FlagsArray(1) As Short
        Dim CodesArray(1) As Object
        acaddoc = AcadThisDrawing()
        selectionobject = Nothing
        FlagsArray(0) = 0
        CodesArray(0) = "INSERT"
        FlagsArray(1) = 2
        CodesArray(1) = bnameX
        Dim acadselect As GcSelect

        acadselect = GcSelect.gcSelectionSetAll
        Try
            SelectionSetdelete("SSSZOVEGX")
            selectionobject = acaddoc.SelectionSets.Add("SSSZOVEGX")
            selectionobject.Select(acadselect, , , FlagsArray, CodesArray)
        Catch ex As Exception
        End Try

        Return selectionobject
    End Function
    ''' <summary>
    ''' Initializes TheApp on every call, returns the active document and tries to bring the
    ''' application window forward by its caption. A failed activation is ignored.
    ''' </summary>
    Function AcadThisDrawing()
        TheApp.Initialize()
        Dim thisDrawing As GcadDocument
        thisDrawing = TheApp.Acad.Application.ActiveDocument

        Try
            AppActivate(TheApp.Acad.Application.Caption)
        Catch ex As Exception

        End Try
        Return thisDrawing
    End Function

    ''' <summary>
    ''' Deletes the first selection set whose name matches. If none matches nothing happens, and
    ''' errors are swallowed so callers can always call this before Add.
    ''' </summary>
    Sub SelectionSetdelete(ssname As String)
        Dim acaddoc As GcadDocument
        acaddoc = AcadThisDrawing()
        Dim ssgcad As GcadSelectionSet
        Try
            For Each ssgcad In acaddoc.SelectionSets
                If ssgcad.Name = ssname Then
                    ssgcad.Delete()
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Replaces each comma with a period so decimal text parses with a dot, e.g. "12,5" becomes
    ''' "12.5". Any character added to vesszok would be replaced the same way.
    ''' </summary>
    Function STringVesszo(SzamBe2 As String)
        Dim i As Integer
        Dim W1 As String = ""
        Dim vesszok As String = ","

        For i = 1 To SzamBe2.Length
            If vesszok.Contains(Mid(SzamBe2, i, 1)) = True Then
                W1 = W1 + "."
            Else
                W1 = W1 + Mid(SzamBe2, i, 1)
            End If
        Next
        Return W1
    End Function
    ''' <summary>
    ''' Returns the point at distance tavolsag from (x,y) in direction szog given in radians; the z
    ''' element stays 0. Example: (0,0), 5, π/2 gives about (0,5).
    ''' </summary>
    Function pontvisszafromszogtavolsag(x As Double, y As Double, tavolsag As Double, szog As Double)
        Dim pontvisszaG(2) As Double
        pontvisszaG(0) = x + Math.Cos(szog) * (tavolsag)
        pontvisszaG(1) = y + Math.Sin(szog) * (tavolsag)
        Return pontvisszaG
    End Function

    ''' <summary>
    ''' Atan2 returns a value in (−π, π], and negative results are shifted into [0, 2π), e.g.
    ''' (0,0)→(0,−1) gives −π/2, which becomes 3π/2.
    ''' </summary>
    Function vonalszogfromtwopoints(kpont, vpont)
        Dim szog As Double = Math.Atan2(vpont(1) - kpont(1), vpont(0) - kpont(0))
        If szog < 0 Then
            szog = (2 * Math.PI) + szog
        End If
        Return szog
    End Function
    ''' <summary>
    ''' For each picked line, draws a 5-unit stroke at 45° to the line from its start point, then a
    ''' second 5-unit stroke parallel to the line. It then shows the computed angle next to the
    ''' line's Angle property.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs)
        Dim acaddoc As GcadDocument
        Dim iv(1) As Short
        Dim sv(1) As Object
        Dim uv As String
        Dim adatbetus, adatbezs As String
        Dim vo As GcadSelectionSet
        Dim vosel As GcadLine

        Dim vonalkushossz As Double = 5
        Dim kozeppont(2) As Double
        Dim kozepvonalpontelso
        Dim kozepvonalpontUtolso

        acaddoc = AcadThisDrawing()
        Try
            vo = vonalkivalasztasa()
        Catch ex As Exception
            Exit Sub
        End Try

        For Each vosel In vo
            kozeppont = vosel.StartPoint
            kozepvonalpontelso = pontvisszafromszogtavolsag(kozeppont(0), kozeppont(1), vonalkushossz, vosel.Angle + (Math.PI / 4))
            acaddoc.ModelSpace.AddLine(kozeppont, kozepvonalpontelso)
            kozepvonalpontUtolso = pontvisszafromszogtavolsag(kozepvonalpontelso(0), kozepvonalpontelso(1), vonalkushossz, vosel.Angle)
            acaddoc.ModelSpace.AddLine(kozepvonalpontelso, kozepvonalpontUtolso)

            MsgBox(vonalszogfromtwopoints(vosel.StartPoint, vosel.EndPoint) & "-" & vosel.Angle)
        Next
    End Sub
    ''' <summary>
    ''' Splits XDataValue into five 250-character chunks and stores each one under application name
    ''' XDataType plus its index 0–4, as group 1001 (name) and 1000 (string). For a 600-character
    ''' value, chunks 3 and 4 are empty; text beyond 1250 characters is dropped.
    ''' </summary>
    Sub ObjSetXData(ObjXdata As Object, XDataType As Object, XDataValue As Object)

        Dim i As Integer

        For i = 0 To 4
            Dim sv(1) As Object
            Dim iv(1) As Int16
            Dim xtype As Object
            Dim xval As Object

            xtype = XDataType.ToString & i.ToString
            xval = Mid(XDataValue.ToString, ((i * 250) + 1), 250)
            iv(0) = 1001
            sv(0) = xtype
            iv(1) = 1000
            sv(1) = xval
            ObjXdata.SetXData(iv, sv)
        Next

    End Sub
    ''' <summary>
    ''' Concatenates columns 2 and 3 of every row where both are non-empty as "a;b;", e.g. rows
    ''' ("x","y") and ("","z") give "x;y;". The row count is derived as in Readgloblayer.
    ''' </summary>
    Function xdatamake(ByVal betomb)
        Dim xustring As String = ""
        Dim sor As Integer
        Dim sorx As Integer

        sor = betomb.Length / (UBound(betomb) + 1)

        For sorx = 0 To sor - 1
            If betomb(2, sorx) <> "" Then

                If betomb(3, sorx) <> "" Then

                    xustring = xustring & betomb(2, sorx) & ";" & betomb(3, sorx) & ";"

                End If
            End If
        Next
        Return xustring
    End Function
    ''' <summary>
    ''' Reads an ISO-8859-2 text file into a 2-D array indexed (column, row). The column count is
    ''' fixed by the first line, which is also stored as row 0.
    ''' </summary>
    Function adatokbeolvasaALTCSV(txtpath As String)
        Dim Tombadatok
        Dim reader As StreamReader = New StreamReader(txtpath, System.Text.Encoding.GetEncoding("iso-8859-2"))
        Dim megoszt

        Dim pontvesszoelvalaszt As String = ";"
        Dim i, j As Integer
        Dim jeloszto As String = ";"
        Dim karokszama As Integer = 0
        Dim sortothasznal As String

        '----------------------------
        'elso sor adatok
        sortothasznal = reader.ReadLine
        ' The number of columns is the semicolon count plus one, e.g. "a;b;c;d" has 3 semicolons,
        ' so columns are 0..3.
        For i = 1 To sortothasznal.Length
            If Mid(sortothasznal, i, 1) = pontvesszoelvalaszt Then
                karokszama += 1
            End If
        Next
        '---------------------------
        i = 0
        Try
            Do While sortothasznal IsNot Nothing
                If sortothasznal IsNot Nothing Then
                    If sortothasznal = "" Then
                    Else
                        megoszt = sortothasznal.Split(jeloszto)
                        ' ReDim Preserve can only grow the last dimension, which is why rows are
                        ' the second index.
                        ReDim Preserve Tombadatok(karokszama, i)
                        For j = 0 To karokszama
                            ' A line with fewer fields than the first line throws here. The Catch
                            ' then reports that line and the rows read so far are returned.
                            Tombadatok(j, i) = megoszt(j)
                        Next
                    End If
                End If
                ' Empty lines still advance the row index, so a later non-empty line leaves a row
                ' of unset cells between them.
                i += 1

                sortothasznal = reader.ReadLine

            Loop
            reader.Close()
        Catch ex As Exception
            MsgBox("Hibás bementi file !!!" & sortothasznal)
            reader.Close()
        End Try

        Return Tombadatok
    End Function
    Function folderpath()
        Dim Path As String
        Dim executingAssembly As Assembly = Assembly.GetExecutingAssembly()
        Dim assemblyCodeBase As String = executingAssembly.CodeBase
        Path = Mid(assemblyCodeBase, 9, assemblyCodeBase.LastIndexOf("/") - 7)

        Return Path

    End Function
    ''' <summary>
    ''' Measures text width by adding a temporary text at the origin with height szovegmag and
    ''' reading its bounding box. The text is then deleted, and the maximum x is returned; because
    ''' the insertion point is x = 0, that value is the width.
    ''' </summary>
    Private Function szoveghossza(szovegBE As String, szovegmag As Double)
        Dim hosszM As String = "0"
        Dim acadobjGCADTEXT As GcadText

        Dim insertionPoint(2) As Double
        insertionPoint(2) = 0
        insertionPoint(1) = 0
        insertionPoint(0) = 0
        Dim acaddoc As GcadDocument = AcadThisDrawing()
        acadobjGCADTEXT = acaddoc.ModelSpace.AddText(szovegBE, insertionPoint, szovegmag)
        Dim P1(2), P0(2) As Double
        acadobjGCADTEXT.GetBoundingBox(P0, P1)
        acadobjGCADTEXT.Delete()
        hosszM = P1(0)
        Return hosszM

    End Function
    ''' <summary>
    ''' Finds the point halfway along a flat x,y coordinate list by length. The first loop sums the
    ''' segment lengths; the second walks the segments until the running length reaches half of that
    ''' total.
    ''' </summary>
    Private Function poli_felezo_kovetpont(policooords)
        Dim pont(3) As Double
        Dim i As Integer
        Dim pont1(1) As Double
        Dim pont2(1) As Double
        Dim tav0, maxtav, atav, fele As Double
        Dim kozeppontLetezik As Object = "NEM"
        Dim vonalszoge As Double
        Dim pontszamvissza(2) As Double

        tav0 = 0
        maxtav = 0
        For i = 0 To policooords.length - 3 Step 2
            pont1(0) = policooords(i)
            pont1(1) = policooords(i + 1)
            pont2(0) = policooords(i + 2)
            pont2(1) = policooords(i + 3)
            tav0 = Math.Sqrt((pont1(0) - pont2(0)) * (pont1(0) - pont2(0)) + (pont1(1) - pont2(1)) * (pont1(1) - pont2(1)))
            maxtav += tav0
        Next
        fele = 0
        tav0 = 0
        For i = 0 To policooords.length - 3 Step 2
            If kozeppontLetezik = "NEM" Then
                pont1(0) = policooords(i)
                pont1(1) = policooords(i + 1)
                pont2(0) = policooords(i + 2)
                pont2(1) = policooords(i + 3)
                tav0 = Math.Sqrt((pont1(0) - pont2(0)) * (pont1(0) - pont2(0)) + (pont1(1) - pont2(1)) * (pont1(1) - pont2(1)))
                fele += tav0
                ' When the halfway point falls inside this segment, the code steps back to the
                ' segment start and moves atav along the segment. Example: (0,0),(4,0),(4,6) has
                ' total 10 and half 5; the second segment starts at 4, so atav = 1, giving (4,1).
                If fele >= maxtav / 2 Then
                    fele = fele - tav0
                    atav = maxtav / 2 - fele
                    vonalszoge = vonalszogfromtwopoints(pont1, pont2)
                    pontszamvissza = pontvisszafromszogtavolsag(pont1(0), pont1(1), atav, vonalszoge)
                    pont(0) = pontszamvissza(0)
                    pont(1) = pontszamvissza(1)
                    ' Elements 2–3 hold the end vertex of the segment containing the midpoint. The
                    ' flag set just below stops later segments from overwriting the result; with
                    ' fewer than two vertices all four values stay 0.
                    pont(2) = pont2(0)
                    pont(3) = pont2(1)
                    kozeppontLetezik = "IGEN"
                End If
            End If
        Next
        Return pont

    End Function

End Class
