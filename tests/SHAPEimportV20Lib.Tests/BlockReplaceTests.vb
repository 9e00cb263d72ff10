Imports GcadVbaLib

''' <summary>J7: "E-KÖZMŰ BLOKK CSERE" / "Blokk csere" (UCblockCsereMadat) replaces blocks by a key's value.</summary>
Public Class BlockReplaceTests

    ''' <summary>
    ''' Each block is inserted at an X equal to the number of entities already in model space, so
    ''' successive blocks stand at different points. The scales 2, 3, 1 and rotation 0.5 are what a
    ''' replacement must carry over.
    ''' </summary>
    Private Shared Function Insert(drawing As GcadDocument, name As String, meta As String) As GcadBlockReference
        Dim block = drawing.ModelSpace.InsertBlock(New Double() {drawing.ModelSpace.Cast(Of Object).Count(), 5, 0}, name, 2, 3, 1, 0.5)
        block.Layer = "VE2_" & name
        Dim writer As New UCblockCsereMadat
        writer.ObjSetXData(block, "EKOZMU_META", meta)
        writer.ObjSetXData(block, "EKOZMU_T", "típus;" & name & ";")
        Return block
    End Function

    <Fact>
    Public Sub ListsThePickedBlocksByKeyAndReplacesTheRowsThatNameANewBlock()
        Dim drawing = NewDrawing()
        For Each name In {"AKNA", "TOLOZAR", "TUZCSAP"}
            drawing.Blocks.Add(New Double() {0, 0, 0}, name)
        Next
        ' Two AKNA blocks share one operator value and TOLOZAR has another, so grouping by that
        ' key should give counts 2 and 1.
        Dim first = Insert(drawing, "AKNA", "üzemeltető neve;Vízmű;adat neve;akna;")
        Dim second = Insert(drawing, "AKNA", "üzemeltető neve;Vízmű;adat neve;akna;")
        Dim other = Insert(drawing, "TOLOZAR", "üzemeltető neve;Gázmű;adat neve;zár;")
        Dim palette As UCblockCsereMadat = Nothing

        Run(Sub()
                palette = ShowPalette(Of UCblockCsereMadat)("E-KÖZMŰ BLOKK CSERE")
                ' Keys from the picked blocks' META appear once each, alphabetically. Index 1
                ' picks the operator key.
                Assert.Equal({"adat neve", "üzemeltető neve"}, palette.ComboBox1.Items.Cast(Of String))
                palette.ComboBox1.SelectedIndex = 1
                palette.Button1.PerformClick()
            End Sub, "ALL")
        Dim rows = palette.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value & "|" & r.Cells(1).Value & "|" & r.Cells(2).Value)
        ' Rows follow first appearance, not sort order, since Vízmű precedes Gázmű. Each row
        ' starts with the no-replacement entry.
        Assert.Equal({"Vízmű|2|!NINCS CSERE!", "Gázmű|1|!NINCS CSERE!"}, rows)
        ' The replacement column offers the no-replacement entry, then the drawing's block
        ' definitions in the order they were added.
        Assert.Equal({"!NINCS CSERE!", "AKNA", "TOLOZAR", "TUZCSAP"}, DirectCast(palette.DataGridView1.Columns(2), DataGridViewComboBoxColumn).Items.Cast(Of String))

        Run(Sub()
                palette.DataGridView1.Rows(0).Cells(2).Value = "TUZCSAP"
                palette.Button2.PerformClick()
            End Sub)

        Assert.Equal({"A kijelölt blokkok kicserélve !!!"}, Messages)
        Dim blocks = drawing.ModelSpace.OfType(Of GcadBlockReference).ToList()
        ' The untouched TOLOZAR keeps its place and object. Both AKNA references are removed, and
        ' the new TUZCSAP ones are appended in the old order.
        Assert.Equal({"TOLOZAR", "TUZCSAP", "TUZCSAP"}, blocks.Select(Function(b) b.Name))
        Assert.Same(other, blocks(0))
        For Each pair In {(first, blocks(1)), (second, blocks(2))}
            Dim replaced = pair.Item2
            Assert.Equal(pair.Item1.InsertionPoint, replaced.InsertionPoint)
            Assert.Equal({2.0, 3.0, 1.0, 0.5}, {replaced.XScaleFactor, replaced.YScaleFactor, replaced.ZScaleFactor, replaced.Rotation})
            ' Layer and XData are copied unchanged, so they still name AKNA.
            Assert.Equal("VE2_AKNA", replaced.Layer)
            Assert.Equal("üzemeltető neve;Vízmű;adat neve;akna;", palette.xdvisszaMETA(replaced))
            Assert.Equal("típus;AKNA;", palette.xdvisszaADAT(replaced))
        Next
    End Sub

    <Fact>
    Public Sub ADrawingWithoutKeysGivesTheMessageAndASingleKeyIsListed()
        Dim drawing = NewDrawing()
        drawing.Blocks.Add(New Double() {0, 0, 0}, "AKNA")
        drawing.ModelSpace.InsertBlock(New Double() {0, 0, 0}, "AKNA", 1, 1, 1, 0)

        ' The only block has no XData, so listing finds no key.
        Run(Sub() ShowPalette(Of UCblockCsereMadat)("Blokk csere").Button1.PerformClick(), "ALL")

        Assert.Equal({"Nem tartalmaz e-közmű jelkulcsot a rajz !!!"}, Messages)

        Insert(drawing, "AKNA", "adat neve;akna;")
        Dim palette As UCblockCsereMadat = Nothing
        Run(Sub()
                palette = ShowPalette(Of UCblockCsereMadat)("Blokk csere")
                palette.Button1.PerformClick()
            End Sub, "ALL")

        ' The first Run's message is gone. The lone key is used without setting an index, and the
        ' block without XData, also picked by ALL, is not counted, so the count is "1".
        Assert.Empty(Messages)
        Assert.Equal("akna", palette.DataGridView1.Rows(0).Cells(0).Value)
        Assert.Equal("1", palette.DataGridView1.Rows(0).Cells(1).Value)
    End Sub
End Class
