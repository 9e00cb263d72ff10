''' <summary>
''' The strip-map plotting palette: its button has the host plot the active drawing.
''' </summary>
Public Class UCplot

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        TheApp.Initialize()
        Dim ThisDrawing As GcadVbaLib.GcadDocument = TheApp.Acad.Application.ActiveDocument
        ThisDrawing.SendCommand("_PLOT" & vbCr)
        MsgBox("Nyomtatás elindítva !!!")
    End Sub
End Class
