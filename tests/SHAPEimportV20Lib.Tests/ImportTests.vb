Imports System.IO
Imports GcadVbaLib
Imports Microsoft.Win32
Imports NetTopologySuite.Features
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri

''' <summary>J4: "SHAPE IMPORT" (UCfeliratok) imports a folder of shapefiles with the shipped tables.</summary>
Public Class ImportTests
    ''' <summary>
    ''' One factory builds every geometry written by these tests.
    ''' </summary>
    Private Shared ReadOnly Factory As New GeometryFactory()

    ''' <summary>
    ''' The fields alternate name and value, e.g. Record(g, "ANYAG", "AC", "MERET", "D110") gives
    ''' two attributes; an odd count fails at fields(i + 1).
    ''' </summary>
    Private Shared Function Record(geometry As Geometry, ParamArray fields As Object()) As IFeature
        Dim attributes As New AttributesTable
        For i As Integer = 0 To fields.Length - 1 Step 2
            attributes.Add(CStr(fields(i)), fields(i + 1))
        Next
        Return New Feature(geometry, attributes)
    End Function

    ''' <summary>
    ''' The values are flattened x,y pairs, so Line(0, 0, 100, 0, 100, 50) has three vertices; the
    ''' one line is wrapped in a multi-line so each record has the same geometry type as the
    ''' multi-part lines below.
    ''' </summary>
    Private Shared Function Line(ParamArray xy As Double()) As Geometry
        Dim points As New List(Of Coordinate)
        For i As Integer = 0 To xy.Length - 1 Step 2
            points.Add(New Coordinate(xy(i), xy(i + 1)))
        Next
        Return Factory.CreateMultiLineString({Factory.CreateLineString(points.ToArray())})
    End Function

    ''' <summary>
    ''' A fresh folder per call keeps one test's shapefiles out of another test's import.
    ''' </summary>
    Private Shared Function NewFolder() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "shp" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>Imports the folder as the user does: the folder dialog opens at TextBox19 and is accepted.</summary>
    Private Shared Function Import(folder As String, Optional setUp As Action(Of UCfeliratok) = Nothing) As UCfeliratok
        Dim palette As UCfeliratok = Nothing
        Run(Sub()
                palette = ShowPalette(Of UCfeliratok)("SHAPE IMPORT")
                ' The options are set before the folder is filled in and Button2 is clicked, so
                ' they are in force when the import runs.
                If setUp IsNot Nothing Then setUp(palette)
                palette.TextBox19.Text = folder
                palette.Button2.PerformClick()
            End Sub)
        Return palette
    End Function

    Private Shared Function Entities(Of T)(drawing As GcadDocument) As List(Of T)
        ' OfType keeps the order of model space, and the assertions that compare sequences rely on
        ' that order.
        Return drawing.ModelSpace.OfType(Of T).ToList()
    End Function

    Private Shared Function XData(entity As GcadObject, name As String) As String
        Dim types As Object = Nothing, values As Object = Nothing
        ' Only the application name with "0" appended is read, and its second value is returned as
        ' the text.
        entity.GetXData(name & "0", types, values)
        Return CStr(values(1))
    End Function

    <Fact>
    Public Sub ImportsLinesPolygonsAndPointsWithTheirDataLayersAndLabels()
        Dim drawing = NewDrawing()
        ' Only these two block names are defined, so a point record is expected to become a block
        ' reference only where its type maps to one of them.
        drawing.Blocks.Add(New Double() {0, 0, 0}, "TOLOZAR")
        drawing.Blocks.Add(New Double() {0, 0, 0}, "AKNA")
        Dim folder = NewFolder()
        ' The "_VE1" ending of the file name picks the VE1.csv table; the "VE7.csv" message in a
        ' later test shows the same rule.
        Shapefile.WriteAllFeatures({Record(Line(0, 0, 100, 0, 100, 50), "KEZDOMAG", 101.5, "VEGMAG", 99.25, "HOSSZ", 150.0,
            "ANYAG", "AC", "MERET", "D110", "TULAJ", "Magyar Állam", "UZEMELT", "Vízmű Zrt", "ADATNEV", "ivóvíz")}, Path.Combine(folder, "terkep_VE1.shp"),
            encoding:=Text.Encoding.GetEncoding("ISO-8859-2"))
        ' As another tool writes it: Latin-2 text, no .cpg and no language byte. The others name UTF-8 in their .cpg.
        File.Delete(Path.Combine(folder, "terkep_VE1.cpg"))
        ' The three types are meant to give a defined block (T), a block the drawing lacks (H) and
        ' a type with no table text (X).
        Shapefile.WriteAllFeatures({Record(Factory.CreatePoint(New Coordinate(10, 20)), "TIPUS", "T", "TULAJ", "Állam"),
            Record(Factory.CreatePoint(New Coordinate(30, 40)), "TIPUS", "H", "TULAJ", "Állam"),
            Record(Factory.CreatePoint(New Coordinate(50, 60)), "TIPUS", "X", "TULAJ", "Állam")}, Path.Combine(folder, "terkep_VE2.shp"))
        ' The ring repeats its first point last, so five coordinates make four corners, which is
        ' what the imported closed polyline is expected to keep.
        Dim ring = Factory.CreateLinearRing({New Coordinate(0, 0), New Coordinate(0, 10), New Coordinate(10, 10), New Coordinate(10, 0), New Coordinate(0, 0)})
        Shapefile.WriteAllFeatures({Record(Factory.CreateMultiPolygon({Factory.CreatePolygon(ring)}), "MEGJ", "telek")}, Path.Combine(folder, "terulet.shp"))

        ' CheckBox1 and CheckBox5 are the options under which the labels asserted below are
        ' expected.
        Dim palette = Import(folder, Sub(p)
                                          p.CheckBox1.Checked = True
                                          p.CheckBox5.Checked = True
                                      End Sub)

        ' Only the completion message is shown, so the Latin-2 file without a .cpg caused no error
        ' message.
        Assert.Equal({"SHAPEK importálva !!!"}, Messages)
        Assert.Equal(100, palette.ProgressBar1.Value)
        Dim polylines = Entities(Of GcadLWPolyline)(drawing)
        ' The code "AC" becomes the table's text both in the layer name and in the EKOZMU_T pair,
        ' so this layer only exists if the table lookup worked.
        Dim pipe = polylines.Single(Function(p) p.Layer = "VE1_Ivóvízvezeték_azbesztcement")
        Assert.Equal(New Double() {0, 0, 100, 0, 100, 50}, pipe.Coordinates)
        Assert.Contains("anyag;azbesztcement;", XData(pipe, "EKOZMU_T"))
        ' The number 101.5 is written with a point as decimal separator.
        Assert.Contains("szakasz kezdőmagassága (m);101.5;", XData(pipe, "EKOZMU_T"))
        ' The metadata fields go to EKOZMU_META as "name;value;" pairs in field order, and none of
        ' them is mixed into EKOZMU_T.
        Assert.Equal("tulajdonos neve;Magyar Állam;üzemeltető neve;Vízmű Zrt;adat neve;ivóvíz;", XData(pipe, "EKOZMU_META"))
        ' A file without a table suffix, here terulet.shp, lands on METADATA_Egyéb with its MEGJ
        ' field as the only pair.
        Dim parcel = polylines.Single(Function(p) p.Layer = "METADATA_Egyéb")
        Assert.True(parcel.Closed)
        Assert.Equal(4, parcel.Coordinates.Length \ 2)
        Assert.Equal("megjegyzés;telek;", XData(parcel, "EKOZMU_T"))

        Dim blocks = Entities(Of GcadBlockReference)(drawing)
        ' Of the records T, H and X, T gives TOLOZAR and X gives AKNA, while the value X itself
        ' stays in the layer name because no table text is expected for it.
        Assert.Equal({"TOLOZAR", "AKNA"}, blocks.Select(Function(b) b.Name))
        Assert.Equal({"VE2_Ivóvízszerelvény_tolózár", "VE2_Ivóvízszerelvény_X"}, blocks.Select(Function(b) b.Layer))
        Assert.Equal(New Double() {10, 20, 0}, blocks(0).InsertionPoint)
        Assert.Equal("szerelvény típusa;tolózár;", XData(blocks(0), "EKOZMU_T"))
        Assert.Equal("tulajdonos neve;Állam;", XData(blocks(0), "EKOZMU_META"))
        ' The H record's block is not in the drawing, so it becomes a plain point at the record's
        ' position, on its own layer.
        Dim missingBlock = Assert.Single(Entities(Of GcadPoint)(drawing))
        Assert.Equal(New Double() {30, 40, 0}, missingBlock.Coordinates)
        Assert.Equal("VE2_Ivóvízszerelvény_tűzcsap", missingBlock.Layer)

        Dim texts = Entities(Of GcadText)(drawing)
        Assert.Equal("Magyar Állam", texts.Single(Function(t) t.Layer = "VE1_Ivóvízvezeték_azbesztcement_tulajdonos_felirat").TextString)
        ' HOSSZ 150.0 becomes the label "150.00", with two decimals.
        Assert.Equal("150.00", texts.Single(Function(t) t.Layer = "VE1_Ivóvízvezeték_azbesztcement_hossz_felirat").TextString)
        ' Labels come only from the VE1 line; the points and the polygon get none.
        Assert.All(texts, Sub(t) Assert.StartsWith("VE1_", t.Layer))
    End Sub

    <Fact>
    Public Sub EachPartOfALineIsItsOwnPolylineAndAMatchedBlockStaysInEveryImporter()
        Dim folder = NewFolder()
        ' The two parts do not touch: (5,0) and (9,9) are apart.
        Dim twoParts = Factory.CreateMultiLineString({Factory.CreateLineString({New Coordinate(0, 0), New Coordinate(5, 0)}),
            Factory.CreateLineString({New Coordinate(9, 9), New Coordinate(9, 20)})})
        Shapefile.WriteAllFeatures({Record(twoParts, "ANYAG", "AC")}, Path.Combine(folder, "a_VE1.shp"))
        Shapefile.WriteAllFeatures({Record(Factory.CreatePoint(New Coordinate(10, 20)), "TIPUS", "T", "TULAJ", "Állam")}, Path.Combine(folder, "b_VE2.shp"))
        ' Each part is expected as its own polyline, in record order.
        Dim parts = {New Double() {0, 0, 5, 0}, New Double() {9, 9, 9, 20}}
        ' The SHAPE IMPORT palette, then the public importers of UC2 and UCuzem.
        Dim importers As Action(Of String, String)() = {Nothing,
            Sub(file, table) Call New UC2().ReadShapeEkozmu(file, table), Sub(file, table) Call New UCuzem().ReadShapeEkozmu(file, table)}

        For Each importer In importers
            Dim drawing = NewDrawing()
            ' Every importer gets a new drawing with both blocks, so the results of one cannot
            ' leak into the next.
            drawing.Blocks.Add(New Double() {0, 0, 0}, "TOLOZAR")
            drawing.Blocks.Add(New Double() {0, 0, 0}, "AKNA")
            If importer Is Nothing Then
                Import(folder)
            Else
                Run(Sub()
                        importer(Path.Combine(folder, "a_VE1.shp"), "VE1.csv")
                        importer(Path.Combine(folder, "b_VE2.shp"), "VE2.csv")
                    End Sub)
            End If

            Assert.Equal(parts, Entities(Of GcadLWPolyline)(drawing).Select(Function(p) p.Coordinates))
            ' Although AKNA is defined as well, only the T record's TOLOZAR may be inserted.
            Assert.Equal("TOLOZAR", Assert.Single(Entities(Of GcadBlockReference)(drawing)).Name)
        Next
    End Sub

    <Fact>
    Public Sub LayersCsvRenamesColoursAndDeletesTheImportedLayers()
        Dim drawing = NewDrawing()
        Dim folder = NewFolder()
        Shapefile.WriteAllFeatures({Record(Line(0, 0, 5, 5), "ANYAG", "AC")}, Path.Combine(folder, "a_VE1.shp"))
        ' Both files carry the VE1 suffix, but only the first line is expected to survive the
        ' layers.csv pass.
        Shapefile.WriteAllFeatures({Record(Line(1, 1, 6, 6), "TIPUS", "BO")}, Path.Combine(folder, "b_VE1.shp"))

        Import(folder, Sub(p)
                           p.CheckBox9.Checked = True
                           p.CheckBox10.Checked = True
                       End Sub)

        ' The second line's layer is deleted together with its objects, so exactly one polyline
        ' remains, renamed and given colour index 3.
        Dim pipe = Assert.Single(Entities(Of GcadLWPolyline)(drawing))
        Assert.Equal("VE1_Ivóvíz_AC", pipe.Layer)
        Assert.Equal(3, drawing.Layers.Item("VE1_Ivóvíz_AC").TrueColor.ColorIndex)
    End Sub

    <Fact>
    Public Sub AMissingTableIsReportedAndTheRestOfTheFolderIsImported()
        Dim drawing = NewDrawing()
        Dim folder = NewFolder()
        ' VE7.csv does not exist, so this file is reported and skipped while the import goes on to
        ' b.shp.
        Shapefile.WriteAllFeatures({Record(Line(0, 0, 5, 5), "MEGJ", "a")}, Path.Combine(folder, "a_VE7.shp"))
        Shapefile.WriteAllFeatures({Record(Line(0, 0, 5, 5), "MEGJ", "b")}, Path.Combine(folder, "b.shp"))
        ' These layers exist before the import so that CheckBox7 has a VE layer family to shade.
        drawing.Layers.Add("VE_elso")
        drawing.Layers.Add("VE_masodik")

        Import(folder, Sub(p) p.CheckBox7.Checked = True)

        ' The missing-table message comes before the completion message, so one bad file does not
        ' end the run.
        Assert.Equal({"Hiányzó file : VE7.csv", "SHAPEK importálva !!!"}, Messages)
        Assert.Equal("METADATA_Egyéb", Assert.Single(Entities(Of GcadLWPolyline)(drawing)).Layer)
        ' CheckBox7 shades each layer family: VE starts at 165,42,42 and steps by 2,1,1.
        Dim second = drawing.Layers.Item("VE_masodik").TrueColor
        Assert.Equal({167, 43, 43}, {second.Red, second.Green, second.Blue})
    End Sub

    <Fact>
    Public Sub Button1SavesTheOptionsAndANewPaletteRestoresThem()
        NewDrawing()
        ' The saved options are deleted first, so the palette starts from its defaults.
        Registry.CurrentUser.DeleteSubKeyTree("SOFTWARE\SyteVik", False)
        Run(Sub()
                Dim palette = ShowPalette(Of UCfeliratok)("SHAPE IMPORT")
                ' Panel3 follows CheckBox3: it is disabled until the box is checked.
                Assert.False(palette.Panel3.Enabled)
                palette.CheckBox3.Checked = True
                Assert.True(palette.Panel3.Enabled)
                palette.TextBox7.Text = "2.5"
                palette.ComboBox6.SelectedIndex = 1
                palette.CheckBox7.Checked = True
                palette.CheckBox10.Checked = True
                ' Checking CheckBox10 clears CheckBox7, so the two options are never both on.
                Assert.False(palette.CheckBox7.Checked)
                palette.CheckBox12.Checked = True
                palette.Button1.PerformClick()
            End Sub)
        Assert.Equal({"Beállítások elmentve !!!"}, Messages)
        Dim options = CStr(Registry.CurrentUser.OpenSubKey("SOFTWARE\SyteVik").GetValue("Options"))
        ' The saved string is expected to hold 37 semicolon separators; changing the number of
        ' options changes this count.
        Assert.Equal(37, options.Split(";"c).Length - 1)

        Run(Sub()
                Dim restored = ShowPalette(Of UCfeliratok)("SHAPE IMPORT")
                Assert.True(restored.CheckBox3.Checked)
                Assert.True(restored.Panel3.Enabled)
                Assert.Equal("2.5", restored.TextBox7.Text)
                Assert.Equal(1, restored.ComboBox6.SelectedIndex)
                Assert.True(restored.CheckBox10.Checked)
                Assert.True(restored.CheckBox12.Checked)
                ' The restored options are also expected to leave Panel1 disabled.
                Assert.False(restored.Panel1.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub LayertesztCreatesTheLayersOfLayersCsv()
        Dim drawing = NewDrawing()

        ' layerteszt builds the layers from layers.csv with no shapefile imported and shows no
        ' message.
        Run(Sub() ShowPalette(Of UCfeliratok)("SHAPE IMPORT").layerteszt())

        Assert.Empty(Messages)
        Assert.Equal(5, drawing.Layers.Item("VE2_Ivóvízszerelvény_tolózár").TrueColor.ColorIndex)
        Assert.Equal(8, drawing.Layers.Item("METADATA_Egyéb").TrueColor.ColorIndex)
    End Sub
End Class
