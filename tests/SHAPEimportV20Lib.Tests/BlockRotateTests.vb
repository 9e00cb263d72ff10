Imports System.Reflection
Imports GcadVbaLib

''' <summary>J8: "E-KÖZMŰ BLOKK FORGATÁS" (UCblockRotate) turns blocks along their pipes and makes 3D polylines.</summary>
Public Class BlockRotateTests
    ''' <summary>
    ''' Degrees to radians; rotations are compared in radians to nine decimals.
    ''' </summary>
    Private Const Degree = Math.PI / 180

    ''' <summary>
    ''' With data given, it goes under EKOZMU_T beside a fixed META. Nothing leaves a bare polyline,
    ''' which still serves as a pipe for turning.
    ''' </summary>
    Private Shared Function Pipe(drawing As GcadDocument, data As String, ParamArray xy As Double()) As GcadLWPolyline
        Dim polyline = drawing.ModelSpace.AddLightWeightPolyline(xy)
        polyline.Layer = "VE1_cso"
        If data IsNot Nothing Then
            Call New UCblockRotate().ObjSetXData(polyline, "EKOZMU_T", data)
            Call New UCblockRotate().ObjSetXData(polyline, "EKOZMU_META", "adat neve;cső;")
        End If
        Return polyline
    End Function

    ''' <summary>
    ''' Defined and inserted at the origin with rotation 0, so every pipe starting there passes
    ''' through it. Only withData gives it the META that makes it turnable.
    ''' </summary>
    Private Shared Function Block(drawing As GcadDocument, name As String, withData As Boolean) As GcadBlockReference
        drawing.Blocks.Add(New Double() {0, 0, 0}, name)
        Dim reference = drawing.ModelSpace.InsertBlock(New Double() {0, 0, 0}, name, 1, 1, 1, 0)
        If withData Then Call New UCblockRotate().ObjSetXData(reference, "EKOZMU_META", "adat neve;akna;")
        Return reference
    End Function

    <Fact>
    Public Sub TurnsThePickedBlocksAlongTheLongestPolylineThroughTheirPointPlusTheAngle()
        Dim drawing = NewDrawing()
        ' Two pipes meet at the origin: one 2 long at 90°, one about 14.1 long at 45°. The longer
        ' wins, so 45° plus the typed 10 gives 55°.
        Pipe(drawing, Nothing, 0, 0, 0, 2)
        Pipe(drawing, Nothing, 0, 0, 10, 10)
        Dim turned = Block(drawing, "AKNA", True)
        Dim withoutData = Block(drawing, "EGYEB", False)

        Run(Sub()
                Dim palette = ShowPalette(Of UCblockRotate)("E-KÖZMŰ BLOKK FORGATÁS")
                palette.TextBox10.Text = "10"
                palette.CheckBox1.Checked = True
                palette.Button1.PerformClick()
            End Sub, turned.Handle & " " & withoutData.Handle)

        Assert.Equal({"A kiválasztott e-közmű blokkok elforgatva !!!"}, Messages)
        Assert.Equal(55 * Degree, turned.Rotation, 9)
        ' EGYEB has no META, so it stays at 0 although picked.
        Assert.Equal(0, withoutData.Rotation)
    End Sub

    <Fact>
    Public Sub WithCheckBox10TheAngleComesFromTheShippedTablePerBlockName()
        Dim drawing = NewDrawing()
        Pipe(drawing, Nothing, 0, 0, -10, 10)
        Dim valve = Block(drawing, "TOLOZAR", True)
        Dim other = Block(drawing, "EGYEB", True)
        ' An empty line between the table's rows is passed over.
        Dim table = New UCblockRotate().folderpath() & "blokk/blokkforgat.txt"
        ' Every CRLF is doubled, and Finally restores the shipped file even if Run throws.
        Dim shipped = IO.File.ReadAllText(table)
        IO.File.WriteAllText(table, shipped.Replace(vbCrLf, vbCrLf & vbCrLf))

        Try
            Run(Sub()
                    Dim palette = ShowPalette(Of UCblockRotate)("E-KÖZMŰ BLOKK FORGATÁS")
                    palette.TextBox10.Text = "10"
                    palette.CheckBox10.Checked = True
                    palette.Button1.PerformClick()
                End Sub, "ALL")
        Finally
            IO.File.WriteAllText(table, shipped)
        End Try

        ' The pipe runs at 135°, folded back to -45° so that blocks never stand upside down.
        Assert.Equal(45 * Degree, valve.Rotation, 9)
        ' With CheckBox10 the typed 10° is added to neither block. TOLOZAR ends 90° past the
        ' folded pipe angle, and EGYEB stays at -45°.
        Assert.Equal(-45 * Degree, other.Rotation, 9)
    End Sub

    <Fact>
    Public Sub Button5MakesA3DPolylineFromTheHeights()
        Dim drawing = NewDrawing()
        drawing.Linetypes.Add("DASHED")
        drawing.Layers.Add("VE1_cso").Linetype = "DASHED"
        ' Heights use decimal commas. The middle vertex, 50 along a 100 long run, gets 10 + 2 ×
        ' 50/100 = 11.
        Dim rising = Pipe(drawing, "szakasz kezdőmagassága (m);10,0;szakasz végmagassága (m);12,0;", 0, 0, 30, 40, 60, 80)
        Dim swapped = Pipe(drawing, "szakasz kezdőmagassága (m);10;szakasz végmagassága (m);12;", 0, 0, 10, 0)
        ' VLANC set to 1 reverses the heights, giving 12 at the first vertex and 10 at the last.
        swapped.SetXData(New Short() {1001, 1000}, New Object() {"VLANC", "1"})
        ' With only an end height, both vertices take 7.
        Dim oneHeight = Pipe(drawing, "szakasz végmagassága (m);7;", 0, 0, 0, 10)
        Dim noHeight = Pipe(drawing, "anyag;PE;", 0, 0, 5, 5)

        Run(Sub()
                Dim palette = ShowPalette(Of UCblockRotate)("E-KÖZMŰ BLOKK FORGATÁS")
                palette.CheckBox2.Checked = True
                palette.CheckBox3.Checked = True
                palette.TextBox2.Text = "_3D"
                palette.Button5.PerformClick()
            End Sub, "ALL")

        Assert.Equal({"3 darab 3D vonallánc létrehozva a magassági adatok alapján !!!"}, Messages)
        Dim made = drawing.ModelSpace.OfType(Of Gcad3DPolyline).ToList()
        ' Results follow the order of their source pipes, each triple holding a vertex and its
        ' height.
        Assert.Equal(New Double() {0, 0, 10, 30, 40, 11, 60, 80, 12}, made(0).Coordinates)
        Assert.Equal(New Double() {0, 0, 12, 10, 0, 10}, made(1).Coordinates)
        Assert.Equal(New Double() {0, 0, 7, 0, 10, 7}, made(2).Coordinates)
        ' The layer is the source layer plus the TextBox2 suffix, and it inherits the source
        ' layer's linetype.
        Assert.All(made, Sub(p) Assert.Equal("VE1_cso_3D", p.Layer))
        Assert.Equal("DASHED", drawing.Layers.Item("VE1_cso_3D").Linetype)
        Dim types As Object = Nothing, values As Object = Nothing
        made(0).GetXData("EKOZMU_META0", types, values)
        Assert.Equal("adat neve;cső;", values(1))
        ' Pipes that had heights are removed; the one without stays.
        Assert.Equal({noHeight}, drawing.ModelSpace.OfType(Of GcadLWPolyline))
    End Sub

    <Fact>
    Public Sub WithoutHeightsNothingIsMade()
        Dim drawing = NewDrawing()
        Pipe(drawing, "anyag;PE;", 0, 0, 5, 5)

        Run(Sub() ShowPalette(Of UCblockRotate)("E-KÖZMŰ BLOKK FORGATÁS").Button5.PerformClick(), "ALL")

        Assert.Equal({"Nincs magassági adat !!!"}, Messages)
        Assert.Empty(drawing.ModelSpace.OfType(Of Gcad3DPolyline))
    End Sub

    <Theory>
    <InlineData("TextBox10", "1.234", "A forgatási szög -+ nem megfelelő értéket tartalmaz !!!")>
    <InlineData("TextBox1", "9a", "A forgatási szög -+ nem megfelelő értéket tartalmaz !!!")>
    <InlineData("TextBox2", "_3.D", "A fólia utótag nem megfelelő értéket tartalmaz !!!")>
    Public Sub LeavingABadValueTurnsTheBoxRedAndGivesTheMessage(box As String, value As String, message As String)
        ' Called only to give the palette a fresh active document.
        NewDrawing()
        Dim colour As Color

        Run(Sub()
                Dim palette = ShowPalette(Of UCblockRotate)("E-KÖZMŰ BLOKK FORGATÁS")
                Dim field = DirectCast(palette.Controls.Find(box, True).Single(), TextBox)
                field.Text = value
                ' Only the first BackColor change is kept, so a later reset cannot hide the red.
                AddHandler field.BackColorChanged, Sub() If colour.IsEmpty Then colour = field.BackColor
                ' OnLeave is protected, so reflection raises Leave without moving focus.
                GetType(Control).GetMethod("OnLeave", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(field, {EventArgs.Empty})
            End Sub)

        Assert.Equal({message}, Messages)
        Assert.Equal(Color.Red, colour)
    End Sub

    <Fact>
    Public Sub Button2AndButton3TurnTextsThroughRotobject()
        Dim drawing = NewDrawing()
        ' A line from the origin to (10,10) gives 45°. The handles are given as two inputs, the
        ' line first, then the text.
        Dim direction = drawing.ModelSpace.AddLine(New Double() {0, 0, 0}, New Double() {10, 10, 0})
        Dim text = drawing.ModelSpace.AddText("A", New Double() {0, 0, 0}, 1)
        Dim palette As UCblockRotate = Nothing

        Run(Sub()
                palette = ShowPalette(Of UCblockRotate)("E-KÖZMŰ BLOKK FORGATÁS")
                palette.Button2.PerformClick()
            End Sub, direction.Handle, text.Handle)
        Assert.Equal(45 * Degree, text.Rotation, 9)

        Run(Sub()
                palette.TextBox1.Text = "90"
                palette.Button3.PerformClick()
            End Sub, text.Handle)
        ' Button3 adds TextBox1's 90° to the text's 45°, giving 135°.
        Assert.Equal(135 * Degree, text.Rotation, 9)
    End Sub
End Class
