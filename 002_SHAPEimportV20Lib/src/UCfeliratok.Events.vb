' Imports the user control's event handlers: importing shapefiles from a chosen folder,
' recolouring the drawing's layers, and saving and restoring the control's settings in the current
' user's registry. The import button runs shapeImportIndit. It lists the folder's files, derives a
' layer code such as "VE3" from each shapefile path and passes the path and a matching ".csv" name
' to ReadShapeEkozmu. If CheckBox7 is ticked, it then assigns stepped RGB colours to drawing
' layers by their two-letter prefix. Load reads back the "Options" and "folder" values that
' Button1 and registrybeir write under the same subkey, so the field order of the "Options" string
' must stay identical in both places.
Imports Microsoft.Win32
Imports System.IO
Imports GD = gmdb.Module1
Partial Public Class UCfeliratok
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Runs the whole import in one pass. The recolouring runs even if the folder dialog is
    ''' cancelled, and the final message box is always shown.
    ''' </summary>
    Sub shapeImportIndit()
        Dim oDoc As GcadVbaLib.GcadDocument = AcadThisDrawing()

        Dim valtozo As String = ""
        ' The "I" flag is the only switch for the layer recolouring further down.
        If CheckBox7.Checked Then valtozo = "I"

        Dim shapeVENEV As String
        Dim SHAPEfelirat As String
        Dim metadat

        Dim Filename As FileInfo

        Dim Layers(5) As String
        Layers(0) = "VE"
        Layers(1) = "VI"
        Layers(2) = "SZ"
        Layers(3) = "EL"
        Layers(4) = "TH"
        Layers(5) = "HI"

        Dim db As Integer

        ' layers nevek feltöltése
        Dim LAYERK(500) As String
        ' Builds the 120 layer codes in order VE1..VE20, VI1..VI20, SZ1..SZ20, EL1..EL20,
        ' TH1..TH20, HI1..HI20; slots 120 to 500 stay Nothing and are never searched.
        db = 0
        For a As Integer = 0 To 5
            For b As Integer = 1 To 20
                LAYERK(db) = Layers(a) & b.ToString
                db += 1
            Next
        Next
        ' After the loops db is 120; decrementing makes it 119, the last filled index, because the
        ' searches below use it as an inclusive upper bound.
        db -= 1

        Dim fDialog As FolderBrowserDialog = New FolderBrowserDialog()

        fDialog.RootFolder = Environment.SpecialFolder.MyComputer
        fDialog.ShowNewFolderButton = True

        ' Starts the dialog at the last used folder, which Load restores from the registry value
        ' "folder".
        If TextBox19.Text <> "" Then fDialog.SelectedPath = TextBox19.Text

        If fDialog.ShowDialog = Windows.Forms.DialogResult.OK Then

            Dim Root As New DirectoryInfo(fDialog.SelectedPath + "/")
            ' Remembers the chosen folder so the next Load and dialog start from it.
            registrybeir(fDialog.SelectedPath, "folder")
            TextBox19.Text = fDialog.SelectedPath

            Dim folderinfo As FileInfo() = Root.GetFiles
            For Each Filename In folderinfo
                ' Picks files whose name ends in "SHP" in any letter case; the check is on the
                ' last three characters only, not on a dotted extension.
                If Microsoft.VisualBasic.Right(Filename.ToString, 3).ToUpper = "SHP" Then

                    ' "METADATA" is the fallback when no layer code is found, giving
                    ' "METADATA.csv".
                    SHAPEfelirat = "METADATA"
                    shapeVENEV = Filename.FullName.ToString
                    metadat = shapeVENEV.ToUpper.Split("_")

                    ' First pass: exact match of each underscore-separated piece of the
                    ' upper-cased full path, so folder names take part too; a later match
                    ' overwrites an earlier one. Example: C:\DATA\TERV_VE3_X.SHP splits into
                    ' "C:\DATA\TERV", "VE3", "X.SHP" and yields VE3.
                    For i As Integer = 0 To metadat.length - 1
                        For j = 0 To db

                            If metadat(i) = LAYERK(j) Then
                                SHAPEfelirat = LAYERK(j)
                            End If
                        Next
                    Next

                    ' Second pass, only when no exact piece matched, for example in
                    ' ...\TERV_VE3.SHP, where the piece is "VE3.SHP". It uses substring search,
                    ' and the highest matching index wins: a path containing "VE12" contains both
                    ' VE1 and VE12, and VE12 comes later, so it is kept.
                    If SHAPEfelirat = "METADATA" Then
                        For j = 0 To db
                            If shapeVENEV.ToUpper.Contains(LAYERK(j)) Then
                                SHAPEfelirat = LAYERK(j)
                            End If
                        Next
                    End If


                    ' Update repaints the label immediately, so the current code is visible while
                    ' the loop keeps the UI thread busy.
                    Label20.Text = SHAPEfelirat
                    Label20.Update()
                    SHAPEfelirat = SHAPEfelirat & ".csv"


                    ' Receives the full shapefile path and the derived name, e.g. "VE3.csv".
                    ReadShapeEkozmu(shapeVENEV, SHAPEfelirat)


                End If
            Next
        End If


        If Microsoft.VisualBasic.Mid(valtozo.ToUpper, 1, 1) = "I" Then
            ' Each column is one layer group. Row 0 holds the two-letter prefix, rows 1–3 the
            ' starting red, green and blue, and rows 4–6 the amounts added per matching layer.
            Dim layer(6, 5) As String
            layer(0, 0) = "VE"
            layer(1, 0) = "165"
            layer(2, 0) = "42"
            layer(3, 0) = "42"
            layer(4, 0) = "2" ' piros
            layer(5, 0) = "1" '  zöld
            layer(6, 0) = "1" ' kék

            layer(0, 1) = "VI"
            layer(1, 1) = "0"
            layer(2, 1) = "0"
            layer(3, 1) = "255"
            layer(4, 1) = "1" ' piros
            layer(5, 1) = "1" '  zöld
            layer(6, 1) = "0" ' kék

            layer(0, 2) = "SZ"
            layer(1, 2) = "255"
            layer(2, 2) = "255"
            layer(3, 2) = "0"
            layer(4, 2) = "0" ' piros
            layer(5, 2) = "0" '  zöld
            layer(6, 2) = "2" ' kék

            layer(0, 3) = "EL"
            layer(1, 3) = "255"
            layer(2, 3) = "0"
            layer(3, 3) = "0"
            layer(4, 3) = "0" ' piros
            layer(5, 3) = "2" '  zöld
            layer(6, 3) = "2" ' kék

            layer(0, 4) = "HI"
            layer(1, 4) = "0"
            layer(2, 4) = "128"
            layer(3, 4) = "0"
            layer(4, 4) = "0" ' piros
            layer(5, 4) = "-1" '  zöld
            layer(6, 4) = "0" ' kék

            layer(0, 5) = "TH"
            layer(1, 5) = "238"
            layer(2, 5) = "130"
            layer(3, 5) = "238"
            layer(4, 5) = "0" ' piros
            layer(5, 5) = "0" '  zöld
            layer(6, 5) = "1" ' kék

            Dim singleColor As GcadVbaLib.GcadAcCmColor
            Dim redValue As Integer
            Dim greenValue As Integer
            Dim blueValue As Integer

            ' layer.Length is 42 and UBound(layer) gives the first dimension's bound, 6, so foo =
            ' 42 / 7 = 6, the number of group columns.
            Dim foo As Integer = layer.Length / (UBound(layer) + 1)
            For i = 0 To foo - 1
                redValue = Int(layer(1, i))
                greenValue = Int(layer(2, i))
                blueValue = Int(layer(3, i))


                ' Layers are visited in collection order, and each one whose name starts with the
                ' group's prefix gets the current colour before it is stepped. Example for VE
                ' (165,42,42, step +2,+1,+1): the first VE layer becomes 165,42,42, the second
                ' 167,43,43, and so on.
                For j = 0 To oDoc.Layers.Count - 1
                    If Mid(oDoc.Layers.Item(j).Name, 1, 2) = layer(0, i) Then

                        ' TrueColor is read, changed with SetRGB and assigned back, so the layer
                        ' takes the new colour.
                        singleColor = oDoc.Layers.Item(j).TrueColor
                        singleColor.SetRGB(redValue, greenValue, blueValue)
                        oDoc.Layers.Item(j).TrueColor = singleColor

                        redValue += Int(layer(4, i))
                        greenValue += Int(layer(5, i))
                        blueValue += Int(layer(6, i))

                        ' Clamps each channel to 0..255 so long runs of matching layers stop at
                        ' the limit. HI's green step is -1, so its green falls from 128 and stops
                        ' at 0.
                        If redValue > 255 Then redValue = 255
                        If redValue < 0 Then redValue = 0
                        If greenValue > 255 Then greenValue = 255
                        If greenValue < 0 Then greenValue = 0
                        If blueValue > 255 Then blueValue = 255
                        If blueValue < 0 Then blueValue = 0

                    End If
                Next
            Next

        End If
        MsgBox("SHAPEK importálva !!!")

    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        shapeImportIndit()
    End Sub

    ''' <summary>
    ''' Each group checkbox enables or disables its matching panel; CheckBox2–6 repeat this for
    ''' Panel2–6, and Load relies on these handlers when it sets the checkboxes.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            Panel1.Enabled = True
        Else
            Panel1.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Designer-independent defaults are set first, so they remain if the registry read below
    ''' fails.
    ''' </summary>
    Private Sub UCfeliratok_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ComboBox1.SelectedIndex = 2
        ComboBox2.SelectedIndex = 2
        ComboBox3.SelectedIndex = 2
        ComboBox4.SelectedIndex = 3
        ComboBox5.SelectedIndex = 2
        ComboBox6.SelectedIndex = 0
        ComboBox7.SelectedIndex = 2
        CheckBox8.Checked = True
        Try


            'beállítások betöltése
            Dim Key As String
            Dim optionok As String
            Dim valtozo
            Dim Reglocal As RegistryKey = Registry.CurrentUser
            Dim mappa As RegistryKey
            ' If the subkey does not exist yet, mappa is Nothing, the loop throws and the empty
            ' Catch leaves the defaults in place.
            mappa = Reglocal.OpenSubKey("SOFTWARE\SyteVik", True)


            ' beállítások
            optionok = ""
            For Each Key In mappa.GetValueNames()
                If Key = "Options" Then
                    optionok = mappa.GetValue(Key)
                End If
                If Key = "folder" Then
                    TextBox19.Text = mappa.GetValue(Key)
                End If


            Next
            ' Fields 0–29 are six groups of checkbox, three text boxes and combo index; 30 is
            ' ComboBox7, 31 CheckBox7 and 32–36 CheckBox8–12, matching the order written in
            ' Button1_Click_1. A shorter string throws at the first missing index, and the fields
            ' set before it keep their new values.
            If optionok <> "" Then
                valtozo = optionok.Split(";")


                If valtozo(0) = "True" Then
                    CheckBox1.Checked = True
                Else
                    CheckBox1.Checked = False
                End If
                TextBox3.Text = valtozo(1)
                TextBox1.Text = valtozo(2)
                TextBox2.Text = valtozo(3)
                ' Val returns 0 for non-numeric text, so a damaged field selects the first item.
                ComboBox1.SelectedIndex = Int(Val(valtozo(4)))

                If valtozo(5) = "True" Then
                    CheckBox2.Checked = True
                Else
                    CheckBox2.Checked = False
                End If
                TextBox4.Text = valtozo(6)
                TextBox6.Text = valtozo(7)
                TextBox5.Text = valtozo(8)
                ComboBox2.SelectedIndex = Int(Val(valtozo(9)))

                If valtozo(10) = "True" Then
                    CheckBox3.Checked = True
                Else
                    CheckBox3.Checked = False
                End If
                TextBox7.Text = valtozo(11)
                TextBox9.Text = valtozo(12)
                TextBox8.Text = valtozo(13)
                ComboBox3.SelectedIndex = Int(Val(valtozo(14)))

                If valtozo(15) = "True" Then
                    CheckBox4.Checked = True
                Else
                    CheckBox4.Checked = False
                End If
                TextBox10.Text = valtozo(16)
                TextBox12.Text = valtozo(17)
                TextBox11.Text = valtozo(18)
                ComboBox4.SelectedIndex = Int(Val(valtozo(19)))

                If valtozo(20) = "True" Then
                    CheckBox5.Checked = True
                Else
                    CheckBox5.Checked = False
                End If
                TextBox13.Text = valtozo(21)
                TextBox15.Text = valtozo(22)
                TextBox14.Text = valtozo(23)
                ComboBox5.SelectedIndex = Int(Val(valtozo(24)))

                If valtozo(25) = "True" Then
                    CheckBox6.Checked = True
                Else
                    CheckBox6.Checked = False
                End If
                TextBox16.Text = valtozo(26)
                TextBox18.Text = valtozo(27)
                TextBox17.Text = valtozo(28)
                ComboBox6.SelectedIndex = Int(Val(valtozo(29)))
                ComboBox7.SelectedIndex = Int(Val(valtozo(30)))

                If valtozo(31) = "True" Then
                    CheckBox7.Checked = True
                Else
                    CheckBox7.Checked = False
                End If
                If valtozo(32) = "True" Then
                    CheckBox8.Checked = True
                Else
                    CheckBox8.Checked = False
                End If
                If valtozo(33) = "True" Then
                    CheckBox9.Checked = True
                Else
                    CheckBox9.Checked = False
                End If
                ' CheckBox10 is set after CheckBox7; if setting it to True raises CheckedChanged,
                ' its handler clears CheckBox7 again.
                If valtozo(34) = "True" Then
                    CheckBox10.Checked = True
                Else
                    CheckBox10.Checked = False
                End If
                If valtozo(35) = "True" Then
                    CheckBox11.Checked = True
                Else
                    CheckBox11.Checked = False
                End If
                If valtozo(36) = "True" Then
                    CheckBox12.Checked = True
                Else
                    CheckBox12.Checked = False
                End If

            End If
            mappa.Close()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked = True Then
            Panel2.Enabled = True
        Else
            Panel2.Enabled = False
        End If
    End Sub

    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged
        If CheckBox3.Checked = True Then
            Panel3.Enabled = True
        Else
            Panel3.Enabled = False
        End If
    End Sub

    Private Sub CheckBox4_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox4.CheckedChanged
        If CheckBox4.Checked = True Then
            Panel4.Enabled = True
        Else
            Panel4.Enabled = False
        End If
    End Sub

    Private Sub CheckBox5_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox5.CheckedChanged
        If CheckBox5.Checked = True Then
            Panel5.Enabled = True
        Else
            Panel5.Enabled = False
        End If
    End Sub

    Private Sub CheckBox6_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox6.CheckedChanged
        If CheckBox6.Checked = True Then
            Panel6.Enabled = True
        Else
            Panel6.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Stores one string value under the application's subkey of HKCU\SOFTWARE and creates the
    ''' subkey first when it is missing.
    ''' </summary>
    Sub registrybeir(ByVal adat As String, ByVal kulcs As String)


        Dim Reglocal As RegistryKey = Registry.CurrentUser
        Dim mappa As RegistryKey
        mappa = Reglocal.OpenSubKey("SOFTWARE", True)
        ' CreateSubKey opens the key if it already exists, so repeated calls are harmless. The
        ' returned key is not kept, which is why the path is reopened writable below.
        mappa.CreateSubKey("SyteVik", RegistryKeyPermissionCheck.ReadWriteSubTree)
        mappa.Close()
        mappa = Reglocal.OpenSubKey("SOFTWARE\SyteVik", True)
        mappa.SetValue(kulcs, adat)
        mappa.Close()
    End Sub

    ''' <summary>
    ''' Saves all settings as one semicolon-joined "Options" string. The trailing ";" yields one
    ''' extra empty element on Split, which Load ignores.
    ''' </summary>
    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        Dim Reglocal As RegistryKey = Registry.CurrentUser
        Dim mappa As RegistryKey

        Dim valtozo As String


        mappa = Reglocal.OpenSubKey("SOFTWARE", True)
        mappa.CreateSubKey("SyteVik", RegistryKeyPermissionCheck.ReadWriteSubTree)
        mappa.Close()
        mappa = Reglocal.OpenSubKey("SOFTWARE\SyteVik", True)
        ' Text box order per group (3,1,2 / 4,6,5 / 7,9,8 ...) is not numeric and must match the
        ' indices Load reads.
        valtozo = CheckBox1.Checked.ToString & ";" & TextBox3.Text & ";" & TextBox1.Text & ";" & TextBox2.Text & ";" & ComboBox1.SelectedIndex.ToString & ";"
        valtozo = valtozo & CheckBox2.Checked.ToString & ";" & TextBox4.Text & ";" & TextBox6.Text & ";" & TextBox5.Text & ";" & ComboBox2.SelectedIndex.ToString & ";"
        valtozo = valtozo & CheckBox3.Checked.ToString & ";" & TextBox7.Text & ";" & TextBox9.Text & ";" & TextBox8.Text & ";" & ComboBox3.SelectedIndex.ToString & ";"
        valtozo = valtozo & CheckBox4.Checked.ToString & ";" & TextBox10.Text & ";" & TextBox12.Text & ";" & TextBox11.Text & ";" & ComboBox4.SelectedIndex.ToString & ";"
        valtozo = valtozo & CheckBox5.Checked.ToString & ";" & TextBox13.Text & ";" & TextBox15.Text & ";" & TextBox14.Text & ";" & ComboBox5.SelectedIndex.ToString & ";"
        valtozo = valtozo & CheckBox6.Checked.ToString & ";" & TextBox16.Text & ";" & TextBox18.Text & ";" & TextBox17.Text & ";" & ComboBox6.SelectedIndex.ToString & ";"
        valtozo = valtozo & ComboBox7.SelectedIndex.ToString & ";" & CheckBox7.Checked.ToString & ";"
        valtozo = valtozo & CheckBox8.Checked.ToString & ";" & CheckBox9.Checked.ToString & ";" & CheckBox10.Checked.ToString & ";" & CheckBox11.Checked.ToString & ";" & CheckBox12.Checked.ToString & ";"
        mappa.SetValue("Options", valtozo)
        mappa.Close()
        MsgBox("Beállítások elmentve !!!")
    End Sub


    ''' <summary>
    ''' Ticking CheckBox10 turns off CheckBox7, so the layer recolouring is disabled whenever
    ''' CheckBox10 is on.
    ''' </summary>
    Private Sub CheckBox10_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox10.CheckedChanged
        If CheckBox10.Checked Then CheckBox7.Checked = False
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        ' Opens a fixed web address with the system's default handler.
        System.Diagnostics.Process.Start("https://www.youtube.com/watch?v=THXlFofeNDE")
    End Sub
End Class
