' Draws text labels with two-segment leader lines along a polyline in the drawing returned by
' AcadThisDrawing, one optional label per category: owner, operator, data name, start and end
' elevation, length and material. Each category reads its text from a flat key/value array
' (splitMETA for the first three, splitADAT for the rest). It reads its angle, leader length and
' text height from three text boxes, and its anchor choice from a combo box. Anchors come from the
' polyline's first segment, its last segment or a midpoint pair. On segments pointing leftward the
' leader bends the other way and the text turns by pi, so labels still read upright. Each entity
' goes on a layer named from folia plus a category suffix, which can be recoloured from
' layerNeWcolor.
Imports Gcad = GcadVbaLib

Partial Public Class UCfeliratok
    Inherits UserControl

    ''' <summary>
    ''' Runs six label blocks in a fixed order, each gated by its own check box. The scratch points
    ''' p, p1, p2, p3 and sz are shared, and p, p1, p2 and p3 are reloaded from policoords before
    ''' each block after the first. An out-of-range angle, negative leader length or non-positive
    ''' height in an enabled block leaves the whole routine through Exit Sub, so the blocks after it
    ''' draw nothing. This holds even from inside a Try. policoords is read as a flat x,y list and
    ''' needs at least two vertices. In splitMETA and splitADAT each key element is followed by its
    ''' value element.
    ''' </summary>
    Private Sub szoveglerak(ByVal splitADAT As Object, ByVal splitMETA As Object, ByVal policoords As Object, ByVal folia As String, ByVal layerNeWcolor As String)
        ' -1- tulajdonos neve lista off 
        ' -2- üzemeltető neve lista off 
        ' -3- adat neve off
        ' -4- Magasság félirat rakása listából
        ' -5- Hossz szöveg
        ' -6- Anyagjellemző
        Dim acaddoc As Gcad.GcadDocument

        ' -1- tulajdonos neve lista off 
        Dim p(2) As Double, p1(2) As Double
        ' Points are three-element arrays because AddLine and AddText take 3D points; index 2 (z)
        ' is never assigned and keeps its default of 0.
        Dim p2(2) As Double, p3(2) As Double
        ' sz is reused by every block, first as the leader's elbow and then, in the upright
        ' branch, as the text insertion point; each block overwrites it before reading it.
        Dim sz(2) As Double
        ' Index of the last element in the flat coordinate list, not a vertex count. With four
        ' vertices policoords has 8 entries, so this is 7: p3 takes entries 6 and 7 and p takes
        ' entries 4 and 5.
        Dim szoveg_oldal_szam As Integer = policoords.length - 1
        ' Gap between the label line and the text, as a fraction of text height. With height 2.5
        ' the text sits 0.15 * 2.5 = 0.375 units off the line.
        Dim eltavolitas As Double = 0.15
        ' p1 is the first vertex (entries 0 and 1), the anchor for the start-of-polyline mode.
        p1(0) = policoords(0)
        p1(1) = policoords(1)

        ' p2 is the second vertex, so p1 to p2 is the first segment whose direction the start
        ' labels follow.
        p2(0) = policoords(2)
        p2(1) = policoords(3)

        ' p3 is the last vertex, the anchor for the end-of-polyline mode.
        p3(0) = policoords(szoveg_oldal_szam - 1)
        p3(1) = policoords(szoveg_oldal_szam - 0)

        ' p is the second-to-last vertex, so the end labels follow the last segment read backward,
        ' from p3 toward p.
        p(0) = policoords(szoveg_oldal_szam - 3)
        p(1) = policoords(szoveg_oldal_szam - 2)

        ' Every line, text and layer below is added to this one document.
        acaddoc = AcadThisDrawing()

        ' Block 1: owner label, drawn only when CheckBox1 is ticked.
        If CheckBox1.Checked = True Then
            Dim vonal_szog As Double
            Dim szoveg_alapvonal As Double
            Dim szoveg_hossza As Double
            Dim szoveg_magassaga As Double
            Dim felirat_hossza As Double
            Dim M_szoveg As String = ""
            Dim M_szoveg_keres As String = "tulajdonos neve"
            Dim layername As String
            ' Val returns 0 for empty or non-numeric text, so a blank angle box means a 0° leader
            ' rather than an error.
            vonal_szog = Val(TextBox1.Text)
            szoveg_alapvonal = vonal_szog
            szoveg_hossza = Val(TextBox2.Text)
            szoveg_magassaga = Val(TextBox3.Text)
            ' Each category has its own layer, built from the folia prefix plus a fixed suffix.
            layername = folia + "_tulajdonos_felirat"
            ' Accepts 0 to 90 degrees inclusive. Exit Sub here ends the whole routine, so the
            ' operator, data name, elevation, length and material labels are skipped as well.
            If vonal_szog < 0.0 Or vonal_szog > 90 Then
                Exit Sub
            End If

            ' fejléc periméter keresése
            If szoveg_hossza < 0 Then
                Exit Sub
            End If
            ' A blank height box gives 0 through Val and also ends the routine here, which keeps
            ' AddText from ever receiving a zero height.
            If szoveg_magassaga <= 0 Then
                Exit Sub
            End If
            ' Scans every element of splitMETA for the key; the element after a match is taken as
            ' its value.
            Dim m As Integer = splitMETA.length - 1
            Dim ciklusk As Integer = 0
            While (ciklusk <= m)
                ' Each occurrence of the key appends its value with no separator. Two matches with
                ' values "A" and "B" give "AB".
                If splitMETA(ciklusk) = M_szoveg_keres Then
                    M_szoveg = M_szoveg & splitMETA(ciklusk + 1)
                End If
                ciklusk = ciklusk + 1
            End While

            ' When the key is absent or its value is empty, nothing is drawn and the layer is not
            ' created.
            If M_szoveg <> "" Then
                Dim leIrO_layer As Gcad.GcadLayer
                Dim CUR_color As Gcad.GcadAcCmColor
                ' The layer is added before any entity is placed on it, because the entities below
                ' are assigned to layername by name.
                leIrO_layer = acaddoc.Layers.Add(layername)
                ' Recolouring is optional. Any parse or conversion error is swallowed by the empty
                ' Catch, leaving the layer with the colour it already had.
                If CheckBox10.Checked = True Then
                    Try
                        CUR_color = leIrO_layer.TrueColor
                        ' layerNeWcolor is either a single colour index or an "R,G,B" triple. Two
                        ' parts, or more than three, match neither branch and change nothing.
                        Dim color_ = layerNeWcolor.ToString().Split(",")
                        ' Single value: "3" sets colour index 3 on a copy of the layer's
                        ' TrueColor, which is then written back to the layer.
                        If color_.length = 1 Then
                            CUR_color.ColorIndex = Convert.ToInt32(layerNeWcolor)
                            leIrO_layer.TrueColor = CUR_color
                        End If
                        ' Three values: "255,128,0" is split into R=255, G=128 and B=0 and applied
                        ' through SetRGB.
                        If color_.length = 3 Then
                            Dim Rc As Integer = Convert.ToInt32(color_(0).ToString)
                            Dim Gc As Integer = Convert.ToInt32(color_(1).ToString)
                            Dim Bc As Integer = Convert.ToInt32(color_(2).ToString)
                            CUR_color.SetRGB(Rc, Gc, Bc)
                            leIrO_layer.TrueColor = CUR_color
                        End If
                    Catch ex As Exception

                    End Try
                End If

                ' szöveg hosszának meghatározása
                felirat_hossza = szoveghossza(M_szoveg, szoveg_magassaga)
                ' felirat_hossza, computed just above from the text and height, is the length of
                ' the line drawn under the label. Combo index 0 anchors at the start, 1 at the
                ' end, 3 at both, and 2 at the midpoint pair. Any other index, including -1 for no
                ' selection, draws no owner label.
                If ComboBox1.SelectedIndex.ToString() = "0" Or ComboBox1.SelectedIndex.ToString() = "3" Then
                    ' The text box holds degrees, and the trigonometry below works in radians. For
                    ' example, 30 becomes 30 * pi / 180 ≈ 0.5236.
                    vonal_szog = szoveg_alapvonal * Math.PI / 180.0
                    Dim ujszog As Double
                    ' Direction of the first segment in radians. It is compared below against pi/2
                    ' and 1.5*pi.
                    ujszog = vonalszogfromtwopoints(p1, p2)
                    ' A segment angle strictly between 90° and 270° points leftward. There the
                    ' leader angle is subtracted instead of added, so it bends to the same visual
                    ' side as on rightward segments.
                    If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                        ' The elbow sz is szoveg_hossza away from p1, in the segment direction
                        ' turned by the leader angle. A segment at 0 with a 30° leader and length
                        ' 5 puts sz at 30° from p1.
                        sz = pontvisszafromszogtavolsag(p1(0), p1(1), szoveg_hossza, ujszog - vonal_szog)
                    Else
                        sz = pontvisszafromszogtavolsag(p1(0), p1(1), szoveg_hossza, ujszog + vonal_szog)
                    End If
                    Dim sz_vege(2) As Double
                    ' The label line runs from the elbow parallel to the segment, for the label's
                    ' own length.
                    sz_vege = pontvisszafromszogtavolsag(sz(0), sz(1), felirat_hossza, ujszog)
                    ' Two lines form the leader: an inclined part from the anchor to the elbow,
                    ' and the horizontal-looking underline from the elbow to sz_vege.
                    Dim LineO As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(p1, sz)
                    Dim LineO2 As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(sz, sz_vege)
                    LineO.Layer = layername
                    LineO2.Layer = layername
                    ' The same leftward test decides the text side. Rotated text would read upside
                    ' down, so on leftward segments it is inserted at the far end sz_vege and
                    ' turned by pi, which makes it run back toward the elbow.
                    If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                        ' Moves the insertion point off the underline by 0.15 times the height.
                        ' With the text turned by pi, the direction ujszog - pi/2 is the side
                        ' above it as read.
                        sz_vege = pontvisszafromszogtavolsag(sz_vege(0), sz_vege(1), eltavolitas * szoveg_magassaga, ujszog - Math.PI / 2)
                        Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz_vege, szoveg_magassaga)
                        ' Adding pi flips the text to read left-to-right. A segment at 180° gives
                        ' a rotation of 2*pi, which is the same as 0.
                        Text.Rotation = ujszog + Math.PI
                        Text.Layer = layername
                    Else
                        ' Rightward segments insert at the elbow itself, shifted by the gap toward
                        ' ujszog + pi/2, so the baseline sits just above the underline.
                        sz = pontvisszafromszogtavolsag(sz(0), sz(1), eltavolitas * szoveg_magassaga, ujszog + Math.PI / 2)
                        Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz, szoveg_magassaga)
                        Text.Rotation = ujszog
                        Text.Layer = layername
                    End If
                    ' A 90° leader angle removes both leader lines after they are drawn, so only
                    ' the text remains. The text was still positioned using the leader length.
                    If vonal_szog = Math.PI / 2.0 Then
                        LineO.Delete()
                        LineO2.Delete()
                    End If
                End If
                ' End mode uses the last vertex as anchor and the last segment read backward.
                ' Index 3 runs both this and the start branch, giving two labels.
                If ComboBox1.SelectedIndex.ToString() = "1" Or ComboBox1.SelectedIndex.ToString() = "3" Then
                    vonal_szog = szoveg_alapvonal * Math.PI / 180.0
                    Dim ujszog As Double
                    ' Because the direction runs from p3 toward p, the end label extends back
                    ' along the polyline from its last vertex, mirroring the start label.
                    ujszog = vonalszogfromtwopoints(p3, p)
                    If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                        sz = pontvisszafromszogtavolsag(p3(0), p3(1), szoveg_hossza, ujszog - vonal_szog)
                    Else
                        sz = pontvisszafromszogtavolsag(p3(0), p3(1), szoveg_hossza, ujszog + vonal_szog)
                    End If
                    Dim sz_vege(2) As Double
                    sz_vege = pontvisszafromszogtavolsag(sz(0), sz(1), felirat_hossza, ujszog)
                    Dim LineO As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(p3, sz)
                    Dim LineO2 As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(sz, sz_vege)
                    LineO.Layer = layername
                    LineO2.Layer = layername
                    If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                        sz_vege = pontvisszafromszogtavolsag(sz_vege(0), sz_vege(1), eltavolitas * szoveg_magassaga, ujszog - Math.PI / 2)
                        Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz_vege, szoveg_magassaga)
                        Text.Rotation = ujszog + Math.PI
                        Text.Layer = layername
                    Else
                        sz = pontvisszafromszogtavolsag(sz(0), sz(1), eltavolitas * szoveg_magassaga, ujszog + Math.PI / 2)
                        Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz, szoveg_magassaga)
                        Text.Rotation = ujszog
                        Text.Layer = layername
                    End If
                    If vonal_szog = Math.PI / 2.0 Then
                        LineO.Delete()
                        LineO2.Delete()
                    End If
                End If
                ' Midpoint mode replaces p1 and p2 with the two points returned by
                ' poli_felezo_kovetpont. This is why the points are reloaded before the next
                ' block.
                If ComboBox1.SelectedIndex.ToString() = "2" Then
                    Dim felezo_ponto As Object
                    ' The returned object is read as four numbers: x,y of the anchor followed by
                    ' x,y of a point that fixes the direction.
                    felezo_ponto = poli_felezo_kovetpont(policoords)
                    p1(0) = felezo_ponto(0)
                    p1(1) = felezo_ponto(1)
                    p2(0) = felezo_ponto(2)
                    p2(1) = felezo_ponto(3)
                    vonal_szog = szoveg_alapvonal * Math.PI / 180.0
                    Dim ujszog As Double
                    ujszog = vonalszogfromtwopoints(p1, p2)
                    ' For a 90° leader the anchor is first moved back along the segment by half
                    ' the label length, passed as a negative distance. The text, which starts
                    ' there and runs forward, is then centred on the returned point.
                    If vonal_szog = Math.PI / 2.0 Then
                        sz = pontvisszafromszogtavolsag(p1(0), p1(1), -felirat_hossza / 2, ujszog)
                        p1(0) = sz(0) : p1(1) = sz(1)
                    End If
                    If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                        sz = pontvisszafromszogtavolsag(p1(0), p1(1), szoveg_hossza, ujszog - vonal_szog)
                    Else
                        sz = pontvisszafromszogtavolsag(p1(0), p1(1), szoveg_hossza, ujszog + vonal_szog)
                    End If
                    Dim sz_vege(2) As Double
                    sz_vege = pontvisszafromszogtavolsag(sz(0), sz(1), felirat_hossza, ujszog)
                    Dim LineO As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(p1, sz)
                    Dim LineO2 As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(sz, sz_vege)
                    LineO.Layer = layername
                    LineO2.Layer = layername
                    If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                        sz_vege = pontvisszafromszogtavolsag(sz_vege(0), sz_vege(1), eltavolitas * szoveg_magassaga, ujszog - Math.PI / 2)
                        Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz_vege, szoveg_magassaga)
                        Text.Rotation = ujszog + Math.PI
                        Text.Layer = layername
                    Else
                        sz = pontvisszafromszogtavolsag(sz(0), sz(1), eltavolitas * szoveg_magassaga, ujszog + Math.PI / 2)
                        Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz, szoveg_magassaga)
                        Text.Rotation = ujszog
                        Text.Layer = layername
                    End If
                    If vonal_szog = Math.PI / 2.0 Then
                        LineO.Delete()
                        LineO2.Delete()
                    End If
                End If

            End If

        End If

        ' Reloads the four points, since midpoint mode in block 1 may have overwritten p1 and p2.
        p1(0) = policoords(0)
        p1(1) = policoords(1)

        p2(0) = policoords(2)
        p2(1) = policoords(3)

        p3(0) = policoords(szoveg_oldal_szam - 1)
        p3(1) = policoords(szoveg_oldal_szam - 0)

        p(0) = policoords(szoveg_oldal_szam - 3)
        p(1) = policoords(szoveg_oldal_szam - 2)

        ' -2- üzemeltető neve lista off
        If CheckBox2.Checked = True Then
            ' Block 2: operator label. Exceptions here are swallowed, so later blocks still run.
            ' The range checks still use Exit Sub and leave the whole routine.
            Try

                Dim vonal_szog As Double
                Dim szoveg_alapvonal As Double
                Dim szoveg_hossza As Double
                Dim szoveg_magassaga As Double
                Dim felirat_hossza As Double
                Dim M_szoveg As String = ""
                ' Same lookup as block 1 in splitMETA, with the operator key; repeated matches are
                ' concatenated.
                Dim M_szoveg_keres As String = "üzemeltető neve"
                Dim layername As String
                vonal_szog = Val(TextBox6.Text)
                szoveg_alapvonal = vonal_szog
                szoveg_hossza = Val(TextBox5.Text)
                szoveg_magassaga = Val(TextBox4.Text)
                ' The operator label goes on its own layer, so it can be shown or hidden apart
                ' from the owner label.
                layername = folia + "_üzemeltető_felirat"
                If vonal_szog < 0.0 Or vonal_szog > 90 Then
                    Exit Sub
                End If

                ' fejléc periméter keresése
                If szoveg_hossza < 0 Then
                    Exit Sub
                End If
                If szoveg_magassaga <= 0 Then
                    Exit Sub
                End If
                ' The lookup loop again walks all of splitMETA; it does not stop at the first
                ' match.
                Dim m As Integer = splitMETA.length - 1
                Dim ciklusk As Integer = 0
                While (ciklusk <= m)
                    If splitMETA(ciklusk) = M_szoveg_keres Then
                        M_szoveg = M_szoveg & splitMETA(ciklusk + 1)
                    End If
                    ciklusk = ciklusk + 1
                End While

                ' An empty result skips the layer, colour and drawing for this block only; the
                ' routine goes on to block 3.
                If M_szoveg <> "" Then
                    Dim leIrO_layer As Gcad.GcadLayer
                    Dim CUR_color As Gcad.GcadAcCmColor
                    leIrO_layer = acaddoc.Layers.Add(layername)
                    ' The same CheckBox10 colour rule is applied to each category's layer, so all
                    ' label layers get the one colour from layerNeWcolor.
                    If CheckBox10.Checked = True Then
                        Try
                            CUR_color = leIrO_layer.TrueColor
                            Dim color_ = layerNeWcolor.ToString().Split(",")
                            If color_.length = 1 Then
                                CUR_color.ColorIndex = Convert.ToInt32(layerNeWcolor)
                                leIrO_layer.TrueColor = CUR_color
                            End If
                            If color_.length = 3 Then
                                Dim Rc As Integer = Convert.ToInt32(color_(0).ToString)
                                Dim Gc As Integer = Convert.ToInt32(color_(1).ToString)
                                Dim Bc As Integer = Convert.ToInt32(color_(2).ToString)
                                CUR_color.SetRGB(Rc, Gc, Bc)
                                leIrO_layer.TrueColor = CUR_color
                            End If
                        Catch ex As Exception

                        End Try
                    End If

                    ' szöveg hosszának meghatározása
                    felirat_hossza = szoveghossza(M_szoveg, szoveg_magassaga)
                    ' ComboBox2 selects the operator label's anchor with the same index meanings
                    ' as ComboBox1.
                    If ComboBox2.SelectedIndex.ToString() = "0" Or ComboBox2.SelectedIndex.ToString() = "3" Then
                        vonal_szog = szoveg_alapvonal * Math.PI / 180.0
                        Dim ujszog As Double
                        ' Start-mode direction is from the first vertex to the second, as for the
                        ' owner label.
                        ujszog = vonalszogfromtwopoints(p1, p2)
                        If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                            sz = pontvisszafromszogtavolsag(p1(0), p1(1), szoveg_hossza, ujszog - vonal_szog)
                        Else
                            sz = pontvisszafromszogtavolsag(p1(0), p1(1), szoveg_hossza, ujszog + vonal_szog)
                        End If
                        Dim sz_vege(2) As Double
                        sz_vege = pontvisszafromszogtavolsag(sz(0), sz(1), felirat_hossza, ujszog)
                        Dim LineO As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(p1, sz)
                        Dim LineO2 As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(sz, sz_vege)
                        LineO.Layer = layername
                        LineO2.Layer = layername
                        If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                            sz_vege = pontvisszafromszogtavolsag(sz_vege(0), sz_vege(1), eltavolitas * szoveg_magassaga, ujszog - Math.PI / 2)
                            Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz_vege, szoveg_magassaga)
                            Text.Rotation = ujszog + Math.PI
                            Text.Layer = layername
                        Else
                            sz = pontvisszafromszogtavolsag(sz(0), sz(1), eltavolitas * szoveg_magassaga, ujszog + Math.PI / 2)
                            Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz, szoveg_magassaga)
                            Text.Rotation = ujszog
                            Text.Layer = layername
                        End If
                        If vonal_szog = Math.PI / 2.0 Then
                            LineO.Delete()
                            LineO2.Delete()
                        End If
                    End If
                    ' End mode for the operator label; index 3 draws at both ends.
                    If ComboBox2.SelectedIndex.ToString = "1" Or ComboBox2.SelectedIndex.ToString = "3" Then
                        vonal_szog = szoveg_alapvonal * Math.PI / 180.0
                        Dim ujszog As Double
                        ' The end anchor and its backward direction come from the freshly reloaded
                        ' p3 and p.
                        ujszog = vonalszogfromtwopoints(p3, p)
                        If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                            sz = pontvisszafromszogtavolsag(p3(0), p3(1), szoveg_hossza, ujszog - vonal_szog)
                        Else
                            sz = pontvisszafromszogtavolsag(p3(0), p3(1), szoveg_hossza, ujszog + vonal_szog)
                        End If
                        Dim sz_vege(2) As Double
                        sz_vege = pontvisszafromszogtavolsag(sz(0), sz(1), felirat_hossza, ujszog)
                        Dim LineO As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(p3, sz)
                        Dim LineO2 As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(sz, sz_vege)
                        LineO.Layer = layername
                        LineO2.Layer = layername
                        If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                            sz_vege = pontvisszafromszogtavolsag(sz_vege(0), sz_vege(1), eltavolitas * szoveg_magassaga, ujszog - Math.PI / 2)
                            Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz_vege, szoveg_magassaga)
                            Text.Rotation = ujszog + Math.PI
                            Text.Layer = layername
                        Else
                            sz = pontvisszafromszogtavolsag(sz(0), sz(1), eltavolitas * szoveg_magassaga, ujszog + Math.PI / 2)
                            Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz, szoveg_magassaga)
                            Text.Rotation = ujszog
                            Text.Layer = layername
                        End If
                        If vonal_szog = Math.PI / 2.0 Then
                            LineO.Delete()
                            LineO2.Delete()
                        End If
                    End If
                    ' Midpoint mode overwrites p1 and p2 again; the reload before block 3 restores
                    ' them.
                    If ComboBox2.SelectedIndex.ToString() = "2" Then
                        Dim felezo_ponto As Object
                        felezo_ponto = poli_felezo_kovetpont(policoords)
                        p1(0) = felezo_ponto(0)
                        p1(1) = felezo_ponto(1)
                        p2(0) = felezo_ponto(2)
                        p2(1) = felezo_ponto(3)
                        vonal_szog = szoveg_alapvonal * Math.PI / 180.0
                        Dim ujszog As Double
                        ujszog = vonalszogfromtwopoints(p1, p2)
                        ' Centring shift for the vertical leader: the start moves by half of
                        ' felirat_hossza against the segment direction.
                        If vonal_szog = Math.PI / 2.0 Then
                            sz = pontvisszafromszogtavolsag(p1(0), p1(1), -felirat_hossza / 2, ujszog)
                            p1(0) = sz(0) : p1(1) = sz(1)
                        End If
                        If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                            sz = pontvisszafromszogtavolsag(p1(0), p1(1), szoveg_hossza, ujszog - vonal_szog)
                        Else
                            sz = pontvisszafromszogtavolsag(p1(0), p1(1), szoveg_hossza, ujszog + vonal_szog)
                        End If
                        Dim sz_vege(2) As Double
                        sz_vege = pontvisszafromszogtavolsag(sz(0), sz(1), felirat_hossza, ujszog)
                        Dim LineO As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(p1, sz)
                        Dim LineO2 As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(sz, sz_vege)
                        LineO.Layer = layername
                        LineO2.Layer = layername
                        If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                            sz_vege = pontvisszafromszogtavolsag(sz_vege(0), sz_vege(1), eltavolitas * szoveg_magassaga, ujszog - Math.PI / 2)
                            Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz_vege, szoveg_magassaga)
                            Text.Rotation = ujszog + Math.PI
                            Text.Layer = layername
                        Else
                            sz = pontvisszafromszogtavolsag(sz(0), sz(1), eltavolitas * szoveg_magassaga, ujszog + Math.PI / 2)
                            Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz, szoveg_magassaga)
                            Text.Rotation = ujszog
                            Text.Layer = layername
                        End If
                        If vonal_szog = Math.PI / 2.0 Then
                            LineO.Delete()
                            LineO2.Delete()
                        End If
                    End If

                End If

            Catch ex As Exception

            End Try

        End If

        ' Reload after block 2, for the same reason as after block 1.
        p1(0) = policoords(0)
        p1(1) = policoords(1)

        p2(0) = policoords(2)
        p2(1) = policoords(3)

        p3(0) = policoords(szoveg_oldal_szam - 1)
        p3(1) = policoords(szoveg_oldal_szam - 0)

        p(0) = policoords(szoveg_oldal_szam - 3)
        p(1) = policoords(szoveg_oldal_szam - 2)

        ' -3- adat neve off
        If CheckBox3.Checked = True Then
            ' Block 3: data name label. This block has no Try, so an exception raised here leaves
            ' szoveglerak and the later blocks do not run.
            Dim vonal_szog As Double
            Dim szoveg_alapvonal As Double
            Dim szoveg_hossza As Double
            Dim szoveg_magassaga As Double
            Dim felirat_hossza As Double
            Dim M_szoveg As String = ""
            ' The key is looked up in splitMETA, like the owner and operator keys.
            Dim M_szoveg_keres As String = "adat neve"
            Dim layername As String
            vonal_szog = Val(TextBox9.Text)
            szoveg_alapvonal = vonal_szog
            szoveg_hossza = Val(TextBox8.Text)
            szoveg_magassaga = Val(TextBox7.Text)
            ' Layer suffix for the data name label.
            layername = folia + "_adat_neve_felirat"
            If vonal_szog < 0.0 Or vonal_szog > 90 Then
                Exit Sub
            End If

            ' fejléc periméter keresése
            If szoveg_hossza < 0 Then
                Exit Sub
            End If
            If szoveg_magassaga <= 0 Then
                Exit Sub
            End If
            Dim m As Integer = splitMETA.length - 1
            Dim ciklusk As Integer = 0
            While (ciklusk <= m)
                If splitMETA(ciklusk) = M_szoveg_keres Then
                    M_szoveg = M_szoveg & splitMETA(ciklusk + 1)
                End If
                ciklusk = ciklusk + 1
            End While

            ' Only a non-empty concatenated value creates the layer and draws.
            If M_szoveg <> "" Then
                Dim leIrO_layer As Gcad.GcadLayer
                Dim CUR_color As Gcad.GcadAcCmColor
                leIrO_layer = acaddoc.Layers.Add(layername)
                If CheckBox10.Checked = True Then
                    Try
                        CUR_color = leIrO_layer.TrueColor
                        Dim color_ = layerNeWcolor.ToString().Split(",")
                        If color_.length = 1 Then
                            CUR_color.ColorIndex = Convert.ToInt32(layerNeWcolor)
                            leIrO_layer.TrueColor = CUR_color
                        End If
                        If color_.length = 3 Then
                            Dim Rc As Integer = Convert.ToInt32(color_(0).ToString)
                            Dim Gc As Integer = Convert.ToInt32(color_(1).ToString)
                            Dim Bc As Integer = Convert.ToInt32(color_(2).ToString)
                            CUR_color.SetRGB(Rc, Gc, Bc)
                            leIrO_layer.TrueColor = CUR_color
                        End If
                    Catch ex As Exception

                    End Try
                End If

                ' szöveg hosszának meghatározása
                felirat_hossza = szoveghossza(M_szoveg, szoveg_magassaga)
                ' ComboBox3 controls the data name anchor; 0 and 3 draw at the polyline start.
                If ComboBox3.SelectedIndex.ToString() = "0" Or ComboBox3.SelectedIndex.ToString() = "3" Then
                    vonal_szog = szoveg_alapvonal * Math.PI / 180.0
                    Dim ujszog As Double
                    ujszog = vonalszogfromtwopoints(p1, p2)
                    If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                        sz = pontvisszafromszogtavolsag(p1(0), p1(1), szoveg_hossza, ujszog - vonal_szog)
                    Else
                        sz = pontvisszafromszogtavolsag(p1(0), p1(1), szoveg_hossza, ujszog + vonal_szog)
                    End If
                    Dim sz_vege(2) As Double
                    sz_vege = pontvisszafromszogtavolsag(sz(0), sz(1), felirat_hossza, ujszog)
                    Dim LineO As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(p1, sz)
                    Dim LineO2 As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(sz, sz_vege)
                    LineO.Layer = layername
                    LineO2.Layer = layername
                    If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                        sz_vege = pontvisszafromszogtavolsag(sz_vege(0), sz_vege(1), eltavolitas * szoveg_magassaga, ujszog - Math.PI / 2)
                        Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz_vege, szoveg_magassaga)
                        Text.Rotation = ujszog + Math.PI
                        Text.Layer = layername
                    Else
                        sz = pontvisszafromszogtavolsag(sz(0), sz(1), eltavolitas * szoveg_magassaga, ujszog + Math.PI / 2)
                        Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz, szoveg_magassaga)
                        Text.Rotation = ujszog
                        Text.Layer = layername
                    End If
                    If vonal_szog = Math.PI / 2.0 Then
                        LineO.Delete()
                        LineO2.Delete()
                    End If
                End If
                ' 1 and 3 draw at the polyline end, using the last segment backward.
                If ComboBox3.SelectedIndex.ToString() = "1" Or ComboBox3.SelectedIndex.ToString() = "3" Then
                    vonal_szog = szoveg_alapvonal * Math.PI / 180.0
                    Dim ujszog As Double
                    ujszog = vonalszogfromtwopoints(p3, p)
                    If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                        sz = pontvisszafromszogtavolsag(p3(0), p3(1), szoveg_hossza, ujszog - vonal_szog)
                    Else
                        sz = pontvisszafromszogtavolsag(p3(0), p3(1), szoveg_hossza, ujszog + vonal_szog)
                    End If
                    Dim sz_vege(2) As Double
                    sz_vege = pontvisszafromszogtavolsag(sz(0), sz(1), felirat_hossza, ujszog)
                    Dim LineO As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(p3, sz)
                    Dim LineO2 As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(sz, sz_vege)
                    LineO.Layer = layername
                    LineO2.Layer = layername
                    If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                        sz_vege = pontvisszafromszogtavolsag(sz_vege(0), sz_vege(1), eltavolitas * szoveg_magassaga, ujszog - Math.PI / 2)
                        Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz_vege, szoveg_magassaga)
                        Text.Rotation = ujszog + Math.PI
                        Text.Layer = layername
                    Else
                        sz = pontvisszafromszogtavolsag(sz(0), sz(1), eltavolitas * szoveg_magassaga, ujszog + Math.PI / 2)
                        Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz, szoveg_magassaga)
                        Text.Rotation = ujszog
                        Text.Layer = layername
                    End If
                    If vonal_szog = Math.PI / 2.0 Then
                        LineO.Delete()
                        LineO2.Delete()
                    End If
                End If
                ' 2 draws at the midpoint pair from poli_felezo_kovetpont.
                If ComboBox3.SelectedIndex.ToString() = "2" Then
                    Dim felezo_ponto As Object
                    felezo_ponto = poli_felezo_kovetpont(policoords)
                    p1(0) = felezo_ponto(0)
                    p1(1) = felezo_ponto(1)
                    p2(0) = felezo_ponto(2)
                    p2(1) = felezo_ponto(3)
                    vonal_szog = szoveg_alapvonal * Math.PI / 180.0
                    Dim ujszog As Double
                    ujszog = vonalszogfromtwopoints(p1, p2)
                    ' As in the other midpoint branches, only the 90° case shifts the anchor back
                    ' by half the label length.
                    If vonal_szog = Math.PI / 2.0 Then
                        sz = pontvisszafromszogtavolsag(p1(0), p1(1), -felirat_hossza / 2, ujszog)
                        p1(0) = sz(0) : p1(1) = sz(1)
                    End If
                    If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                        sz = pontvisszafromszogtavolsag(p1(0), p1(1), szoveg_hossza, ujszog - vonal_szog)
                    Else
                        sz = pontvisszafromszogtavolsag(p1(0), p1(1), szoveg_hossza, ujszog + vonal_szog)
                    End If
                    Dim sz_vege(2) As Double
                    sz_vege = pontvisszafromszogtavolsag(sz(0), sz(1), felirat_hossza, ujszog)
                    Dim LineO As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(p1, sz)
                    Dim LineO2 As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(sz, sz_vege)
                    LineO.Layer = layername
                    LineO2.Layer = layername
                    If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                        sz_vege = pontvisszafromszogtavolsag(sz_vege(0), sz_vege(1), eltavolitas * szoveg_magassaga, ujszog - Math.PI / 2)
                        Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz_vege, szoveg_magassaga)
                        Text.Rotation = ujszog + Math.PI
                        Text.Layer = layername
                    Else
                        sz = pontvisszafromszogtavolsag(sz(0), sz(1), eltavolitas * szoveg_magassaga, ujszog + Math.PI / 2)
                        Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz, szoveg_magassaga)
                        Text.Rotation = ujszog
                        Text.Layer = layername
                    End If
                    If vonal_szog = Math.PI / 2.0 Then
                        LineO.Delete()
                        LineO2.Delete()
                    End If
                End If

            End If
        End If

        ' Reload after block 3, whose midpoint mode may have changed p1 and p2.
        p1(0) = policoords(0)
        p1(1) = policoords(1)

        p2(0) = policoords(2)
        p2(1) = policoords(3)

        p3(0) = policoords(szoveg_oldal_szam - 1)
        p3(1) = policoords(szoveg_oldal_szam - 0)

        p(0) = policoords(szoveg_oldal_szam - 3)
        p(1) = policoords(szoveg_oldal_szam - 2)

        ' -4- Magasság félirat rakása
        If CheckBox4.Checked = True Then
            ' Block 4: elevation labels, start and end. Exceptions are swallowed by the Try.
            Try


                Dim vonal_szog As Double
                Dim szoveg_alapvonal As Double
                Dim szoveg_hossza As Double
                Dim szoveg_magassaga As Double
                Dim felirat_hossza As Double
                Dim M_szoveg As String = ""
                ' The start elevation is looked up in splitADAT, not splitMETA.
                Dim M_szoveg_keres As String = "szakasz kezdőmagassága (m)"
                Dim layername As String
                vonal_szog = Val(TextBox12.Text)
                szoveg_alapvonal = vonal_szog
                szoveg_hossza = Val(TextBox11.Text)
                szoveg_magassaga = Val(TextBox10.Text)
                layername = folia + "_magasság_felirat"
                If vonal_szog < 0.0 Or vonal_szog > 90 Then
                    Exit Sub
                End If

                ' fejléc periméter keresése
                If szoveg_hossza < 0 Then
                    Exit Sub
                End If
                If szoveg_magassaga <= 0 Then
                    Exit Sub
                End If
                ' Lookup over splitADAT. Repeated keys concatenate their values before the numeric
                ' test below.
                Dim m As Integer = splitADAT.length - 1
                Dim ciklusk As Integer = 0
                While (ciklusk <= m)
                    If splitADAT(ciklusk) = M_szoveg_keres Then
                        M_szoveg = M_szoveg & splitADAT(ciklusk + 1)
                    End If
                    ciklusk = ciklusk + 1
                End While

                ' Requires a positive number as well as non-empty text. "0", a negative value or
                ' non-numeric text gives Val of 0 or less, and the start label is skipped.
                If M_szoveg <> "" And Val(M_szoveg) > 0 Then

                    Dim leIrO_layer As Gcad.GcadLayer
                    Dim CUR_color As Gcad.GcadAcCmColor
                    leIrO_layer = acaddoc.Layers.Add(layername)
                    If CheckBox10.Checked = True Then
                        Try
                            CUR_color = leIrO_layer.TrueColor
                            Dim color_ = layerNeWcolor.ToString().Split(",")
                            If color_.length = 1 Then
                                CUR_color.ColorIndex = Convert.ToInt32(layerNeWcolor)
                                leIrO_layer.TrueColor = CUR_color
                            End If
                            If color_.length = 3 Then
                                Dim Rc As Integer = Convert.ToInt32(color_(0).ToString)
                                Dim Gc As Integer = Convert.ToInt32(color_(1).ToString)
                                Dim Bc As Integer = Convert.ToInt32(color_(2).ToString)
                                CUR_color.SetRGB(Rc, Gc, Bc)
                                leIrO_layer.TrueColor = CUR_color
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                    ' Rounds to two decimals with at least one integer digit. 123.4 becomes
                    ' "123.40" and 0.5 becomes "0.50"; STringVesszo is applied both before Val and
                    ' after Format.
                    M_szoveg = STringVesszo(Format(Val(STringVesszo(M_szoveg)), "###0.00"))
                    felirat_hossza = szoveghossza(M_szoveg, szoveg_magassaga)
                    ' The start elevation is drawn only for index 0 or 3. Index 2 draws no
                    ' elevation label at all, since neither elevation block has a midpoint branch.
                    If ComboBox4.SelectedIndex.ToString() = "0" Or ComboBox4.SelectedIndex.ToString() = "3" Then
                        vonal_szog = szoveg_alapvonal * Math.PI / 180.0
                        Dim ujszog As Double
                        ujszog = vonalszogfromtwopoints(p1, p2)
                        If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                            sz = pontvisszafromszogtavolsag(p1(0), p1(1), szoveg_hossza, ujszog - vonal_szog)
                        Else
                            sz = pontvisszafromszogtavolsag(p1(0), p1(1), szoveg_hossza, ujszog + vonal_szog)
                        End If
                        Dim sz_vege(2) As Double
                        sz_vege = pontvisszafromszogtavolsag(sz(0), sz(1), felirat_hossza, ujszog)
                        Dim LineO As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(p1, sz)
                        Dim LineO2 As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(sz, sz_vege)
                        LineO.Layer = layername
                        LineO2.Layer = layername
                        If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                            ' CheckBox8 puts the elevation text on the other side of the
                            ' underline.
                            If CheckBox8.Checked = True Then
                                ' A negative distance of gap plus one text height moves the
                                ' insertion point across the line. With height 2 it lies 0.3 + 2 =
                                ' 2.3 units on the opposite side, so the whole glyph row clears
                                ' the line.
                                sz_vege = pontvisszafromszogtavolsag(sz_vege(0), sz_vege(1), -eltavolitas * szoveg_magassaga - szoveg_magassaga, ujszog - Math.PI / 2)
                            Else
                                sz_vege = pontvisszafromszogtavolsag(sz_vege(0), sz_vege(1), eltavolitas * szoveg_magassaga, ujszog - Math.PI / 2)
                            End If

                            Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz_vege, szoveg_magassaga)
                            Text.Rotation = ujszog + Math.PI
                            Text.Layer = layername
                        Else
                            ' Same CheckBox8 choice for rightward segments, where the offset
                            ' starts from the elbow sz instead of sz_vege.
                            If CheckBox8.Checked = True Then
                                sz = pontvisszafromszogtavolsag(sz(0), sz(1), -eltavolitas * szoveg_magassaga - szoveg_magassaga, ujszog + Math.PI / 2)
                            Else
                                sz = pontvisszafromszogtavolsag(sz(0), sz(1), eltavolitas * szoveg_magassaga, ujszog + Math.PI / 2)
                            End If
                            Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz, szoveg_magassaga)
                            Text.Rotation = ujszog
                            Text.Layer = layername
                        End If
                        If vonal_szog = Math.PI / 2.0 Then
                            LineO.Delete()
                            LineO2.Delete()
                        End If
                    End If

                End If
                ' The end elevation is looked up separately. It reuses the angle, leader length,
                ' height and layer name of the start elevation, and makes that layer when the start
                ' elevation made none.
                M_szoveg = ""
                M_szoveg_keres = "szakasz végmagassága (m)"


                Dim n As Integer = splitADAT.length - 1
                Dim cx As Integer = 0
                While (cx <= n)
                    If splitADAT(cx) = M_szoveg_keres Then
                        M_szoveg = M_szoveg & splitADAT(cx + 1)
                    End If
                    cx = cx + 1
                End While

                ' The end elevation uses the same positive-number test. An end value can be drawn
                ' even when the start value was missing.
                If M_szoveg <> "" And Val(M_szoveg) > 0 Then
                    acaddoc.Layers.Add(layername)
                    ' Same two-decimal formatting as the start elevation: 98 becomes "98.00".
                    M_szoveg = STringVesszo(Format(Val(STringVesszo(M_szoveg)), "###0.00"))
                    felirat_hossza = szoveghossza(M_szoveg, szoveg_magassaga)
                    ' The end elevation is drawn only for index 1 or 3, so index 0 shows only the
                    ' start value and index 3 shows both.
                    If ComboBox4.SelectedIndex.ToString() = "1" Or ComboBox4.SelectedIndex.ToString() = "3" Then
                        vonal_szog = szoveg_alapvonal * Math.PI / 180.0
                        Dim ujszog As Double
                        ' The end label follows the last segment read backward from p3, matching
                        ' the other end-mode labels.
                        ujszog = vonalszogfromtwopoints(p3, p)
                        If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                            sz = pontvisszafromszogtavolsag(p3(0), p3(1), szoveg_hossza, ujszog - vonal_szog)
                        Else
                            sz = pontvisszafromszogtavolsag(p3(0), p3(1), szoveg_hossza, ujszog + vonal_szog)
                        End If
                        Dim sz_vege(2) As Double
                        sz_vege = pontvisszafromszogtavolsag(sz(0), sz(1), felirat_hossza, ujszog)
                        Dim LineO As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(p3, sz)
                        Dim LineO2 As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(sz, sz_vege)
                        LineO.Layer = layername
                        LineO2.Layer = layername
                        If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                            ' The CheckBox8 side rule applies to the end elevation too, so both
                            ' elevation labels flip together.
                            If CheckBox8.Checked = True Then
                                sz_vege = pontvisszafromszogtavolsag(sz_vege(0), sz_vege(1), -eltavolitas * szoveg_magassaga - szoveg_magassaga, ujszog - Math.PI / 2)
                            Else
                                sz_vege = pontvisszafromszogtavolsag(sz_vege(0), sz_vege(1), eltavolitas * szoveg_magassaga, ujszog - Math.PI / 2)
                            End If
                            Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz_vege, szoveg_magassaga)
                            Text.Rotation = ujszog + Math.PI
                            Text.Layer = layername
                        Else
                            If CheckBox8.Checked = True Then
                                sz = pontvisszafromszogtavolsag(sz(0), sz(1), -eltavolitas * szoveg_magassaga - szoveg_magassaga, ujszog + Math.PI / 2)
                            Else
                                sz = pontvisszafromszogtavolsag(sz(0), sz(1), eltavolitas * szoveg_magassaga, ujszog + Math.PI / 2)
                            End If
                            Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz, szoveg_magassaga)
                            Text.Rotation = ujszog
                            Text.Layer = layername
                        End If
                        ' A 90° leader angle deletes both end-elevation leader lines, as for the
                        ' start label.
                        If vonal_szog = Math.PI / 2.0 Then
                            LineO.Delete()
                            LineO2.Delete()
                        End If
                    End If
                End If



            Catch ex As Exception

            End Try
        End If

        ' Reload after the elevation block; this block never changes p1 or p2, but the reload
        ' keeps each block independent.
        p1(0) = policoords(0)
        p1(1) = policoords(1)

        p2(0) = policoords(2)
        p2(1) = policoords(3)

        p3(0) = policoords(szoveg_oldal_szam - 1)
        p3(1) = policoords(szoveg_oldal_szam - 0)

        p(0) = policoords(szoveg_oldal_szam - 3)
        p(1) = policoords(szoveg_oldal_szam - 2)

        ' -5- Hossz getext
        If CheckBox5.Checked = True Then
            ' Block 5: length label, inside a Try like blocks 2 and 4.
            Try
                Dim vonal_szog As Double
                Dim szoveg_alapvonal As Double
                Dim szoveg_hossza As Double
                Dim szoveg_magassaga As Double
                Dim felirat_hossza As Double
                Dim M_szoveg As String = ""
                ' The segment length value is read from splitADAT.
                Dim M_szoveg_keres As String = "vezetékszakasz hossza (m)"
                Dim layername As String
                vonal_szog = Val(TextBox15.Text)
                szoveg_alapvonal = vonal_szog
                szoveg_hossza = Val(TextBox14.Text)
                szoveg_magassaga = Val(TextBox13.Text)
                layername = folia + "_hossz_felirat"
                If vonal_szog < 0.0 Or vonal_szog > 90 Then
                    Exit Sub
                End If

                ' fejléc periméter keresése
                If szoveg_hossza < 0 Then
                    Exit Sub
                End If
                If szoveg_magassaga <= 0 Then
                    Exit Sub
                End If
                ' Concatenates every matching value before the positivity check.
                Dim m As Integer = splitADAT.length - 1
                Dim ciklusk As Integer = 0
                While (ciklusk <= m)
                    If splitADAT(ciklusk) = M_szoveg_keres Then
                        M_szoveg = M_szoveg & splitADAT(ciklusk + 1)
                    End If
                    ciklusk = ciklusk + 1
                End While

                ' As with elevations, the length must parse to a number greater than 0 for
                ' anything to be drawn.
                If M_szoveg <> "" And Val(M_szoveg) > 0 Then

                    Dim leIrO_layer As Gcad.GcadLayer
                    Dim CUR_color As Gcad.GcadAcCmColor
                    leIrO_layer = acaddoc.Layers.Add(layername)
                    If CheckBox10.Checked = True Then
                        Try
                            CUR_color = leIrO_layer.TrueColor
                            Dim color_ = layerNeWcolor.ToString().Split(",")
                            If color_.length = 1 Then
                                CUR_color.ColorIndex = Convert.ToInt32(layerNeWcolor)
                                leIrO_layer.TrueColor = CUR_color
                            End If
                            If color_.length = 3 Then
                                Dim Rc As Integer = Convert.ToInt32(color_(0).ToString)
                                Dim Gc As Integer = Convert.ToInt32(color_(1).ToString)
                                Dim Bc As Integer = Convert.ToInt32(color_(2).ToString)
                                CUR_color.SetRGB(Rc, Gc, Bc)
                                leIrO_layer.TrueColor = CUR_color
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                    ' The format string is "###" followed by the text of the selected ComboBox7
                    ' item, so that item decides the decimals. An item "0.0" gives "###0.0". With
                    ' no selection the index is -1, the lookup throws, and the Catch skips the
                    ' rest of this block.
                    Dim formazo_szoveg = "###" + ComboBox7.Items(ComboBox7.SelectedIndex).ToString()
                    ' Formats the length with that pattern, for example 12.345 with "###0.0"
                    ' becomes "12.3", wrapped by STringVesszo on both sides like the elevations.
                    M_szoveg = STringVesszo(Format(Val(STringVesszo(M_szoveg)), formazo_szoveg))
                    felirat_hossza = szoveghossza(M_szoveg, szoveg_magassaga)
                    ' ComboBox5 selects the anchor for the length label; 0 and 3 draw at the
                    ' start.
                    If ComboBox5.SelectedIndex.ToString() = "0" Or ComboBox5.SelectedIndex.ToString() = "3" Then
                        vonal_szog = szoveg_alapvonal * Math.PI / 180.0
                        Dim ujszog As Double
                        ujszog = vonalszogfromtwopoints(p1, p2)
                        If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                            sz = pontvisszafromszogtavolsag(p1(0), p1(1), szoveg_hossza, ujszog - vonal_szog)
                        Else
                            sz = pontvisszafromszogtavolsag(p1(0), p1(1), szoveg_hossza, ujszog + vonal_szog)
                        End If
                        Dim sz_vege(2) As Double
                        sz_vege = pontvisszafromszogtavolsag(sz(0), sz(1), felirat_hossza, ujszog)
                        Dim LineO As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(p1, sz)
                        Dim LineO2 As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(sz, sz_vege)
                        LineO.Layer = layername
                        LineO2.Layer = layername
                        If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                            sz_vege = pontvisszafromszogtavolsag(sz_vege(0), sz_vege(1), eltavolitas * szoveg_magassaga, ujszog - Math.PI / 2)
                            Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz_vege, szoveg_magassaga)
                            Text.Rotation = ujszog + Math.PI
                            Text.Layer = layername
                        Else
                            sz = pontvisszafromszogtavolsag(sz(0), sz(1), eltavolitas * szoveg_magassaga, ujszog + Math.PI / 2)
                            Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz, szoveg_magassaga)
                            Text.Rotation = ujszog
                            Text.Layer = layername
                        End If
                        If vonal_szog = Math.PI / 2.0 Then
                            LineO.Delete()
                            LineO2.Delete()
                        End If
                    End If
                    ' 1 and 3 draw at the end.
                    If ComboBox5.SelectedIndex.ToString = "1" Or ComboBox5.SelectedIndex.ToString = "3" Then
                        vonal_szog = szoveg_alapvonal * Math.PI / 180.0
                        Dim ujszog As Double
                        ujszog = vonalszogfromtwopoints(p3, p)
                        If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                            sz = pontvisszafromszogtavolsag(p3(0), p3(1), szoveg_hossza, ujszog - vonal_szog)
                        Else
                            sz = pontvisszafromszogtavolsag(p3(0), p3(1), szoveg_hossza, ujszog + vonal_szog)
                        End If
                        Dim sz_vege(2) As Double
                        sz_vege = pontvisszafromszogtavolsag(sz(0), sz(1), felirat_hossza, ujszog)
                        Dim LineO As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(p3, sz)
                        Dim LineO2 As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(sz, sz_vege)
                        LineO.Layer = layername
                        LineO2.Layer = layername
                        If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                            sz_vege = pontvisszafromszogtavolsag(sz_vege(0), sz_vege(1), eltavolitas * szoveg_magassaga, ujszog - Math.PI / 2)
                            Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz_vege, szoveg_magassaga)
                            Text.Rotation = ujszog + Math.PI
                            Text.Layer = layername
                        Else
                            sz = pontvisszafromszogtavolsag(sz(0), sz(1), eltavolitas * szoveg_magassaga, ujszog + Math.PI / 2)
                            Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz, szoveg_magassaga)
                            Text.Rotation = ujszog
                            Text.Layer = layername
                        End If
                        If vonal_szog = Math.PI / 2.0 Then
                            LineO.Delete()
                            LineO2.Delete()
                        End If
                    End If
                    ' The length label also supports the midpoint anchor.
                    If ComboBox5.SelectedIndex.ToString() = "2" Then
                        Dim felezo_ponto As Object
                        felezo_ponto = poli_felezo_kovetpont(policoords)
                        p1(0) = felezo_ponto(0)
                        p1(1) = felezo_ponto(1)
                        p2(0) = felezo_ponto(2)
                        p2(1) = felezo_ponto(3)
                        vonal_szog = szoveg_alapvonal * Math.PI / 180.0
                        Dim ujszog As Double
                        ujszog = vonalszogfromtwopoints(p1, p2)
                        ' Half-length shift for the vertical-leader case, as in the other midpoint
                        ' branches.
                        If vonal_szog = Math.PI / 2.0 Then
                            sz = pontvisszafromszogtavolsag(p1(0), p1(1), -felirat_hossza / 2, ujszog)
                            p1(0) = sz(0) : p1(1) = sz(1)
                        End If
                        If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                            sz = pontvisszafromszogtavolsag(p1(0), p1(1), szoveg_hossza, ujszog - vonal_szog)
                        Else
                            sz = pontvisszafromszogtavolsag(p1(0), p1(1), szoveg_hossza, ujszog + vonal_szog)
                        End If
                        Dim sz_vege(2) As Double
                        sz_vege = pontvisszafromszogtavolsag(sz(0), sz(1), felirat_hossza, ujszog)
                        Dim LineO As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(p1, sz)
                        Dim LineO2 As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(sz, sz_vege)
                        LineO.Layer = layername
                        LineO2.Layer = layername
                        If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                            sz_vege = pontvisszafromszogtavolsag(sz_vege(0), sz_vege(1), eltavolitas * szoveg_magassaga, ujszog - Math.PI / 2)
                            Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz_vege, szoveg_magassaga)
                            Text.Rotation = ujszog + Math.PI
                            Text.Layer = layername
                        Else
                            sz = pontvisszafromszogtavolsag(sz(0), sz(1), eltavolitas * szoveg_magassaga, ujszog + Math.PI / 2)
                            Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz, szoveg_magassaga)
                            Text.Rotation = ujszog
                            Text.Layer = layername
                        End If
                        If vonal_szog = Math.PI / 2.0 Then
                            LineO.Delete()
                            LineO2.Delete()
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try

        End If
        ' -6- Anyagjellemző
        p1(0) = policoords(0)
        ' Reload before the material block; block 5's midpoint mode may have overwritten p1 and
        ' p2.
        p1(1) = policoords(1)

        p2(0) = policoords(2)
        p2(1) = policoords(3)

        p3(0) = policoords(szoveg_oldal_szam - 1)
        p3(1) = policoords(szoveg_oldal_szam - 0)

        p(0) = policoords(szoveg_oldal_szam - 3)
        p(1) = policoords(szoveg_oldal_szam - 2)
        ' Block 6: material label assembled from several splitADAT keys, inside a Try.
        If CheckBox6.Checked = True Then
            Try
                ' Anyagjellemző             -1-
                ' vízszintes kiterjedés     -2-
                ' függőleges kiterjedés     -3-
                Dim vonal_szog As Double
                Dim szoveg_alapvonal As Double
                Dim szoveg_hossza As Double
                Dim szoveg_magassaga As Double
                Dim felirat_hossza As Double
                Dim M_szoveg As String = ""
                ' The first key gives the base text; repeated occurrences concatenate.
                Dim M_szoveg_keres As String = "anyag"
                Dim layername As String
                vonal_szog = Val(TextBox18.Text)
                szoveg_alapvonal = vonal_szog
                szoveg_hossza = Val(TextBox17.Text)
                szoveg_magassaga = Val(TextBox16.Text)
                layername = folia + "_anyag_felirat"
                If vonal_szog < 0.0 Or vonal_szog > 90 Then
                    Exit Sub
                End If

                ' fejléc periméter keresése
                If szoveg_hossza < 0 Then
                    Exit Sub
                End If
                If szoveg_magassaga <= 0 Then
                    Exit Sub
                End If
                ' Lookup for the base material value.
                Dim m As Integer = splitADAT.length - 1
                Dim ciklusk As Integer = 0
                While (ciklusk <= m)
                    If splitADAT(ciklusk) = M_szoveg_keres Then
                        M_szoveg = M_szoveg & splitADAT(ciklusk + 1)
                    End If
                    ciklusk = ciklusk + 1
                End While
                ' The two extents are read separately and joined to the base text only when both
                ' are present and positive.
                Dim vz_kiterjedes As String = ""
                Dim fgg_kiterjedes As String = ""
                ' Horizontal extent lookup.
                M_szoveg_keres = "vízszintes kiterjedés"
                Dim m2 As Integer = splitADAT.length - 1
                Dim ck2 As Integer = 0
                While (ck2 <= m2)
                    If splitADAT(ck2) = M_szoveg_keres Then
                        ' Plain assignment, not concatenation, so when the key repeats, the last
                        ' occurrence wins.
                        vz_kiterjedes = splitADAT(ck2 + 1)
                    End If
                    ck2 = ck2 + 1
                End While
                M_szoveg_keres = "függőleges kiterjedés"
                Dim m3 As Integer = splitADAT.length - 1
                Dim ck3 As Integer = 0
                While (ck3 <= m3)
                    If splitADAT(ck3) = M_szoveg_keres Then
                        fgg_kiterjedes = splitADAT(ck3 + 1)
                    End If
                    ck3 = ck3 + 1
                End While
                ' Both extents must be non-empty and parse to more than 0. If either is missing or
                ' zero, no size is appended.
                If vz_kiterjedes <> "" And fgg_kiterjedes <> "" And Val(vz_kiterjedes) > 0 And Val(fgg_kiterjedes) > 0 Then
                    ' Equal extents are appended once with no space. Material "KPE" with both
                    ' extents "110" gives "KPE110".
                    If vz_kiterjedes = fgg_kiterjedes Then
                        M_szoveg = M_szoveg + vz_kiterjedes
                    Else
                        ' Different extents are joined with a slash after a space. "KPE" with 110
                        ' and 90 gives "KPE 110/90".
                        M_szoveg = M_szoveg + " " + vz_kiterjedes + "/" + fgg_kiterjedes
                    End If
                End If

                ' Every occurrence of this further key appends its value after a space, following
                ' any extents already added.
                M_szoveg_keres = "méret"
                Dim m4 As Integer = splitADAT.length - 1
                Dim ck4 As Integer = 0
                While (ck4 <= m4)
                    If splitADAT(ck4) = M_szoveg_keres Then
                        ' The space is added even when the text is still empty, so a lone value
                        ' "X" yields " X", which passes the non-empty test below.
                        M_szoveg = M_szoveg + " " & splitADAT(ck4 + 1)
                    End If
                    ck4 = ck4 + 1
                End While

                ' The label is drawn if any of the material, extents or further key produced text.
                If M_szoveg <> "" Then


                    Dim leIrO_layer As Gcad.GcadLayer
                    Dim CUR_color As Gcad.GcadAcCmColor
                    leIrO_layer = acaddoc.Layers.Add(layername)
                    If CheckBox10.Checked = True Then
                        Try
                            CUR_color = leIrO_layer.TrueColor
                            Dim color_ = layerNeWcolor.ToString().Split(",")
                            If color_.length = 1 Then
                                CUR_color.ColorIndex = Convert.ToInt32(layerNeWcolor)
                                leIrO_layer.TrueColor = CUR_color
                            End If
                            If color_.length = 3 Then
                                Dim Rc As Integer = Convert.ToInt32(color_(0).ToString)
                                Dim Gc As Integer = Convert.ToInt32(color_(1).ToString)
                                Dim Bc As Integer = Convert.ToInt32(color_(2).ToString)
                                CUR_color.SetRGB(Rc, Gc, Bc)
                                leIrO_layer.TrueColor = CUR_color
                            End If
                        Catch ex As Exception

                        End Try
                    End If

                    ' szöveg hosszának meghatározása
                    felirat_hossza = szoveghossza(M_szoveg, szoveg_magassaga)
                    ' ComboBox6 selects the material anchor; 0 and 3 draw at the start.
                    If ComboBox6.SelectedIndex.ToString() = "0" Or ComboBox6.SelectedIndex.ToString() = "3" Then
                        vonal_szog = szoveg_alapvonal * Math.PI / 180.0
                        Dim ujszog As Double
                        ujszog = vonalszogfromtwopoints(p1, p2)
                        If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                            sz = pontvisszafromszogtavolsag(p1(0), p1(1), szoveg_hossza, ujszog - vonal_szog)
                        Else
                            sz = pontvisszafromszogtavolsag(p1(0), p1(1), szoveg_hossza, ujszog + vonal_szog)
                        End If
                        Dim sz_vege(2) As Double
                        sz_vege = pontvisszafromszogtavolsag(sz(0), sz(1), felirat_hossza, ujszog)
                        Dim LineO As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(p1, sz)
                        Dim LineO2 As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(sz, sz_vege)
                        LineO.Layer = layername
                        LineO2.Layer = layername
                        If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                            sz_vege = pontvisszafromszogtavolsag(sz_vege(0), sz_vege(1), eltavolitas * szoveg_magassaga, ujszog - Math.PI / 2)
                            Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz_vege, szoveg_magassaga)
                            Text.Rotation = ujszog + Math.PI
                            Text.Layer = layername
                        Else
                            sz = pontvisszafromszogtavolsag(sz(0), sz(1), eltavolitas * szoveg_magassaga, ujszog + Math.PI / 2)
                            Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz, szoveg_magassaga)
                            Text.Rotation = ujszog
                            Text.Layer = layername
                        End If
                        If vonal_szog = Math.PI / 2.0 Then
                            LineO.Delete()
                            LineO2.Delete()
                        End If
                    End If
                    ' 1 and 3 draw at the end, along the last segment backward.
                    If ComboBox6.SelectedIndex.ToString() = "1" Or ComboBox6.SelectedIndex.ToString() = "3" Then
                        vonal_szog = szoveg_alapvonal * Math.PI / 180.0
                        Dim ujszog As Double
                        ujszog = vonalszogfromtwopoints(p3, p)
                        If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                            sz = pontvisszafromszogtavolsag(p3(0), p3(1), szoveg_hossza, ujszog - vonal_szog)
                        Else
                            sz = pontvisszafromszogtavolsag(p3(0), p3(1), szoveg_hossza, ujszog + vonal_szog)
                        End If
                        Dim sz_vege(2) As Double
                        sz_vege = pontvisszafromszogtavolsag(sz(0), sz(1), felirat_hossza, ujszog)
                        Dim LineO As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(p3, sz)
                        Dim LineO2 As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(sz, sz_vege)
                        LineO.Layer = layername
                        LineO2.Layer = layername
                        If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                            sz_vege = pontvisszafromszogtavolsag(sz_vege(0), sz_vege(1), eltavolitas * szoveg_magassaga, ujszog - Math.PI / 2)
                            Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz_vege, szoveg_magassaga)
                            Text.Rotation = ujszog + Math.PI
                            Text.Layer = layername
                        Else
                            sz = pontvisszafromszogtavolsag(sz(0), sz(1), eltavolitas * szoveg_magassaga, ujszog + Math.PI / 2)
                            Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz, szoveg_magassaga)
                            Text.Rotation = ujszog
                            Text.Layer = layername
                        End If
                        If vonal_szog = Math.PI / 2.0 Then
                            LineO.Delete()
                            LineO2.Delete()
                        End If
                    End If
                    ' 2 draws at the midpoint pair. This is the last block, so no reload follows.
                    If ComboBox6.SelectedIndex.ToString() = "2" Then
                        Dim felezo_ponto As Object
                        felezo_ponto = poli_felezo_kovetpont(policoords)
                        p1(0) = felezo_ponto(0)
                        p1(1) = felezo_ponto(1)
                        p2(0) = felezo_ponto(2)
                        p2(1) = felezo_ponto(3)
                        vonal_szog = szoveg_alapvonal * Math.PI / 180.0
                        Dim ujszog As Double
                        ujszog = vonalszogfromtwopoints(p1, p2)
                        ' Vertical-leader centring shift, identical to the other midpoint
                        ' branches.
                        If vonal_szog = Math.PI / 2.0 Then
                            sz = pontvisszafromszogtavolsag(p1(0), p1(1), -felirat_hossza / 2, ujszog)
                            p1(0) = sz(0) : p1(1) = sz(1)
                        End If
                        If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                            sz = pontvisszafromszogtavolsag(p1(0), p1(1), szoveg_hossza, ujszog - vonal_szog)
                        Else
                            sz = pontvisszafromszogtavolsag(p1(0), p1(1), szoveg_hossza, ujszog + vonal_szog)
                        End If
                        Dim sz_vege(2) As Double
                        sz_vege = pontvisszafromszogtavolsag(sz(0), sz(1), felirat_hossza, ujszog)
                        Dim LineO As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(p1, sz)
                        Dim LineO2 As Gcad.GcadLine = acaddoc.ModelSpace.AddLine(sz, sz_vege)
                        LineO.Layer = layername
                        LineO2.Layer = layername
                        If ujszog > Math.PI / 2.0 And ujszog < 1.5 * Math.PI Then
                            sz_vege = pontvisszafromszogtavolsag(sz_vege(0), sz_vege(1), eltavolitas * szoveg_magassaga, ujszog - Math.PI / 2)
                            Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz_vege, szoveg_magassaga)
                            Text.Rotation = ujszog + Math.PI
                            Text.Layer = layername
                        Else
                            sz = pontvisszafromszogtavolsag(sz(0), sz(1), eltavolitas * szoveg_magassaga, ujszog + Math.PI / 2)
                            Dim Text As Gcad.GcadText = acaddoc.ModelSpace.AddText(M_szoveg, sz, szoveg_magassaga)
                            Text.Rotation = ujszog
                            Text.Layer = layername
                        End If
                        ' With a 90° leader angle only the material text stays; both leader lines
                        ' are deleted.
                        If vonal_szog = Math.PI / 2.0 Then
                            LineO.Delete()
                            LineO2.Delete()
                        End If
                    End If

                End If

            Catch ex As Exception

            End Try
        End If
    End Sub


End Class
