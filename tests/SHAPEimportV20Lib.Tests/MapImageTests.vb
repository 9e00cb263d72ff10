Imports System.IO
Imports GcadVbaLib
Imports Microsoft.Win32

''' <summary>J13: the WebBING dialog, filled as googleimageBING fills it behind the gate; J10: the plot palette.</summary>
Public Class MapImageTests

    Private Shared Function NewDialog(drawing As GcadDocument) As WebBING
        ' The labels are filled as googleimageBING fills them: image path, link, picked point
        ' (easting, northing) and image size in drawing units.
        Dim dialog As New WebBING()
        dialog.LabelFOLDER.Text = Path.GetDirectoryName(drawing.FullName) & "/googleraster_1.png"
        dialog.LabelLINK.Text = "http://127.0.0.1:9/map.png"
        dialog.LabelGETP_0.Text = "650000.5"
        dialog.LabelGETP_1.Text = "240000"
        dialog.LabelKepszorzo.Text = "263"
        ' At the screen's top-left the whole 640x640 capture square lies on the Xvfb screen.
        dialog.StartPosition = FormStartPosition.Manual
        dialog.Location = Point.Empty
        dialog.Show()
        Return dialog
    End Function

    <Fact>
    Public Sub CaptureSaveAndInsertTheMapCentredOnThePointAndKeepTheOffsets()
        Dim drawing = NewDrawing()
        Registry.CurrentUser.DeleteSubKeyTree("SOFTWARE\SyteVik", False)
        Dim dialog As WebBING = Nothing

        Run(Sub()
                dialog = NewDialog(drawing)
                ' Button3 stays disabled until an image has been captured.
                Assert.False(dialog.Button3.Enabled)
                dialog.Button1.PerformClick()
                dialog.Button4.PerformClick()
                ' The arrow buttons move the offsets in TextBox1 and TextBox2, which are saved
                ' once the image is inserted.
                dialog.ButtonNYIL_B.PerformClick()
                dialog.ButtonNYIL_L.PerformClick()
                Assert.NotNull(dialog.PictureBox1.Image)
                dialog.Button3.PerformClick()
            End Sub)

        Assert.Equal({dialog.LabelFOLDER.Text & " letöltve és csatolva !!!"}, Messages)
        Assert.True(dialog.IsDisposed)
        Dim raster = Assert.Single(drawing.ModelSpace.OfType(Of GcadRasterImage))
        Assert.Equal(dialog.LabelFOLDER.Text, raster.ImageFile)
        ' The image is centred on the picked point: half of 263 is 131.5, so the corner is the
        ' point less 131.5 on each axis.
        Assert.Equal(New Double() {650000.5 - 131.5, 240000 - 131.5, 0}, raster.InsertionPoint)
        Assert.Equal(263, raster.ImageWidth)
        ' After the insertion, exactly one command is sent, moving the last object to the back.
        Assert.Equal({"_DRAWORDER" & vbCr & "_L" & vbCr & vbCr & "_BACK" & vbCr}, drawing.SentCommands)
        ' The offsets are stored as Val of both boxes joined with ";", under OptionsWEB.
        Dim offsets = (Val(dialog.TextBox1.Text) & ";" & Val(dialog.TextBox2.Text))
        Assert.Equal(offsets, Registry.CurrentUser.OpenSubKey("SOFTWARE\SyteVik").GetValue("OptionsWEB"))

        Run(Sub()
                Dim reopened = NewDialog(drawing)
                ' A new dialog reads OptionsWEB back into the two boxes.
                Assert.Equal(offsets, reopened.TextBox1.Text & ";" & reopened.TextBox2.Text)
                reopened.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub ThePlotPaletteHasTheHostPlotTheActiveDrawing()
        Dim drawing = NewDrawing()

        ' The plot button only sends _PLOT to the active drawing and reports it.
        Run(Sub() ShowPalette(Of UCplot)("SÁVTÉRKÉP NYOMTATÁS").Button1.PerformClick())

        Assert.Equal({"_PLOT" & vbCr}, drawing.SentCommands)
        Assert.Equal({"Nyomtatás elindítva !!!"}, Messages)
    End Sub
End Class
