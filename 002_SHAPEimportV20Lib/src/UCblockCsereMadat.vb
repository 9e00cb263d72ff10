''' <summary>
''' Lets the user replace block references in the active CAD drawing with other block definitions,
''' chosen by a value stored in the blocks' extended data (xdata). On load, the first block
''' reference with META xdata supplies the keys shown in the combo box. Button1 has the user pick
''' blocks on screen, counts the distinct values that follow the chosen key, stores each matching
''' block's handle and value in globHANDszuro, and fills the grid with one row per value plus a
''' column listing block names. Button2 reads that array and the grid choices, inserts the chosen
''' block in place of each old one, copies both xdata groups to it and deletes the old block.
''' Button1 must run before Button2, because Button2 works only from what Button1 left in
''' globHANDszuro and the grid.
''' </summary>
Public Class UCblockCsereMadat


    ''' <summary>
    ''' Returns the active document after initializing TheApp, then tries to bring the CAD window to
    ''' the front by its caption. A failed activation is ignored, so callers still get the document.
    ''' </summary>
    Function AcadThisDrawing()
        TheApp.Initialize()
        AcadThisDrawing = TheApp.Acad.Application.ActiveDocument
        Try
            AppActivate(TheApp.Acad.Application.Caption)
        Catch ex As Exception
        End Try
    End Function


    'blokk kiválasztás
    Dim globHANDszuro(1, 0) As String
    ''' <summary>
    ''' Deletes the first selection set with the given name, if there is one. Callers run it before
    ''' adding a set of that name, so that Add does not meet an existing set. Errors are swallowed.
    ''' </summary>
    Sub SelectionSetdelete(ssname As String)
        Dim acaddoc As GcadVbaLib.GcadDocument
        acaddoc = AcadThisDrawing()
        Dim s As GcadVbaLib.GcadSelectionSet
        Try
            For Each s In acaddoc.SelectionSets
                If s.Name = ssname Then
                    s.Delete()
                    Exit For
                End If
            Next s
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Copies the string character by character and turns each comma into a dot, e.g. "12,5"
    ''' becomes "12.5"; an empty input gives "".
    ''' </summary>
    Function STringVesszo(SzamBe2 As String)
        Dim ValE As String
        Dim Ujszam As String
        ValE = ","
        Ujszam = ""
        For i = 1 To SzamBe2.Length
            If ValE.Contains(Mid(SzamBe2, i, 1)) Then
                Ujszam = Ujszam + "."
            Else
                Ujszam = Ujszam + Mid(SzamBe2, i, 1)
            End If
        Next i
        STringVesszo = Ujszam
    End Function
    ''' <summary>
    ''' Joins the chunked T xdata and then the chunked META xdata into one string. The whole-name
    ''' fallback for META runs only when nothing at all was read before it.
    ''' </summary>
    Public Function xdvisszaminden(blokkBE As GcadVbaLib.GcadBlockReference)
        Dim acaddoc As GcadVbaLib.GcadDocument
        Dim XDt(1) As Short
        Dim xdat(1)
        Dim izgo1 As String
        Dim regnev As String
        Dim xutn As String
        Dim Acell As Object
        Dim x As Integer
        xdvisszaminden = ""
        regnev = "EKOZMU_T"
        acaddoc = AcadThisDrawing()
        izgo1 = ""
        Try
            ' The value is stored in pieces under the names EKOZMU_T0 to EKOZMU_T4, and xdat(1)
            ' holds the string part of each piece. If a read throws, the loop stops and keeps the
            ' pieces already joined.
            For x = 0 To 4
                xutn = regnev + x.ToString
                blokkBE.GetXData(xutn, XDt, xdat)
                izgo1 = izgo1 & xdat(1)
            Next
        Catch ex As Exception
        End Try
        ' When no chunk was found, the value is read from a single xdata entry under the bare
        ' name.
        If izgo1 = "" Then
            Try
                blokkBE.GetXData(regnev, XDt, xdat)
                izgo1 = xdat(1)
            Catch ex As Exception
            End Try
        End If
        '*********************************************************
        regnev = "EKOZMU_META"
        ' The META pieces are appended to whatever T data was already gathered, with no separator
        ' between them.
        Try
            For x = 0 To 4
                xutn = regnev + x.ToString
                blokkBE.GetXData(xutn, XDt, xdat)
                izgo1 = izgo1 & xdat(1)
            Next
        Catch ex As Exception
        End Try
        ' Here izgo1 is still empty only if neither T nor META chunks gave anything.
        If izgo1 = "" Then
            Try
                blokkBE.GetXData(regnev, XDt, xdat)
                izgo1 = xdat(1)
            Catch ex As Exception
            End Try
        End If

        xdvisszaminden = izgo1
    End Function

    ''' <summary>
    ''' Returns only the META value, read from the chunks EKOZMU_META0 to EKOZMU_META4, or from the
    ''' bare name when the chunks give nothing. The result is a ";" separated list of key;value
    ''' pairs, as the callers split it.
    ''' </summary>
    Public Function xdvisszaMETA(blokkBE As GcadVbaLib.GcadBlockReference)
        Dim acaddoc As GcadVbaLib.GcadDocument
        Dim XDt(1) As Short
        Dim xdat(1)
        Dim izgo1 As String
        Dim regnev As String
        Dim xutn As String
        Dim Acell As Object
        Dim x As Integer
        xdvisszaMETA = ""
        acaddoc = AcadThisDrawing()
        izgo1 = ""
        regnev = "EKOZMU_META"
        Try
            For x = 0 To 4
                xutn = regnev + x.ToString
                blokkBE.GetXData(xutn, XDt, xdat)
                izgo1 = izgo1 & xdat(1)
            Next
        Catch ex As Exception
        End Try
        If izgo1 = "" Then
            Try
                blokkBE.GetXData(regnev, XDt, xdat)
                izgo1 = xdat(1)
            Catch ex As Exception
            End Try
        End If

        xdvisszaMETA = izgo1
    End Function
    ''' <summary>
    ''' Returns only the T value, in the same chunk-then-fallback way as xdvisszaMETA.
    ''' </summary>
    Public Function xdvisszaADAT(blokkBE As GcadVbaLib.GcadBlockReference)
        Dim acaddoc As GcadVbaLib.GcadDocument
        Dim XDt(1) As Short
        Dim xdat(1)
        Dim izgo1 As String
        Dim regnev As String
        Dim xutn As String
        Dim Acell As Object
        Dim x As Integer
        xdvisszaADAT = ""
        acaddoc = AcadThisDrawing()
        izgo1 = ""
        regnev = "EKOZMU_T"
        Try
            For x = 0 To 4
                xutn = regnev + x.ToString
                blokkBE.GetXData(xutn, XDt, xdat)
                izgo1 = izgo1 & xdat(1)
            Next
        Catch ex As Exception
        End Try
        If izgo1 = "" Then
            Try
                blokkBE.GetXData(regnev, XDt, xdat)
                izgo1 = xdat(1)
            Catch ex As Exception
            End Try
        End If
        xdvisszaADAT = izgo1
    End Function
    ''' <summary>
    ''' Selects every block reference in the drawing into the set SSSZOVEGX and returns it. On an
    ''' error the result is Nothing or a set that was not filled.
    ''' </summary>
    Public Function blockkivalasztasaMIND()
        Dim acaddoc As GcadVbaLib.GcadDocument = AcadThisDrawing()
        Dim Filterszoveg3(0)
        Dim FilterType(0) As Short
        Dim ss1 As GcadVbaLib.GcadSelectionSet
        Dim i As Integer
        Dim objType As String
        Dim Acadobjekupdal As GcadVbaLib.GcadObject

        Dim Selecttype As GcadVbaLib.GcSelect
        acaddoc = AcadThisDrawing()
        ss1 = Nothing
        ' Group code 0 filters on entity type, so only INSERT entities, i.e. block references, are
        ' selected.
        FilterType(0) = 0
        Filterszoveg3(0) = "INSERT"
        Selecttype = GcadVbaLib.GcSelect.gcSelectionSetAll
        Try
            SelectionSetdelete("SSSZOVEGX")
            ss1 = acaddoc.SelectionSets.Add("SSSZOVEGX")
            ss1.Select(Selecttype, , , FilterType, Filterszoveg3)
        Catch
        End Try
        blockkivalasztasaMIND = ss1
    End Function

    ''' <summary>
    ''' Fills ComboBox1 with the sorted, distinct keys from the META data of one block. Keys sit at
    ''' the even positions of the ";" split.
    ''' </summary>
    Sub combofeltolt()


        Dim AcadDoc As GcadVbaLib.GcadDocument
        Dim ss1 As GcadVbaLib.GcadSelectionSet
        Dim blokk As GcadVbaLib.GcadBlockReference
        Dim retattDATA As String
        Dim jeldb As Integer
        Dim tombbe(0) As String
        Dim ios As Integer
        Dim ios2 As Integer
        Dim regvan As String
        Dim elsoblokk As String
        Dim tmpszoveg As Object
        AcadDoc = AcadThisDrawing()
        ss1 = blockkivalasztasaMIND()
        retattDATA = ""
        jeldb = -1
        elsoblokk = "IGEN"
        Try
            If ss1.Count > 0 Then
                For i = 0 To ss1.Count - 1
                    blokk = ss1.Item(i)
                    retattDATA = xdvisszaMETA(blokk)

                    ' elsoblokk becomes "NEM" once a block with META has been read, so blocks
                    ' after it add no keys.
                    If elsoblokk = "IGEN" Then

                        If Not retattDATA = "" Then
                            tmpszoveg = retattDATA.Split(";")
                            ' ios steps over the keys, e.g. "A;1;B;2" gives A and B. A key already
                            ' in tombbe is not added a second time.
                            For ios = 0 To tmpszoveg.length - 1 Step 2
                                regvan = "NEM"
                                For ios2 = 0 To jeldb
                                    If tmpszoveg(ios) = tombbe(ios2) Then regvan = "IGEN"
                                Next ios2
                                If regvan = "NEM" Then
                                    jeldb = jeldb + 1
                                    ReDim Preserve tombbe(jeldb)
                                    tombbe(jeldb) = tmpszoveg(ios)
                                End If
                                elsoblokk = "NEM"
                                ' Setting the loop variable to its last value ends the outer loop
                                ' after this block.
                                i = ss1.Count - 1
                            Next ios
                        End If
                    End If
                Next i
            End If

            ' tombbe holds jeldb+1 entries, and all of them are keys when at least one key was
            ' found.
            Array.Sort(tombbe)

            For ios = 0 To jeldb

                If Not tombbe(ios) = "" Then
                    ComboBox1.Items.Add(tombbe(ios))
                End If

            Next ios
            ' On an empty list this line throws, and the Catch leaves the combo box empty, which
            ' the buttons check for.
            ComboBox1.SelectedIndex = 0
        Catch
        End Try

    End Sub

    Private Sub UCblockCsereMadat_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        combofeltolt()
    End Sub

    ''' <summary>
    ''' Creates the set SSSZOVEG and lets the user pick objects on screen, filtered by entity type.
    ''' Its name differs from SSSZOVEGX, so the two selections do not delete each other.
    ''' </summary>
    Public Function altalanos_kivalasztasa(objtipus As String)
        Dim Filterszoveg(0)
        Dim acaddoc As GcadVbaLib.GcadDocument = AcadThisDrawing()

        Dim FilterType(0) As Short
        Dim ss1 As GcadVbaLib.GcadSelectionSet
        Dim i As Integer
        Dim objType As String
        Dim Acadobjekupdal As GcadVbaLib.GcadObject

        Dim Selecttype As GcadVbaLib.GcSelect
        acaddoc = AcadThisDrawing()
        ss1 = Nothing
        FilterType(0) = 0
        Filterszoveg(0) = objtipus
        Try
            SelectionSetdelete("SSSZOVEG")
            ss1 = acaddoc.SelectionSets.Add("SSSZOVEG")
            acaddoc.Utility.Prompt("Válassza ki a Modell térben a cserélendő blokkokat :")
            ss1.SelectOnScreen(FilterType, Filterszoveg)
        Catch
        End Try

        altalanos_kivalasztasa = ss1

    End Function

    ''' <summary>
    ''' Groups the picked blocks by the value that follows the chosen key in their META data and
    ''' shows one grid row per value with its count.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim acaddoc As GcadVbaLib.GcadDocument
        Dim ss1 As GcadVbaLib.GcadSelectionSet
        Dim blokk As GcadVbaLib.GcadBlockReference
        Dim retattDATA As String
        Dim jeldb As Integer
        Dim tombbe(0) As String
        Dim ios As Integer
        Dim ios2 As Integer
        Dim regvan As String
        Dim tmpszoveg As Object
        Dim cserelendoMennyiseg(1, 0) As String ' 0- cserelendo jel 1- mennyiség
        Dim cserelendoMennyisegbeIndex As Integer
        Dim cserbenIndex As Integer
        Dim kivantjel As String
        ' An empty key list means a drawing without keys.
        If ComboBox1.Items.Count < 1 Then
            MsgBox("Nem tartalmaz e-közmű jelkulcsot a rajz !!!")
            Exit Sub
        End If
        ' globHANDszuro holds one column per matched key: row 0 is the block handle and row 1 is
        ' the value after the key. Button2 reads it. The reset leaves one empty column.
        ReDim globHANDszuro(1, 0)
        acaddoc = AcadThisDrawing()
        'blokk kiválasztása

        ss1 = altalanos_kivalasztasa("INSERT")
        cserelendoMennyisegbeIndex = -1
        cserbenIndex = -1
        kivantjel = ComboBox1.SelectedItem.ToString
        If Not kivantjel = "" Then
            ' A block whose META holds the chosen key more than once is counted, and recorded,
            ' once for each time.
            For Each blokk In ss1
                retattDATA = xdvisszaMETA(blokk)
                If Not retattDATA = "" Then
                    tmpszoveg = retattDATA.Split(";")
                    ' A key needs its value after it, so a last element without one is not read.
                    For ios = 0 To tmpszoveg.length - 2 Step 2
                        If tmpszoveg(ios) = kivantjel Then
                            regvan = "NEM"
                            ' A linear search over the distinct values seen so far. A hit raises
                            ' that value's count, kept as text, by one.
                            For ios2 = 0 To cserelendoMennyisegbeIndex
                                If cserelendoMennyiseg(0, ios2) = tmpszoveg(ios + 1) Then
                                    regvan = "IGEN"
                                    cserelendoMennyiseg(1, ios2) = Val(cserelendoMennyiseg(1, ios2)) + 1
                                End If
                            Next ios2
                            If regvan = "NEM" Then
                                cserelendoMennyisegbeIndex = cserelendoMennyisegbeIndex + 1
                                ReDim Preserve cserelendoMennyiseg(1, cserelendoMennyisegbeIndex)
                                cserelendoMennyiseg(0, cserelendoMennyisegbeIndex) = tmpszoveg(ios + 1)
                                cserelendoMennyiseg(1, cserelendoMennyisegbeIndex) = "1"
                            End If
                            ' Example: two blocks with "A;1" and one with "A;3" give counts 1→2
                            ' and 3→1, and three handle columns.
                            cserbenIndex = cserbenIndex + 1
                            ReDim Preserve globHANDszuro(1, cserbenIndex)
                            globHANDszuro(0, cserbenIndex) = blokk.Handle
                            globHANDszuro(1, cserbenIndex) = tmpszoveg(ios + 1)
                        End If
                    Next ios
                End If
            Next
        End If
        Try
            ' With the add row turned on, rows are removed from the top until RemoveAt throws. The
            ' Catch then turns the add row off, which leaves the grid empty.
            DataGridView1.AllowUserToAddRows = True
            For ios = 0 To DataGridView1.RowCount - 1
                DataGridView1.Rows.RemoveAt(0)
            Next
        Catch ex As Exception
            DataGridView1.AllowUserToAddRows = False
        End Try
        If cserelendoMennyisegbeIndex > -1 Then
            Dim feltomb(0) As String
            Dim combnezo As DataGridViewComboBoxColumn
            ' Column 2 gets the replacement choices: "!NINCS CSERE!" for no change, plus every
            ' block definition whose name does not start with "*".
            combnezo = DataGridView1.Columns(2)
            Dim feltombIdex As Integer = 0
            feltomb(feltombIdex) = "!NINCS CSERE!"
            For ios = 0 To acaddoc.Blocks.Count - 1
                ' Names starting with "*" are the drawing's internal blocks, such as layouts and
                ' anonymous blocks, which the user should not choose.
                If Not Mid(acaddoc.Blocks.Item(ios).Name, 1, 1) = "*" Then
                    feltombIdex = feltombIdex + 1
                    ReDim Preserve feltomb(feltombIdex)
                    feltomb(feltombIdex) = acaddoc.Blocks.Item(ios).Name
                End If
            Next
            Array.Sort(feltomb)
            For ios = 0 To feltombIdex
                combnezo.Items.Add(feltomb(ios))
            Next
            ' Rows are added while the add row is on and filled after it is turned off, so row
            ' indexes 0 to cserelendoMennyisegbeIndex match the value list.
            DataGridView1.AllowUserToAddRows = True
            For ios = 0 To cserelendoMennyisegbeIndex
                DataGridView1.Rows.Add()
            Next
            DataGridView1.AllowUserToAddRows = False
            For ios = 0 To cserelendoMennyisegbeIndex
                DataGridView1.Rows(ios).Cells(0).Value = cserelendoMennyiseg(0, ios)
                DataGridView1.Rows(ios).Cells(1).Value = cserelendoMennyiseg(1, ios)
                DataGridView1.Rows(ios).Cells(2).Value = "!NINCS CSERE!"
            Next
        End If

    End Sub
    ''' <summary>
    ''' Writes the value in five 250-character pieces under the names XDataType+"0" to "4", each
    ''' with code 1001 for the name and 1000 for the text. Example: a 600-character value gives
    ''' pieces of 250, 250 and 100 characters and two empty ones.
    ''' </summary>
    Public Sub ObjSetXData(ObjXdata, XDataType, XDataValue)
        Dim xIndex As Integer
        For xIndex = 0 To 4
            Dim XDt(1) As Short
            Dim xdat(1)
            Dim xutn
            Dim xval
            xutn = XDataType.ToString + xIndex.ToString
            ' Mid returns "" past the end of the string, so short values still write all five
            ' pieces. Characters after position 1250 are not written.
            xval = Mid(XDataValue.ToString, xIndex * 250 + 1, 250)
            XDt(0) = 1001 : xdat(0) = xutn : XDt(1) = 1000 : xdat(1) = xval
            ObjXdata.SetXData(XDt, xdat)
        Next xIndex
    End Sub
    ''' <summary>
    ''' Replaces each recorded block whose value has a block name chosen in the grid. The new block
    ''' takes the old block's place and xdata.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim globdbszam As Integer
        Dim szamlo As Integer
        Dim szamlo2 As Integer
        Dim acaddoc As GcadVbaLib.GcadDocument
        Dim bejovb As GcadVbaLib.GcadBlockReference
        Dim blreferncia As GcadVbaLib.GcadBlockReference
        Dim cserenev As String
        Dim eredebenTMP As String
        Dim BeleirandoADAT As String
        Dim BeleirandoMETA As String
        Dim globvan As String
        globvan = "NEM"
        'ha nincs válaszható blokk

        If ComboBox1.Items.Count < 1 Then
            MsgBox("Nem tartalmaz e-közmű jelkulcsot a rajz !!!")
            Exit Sub
        End If
        ''ha nincs komnplet METAADATUNK a kiválasztott blokkokaban
        If DataGridView1.Rows.Count < 2 Then
            Try
                If DataGridView1.Rows(0).Cells(0).Value = "" Then Exit Sub
            Catch ex As Exception
                Exit Sub
            End Try
        End If

        'kicseréljük a részleteket.
        acaddoc = AcadThisDrawing()
        ' The column count is Length divided by the size of the first dimension (2). Example:
        ' three matches give a 2×3 array, so 6/2 = 3.
        globdbszam = CInt(globHANDszuro.Length / (UBound(globHANDszuro, 1) + 1))
        ProgressBar1.Maximum = globdbszam + 1
        ProgressBar1.Value = 0

        For szamlo = 0 To globdbszam - 1

            For szamlo2 = 0 To DataGridView1.Rows.Count - 1
                ' The grid row is found by matching the stored value against column 0, so each
                ' block takes the replacement chosen for its value.
                If globHANDszuro(1, szamlo).ToString = DataGridView1.Rows(szamlo2).Cells(0).Value Then
                    If Not DataGridView1.Rows(szamlo2).Cells(2).Value = "!NINCS CSERE!" Then
                        cserenev = DataGridView1.Rows(szamlo2).Cells(2).Value
                        Try
                            blreferncia = Nothing
                            bejovb = acaddoc.HandleToObject(globHANDszuro(0, szamlo).ToString)
                            ' The new reference keeps the old insertion point, the three scale
                            ' factors and the rotation, and takes the name chosen in the grid.
                            blreferncia = acaddoc.ModelSpace.InsertBlock(bejovb.InsertionPoint, cserenev, bejovb.XScaleFactor, bejovb.YScaleFactor, bejovb.ZScaleFactor, bejovb.Rotation)
                            blreferncia.Layer = bejovb.Layer
                            BeleirandoMETA = xdvisszaMETA(bejovb)
                            eredebenTMP = "EKOZMU_META"
                            ObjSetXData(blreferncia, eredebenTMP, BeleirandoMETA)

                            eredebenTMP = "EKOZMU_T"
                            BeleirandoADAT = xdvisszaADAT(bejovb)
                            ObjSetXData(blreferncia, eredebenTMP, BeleirandoADAT)

                            ' If any earlier step in this Try throws, the old block is not
                            ' deleted, and the block inserted before the error is deleted.
                            bejovb.Delete()
                            globvan = "IGEN"
                        Catch ex As Exception
                            ' The old block is kept when any step fails, and blreferncia is set
                            ' only after the insert succeeds.
                            If blreferncia IsNot Nothing Then blreferncia.Delete()
                        End Try

                    End If
                End If
            Next
            ' The Maximum is one above the count, so the bar stops just short of full on the last
            ' block.
            ProgressBar1.Value = szamlo
        Next

        ' Runs only when at least one block was replaced. The grid is cleared the same way as in
        ' Button1, so the same handles are not processed a second time.
        If globvan = "IGEN" Then
            Try
                DataGridView1.AllowUserToAddRows = True
                For ios = 0 To DataGridView1.RowCount - 1
                    DataGridView1.Rows.RemoveAt(0)
                Next
            Catch ex As Exception
                DataGridView1.AllowUserToAddRows = False
            End Try

            MsgBox("A kijelölt blokkok kicserélve !!!")
            ProgressBar1.Value = 0
        End If
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        ' Passes a fixed web address to the shell, which opens it with the system's default
        ' handler.
        Process.Start("https://youtu.be/yFsJYPBXv48")
    End Sub
End Class
