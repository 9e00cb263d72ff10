' Loads a web page into an embedded browser, copies a screen region over it into a picture box,
' and inserts that picture, or images downloaded from the page, as a raster image in the active
' CAD drawing. The flow runs from Button1, which loads the page, to Button4, which takes the first
' capture. The arrow buttons then shift the capture by one pixel and retake it, and Button3 saves
' and inserts the result. Every path shares one file path from LabelFOLDER, the X and Y from
' LabelGETP_0 and LabelGETP_1, and the scale from LabelKepszorzo. The two pixel offsets are kept
' in the current user's registry between runs.
Imports Microsoft.Win32

Public Class WebBING
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Button4 becomes the only next step, and it takes the first capture.
        Me.WebBrowserBING.Navigate(Me.LabelLINK.Text)

        Button4.Enabled = True
        Button1.Enabled = False
    End Sub


    ''' <summary>
    ''' Returns the active document of TheApp's application after TheApp.Initialize. Bringing the
    ''' CAD window forward is best effort, and a failure to activate it is ignored so the document
    ''' is still returned.
    ''' </summary>
    Function AcadThisDrawing()

        TheApp.Initialize()

        Dim acaddoc As GcadVbaLib.GcadDocument

        acaddoc = TheApp.Acad.Application.ActiveDocument
        Try
            AppActivate(TheApp.Acad.Application.Caption)
        Catch ex As Exception

        End Try


        Return acaddoc

    End Function


    'Web kép letöltés, helyi fájba, majd raszterkép beszúrás
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        Dim acaddoc As GcadVbaLib.GcadDocument
        Dim pontok(2) As Double
        Dim Rwidth As Double
        Dim pontok3(2) As Double

        acaddoc = AcadThisDrawing()

        Dim RasterObject As GcadVbaLib.GcadRasterImage
        Dim MYCOMMAND As String

        Dim Holvan As Integer

        Dim imgl As HtmlElementCollection


        imgl = Me.WebBrowserBING.Document.Images
        Dim imgurl As String
        Dim elerifajl As String = Me.LabelFOLDER.Text

        Try
            ' Every image on the page is downloaded to the same path, each one overwriting the
            ' previous one, so the file left behind is the page's last image.
            Using client As New System.Net.WebClient
                'Letöltés helyi fájlba
                For Holvan = 0 To imgl.Count - 1
                    imgurl = imgl(Holvan).GetAttribute("src")
                    client.DownloadFile(imgurl, elerifajl)
                Next
            End Using

            Dim offsetX As Double = 0.0
            Dim offsetY As Double = 0.0

            ' Val reads leading numeric text and yields 0 for empty or non-numeric labels.
            pontok(0) = Val(Me.LabelGETP_0.Text)
            pontok(1) = Val(Me.LabelGETP_1.Text)
            Rwidth = Val(Me.LabelKepszorzo.Text)

            ' Subtracting half the scale factor from both coordinates centres a square image on
            ' the given point: X 100, Y 200 and scale 50 give the insertion point 75, 175. Z stays
            ' 0.
            pontok3(0) = pontok(0) + (0 - (Rwidth / 2)) + offsetX
            pontok3(1) = pontok(1) + (0 - (Rwidth / 2)) + offsetY

            acaddoc = AcadThisDrawing()
            'RASZTERKÉP betölttése
            RasterObject = acaddoc.ModelSpace.AddRaster(elerifajl, pontok3, Rwidth, 0)
            ' Draworder with _L picks the last created object, the empty Enter ends the selection,
            ' and _BACK puts the raster behind the other drawing objects.
            MYCOMMAND = "_DRAWORDER" & vbCr & "_L" & vbCr & vbCr & "_BACK" & vbCr

            acaddoc.Application.ActiveDocument.SendCommand(MYCOMMAND)

            MsgBox("Kép letöltve és csatolva !!!")
            Me.Close()
        Catch ex As Exception
            ' Any failure in the download or the insertion lands here, not only network errors.
            MsgBox("Nincs internet kapcsolat vagy a Windows blokkolja a hozzáférést a BING szerverhez !!!")
        End Try


    End Sub

    ''' <summary>
    ''' Stores both capture offsets as one "X;Y" string in the OptionsWEB value, which WebBING_Load
    ''' reads back.
    ''' </summary>
    Private Sub regis_beir()


        Dim SOFTWARE As RegistryKey = Registry.CurrentUser
        Dim MYSTRING As String
        Dim SyteVik As RegistryKey = SOFTWARE.OpenSubKey("SOFTWARE", True)
        ' Creates HKCU\SOFTWARE\SyteVik if it is not there yet, so the reopen below can write to
        ' it.
        SyteVik.CreateSubKey("SyteVik", RegistryKeyPermissionCheck.ReadWriteSubTree)

        SyteVik.Close()

        SyteVik = SOFTWARE.OpenSubKey("SOFTWARE\SyteVik", True)

        MYSTRING = Me.TextBox1.Text.ToString & ";" & Me.TextBox2.Text

        SyteVik.SetValue("OptionsWEB", MYSTRING)
        SyteVik.Close()

    End Sub


    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        Dim acaddoc As GcadVbaLib.GcadDocument
        Dim pontok(2) As Double
        Dim Rwidth As Double
        Dim pontok3(2) As Double

        Dim RasterObject As GcadVbaLib.GcadRasterImage
        Dim MYCOMMAND As String
        Dim RasterfajlPATH As String

        RasterfajlPATH = Me.LabelFOLDER.Text

        acaddoc = AcadThisDrawing()

        ' This runs outside the Try, so a missing picture or an unwritable path raises here before
        ' any insertion is tried.
        Me.PictureBox1.Image.Save(Me.LabelFOLDER.Text)

        Try

            Dim offsetX As Double = 0.0
            Dim offsetY As Double = 0.0

            pontok(0) = Val(Me.LabelGETP_0.Text)
            pontok(1) = Val(Me.LabelGETP_1.Text)
            Rwidth = Val(Me.LabelKepszorzo.Text)

            pontok3(0) = pontok(0) + (0 - (Rwidth / 2)) + offsetX
            pontok3(1) = pontok(1) + (0 - (Rwidth / 2)) + offsetY

            acaddoc = AcadThisDrawing()
            'RASZTERKÉP betölttése
            RasterObject = acaddoc.ModelSpace.AddRaster(RasterfajlPATH, pontok3, Rwidth, 0)
            MYCOMMAND = "_DRAWORDER" & vbCr & "_L" & vbCr & vbCr & "_BACK" & vbCr

            acaddoc.Application.ActiveDocument.SendCommand(MYCOMMAND)

            MsgBox(RasterfajlPATH & " letöltve és csatolva !!!")
        Catch ex As Exception
            MsgBox(RasterfajlPATH & " nem jött létre vagy törölve lett !!!")
        End Try
        ' Runs whether or not the insertion succeeded, so the offsets are saved and the form
        ' closes in both cases.
        regis_beir()
        Me.Close()

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        ' The arrows and Button3 work on the captured picture, so they are enabled together with
        ' the first capture.
        Me.Button3.Enabled = True
        Me.ButtonNYIL_B.Enabled = True
        Me.ButtonNYIL_J.Enabled = True
        Me.ButtonNYIL_F.Enabled = True
        Me.ButtonNYIL_L.Enabled = True

        Dim acaddoc As GcadVbaLib.GcadDocument
        Dim pontok(2) As Double
        Dim pontok3(2) As Double

        Dim RasterfajlPATH As String

        RasterfajlPATH = Me.LabelFOLDER.Text

        acaddoc = AcadThisDrawing()
        ' AcadThisDrawing brought the CAD window to the front; the dialog must be on top for the
        ' screen copy.
        Me.Activate()

        'átviszi a láthatósrészt a képre
        Dim grap As System.Drawing.Graphics
        grap = Me.WebBrowserBING.CreateGraphics()

        Dim size As System.Drawing.Size = Me.PictureBox1.Size
        Dim bm As New System.Drawing.Bitmap(640, 640)
        Dim gp As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bm)
        ' The capture origin is the form's screen position plus the browser's position in the
        ' form, shifted by the two offset boxes. With the form at 100,50, the browser at 10,40 and
        ' offsets 8 and 30, the copy starts at screen point 118,120. The copied area has the
        ' picture box's size but is drawn onto a fixed 640 by 640 bitmap, so anything beyond that
        ' is cut off.
        gp.CopyFromScreen(CInt(Me.Location.X + Me.WebBrowserBING.Location.X + Val(Me.TextBox1.Text)),
                          CInt(Me.Location.Y + Me.WebBrowserBING.Location.Y + Val(Me.TextBox2.Text)),
                          0, 0, size)
        gp.Dispose()
        grap.Dispose()

        ' The old image is disposed only after the picture box holds the new one, so the control
        ' never shows a disposed bitmap.
        Dim regikep = Me.PictureBox1.Image
        Me.PictureBox1.Image = bm
        If regikep IsNot Nothing Then regikep.Dispose()

        Me.Button4.Enabled = False

    End Sub

    ''' <summary>
    ''' Repeats Button4's capture without touching button states, so each arrow click refreshes the
    ''' preview with the new offset.
    ''' </summary>
    Private Sub raszterkep_megjelenit()

        Dim acaddoc As GcadVbaLib.GcadDocument
        Dim pontok(2) As Double
        Dim pontok3(2) As Double
        Dim RasterfajlPATH As String

        RasterfajlPATH = Me.LabelFOLDER.Text

        acaddoc = AcadThisDrawing()
        Me.Activate()

        'átviszi a láthatósrészt a képre
        Dim grap As System.Drawing.Graphics
        grap = Me.WebBrowserBING.CreateGraphics()

        Dim size As System.Drawing.Size = Me.PictureBox1.Size
        Dim bm As New System.Drawing.Bitmap(640, 640)
        Dim gp As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bm)
        gp.CopyFromScreen(CInt(Me.Location.X + Me.WebBrowserBING.Location.X + Val(Me.TextBox1.Text)),
                          CInt(Me.Location.Y + Me.WebBrowserBING.Location.Y + Val(Me.TextBox2.Text)),
                          0, 0, size)
        gp.Dispose()
        grap.Dispose()

        Dim regikep = Me.PictureBox1.Image
        Me.PictureBox1.Image = bm
        If regikep IsNot Nothing Then regikep.Dispose()


    End Sub

    Private Sub ButtonNYIL_B_Click(sender As Object, e As EventArgs) Handles ButtonNYIL_B.Click
        ' The offset grows from zero up; the decreasing arrows stop at zero.
        If Me.TextBox1.Text >= 0 Then
            Me.TextBox1.Text = Val(Me.TextBox1.Text) + 1
            raszterkep_megjelenit()
        End If
    End Sub

    Private Sub ButtonNYIL_J_Click(sender As Object, e As EventArgs) Handles ButtonNYIL_J.Click
        ' A value of 1 becomes 0, and later clicks then do nothing.
        If Me.TextBox1.Text > 0 Then
            Me.TextBox1.Text = Val(Me.TextBox1.Text) - 1
            raszterkep_megjelenit()
        End If
    End Sub

    Private Sub ButtonNYIL_F_Click(sender As Object, e As EventArgs) Handles ButtonNYIL_F.Click
        If Me.TextBox2.Text >= 0 Then
            Me.TextBox2.Text = Val(Me.TextBox2.Text) + 1
            raszterkep_megjelenit()
        End If
    End Sub

    Private Sub ButtonNYIL_L_Click(sender As Object, e As EventArgs) Handles ButtonNYIL_L.Click
        If Me.TextBox2.Text > 0 Then
            Me.TextBox2.Text = Val(Me.TextBox2.Text) - 1
            raszterkep_megjelenit()
        End If
    End Sub

    ''' <summary>
    ''' Restores the saved offsets. Any error is swallowed, so a missing key leaves the boxes
    ''' unchanged, and a string without ";" sets only TextBox1.
    ''' </summary>
    Private Sub WebBING_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim SOFTWARE As RegistryKey = Registry.CurrentUser
            Dim SyteVik As RegistryKey = SOFTWARE.OpenSubKey("SOFTWARE\SyteVik", True)

            Dim sName As String
            Dim OPTIONSTRING As String = ""
            Dim MYSPLIT

            ' OPTIONSTRING stays empty unless the OptionsWEB value exists, in which case the boxes
            ' keep their designer values.
            For Each sName In SyteVik.GetValueNames
                If sName = "OptionsWEB" Then OPTIONSTRING = SyteVik.GetValue(sName)
            Next sName

            If OPTIONSTRING <> "" Then
                MYSPLIT = OPTIONSTRING.Split(";")

                Me.TextBox1.Text = MYSPLIT(0).ToString
                Me.TextBox2.Text = MYSPLIT(1).ToString
            End If
            SyteVik.Close()
        Catch ex As Exception


        End Try

    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        ' Opens the help page with the shell's default handler for the link.
        Diagnostics.Process.Start("https://maptools.example/help/video/BingMapHelp.html")

    End Sub
End Class
