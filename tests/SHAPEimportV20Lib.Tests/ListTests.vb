Imports GcadVbaLib

''' <summary>J5: "SHAPE IMPORT lista" (UC2) lists a picked imported object's name-value pairs.</summary>
Public Class ListTests

    Private Shared Function Rows(palette As UC2) As String()
        ' The grid's empty new-row line is left out, and each row becomes "name=value".
        Return palette.DataGridView1.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).
            Select(Function(r) CStr(r.Cells(0).Value & "=" & r.Cells(1).Value)).ToArray()
    End Function

    <Fact>
    Public Sub AdatAndMetaadatListThePickedObjectsPairs()
        Dim drawing = NewDrawing()
        Dim pipe = drawing.ModelSpace.AddLightWeightPolyline(New Double() {0, 0, 10, 0})
        Dim importer As New UCfeliratok
        ' The pairs are written with UCfeliratok's ObjSetXData and read by UC2, so both palettes
        ' must agree on the xdata format.
        importer.ObjSetXData(pipe, "EKOZMU_T", "anyag;PE;méret;D110;")
        importer.ObjSetXData(pipe, "EKOZMU_META", "tulajdonos neve;Állam;")
        Dim palette As UC2 = Nothing

        Run(Sub()
                palette = ShowPalette(Of UC2)("SHAPE IMPORT lista")
                palette.Button1.PerformClick()
            End Sub, pipe.Handle)
        Assert.Equal({"anyag=PE", "méret=D110"}, Rows(palette))

        ' Button2 lists the EKOZMU_META pairs of the same object, replacing the earlier rows.
        Run(Sub() palette.Button2.PerformClick(), pipe.Handle)
        Assert.Equal({"tulajdonos neve=Állam"}, Rows(palette))
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub TheSingleEntryThatUC2WritesIsReadWhenThereAreNoChunks()
        Dim drawing = NewDrawing()
        Dim pipe = drawing.ModelSpace.AddLightWeightPolyline(New Double() {0, 0, 10, 0})
        Dim palette As UC2 = Nothing

        Run(Sub()
                palette = ShowPalette(Of UC2)("SHAPE IMPORT lista")
                ' Here UC2 writes the entry itself, as one entry with no numbered chunks, and
                ' Button1 must still list it.
                palette.ObjSetXData(pipe, "EKOZMU_T", "anyag;AC;")
                palette.Button1.PerformClick()
            End Sub, pipe.Handle)

        Assert.Equal({"anyag=AC"}, Rows(palette))
    End Sub

    <Fact>
    Public Sub NoPickGivesTheMessage()
        NewDrawing()

        ' An empty answer picks nothing, so the only result is the message.
        Run(Sub() ShowPalette(Of UC2)("SHAPE IMPORT lista").Button2.PerformClick(), "")

        Assert.Equal({"Kérem egy importált e-közmű objektumot válasszon !!!"}, Messages)
    End Sub
End Class
