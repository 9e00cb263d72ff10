' Converts the records of one shapefile into drawing objects, using a CSV mapping from the csv
' folder, the shared METAADAT.csv and an optional rule table from csv_lt. Each record's fields are
' matched by name against the mapping rows to build label and xdata tables, a layer name and an
' optional per-object linetype. The record is then queued in TEXTKIIR as a polyline, a label or a
' block insert. A second pass creates each distinct layer with its colour and linetype. A third
' pass adds the queued objects to model space and attaches two xdata strings to each, so layers
' always exist before objects are placed on them.
Imports gmap.net
Imports gmap.net.WindowsForms.Markers
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic.FileIO
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Management

Imports System.Security
Imports System.Runtime.CompilerServices

Partial Public Class UCfeliratok
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' shapekonyvtar is passed straight to OpenShape. csvname is looked up both in csv/ and in
    ''' csv_lt/ under folderpath(). If the mapping file or METAADAT.csv is missing, a message box is
    ''' shown and the method returns before anything is drawn.
    ''' </summary>
    Sub ReadShapeEkozmu(shapekonyvtar As String, csvname As String)

        '----------------METAADAT------------------------

        Dim TELJESACADPATH As String
        ' Both CSV results are read as 2-D arrays indexed (column, row); every lookup below relies
        ' on that order.
        Dim csv As Object
        Dim csvmetaadat As Object
        Dim CSVOSSZ As Integer
        Dim METACSVOSSZ As Integer
        Dim ThisDrawing As GcadVbaLib.GcadDocument
        Dim METAADATLAYERNEV As String
        Dim TERULETREVAN As String

        '------------------------------------------------

        Dim TMEZOSZELES(5, 0) As String
        Dim META_TMEZOSZELES(5, 0) As String

        Dim sorszam2 As Integer
        Dim sorszam2metaadat As Integer
        Dim sor As Integer
        Dim i As Integer

        Dim CSV_tag_oszlop As Integer
        Dim CSV_parancsoszlop As Integer
        Dim CSV_leirat_oszlop As Integer
        Dim CSV_ertek_oszlop As Integer
        Dim CSV_XDADAT_BLOKK As Integer

        Dim TMEZOALL As Integer

        Dim Shapekiir As String

        ' Flat x,y list of the current record's vertices, rebuilt for each record.
        Dim TEXT_OSZLOPOK_pont(0) As Double
        Dim vertoda As Integer

        Dim Polytext As GcadVbaLib.GcadLWPolyline
        Dim Blokk As GcadVbaLib.GcadBlockReference

        Dim BLOKKNEV As String
        Dim ATURAPONT(2) As Double

        Dim xadatprint As String
        Dim XADATNEV_T As String
        Dim XADATNEV_VALASZT As String

        Dim alblokknezet As String

        Dim xd365split As Object
        Dim xadatsplit As Object

        Dim SEPARATORS As String
        Dim ss As Integer

        ' Labels that become layer-name suffixes, each prefixed with its two-digit mapping row
        ' index so that sorting restores CSV row order.
        Dim TAGNEV_PARANCS(0) As String
        Dim ATRETESZ As Integer

        Dim lathatve As String

        Dim polydbKONT As Integer
        Dim felirattartomany2 As Integer

        Dim layertabla As GcadVbaLib.GcadLayer
        Dim legautaccolor As GcadVbaLib.GcadAcCmColor

        Dim RED As Integer
        Dim GREEN As Integer
        Dim BLUE As Integer

        Dim colortabla As Object

        Dim BLOKKNETT As String
        Dim VONALTEST As String

        ' One column per queued drawing object; polydb is the number of filled columns.
        Dim TEXTKIIR(9, 0) As Object
        Dim polydb As Integer

        ' Set to IGEN once any visible record is processed while the shape type is SHPPOLYGON, and
        ' never set back, so it decides ring handling for every queued polyline.
        Dim BFOLYOSO As String = "NEM"
        Dim XADATNEVSZELES As String = ""

        polydb = 0
        polydbKONT = 0

        ' Characters replaced by spaces in layer names before they are used.
        SEPARATORS = "<>/\:;?,=" & vbLf

        XADATNEV_T = "EKOZMU_T"
        XADATNEV_VALASZT = "EKOZMU_META"
        BLOKKNEV = "ISMERETLEN"

        xadatprint = ""

        alblokknezet = "NEM"

        'csv import keresese

        CSV_tag_oszlop = 5
        ' Mapping column layout: 3 holds IGEN when the label joins the layer name, 4 is the
        ' command, 5 the shape field name, and from 6 onward come value/label groups.
        CSV_parancsoszlop = 4
        CSV_leirat_oszlop = 6
        CSV_ertek_oszlop = 3

        ' Row 2 of column 2 names the geometry kind; Pont switches to point handling.
        CSV_XDADAT_BLOKK = 2

        ThisDrawing = AcadThisDrawing()

        ' The returned folder is concatenated directly with csv/, so it must end with a path
        ' separator.
        TELJESACADPATH = folderpath()
        ' Called before the record loop, which looks up GLOB_LAYERS and GLOB_LAYERS_hossz.
        Readgloblayer()

        'metaadat lekerse-----------

        If System.IO.File.Exists(TELJESACADPATH + "csv/" + csvname) = True Then

        Else
            MsgBox("Hiányzó file : " + csvname)
            Exit Sub
        End If

        If System.IO.File.Exists(TELJESACADPATH + "csv/METAADAT.csv") = True Then

        Else
            MsgBox("Hiányzó file : METAADAT.csv")
            Exit Sub
        End If

        csv = adatokbeolvasaALTCSV(TELJESACADPATH + "csv/" + csvname)
        ' Length counts all cells and UBound gives the last column index, so this is the row
        ' count; e.g. 12 columns by 30 rows gives 360 / 12 = 30.
        CSVOSSZ = csv.Length / (UBound(csv) + 1)

        csvmetaadat = adatokbeolvasaALTCSV(TELJESACADPATH + "csv/METAADAT.csv")
        METACSVOSSZ = csvmetaadat.Length / (UBound(csvmetaadat) + 1)

        ' Base layer name from row 2, columns 0 and 1; e.g. VI1 and X give VI1_X. Mapping data
        ' rows start at index 2.
        METAADATLAYERNEV = csv(0, 2) & "_" & csv(1, 2)
        ' For these six codes, each polyline also gets a TEXT entry for label placement.
        If csv(0, 2) = "HI1" Then alblokknezet = "IGEN"
        If csv(0, 2) = "VE1" Then alblokknezet = "IGEN"
        If csv(0, 2) = "VI1" Then alblokknezet = "IGEN"
        If csv(0, 2) = "SZ1" Then alblokknezet = "IGEN"
        If csv(0, 2) = "EL1" Then alblokknezet = "IGEN"
        If csv(0, 2) = "TH1" Then alblokknezet = "IGEN"

        TMEZOALL = 2
        ' TMEZOALL is the width of each value group in the mapping rows: value,label for lines and
        ' polygons, value,label,block for points. It also picks POLY or INSERT output below.
        If csv(CSV_XDADAT_BLOKK, 2) = "Pont" Then
            TMEZOALL = 3
        End If

        '------------------------
        ' CSV FILE KITOLTESE
        '-----------------------

        Dim kodtablanezet As String
        Dim kodtabla As Object
        Dim KODTABLAHOSSZ As Integer
        Dim sortankeres As Integer
        Dim oszlopakszama As Integer

        Dim CSVXDATTAG(1, 0) As String

        kodtablanezet = "NINCS"

        Dim MyShape As ArcShapeFileDLL.ShapeFiles
        Dim psor As Integer
        Dim StartNr As Integer
        Dim layer(,) As String
        Dim layersor As Integer
        Dim layernezet As String
        Dim Pointelements As GcadVbaLib.GcadPoint
        Dim xdatasz As String
        Dim XDATASEPARATORS As String

        Try
            ' The rule table is optional. Any read failure leaves NINCS, so no field values are
            ' collected for it and KODTABLAHOSSZ stays 0, which keeps every object's linetype at
            ' BYLAYER.
            kodtabla = adatokbeolvasaALTCSV(TELJESACADPATH + "csv_lt/" + csvname)

            KODTABLAHOSSZ = kodtabla.Length / (UBound(kodtabla) + 1)
            kodtablanezet = "VAN"
        Catch ex As Exception
            kodtablanezet = "NINCS"
        End Try

        '----------------------------
        ' SHAPE... FILE KITOLTES CODE --------------------------
        '-----------------------

        MyShape = New ArcShapeFileDLL.ShapeFiles
        psor = 1
        StartNr = 1

        Dim shapesor As Integer
        Dim sorszam As Integer
        Dim VONALSZELES As String

        With MyShape
            Try
                Try
                    ' If opening with ReadDataOnMove fails, the file is opened again with it off,
                    ' and the flag is switched back on before the record loop.
                    .ReadDataOnMove = True
                    .OpenShape(shapekonyvtar)
                Catch ex As Exception
                    .ReadDataOnMove = False
                    .OpenShape(shapekonyvtar)
                    .ReadDataOnMove = True
                End Try

                ' The shape object always exposes the current record, whose fields and geometry
                ' are read before MoveNext at the end of the iteration.
                For shapesor = StartNr To .RecordCount

                    '------------------------------------
                    sorszam = 0
                    ' Per-record reset: collected rule values, label tables, the layer name, the
                    ' layer suffixes and the block name start empty for every record.
                    ReDim CSVXDATTAG(1, sorszam)

                    psor += 1

                    sorszam2 = 0
                    ReDim TMEZOSZELES(5, sorszam2)
                    sorszam2metaadat = 0
                    ReDim META_TMEZOSZELES(5, sorszam2)

                    TERULETREVAN = METAADATLAYERNEV

                    TAGNEV_PARANCS = New String(0) {}
                    ATRETESZ = 0

                    ' Counts processed records, hidden ones included, for the progress bar.
                    polydbKONT += 1

                    BLOKKNEV = "ISMERETLEN"

                    ' Any exception inside a field aborts that field's remaining mapping rows and
                    ' its METAADAT pass; the next field still runs.
                    For Each ShapeField As ArcShapeFileDLL.ShapeField In MyShape.ShapeFields 'Egy-egy rekord mező értékeit kiírja itt
                        Try
                            'Shapefelirat lekerdezese--------------------------------------------------

                            For sor = 2 To CSVOSSZ - 1
                                If TMEZOALL = 3 Then
                                    ' The first 0000 row supplies a default block name, but only
                                    ' while no name has been chosen yet.
                                    If csv(CSV_leirat_oszlop, sor) = "0000" And BLOKKNEV = "ISMERETLEN" Then BLOKKNEV = csv(CSV_leirat_oszlop + 2, sor)
                                End If

                                Shapekiir = ShapeField.Value.ToString

                                ' The xdata string is later split on semicolons, so a semicolon
                                ' left in a value would create an extra item.
                                Shapekiir = Shapekiir.Replace(";", " ")
                                'LEcserélünk minden pontosvesszőt szóközre, nehogy jelentést változtasson.

                                If ShapeField.FieldName.ToString.ToUpper = csv(CSV_tag_oszlop, sor).ToString.ToUpper Then

                                    'XDATA LEKEREZESE-------------------------------------------
                                    If CheckBox13.Checked Then
                                        ' Field name and value are kept in upper case only when
                                        ' rule matching is on and the table was read; linetype
                                        ' rules compare against these pairs.
                                        If kodtablanezet = "VAN" Then

                                            ReDim Preserve CSVXDATTAG(1, sorszam)
                                            CSVXDATTAG(0, sorszam) = ShapeField.FieldName.ToString.ToUpper
                                            CSVXDATTAG(1, sorszam) = Shapekiir.ToUpper

                                            sorszam += 1
                                        End If
                                    End If

                                    ' Each mapping row matching this field adds one column, so a
                                    ' field named in several rows appears several times.
                                    ReDim Preserve TMEZOSZELES(5, sorszam2)

                                    TMEZOSZELES(0, sorszam2) = csv(CSV_tag_oszlop, sor)
                                    TMEZOSZELES(1, sorszam2) = Shapekiir
                                    TMEZOSZELES(2, sorszam2) = csv(CSV_parancsoszlop, sor)
                                    TMEZOSZELES(3, sorszam2) = Shapekiir

                                    ' The upper bound keeps the last cell of each group inside the
                                    ' row. With columns 0 to 11 and width 2, i runs 6, 8, 10; with
                                    ' width 3 it runs 6, 9. If several groups carry the same
                                    ' value, the last one wins.
                                    For i = CSV_leirat_oszlop To UBound(csv) - (TMEZOALL - 1) Step TMEZOALL
                                        If csv(i, sor) = Shapekiir Then
                                            TMEZOSZELES(3, sorszam2) = csv(i + 1, sor)
                                            If TMEZOALL = 3 Then
                                                TMEZOSZELES(4, sorszam2) = csv(i + 2, sor)
                                                ' A non-empty block column for the matched value
                                                ' overrides the 0000 default.
                                                If csv(i + 2, sor) <> "" Then BLOKKNEV = csv(i + 2, sor)

                                            End If

                                        End If
                                    Next


                                    'XDATA LEKEREZESE-------------------------------------------

                                    If csv(CSV_ertek_oszlop, sor) = "IGEN" Then

                                        ' ReDim Preserve to index ATRETESZ, then fill that index,
                                        ' so the array length always equals ATRETESZ after the
                                        ' increment.
                                        ReDim Preserve TAGNEV_PARANCS(ATRETESZ)

                                        ' Pads the row index to two digits so that string sorting
                                        ' matches numeric order, e.g. row 5 gives prefix 03 and
                                        ' row 14 gives 12.
                                        If sor - 2 < 10 Then
                                            TAGNEV_PARANCS(ATRETESZ) = "0" & (sor - 2).ToString & TMEZOSZELES(3, sorszam2)
                                        Else

                                            TAGNEV_PARANCS(ATRETESZ) = (sor - 2).ToString & TMEZOSZELES(3, sorszam2)

                                        End If

                                        ATRETESZ = ATRETESZ + 1

                                    End If

                                    sorszam2 += 1

                                End If

                            Next

                            ' Same matching against METAADAT.csv, which contributes only xdata and
                            ' labels, never the layer name or block name.
                            For sor = 2 To METACSVOSSZ - 1

                                Shapekiir = ShapeField.Value.ToString

                                Shapekiir = Shapekiir.Replace(";", " ")
                                'LEcserélünk minden pontosvesszőt szóközre, nehogy jelentést változtasson.

                                If ShapeField.FieldName.ToString.ToUpper = csvmetaadat(CSV_tag_oszlop, sor).ToString.ToUpper Then
                                    If CheckBox13.Checked Then
                                        If kodtablanezet = "VAN" Then

                                            ReDim Preserve CSVXDATTAG(1, sorszam)
                                            CSVXDATTAG(0, sorszam) = ShapeField.FieldName.ToString.ToUpper
                                            CSVXDATTAG(1, sorszam) = Shapekiir.ToUpper

                                            sorszam += 1
                                        End If
                                    End If

                                    ReDim Preserve META_TMEZOSZELES(5, sorszam2metaadat)

                                    META_TMEZOSZELES(0, sorszam2metaadat) = csvmetaadat(CSV_tag_oszlop, sor)
                                    META_TMEZOSZELES(1, sorszam2metaadat) = Shapekiir
                                    META_TMEZOSZELES(2, sorszam2metaadat) = csvmetaadat(CSV_parancsoszlop, sor)
                                    META_TMEZOSZELES(3, sorszam2metaadat) = Shapekiir

                                    ' METAADAT rows always use value,label pairs, whatever the
                                    ' shape kind.
                                    For i = CSV_leirat_oszlop To UBound(csvmetaadat) - (2 - 1) Step 2
                                        If csvmetaadat(i, sor) = Shapekiir Then
                                            META_TMEZOSZELES(3, sorszam2metaadat) = csvmetaadat(i + 1, sor)
                                        End If
                                    Next

                                    sorszam2metaadat += 1
                                End If

                            Next
                        Catch ex As Exception

                        End Try

                    Next

                    'VONALTIPUS keresése----------------------------

                    VONALSZELES = "BYLAYER"

                    ' Each rule-table row holds three field/condition pairs in columns 0 to 5 and
                    ' a linetype in column 6. A row applies only when all three pairs score 2
                    ' each, for a total of 6.
                    If CheckBox13.Checked Then

                        Dim oszlopalist As Integer
                        Dim sorszamx As Integer

                        Dim mathneve As String
                        Dim parambe As Object
                        Dim math_value As Double

                        Dim Math_input As Double

                        oszlopalist = 0

                        ' Row 0 of the table is skipped; rules start at row 1.
                        For sortankeres = 1 To KODTABLAHOSSZ - 1
                            oszlopalist = 0
                            oszlopakszama = 0

                            Do
                                ' A dash in the field column counts as a wildcard and gives the
                                ' pair its full 2 points.
                                If kodtabla(oszlopakszama, sortankeres).ToString.ToUpper = "-" Then oszlopalist += 2

                                For sorszamx = 0 To sorszam - 1

                                    ' One point for the field name being present. A second point
                                    ' comes when its value contains the condition text, or when a
                                    ' MATH comparison holds.
                                    If CSVXDATTAG(0, sorszamx).ToString.ToUpper = kodtabla(oszlopakszama, sortankeres).ToString.ToUpper Then
                                        oszlopalist += 1
                                        'XDATA LEKEREZESE-------------------------------------------

                                        If CSVXDATTAG(1, sorszamx).ToString.ToUpper.Contains(kodtabla(oszlopakszama + 1, sortankeres).ToString.ToUpper) Then oszlopalist += 1

                                        ' The condition is written as MATH_op_number. For example,
                                        ' MATH_>=_100 with field value 125 adds a point because
                                        ' 125 >= 100. Val keeps only the leading number of each
                                        ' side after STringVesszo.
                                        If kodtabla(oszlopakszama + 1, sortankeres).ToString.ToUpper.Contains("MATH") Then

                                            mathneve = ""
                                            math_value = 0
                                            Math_input = 0
                                            Math_input = Val(STringVesszo(CSVXDATTAG(1, sorszamx).ToString))

                                            parambe = kodtabla(oszlopakszama + 1, sortankeres).ToString.Split("_")

                                            ' A MATH condition that does not split into exactly
                                            ' three parts adds no point.
                                            If parambe.length = 3 Then
                                                mathneve = parambe(1).ToString
                                                math_value = Val(STringVesszo(parambe(2).ToString))

                                                If mathneve = "<" Then
                                                    If Math_input < math_value Then oszlopalist += 1
                                                End If

                                                If mathneve = ">" Then
                                                    If Math_input > math_value Then oszlopalist += 1
                                                End If

                                                If mathneve = "=" Then
                                                    If Math_input = math_value Then oszlopalist += 1
                                                End If

                                                If mathneve = "<=" Or mathneve = "=<" Then
                                                    If Math_input <= math_value Then oszlopalist += 1
                                                End If

                                                If mathneve = ">=" Or mathneve = "=>" Then
                                                    If Math_input >= math_value Then oszlopalist += 1
                                                End If

                                            End If

                                        End If

                                    End If

                                Next

                                oszlopakszama += 2

                            Loop While oszlopakszama <= 5

                            ' If several rows reach 6, the last one sets the linetype. Example:
                            ' DN,100,-,,-, with DN = 100 scores 2+2+2.
                            If oszlopalist = 6 Then VONALSZELES = kodtabla(6, sortankeres)

                        Next

                    End If

                    ' Sorting puts the suffixes into mapping row order. A record with no IGEN
                    ' fields sorts the single empty slot and adds nothing.
                    Array.Sort(TAGNEV_PARANCS)
                    For sor = 0 To ATRETESZ - 1
                        ' Mid from position 3 removes the two-digit prefix, e.g. 03Cable becomes
                        ' Cable, giving base_Cable.
                        TERULETREVAN = TERULETREVAN + "_" + Mid(TAGNEV_PARANCS(sor), 3, TAGNEV_PARANCS(sor).ToString.Length - 2)
                    Next

                    lathatve = "OK"

                    BLOKKNETT = "7"
                    VONALTEST = "Continuous"

                    ' Hides records whose layer name contains this zone label; they are not
                    ' queued.
                    If CheckBox12.Checked Then
                        If TERULETREVAN.Contains("Biztonsági övezet") Then lathatve = "NEM"
                    End If

                    ' Each GLOB_LAYERS row is read as 0 name, 1 rename or DELETE, 2 linetype, 3
                    ' colour. Names match case-insensitively, and a later matching row overrides
                    ' an earlier one.
                    If CheckBox9.Checked Then

                        For sor = 0 To GLOB_LAYERS_hossz - 1

                            If TERULETREVAN.ToUpper = GLOB_LAYERS(0, sor).ToString.ToUpper Then

                                BLOKKNETT = GLOB_LAYERS(3, sor)
                                VONALTEST = GLOB_LAYERS(2, sor)

                                ' A rename changes TERULETREVAN inside the loop, so later
                                ' GLOB_LAYERS rows are compared with the new name. DELETE hides
                                ' the record instead, and an empty column keeps the name.
                                If GLOB_LAYERS(1, sor) <> "" Then
                                    If GLOB_LAYERS(1, sor) <> "DELETE" Then
                                        TERULETREVAN = GLOB_LAYERS(1, sor)
                                    Else
                                        lathatve = "NEM"
                                    End If
                                End If

                            End If

                        Next
                    Else
                        ' Without CheckBox9, only colour and linetype are taken; names are never
                        ' changed or dropped.
                        For sor = 0 To GLOB_LAYERS_hossz - 1

                            If TERULETREVAN.ToUpper = GLOB_LAYERS(0, sor).ToString.ToUpper Then

                                BLOKKNETT = GLOB_LAYERS(3, sor)
                                VONALTEST = GLOB_LAYERS(2, sor)

                            End If

                        Next

                    End If

                    ' Only visible records get geometry and queue entries; hidden ones still
                    ' advance the progress count.
                    If lathatve = "OK" Then

                        ' Removes the listed characters from the layer name, and a trailing space
                        ' is then dropped once.
                        For ss = 1 To SEPARATORS.Length
                            TERULETREVAN = TERULETREVAN.Replace(Mid(SEPARATORS, ss, 1), " ")
                        Next ss

                        '----------------------------------------------

                        If Mid(TERULETREVAN, TERULETREVAN.Length, 1) = " " Then
                            TERULETREVAN = Mid(TERULETREVAN, 1, TERULETREVAN.Length - 1)
                        End If

                        ' The shape type belongs to the file, so this decides ring reconstruction
                        ' for all of its polylines.
                        If MyShape.ShapeType.ToString.ToUpper = "SHPPOLYGON" Then
                            BFOLYOSO = "IGEN"
                        End If

                        vertoda = 0
                        ' Starts as one element; the first vertex grows it to two. A record with
                        ' no vertices keeps length 1 and is skipped when drawing.
                        TEXT_OSZLOPOK_pont = New Double(0) {}

                        ' All parts go into one flat x,y list. For example, two closed 5-vertex
                        ' rings give 20 doubles. reszkezdet holds where each part starts in it,
                        ' then the list's length.
                        Dim reszkezdet(.Parts.Count) As Integer
                        ' Parts are numbered from 1, and Begins and Ends are inclusive vertex
                        ' indexes into Vertices.
                        For ktr As Integer = 1 To .Parts.Count
                            reszkezdet(ktr - 1) = vertoda
                            Dim rbegins As Integer = .Parts.Item(ktr).Begins
                            Dim rends As Integer = .Parts.Item(ktr).Ends

                            For shz As Integer = rbegins To rends
                                ReDim Preserve TEXT_OSZLOPOK_pont(vertoda + 1)

                                TEXT_OSZLOPOK_pont(vertoda) = .Vertices.Item(shz).X_Cord
                                TEXT_OSZLOPOK_pont(vertoda + 1) = .Vertices.Item(shz).Y_Cord

                                vertoda += 2

                            Next shz

                        Next ktr
                        ' The final entry is the list length, so part k covers entries
                        ' reszkezdet(k) up to reszkezdet(k+1) - 1.
                        reszkezdet(.Parts.Count) = vertoda


                        ' TEXTKIIR slots: 0 kind, 1 vertices or label parts, 2 meta parts or block
                        ' name, 3 label vertices or part starts, 4 layer, 5 field xdata, 6 meta
                        ' xdata, 7 colour, 8 layer linetype, 9 object linetype.
                        If TMEZOALL = 2 Then

                            ' A line or polygon record becomes one POLY entry that carries its
                            ' vertices, part starts, layer, colour, layer linetype and rule
                            ' linetype.
                            ReDim Preserve TEXTKIIR(9, polydb)

                            TEXTKIIR(0, polydb) = "POLY"
                            TEXTKIIR(1, polydb) = TEXT_OSZLOPOK_pont
                            TEXTKIIR(3, polydb) = reszkezdet
                            TEXTKIIR(4, polydb) = TERULETREVAN

                            TEXTKIIR(7, polydb) = BLOKKNETT
                            TEXTKIIR(8, polydb) = VONALTEST

                            TEXTKIIR(9, polydb) = VONALSZELES

                            ' The label table is packed into a semicolon-separated xdata string;
                            ' its pieces become the label texts for the optional TEXT entry.
                            xadatprint = xdatamake(TMEZOSZELES)
                            TEXTKIIR(5, polydb) = xadatprint

                            xadatsplit = xadatprint.Split(";")

                            xadatprint = xdatamake(META_TMEZOSZELES)
                            TEXTKIIR(6, polydb) = xadatprint

                            polydb += 1

                            ' The METAADAT pieces are split the same way; they travel with the
                            ' TEXT entry as its second label set.
                            xd365split = xadatprint.Split(";")

                            ' The TEXT entry reuses the same vertex array as the polyline it
                            ' labels and is queued right after it.
                            If alblokknezet = "IGEN" Then

                                ReDim Preserve TEXTKIIR(9, polydb)

                                TEXTKIIR(0, polydb) = "TEXT"

                                TEXTKIIR(1, polydb) = xadatsplit
                                TEXTKIIR(2, polydb) = xd365split

                                TEXTKIIR(3, polydb) = TEXT_OSZLOPOK_pont

                                TEXTKIIR(4, polydb) = TERULETREVAN

                                TEXTKIIR(7, polydb) = BLOKKNETT

                                polydb += 1

                            End If

                        End If


                        If TMEZOALL = 3 Then

                            Try
                                ' A record without a first vertex throws here, and the catch drops
                                ' the record without queuing anything.
                                ATURAPONT(0) = TEXT_OSZLOPOK_pont(0)
                                ATURAPONT(1) = TEXT_OSZLOPOK_pont(1)
                                ReDim Preserve TEXTKIIR(9, polydb)

                                ' Resized to three values to form the insertion point; a point
                                ' record with one vertex gives x, y, 0.
                                ReDim Preserve TEXT_OSZLOPOK_pont(2)

                                TEXTKIIR(0, polydb) = "INSERT"
                                TEXTKIIR(1, polydb) = TEXT_OSZLOPOK_pont
                                TEXTKIIR(2, polydb) = BLOKKNEV

                                TEXTKIIR(4, polydb) = TERULETREVAN

                                TEXTKIIR(7, polydb) = BLOKKNETT
                                TEXTKIIR(8, polydb) = VONALTEST

                                xadatprint = xdatamake(TMEZOSZELES)
                                TEXTKIIR(5, polydb) = xadatprint

                                xadatprint = xdatamake(META_TMEZOSZELES)
                                TEXTKIIR(6, polydb) = xadatprint

                                polydb += 1

                            Catch ex As Exception

                            End Try

                        End If

                    End If

                    ' Percentage of records read, capped at 100.
                    felirattartomany2 = CInt((polydbKONT / .RecordCount) * 100)
                    If felirattartomany2 > 100 Then felirattartomany2 = 100
                    ProgressBar1.Value = felirattartomany2

                    Try
                        ' A failing MoveNext is swallowed and the For loop continues.
                        MyShape.MoveNext()
                    Catch ex As Exception
                        StartNr = psor + 1

                    End Try

                Next

            Catch ex As Exception

            End Try
        End With

        ' Runs after the record loop, including when an exception has ended it early; entries
        ' queued so far are still drawn.
        MyShape.Dispose()

        '------------------------------------------------
        ' LAYERCSERE , LAYER KITOLTES, XDATA KITOLTES

        'LAYER KITOLTÉS

        layer = New String(2, 0) {}
        ' Row 0 is a placeholder that no real layer uses, so the search below always has a row to
        ' compare; real layers start at 1.
        layersor = 0
        layer(0, 0) = "NINCS"

        ' Collects each distinct layer name once, with the colour and linetype of its first queued
        ' object.
        For sor = 0 To polydb - 1
            layernezet = "IGEN"
            For i = 0 To layersor
                ' Exact string comparison, so names differing only in case become separate rows.
                If layer(0, i) = TEXTKIIR(4, sor) Then layernezet = "NEM"
            Next

            If layernezet = "IGEN" Then
                layersor = layersor + 1
                ReDim Preserve layer(2, layersor)
                layer(0, layersor) = TEXTKIIR(4, sor)
                layer(1, layersor) = TEXTKIIR(7, sor)
                layer(2, layersor) = TEXTKIIR(8, sor)

            End If
        Next

        'megnezem mennyi layer kell
        For sor = 1 To layersor
            'layer letrehoz

            layertabla = ThisDrawing.Layers.Add(layer(0, sor))

            'Szín beállítási részletek--------------------

            If CheckBox10.Checked Then
                ' The colour is a single colour index or an R,G,B triple; a value that does not
                ' parse leaves the layer colour unchanged.
                Try

                    legautaccolor = layertabla.TrueColor

                    BLOKKNETT = layer(1, sor)

                    colortabla = BLOKKNETT.ToString.Split(",")

                    ' E.g. 1 sets index 1, while 255,128,0 takes the RGB branch below; other part
                    ' counts are ignored.
                    If colortabla.length = 1 Then
                        legautaccolor.ColorIndex = Convert.ToInt32(BLOKKNETT)
                        layertabla.TrueColor = legautaccolor
                    End If

                    If colortabla.length = 3 Then

                        RED = Convert.ToInt32(colortabla(0).ToString)
                        GREEN = Convert.ToInt32(colortabla(1).ToString)
                        BLUE = Convert.ToInt32(colortabla(2).ToString)

                        legautaccolor.SetRGB(RED, GREEN, BLUE)
                        layertabla.TrueColor = legautaccolor
                    End If

                Catch ex As Exception

                End Try

            End If
            '-----------------------------
            ' VONALTipus beallitas
            If CheckBox11.Checked Then
                ' Setting a linetype that cannot be applied throws, and the layer keeps its
                ' default.
                Try
                    VONALTEST = layer(2, sor)
                    layertabla.Linetype = VONALTEST
                Catch ex As Exception

                End Try

            End If

        Next

        '---------------------SZÖVEG OBJEKTUMOK LERAKÁSA------------------

        polydbKONT = 0

        ' Unlike the layer-name list, semicolons and commas are kept; the semicolon separates
        ' xdata items.
        XDATASEPARATORS = "<>/\:?=" & vbLf

        For sor = 0 To polydb - 1

            'POLY lerak

            If TEXTKIIR(0, sor) = "POLY" And TEXTKIIR(1, sor).length > 2 Then
                ' Non-polygon files: each part is drawn as its own open polyline. Entries with
                ' fewer than two vertices (length 2 or less) were skipped above.
                If BFOLYOSO = "NEM" Then
                    ' Each part of a line becomes its own polyline.
                    Dim reszkezdet As Integer() = TEXTKIIR(3, sor)
                    ' Example: part starts 0, 10, 20 give two parts of 10 doubles each, copied
                    ' from offsets 0 and 10.
                    For resz As Integer = 0 To reszkezdet.Length - 2
                        Dim reszpontok(reszkezdet(resz + 1) - reszkezdet(resz) - 1) As Double
                        Array.Copy(TEXTKIIR(1, sor), reszkezdet(resz), reszpontok, 0, reszpontok.Length)
                        Polytext = ThisDrawing.ModelSpace.AddLightWeightPolyline(reszpontok)
                        Polytext.Layer = TEXTKIIR(4, sor)
                        If CheckBox13.Checked Then
                            ' The rule linetype applies only when a rule matched; otherwise the
                            ' object follows its layer.
                            If TEXTKIIR(9, sor) <> "BYLAYER" Then
                                Try
                                    Polytext.Linetype = TEXTKIIR(9, sor)
                                Catch ex As Exception

                                End Try
                            End If
                        End If

                        ' The field xdata goes under EKOZMU_T and the METAADAT xdata under
                        ' EKOZMU_META, each with the separator characters removed.
                        xdatasz = TEXTKIIR(5, sor)
                        For ss = 1 To XDATASEPARATORS.Length
                            xdatasz = xdatasz.Replace(Mid(XDATASEPARATORS, ss, 1), "")
                        Next ss
                        ObjSetXData(Polytext, XADATNEV_T, xdatasz)

                        xdatasz = TEXTKIIR(6, sor)
                        For ss = 1 To XDATASEPARATORS.Length
                            xdatasz = xdatasz.Replace(Mid(XDATASEPARATORS, ss, 1), "")
                        Next ss
                        ObjSetXData(Polytext, XADATNEV_VALASZT, xdatasz)
                    Next

                End If

                ' Polygon files ignore the part table. Rings are rebuilt by watching for a vertex
                ' equal to the current ring's first vertex.
                If BFOLYOSO = "IGEN" Then

                    Dim TEXT_OSZLOPOK(0) As Double
                    Dim pperdb As Integer
                    Dim starterkezdoramost As String = "NEM"

                    pperdb = 0
                    'feltettem, h 3-nal nagyobb nodeu-u lehet csak.

                    Dim kn2 As Integer
                    Dim xszoveg As Object = TEXTKIIR(1, sor)

                    Dim x1 As Double = xszoveg(0)
                    Dim y1 As Double = xszoveg(1)

                    ' The loop stops before the last vertex, so a single closed ring drops its
                    ' closing duplicate. For 5 vertices (10 doubles), kn2 runs 0 to 6 and collects
                    ' 4 vertices, which Closed joins back to the start.
                    For kn2 = 0 To xszoveg.length - 4 Step 2

                        ReDim Preserve TEXT_OSZLOPOK(pperdb + 1)

                        TEXT_OSZLOPOK(pperdb) = xszoveg(kn2)
                        TEXT_OSZLOPOK(pperdb + 1) = xszoveg(kn2 + 1)

                        Try

                            If pperdb > 0 Then
                                ' Returning to the start vertex ends the ring; it is drawn if it
                                ' has at least two vertices, and collection then starts again.
                                If xszoveg(kn2) = x1 And xszoveg(kn2 + 1) = y1 Then
                                    'utolso sorban vagyunk

                                    If TEXT_OSZLOPOK.Length > 3 Then

                                        Polytext = ThisDrawing.ModelSpace.AddLightWeightPolyline(TEXT_OSZLOPOK)
                                        Polytext.Layer = TEXTKIIR(4, sor)
                                        Polytext.Closed = True

                                        If CheckBox13.Checked Then
                                            If TEXTKIIR(9, sor) <> "BYLAYER" Then
                                                Try
                                                    Polytext.Linetype = TEXTKIIR(9, sor)
                                                Catch ex As Exception

                                                End Try
                                            End If
                                        End If

                                        xdatasz = TEXTKIIR(5, sor)

                                        For ss = 1 To XDATASEPARATORS.Length
                                            xdatasz = xdatasz.Replace(Mid(XDATASEPARATORS, ss, 1), "")
                                        Next ss
                                        ObjSetXData(Polytext, XADATNEV_T, xdatasz)

                                        xdatasz = TEXTKIIR(6, sor)
                                        For ss = 1 To XDATASEPARATORS.Length
                                            xdatasz = xdatasz.Replace(Mid(XDATASEPARATORS, ss, 1), "")
                                        Next ss
                                        ObjSetXData(Polytext, XADATNEV_VALASZT, xdatasz)
                                    End If

                                    ' pperdb = -2 plus the += 2 below restarts the buffer at
                                    ' offset 0. kn2 is moved past the closing vertex, and past a
                                    ' second copy of it if one follows.
                                    ReDim TEXT_OSZLOPOK(0)

                                    pperdb = -2
                                    kn2 = kn2 + 2

                                    If x1 = xszoveg(kn2) And y1 = xszoveg(kn2 + 1) Then
                                        kn2 = kn2 + 2
                                    End If

                                    ' The new ring's first vertex becomes the reference for
                                    ' detecting its end.
                                    x1 = xszoveg(kn2)
                                    y1 = xszoveg(kn2 + 1)

                                End If

                            End If

                            pperdb += 2
                        Catch ex As Exception

                        End Try

                    Next

                    ' The last ring has no closing vertex in range, so it is drawn here after the
                    ' loop.
                    If TEXT_OSZLOPOK.Length > 3 Then

                        Polytext = ThisDrawing.ModelSpace.AddLightWeightPolyline(TEXT_OSZLOPOK)
                        Polytext.Layer = TEXTKIIR(4, sor)
                        Polytext.Closed = True

                        If CheckBox13.Checked Then
                            If TEXTKIIR(9, sor) <> "BYLAYER" Then
                                Try
                                    Polytext.Linetype = TEXTKIIR(9, sor)
                                Catch ex As Exception

                                End Try
                            End If
                        End If

                        xdatasz = TEXTKIIR(5, sor)

                        For ss = 1 To XDATASEPARATORS.Length
                            xdatasz = xdatasz.Replace(Mid(XDATASEPARATORS, ss, 1), "")
                        Next ss
                        ObjSetXData(Polytext, XADATNEV_T, xdatasz)

                        xdatasz = TEXTKIIR(6, sor)
                        For ss = 1 To XDATASEPARATORS.Length
                            xdatasz = xdatasz.Replace(Mid(XDATASEPARATORS, ss, 1), "")
                        Next ss
                        ObjSetXData(Polytext, XADATNEV_VALASZT, xdatasz)

                    End If

                End If

            End If
            'BLOKK lerak--------------------------------------

            If TEXTKIIR(0, sor) = "INSERT" Then
                Try

                    ' Inserts the named block at the point with scale 1 and rotation 0.
                    Blokk = ThisDrawing.ModelSpace.InsertBlock(TEXTKIIR(1, sor), TEXTKIIR(2, sor), 1, 1, 1, 0)
                    Blokk.Layer = TEXTKIIR(4, sor)

                    xdatasz = TEXTKIIR(5, sor)
                    For ss = 1 To XDATASEPARATORS.Length
                        xdatasz = xdatasz.Replace(Mid(XDATASEPARATORS, ss, 1), "")
                    Next ss
                    ObjSetXData(Blokk, XADATNEV_T, xdatasz)

                    xdatasz = TEXTKIIR(6, sor)
                    For ss = 1 To XDATASEPARATORS.Length
                        xdatasz = xdatasz.Replace(Mid(XDATASEPARATORS, ss, 1), "")
                    Next ss
                    ObjSetXData(Blokk, XADATNEV_VALASZT, xdatasz)

                Catch ex As Exception
                    ' When the insert fails, for example if the block name is unknown to the
                    ' drawing, a plain point is placed on the same layer instead, without xdata.
                    Pointelements = ThisDrawing.ModelSpace.AddPoint(TEXTKIIR(1, sor))
                    Pointelements.Layer = TEXTKIIR(4, sor)

                End Try

            End If

            'TeXT
            If TEXTKIIR(0, sor) = "TEXT" Then
                Try

                    ' Passes the field label pieces, the METAADAT pieces, the polyline vertices,
                    ' the layer and the colour; any failure skips only this label.
                    szoveglerak(TEXTKIIR(1, sor), TEXTKIIR(2, sor), TEXTKIIR(3, sor), TEXTKIIR(4, sor), TEXTKIIR(7, sor))

                Catch ex As Exception

                End Try

            End If

            '--------------------------
            Try

                polydbKONT = polydbKONT + 1
                ' Percentage of queued objects drawn, capped at 100; an error while updating the
                ' bar is ignored.
                felirattartomany2 = CInt((polydbKONT / (polydb - 1)) * 100)
                If felirattartomany2 > 100 Then felirattartomany2 = 100
                ProgressBar1.Value = felirattartomany2

            Catch ex As Exception

            End Try

        Next

    End Sub

End Class
