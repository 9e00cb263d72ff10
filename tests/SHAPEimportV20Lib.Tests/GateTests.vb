Imports System.ComponentModel

''' <summary>J2, J3: the commands the host runs before and at the licence gate.</summary>
Public Class GateTests

    ''' <summary>
    ''' The expected code joins, with hyphens, the value of protect.ellenor, the text of the host
    ''' caption before its first hyphen and "V22"; the caption part keeps any trailing space, which
    ''' is why the pattern below expects a space before "-V22".
    ''' </summary>
    Private Shared Function RequestCode() As String
        Return New protect().ellenor().ToString() & "-" & TheApp.Acad.Caption.Split("-")(0) & "-V22"
    End Function

    <Fact>
    Public Sub AGatedCommandOnThisUnlicensedMachineEndsInTheOrderDialog()
        Dim drawing = NewDrawing()
        Dim commands As New inditUC

        Run(Sub() commands.ShowPaletteBCs1())

        ' Run records message boxes in Messages and every other modal form in Dialogs, so a single
        ' entry there of type protectRENDEL means the order dialog was shown, and no other dialog.
        Dim order = Assert.IsType(Of protectRENDEL)(Assert.Single(Dialogs))
        Assert.Equal(RequestCode(), order.Label1.Text)
        Assert.Equal(order.Label1.Text, order.TextBox9.Text)
        Assert.Matches("^.+-GstarCAD 2022 -V22$", order.Label1.Text)
        ' NewDrawing has already closed earlier palettes, so any palette found here would have
        ' been opened by this command.
        Assert.Empty(Application.OpenForms.OfType(Of GrxCAD.Windows.PaletteSet))
        Assert.Equal(1000000, drawing.GetVariable("HPMAXLINES"))
    End Sub

    <Fact>
    Public Sub SpProbaRendelShowsTheSameRequestCode()
        NewDrawing()

        Run(Sub() Call New protect().merendelo())

        Dim order = Assert.IsType(Of protectRENDEL)(Assert.Single(Dialogs))
        Assert.Equal(RequestCode(), order.TextBox9.Text)
    End Sub

    <Fact>
    Public Sub SpShapeHelpShowsTheDrawingNameAndOpensTheShippedHelpPage()
        NewDrawing()
        Dim opened As Exception = Nothing

        Run(Sub()
                Try
                    ' Only a Win32Exception is caught, so any other failure still reaches Run and
                    ' fails the test.
                    Call New googlemaps().geodsugo()
                Catch ex As Win32Exception
                    opened = ex
                End Try
            End Sub)

        ' The one message box shows only the file name that NewDrawing gives every drawing, not
        ' its folder.
        Assert.Equal({"rajz.dwg"}, Messages)
        Dim page = Mid(GetType(googlemaps).Assembly.CodeBase, 9)
        ' Two GetDirectoryName calls step from the assembly file up to the parent of its folder,
        ' where help/index.html is looked for.
        page = IO.Path.GetDirectoryName(IO.Path.GetDirectoryName(page)) & "/help/index.html"
        Assert.True(IO.File.Exists(page), page)
        ' Mono 6.8 cannot shell-open a file, so the browser step itself fails here.
        Assert.NotNull(opened)
    End Sub
End Class
