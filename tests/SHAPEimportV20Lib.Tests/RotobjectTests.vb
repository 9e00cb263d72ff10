Imports GcadVbaLib

''' <summary>J9: rotobject's public calls, driven from standard input as a user would.</summary>
Public Class RotobjectTests
    ''' <summary>
    ''' Radians per degree, for comparing rotations, which are stored in radians.
    ''' </summary>
    Private Const Degree = Math.PI / 180

    Private Shared Function Point(x As Double, y As Double) As Double()
        Return New Double() {x, y, 0}
    End Function

    <Fact>
    Public Sub TrrTurnsTextsAndBlocksToThePickedLinesFoldedDirection()
        Dim drawing = NewDrawing()
        drawing.Blocks.Add(Point(0, 0), "AKNA")
        ' The line runs from (10,10) to (0,0), a direction of 225°; the objects are expected to
        ' turn to 45°, half a turn less, so that they read upright.
        Dim direction = drawing.ModelSpace.AddLine(Point(10, 10), Point(0, 0))
        Dim text = drawing.ModelSpace.AddText("A", Point(3, 3), 1)
        Dim block = drawing.ModelSpace.InsertBlock(Point(5, 0), "AKNA", 1, 1, 1, 0)

        ' The first answer picks the direction object by handle; the second picks the objects to
        ' turn, as space-separated handles.
        Run(Sub() Call New rotobject().trr(), direction.Handle, text.Handle & " " & block.Handle)

        Assert.Equal(45 * Degree, text.Rotation, 9)
        Assert.Equal(45 * Degree, block.Rotation, 9)
    End Sub

    <Fact>
    Public Sub AlongAPolylineEachTextTakesTheSegmentNearestToIt()
        Dim drawing = NewDrawing()
        ' The route has one segment along x and one up along y from (10,0).
        Dim route = drawing.ModelSpace.AddLightWeightPolyline(New Double() {0, 0, 10, 0, 10, 10})
        Dim first = drawing.ModelSpace.AddText("A", Point(3, 0.5), 1)
        Dim second = drawing.ModelSpace.AddText("B", Point(9.5, 3), 1)

        Run(Sub() Call New rotobject().trr(), route.Handle, first.Handle & " " & second.Handle)

        ' The text at (3,0.5) lies nearest the first segment and gets 0; the text at (9.5,3) lies
        ' nearest the second and gets 90°.
        Assert.Equal(0, first.Rotation, 9)
        Assert.Equal(90 * Degree, second.Rotation, 9)
        ' Model space still holds just the three objects in their order, so no helper object is
        ' left behind.
        Assert.Equal({route, first, second}, drawing.ModelSpace.Cast(Of GcadObject))
    End Sub

    <Fact>
    Public Sub PickingOtherThanOneObjectAsksAgainAndNoEndsTheCommand()
        Dim drawing = NewDrawing()
        Dim text = drawing.ModelSpace.AddText("A", Point(3, 3), 1)
        text.Rotation = 1

        ' An empty pick is answered with "Igen" to try again, the next pick takes "ALL", and "Nem"
        ' ends the command; the text must keep its rotation of 1 radian.
        Run(Sub() Call New rotobject().trr(), "", "Igen", "ALL", "Nem")

        Assert.Equal(1, text.Rotation)
    End Sub

    <Fact>
    Public Sub Trr2TurnsTextsAboutTheirMiddleAndBlocksAboutTheirPoint()
        Dim drawing = NewDrawing()
        drawing.Blocks.Add(Point(0, 0), "AKNA")
        Dim text = drawing.ModelSpace.AddText("AB", Point(0, 0), 1)
        Dim block = drawing.ModelSpace.InsertBlock(Point(5, 5), "AKNA", 1, 1, 1, 10 * Degree)

        ' Texts are turned about their middles and blocks about their insertion points, each by
        ' the 90 given.
        Run(Sub() Call New rotobject().trr2("90"), "ALL")

        ' The stand-in's text box is 1.6 × 1, so its middle is (0.8, 0.5).
        Assert.Equal(90 * Degree, text.Rotation, 9)
        ' Turning the insertion point (0,0) by 90° about the middle (0.8,0.5): the offset
        ' (-0.8,-0.5) becomes (0.5,-0.8), and adding the middle gives (1.3,-0.3).
        Assert.Equal(1.3, text.InsertionPoint(0), 9)
        Assert.Equal(-0.3, text.InsertionPoint(1), 9)
        ' The block keeps its 10° and gains 90°, so the angle is added to the current rotation.
        Assert.Equal(100 * Degree, block.Rotation, 9)
        Assert.Equal(Point(5, 5), block.InsertionPoint)
    End Sub

    <Fact>
    Public Sub TrrKPTurnsTheObjectsByTheTargetLessTheBaseAboutThePickedPoint()
        Dim drawing = NewDrawing()
        ' The target line lies at 30° and the base text at 10°, so the turned text is rotated by
        ' 30 - 10 = 20° about the picked point.
        Dim target = drawing.ModelSpace.AddLine(Point(0, 0), Point(Math.Cos(30 * Degree), Math.Sin(30 * Degree)))
        Dim base = drawing.ModelSpace.AddText("B", Point(0, 5), 1)
        base.Rotation = 10 * Degree
        Dim turned = drawing.ModelSpace.AddText("T", Point(2, 0), 1)

        ' The answers come in prompt order: target, base, objects to turn, then the point to turn
        ' about.
        Run(Sub() Call New rotobject().trrKP(), target.Handle, base.Handle, turned.Handle, "0,0")

        Assert.Equal(20 * Degree, turned.Rotation, 9)
        ' Turning (2,0) by 20° about (0,0) gives (2·cos 20°, 2·sin 20°).
        Assert.Equal(2 * Math.Cos(20 * Degree), turned.InsertionPoint(0), 9)
        Assert.Equal(2 * Math.Sin(20 * Degree), turned.InsertionPoint(1), 9)
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub SzovegnovCopiesTheTextToEachPointRaisedByTheStep()
        Dim drawing = NewDrawing()
        Dim base = drawing.ModelSpace.AddText("12", Point(0, 0), 1)

        ' Each copy is raised from the one before it by the step of 2, so from "12" two points
        ' give "14" and "16"; the empty answer ends the command.
        Run(Sub() Call New rotobject().szovegnov(), base.Handle, "2", "5,5", "6,7", "")

        ' Skip(1) drops the base text, which comes first because model space keeps insertion
        ' order.
        Dim copies = drawing.ModelSpace.OfType(Of GcadText).Skip(1).ToList()
        Assert.Equal({"14", "16"}, copies.Select(Function(t) t.TextString))
        Assert.Equal(Point(6, 7), copies(1).InsertionPoint)
        Assert.Equal("12", base.TextString)
    End Sub

    <Theory>
    <InlineData("A/9", "A/10")>
    <InlineData("K/a", "K/b")>
    <InlineData("05", "06")>
    Public Sub SzovegnovRaisesTheNumberAfterASlashALetterOrAZeroPaddedNumber(text As String, raised As String)
        Dim drawing = NewDrawing()
        Dim base = drawing.ModelSpace.AddText(text, Point(0, 0), 1)

        ' With step 1, the number after a slash goes from 9 to 10, a letter moves on by one, and a
        ' zero-padded number keeps its width, so "05" gives "06".
        Run(Sub() Call New rotobject().szovegnov(), base.Handle, "1", "5,5")

        Assert.Equal(raised, drawing.ModelSpace.OfType(Of GcadText).Last().TextString)
    End Sub
End Class
