Imports System.IO
Imports GcadVbaLib

''' <summary>J6: "SHAPE IMPORT Szolgáltató" (UCuzem) styles the polylines of each operator.</summary>
Public Class OperatorTests
    ''' <summary>
    ''' The path begins with "/c:", so on this system it names the folder "c:" under the root; the
    ''' palette's own message shows "c:/SERISHAPE/...", which the current directory "/" resolves to
    ''' the same file.
    ''' </summary>
    Private Const Template = "/c:/SERISHAPE/Üzemeltető.txt"

    ''' <summary>Polylines with operator metadata, as the import writes it, on two layers.</summary>
    Private Shared Function Pipes(drawing As GcadDocument) As GcadLWPolyline()
        ' DASHED is added so that it can be chosen and assigned; a linetype the drawing lacks is
        ' not applied.
        drawing.Linetypes.Add("DASHED")
        Dim importer As New UCfeliratok
        ' Each spec is "layer|operator"; the repeated VE1_a entry checks that equal pairs give one
        ' row, and the operator "x" is expected to give no row.
        Return {"VE1_a|Vízmű Zrt", "VE1_a|Vízmű Zrt", "VE1_b|Gázmű", "VE1_b|Vízmű Zrt", "VE1_b|x"}.Select(
            Function(spec)
                Dim pipe = drawing.ModelSpace.AddLightWeightPolyline(New Double() {0, 0, 10, 0})
                pipe.Layer = spec.Split("|"c)(0)
                importer.ObjSetXData(pipe, "EKOZMU_META", "üzemeltető neve;" & spec.Split("|"c)(1) & ";")
                Return pipe
            End Function).ToArray()
    End Function

    Private Shared Function Rows(palette As UCuzem) As String()
        ' A row is its cells joined with ";": checked flag, operator, layer, linetype and colour.
        Return palette.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(
            Function(r) String.Join(";", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)))).ToArray()
    End Function

    <Fact>
    Public Sub ListsTheOperatorsOfThePickedPolylinesAndStylesTheCheckedRows()
        Dim drawing = NewDrawing()
        Dim pipe = Pipes(drawing)
        Dim palette As UCuzem = Nothing

        Run(Sub()
                palette = ShowPalette(Of UCuzem)("SHAPE IMPORT Szolgáltató")
                palette.Button2.PerformClick()
            End Sub, "ALL")
        Assert.Equal({"True;Gázmű;VE1_b;ByLayer;ByLayer", "True;Vízmű Zrt;VE1_a;ByLayer;ByLayer", "True;Vízmű Zrt;VE1_b;ByLayer;ByLayer"}, Rows(palette))

        Run(Sub()
                palette.DataGridView1.ClearSelection()
                ' Only row 0 is selected, so Button5 writes the CheckBox1, TextBox1 and ComboBox2
                ' values to that row alone, giving "DASHED;1".
                palette.DataGridView1.Rows(0).Cells(1).Selected = True
                palette.CheckBox1.Checked = True
                palette.TextBox1.Text = "1"
                palette.ComboBox2.SelectedItem = "DASHED"
                palette.Button5.PerformClick()
                ' Row 2 is unchecked, so its "255,0,0" colour is never applied to the VE1_b
                ' polylines of Vízmű Zrt.
                palette.DataGridView1.Rows(2).Cells(0).Value = False
                palette.DataGridView1.Rows(2).Cells(4).Value = "255,0,0"
                ' A colour that is no number changes nothing.
                palette.DataGridView1.Rows(1).Cells(4).Value = ""
                ' Button1 styles each polyline whose operator and layer match a checked row; only
                ' pipe(2), VE1_b of Gázmű, matches the edited row, and the rest keep ByLayer and
                ' colour index 256.
                palette.Button1.PerformClick()
            End Sub)

        Assert.Equal({"Vonaltípus, szín módosítva !!!", "Objektumok módosítva !!!" & vbCrLf & "Kérem regenerálja a rajzot !!!"}, Messages)
        Assert.Equal("True;Gázmű;VE1_b;DASHED;1", Rows(palette)(0))
        Assert.Equal({"DASHED", 1}, {pipe(2).Linetype, pipe(2).TrueColor.ColorIndex})
        Assert.All({pipe(0), pipe(1), pipe(3), pipe(4)}, Sub(p) Assert.Equal({"ByLayer", 256}, {p.Linetype, p.TrueColor.ColorIndex}))
        ' After the styling, a single regen is sent to the drawing.
        Assert.Equal({"_REGEN" & vbCr}, drawing.SentCommands)
    End Sub

    <Fact>
    Public Sub TheTemplateIsMergedIntoItsFileAndLoadedOntoANewList()
        Dim drawing = NewDrawing()
        Pipes(drawing)
        Directory.CreateDirectory(Path.GetDirectoryName(Template))
        ' The template has one line for a listed pair and one for a pair the drawing lacks.
        File.WriteAllLines(Template, {"True;Vízmű Zrt;VE1_a;Continuous;3", "True;Más;VE9;ByLayer;2"})

        Run(Sub()
                Dim palette = ShowPalette(Of UCuzem)("SHAPE IMPORT Szolgáltató")
                palette.Button2.PerformClick()
                palette.DataGridView1.Rows(1).Cells(3).Value = "DASHED"
                palette.DataGridView1.Rows(1).Cells(0).Value = False
                ' Button3 merges into the file: the line for a listed pair is replaced by the
                ' edited row, the unlisted VE9 line is kept, and the new pairs are appended.
                palette.Button3.PerformClick()
            End Sub, "ALL")
        Assert.Equal({"False;Vízmű Zrt;VE1_a;DASHED;ByLayer", "True;Más;VE9;ByLayer;2", "True;Gázmű;VE1_b;ByLayer;ByLayer",
                      "True;Vízmű Zrt;VE1_b;ByLayer;ByLayer"}, File.ReadAllLines(Template))

        ' The new template gives Gázmű a linetype and an RGB colour, and gives the VE1_b row of
        ' Vízmű Zrt a linetype the drawing lacks.
        File.WriteAllLines(Template, {"True;Gázmű;VE1_b;DASHED;1,2,3", "False;Vízmű Zrt;VE1_b;NINCS;5"})
        Dim loaded As UCuzem = Nothing
        Run(Sub()
                loaded = ShowPalette(Of UCuzem)("SHAPE IMPORT Szolgáltató")
                loaded.Button2.PerformClick()
                ' Button4 fills the list built by Button2 from the file; template lines for pairs
                ' that are not listed add no rows.
                loaded.Button4.PerformClick()
            End Sub, "ALL")
        Assert.Equal({"Adatok betöltve :c:/SERISHAPE/Üzemeltető.txt"}, Messages)
        ' A linetype the drawing lacks is not taken over; the colour is.
        Assert.Equal({"True;Gázmű;VE1_b;DASHED;1,2,3", "True;Vízmű Zrt;VE1_a;ByLayer;ByLayer", "False;Vízmű Zrt;VE1_b;ByLayer;5"}, Rows(loaded))
    End Sub

    <Fact>
    Public Sub LoadingOntoAnEmptyListAsksForPolylinesFirst()
        NewDrawing()

        ' Button4 is clicked before any polylines have been listed.
        Run(Sub() ShowPalette(Of UCuzem)("SHAPE IMPORT Szolgáltató").Button4.PerformClick())

        Assert.Equal("Kérem első lépésben válasszon vonalláncokat, után lehet a listára, a mentett adatokat rátölteni !!!", Messages.First())
    End Sub
End Class
