' Rotates single-line text, multiline text and block references in the active drawing to match a
' reference direction, and creates numbered copies of a text. Each public routine gets the
' document through AcadThisDrawing and lets the user pick on screen into one reused selection set
' named "SS01", which SelectionSetdelete clears before every SelectionSets.Add. trr and trrKP take
' the reference angle from a picked line, text, block or two-vertex polyline. For a longer
' polyline they instead measure the local segment direction near each object, using the nearest
' vertex, a small temporary circle, IntersectWith and vonalforg. trr2 turns objects by a typed
' number of degrees, and szovegnov places copies whose number steps by a typed amount.
Imports GcadVbaLib
Imports System.Math
''' <summary>
''' Has no fields. Every routine reads the active document afresh. The only state carried between
''' its steps is the "SS01" selection set in the drawing and the local variables of each routine.
''' </summary>
Public Class rotobject
    ''' <summary>
    ''' Calls TheApp.Initialize before reading TheApp.Acad, then returns the active document. No
    ''' return type is declared, so callers receive an Object and rely on assigning it to a
    ''' GcadDocument variable.
    ''' </summary>
    Function AcadThisDrawing()
        TheApp.Initialize()
        Dim AcadDoc As GcadVbaLib.GcadDocument = TheApp.Acad.Application.ActiveDocument
        Try
            ' Brings the CAD window, found by its caption, to the foreground so that on-screen
            ' picks reach it. Any failure here, such as no window having that caption, is ignored,
            ' and the document is still returned.
            AppActivate(TheApp.Acad.Application.Caption)
        Catch ex As Exception
        End Try
        Return AcadDoc
    End Function
    ''' <summary>
    ''' Removes the selection set with the given name, if the document has one, so that a following
    ''' SelectionSets.Add with the same name does not collide with a set left over from an earlier
    ''' command. Any error while enumerating or deleting is swallowed, so a name that is not present
    ''' is simply a no-op.
    ''' </summary>
    Sub SelectionSetdelete(ssname As String)
        Dim doc As GcadVbaLib.GcadDocument = AcadThisDrawing()
        Dim selcset As GcadVbaLib.GcadSelectionSet
        Try
            For Each selcset In doc.SelectionSets
                If selcset.Name = ssname Then
                    selcset.Delete()
                    ' Selection set names are unique in the collection, so the search stops at the
                    ' first match.
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns the input with every comma replaced by a period and all other characters kept in
    ''' order. For example, "12,5" becomes "12.5", which Val then reads as 12.5 instead of stopping
    ''' at the comma and giving 12. No return type is declared, so the result is passed back as an
    ''' Object.
    ''' </summary>
    Function STringVesszo(SzamBe2 As String)
        Dim STringbe As String
        Dim StringVessz As String
        Dim Sz, S2 As Integer

        STringbe = ""

        StringVessz = ","

        For Sz = 1 To SzamBe2.Length
            ' StringVessz is used as the set of characters to replace. Mid takes the single
            ' character at the 1-based position Sz, which is why the loop runs from 1 to Length
            ' and not from 0.
            If StringVessz.Contains(Mid(SzamBe2, Sz, 1)) Then
                STringbe = STringbe + "."
            Else
                STringbe = STringbe + Mid(SzamBe2, Sz, 1)
            End If
        Next

        Return STringbe
    End Function
    ''' <summary>
    ''' Gives the plain 2D Euclidean distance between the first two elements of each point, so any Z
    ''' value is ignored; for example, (0,0) and (3,4) give 5. Both parameters are late bound and
    ''' only need to be indexable. This lets the same function take Double arrays, Object arrays and
    ''' the arrays returned by InsertionPoint.
    ''' </summary>
    Function tavketpont(pont1, pont2)
        ' KET PONT KÖZÖTTI TÁVOLSÁG MÉRÉSE ÉS VISSZAADÁSA
        Return Sqrt(((pont1(0) - pont2(0)) * (pont1(0) - pont2(0))) + ((pont1(1) - pont2(1)) * (pont1(1) - pont2(1))))
    End Function
    ''' <summary>
    ''' Returns the vertex of a lightweight polyline that lies nearest to pont in plan, as a
    ''' three-element Double array whose Z stays 0. Ties keep the earlier vertex because the
    ''' comparison is strict. If no vertex lies closer than the starting value of 1000000, the array
    ''' of zeros is returned.
    ''' </summary>
    Private Function polykoordlegkozelebbi(poly As GcadLWPolyline, pont As Object)
        'A PONTHOZ LEGKÖZELEBBI POLYVONAL PONT MEGHATÁROZÁSA
        Dim koord(2) As Double
        ' ltav starts at 1000000, which stands for "no vertex found yet", so the first vertex
        ' within that range always replaces it.
        Dim polykoord As Object, i As Integer, ltav As Double
        Dim polypont(2) As Object
        ltav = 1000000
        polykoord = poly.Coordinates
        ' A lightweight polyline's Coordinates holds only X and Y for each vertex, so i advances
        ' by 2. For example, the list 0,0, 5,0, 5,5 is read as the three vertices (0,0), (5,0) and
        ' (5,5).
        For i = 0 To polykoord.length - 1 Step 2
            polypont(0) = polykoord(i)
            polypont(1) = polykoord(i + 1)
            ' The nearest vertex's values are copied element by element into koord. Because of
            ' this, later passes that refill polypont do not change the result already stored.
            Dim tavpoly As Double = tavketpont(polypont, pont)
            If tavpoly < ltav Then
                koord(0) = polypont(0)
                koord(1) = polypont(1)
                ltav = tavpoly
            End If
        Next
        Return koord
    End Function
    ''' <summary>
    ''' Performs the same nearest-vertex search as polykoordlegkozelebbi, but for a 3D polyline,
    ''' whose Coordinates holds X, Y and Z for each vertex. Z is skipped, so both the distance and
    ''' the returned point are measured in plan, and the returned Z is 0.
    ''' </summary>
    Private Function polykoordlegkozelebbi3D(poly As Gcad3DPolyline, pont As Object)
        'A PONTHOZ LEGKÖZELEBBI 3D POLYVONAL PONT MEGHATÁROZÁSA
        Dim koord(2) As Double
        Dim polykoord As Object, i As Integer, ltav As Double
        Dim polypont(2) As Object
        ltav = 1000000
        polykoord = poly.Coordinates
        ' The step of 3 skips each vertex's Z value. For example, for the list 0,0,9, 4,3,2 and
        ' pont (4,4), the second vertex wins at distance 1, and (4,3,0) is returned.
        For i = 0 To polykoord.length - 1 Step 3
            polypont(0) = polykoord(i)
            polypont(1) = polykoord(i + 1)
            Dim tavpoly As Double = tavketpont(polypont, pont)
            If tavpoly < ltav Then
                koord(0) = polypont(0)
                koord(1) = polypont(1)
                ltav = tavpoly
            End If
        Next
        Return koord
    End Function
    ''' <summary>
    ''' Measures the direction from kpont to vpont by adding a temporary line to model space,
    ''' reading its Angle in radians (0 up to 2π), and deleting the line. Angles strictly between
    ''' π/2 and 3π/2 (4.71238898038469) are reduced by π, so a left-pointing direction becomes the
    ''' matching right-pointing one and text set to it does not read upside down. For example, from
    ''' (0,0) to (-1,-1) the Angle is 3.927 and the result is 0.785.
    ''' </summary>
    Private Function vonalforg(kpont, vpont)
        ' VONAL FORGÁSSZÖGÉNEK MEGHATÁROZÁSA ÉS VONAL TÖRLÉSE
        Dim alpha As Double
        Dim doc As GcadVbaLib.GcadDocument = AcadThisDrawing()
        Dim egyvonal As GcadVbaLib.GcadLine = doc.ModelSpace.AddLine(kpont, vpont)
        alpha = egyvonal.Angle
        If alpha > PI / 2 And alpha < 4.71238898038469 Then
            alpha -= PI
        End If
        ' The line exists only to measure the angle, so it is removed before returning and the
        ' drawing is left unchanged.
        egyvonal.Delete()
        Return alpha
    End Function
    ''' <summary>
    ''' Works in two picks. The first pick is one reference object that fixes the rotation; the
    ''' second is any number of texts, multiline texts and block references whose Rotation is then
    ''' set. forgszog carries the result between the two phases. A value of -1000 or -2000 means the
    ''' reference is a lightweight or 3D polyline without exactly two vertices, kept in kspolyvonal
    ''' or kspolyvonal3D; each object then gets the direction of the polyline segment next to its
    ''' insertion point. Any error in the second phase ends the routine without a message.
    ''' </summary>
    Sub trr()
        Dim doc As GcadVbaLib.GcadDocument = AcadThisDrawing()
        Dim MySSet As GcadVbaLib.IGcadSelectionSet
        Dim selectmode As GcadVbaLib.GcSelect
        Dim elszam As Integer
        Dim valaszt As String
        Dim objektum As GcadVbaLib.GcadObject
        Dim szoveg As GcadVbaLib.GcadText
        Dim mtszoveg As GcadVbaLib.GcadMText
        Dim vonal As GcadVbaLib.GcadLine
        Dim block As GcadVbaLib.GcadBlockReference
        Dim kspolyvonal3D, vspolyvonal3D As Gcad3DPolyline
        Dim kspolyvonal, vspolyvonal As GcadVbaLib.GcadLWPolyline
        Dim keritokor As GcadVbaLib.GcadCircle
        Dim metszespolyvojel3D As Object
        Dim koord(2), vkoord(2) As Double
        Dim metszesek As Object
        Dim tavolsag, mintavolsag As Double
        Dim pkor(2), pvonal(2) As Double
        Dim alpha As Double
        elszam = 0

        Dim forgszog As Double
        Dim irvonal As Integer = 0


        selectmode = GcSelect.gcSelectionSetAll
        Dim i As Integer

        'Vonal, vagy irány vagy polyvonal azonosítása, szög vagy polyvonal meghatározása

        Do
            ' The loop repeats until elszam becomes nonzero. That happens only when exactly one
            ' object of a recognised type was picked. A pick of another type, or a wrong count
            ' answered with anything but N, starts another pass.
            doc.Utility.Prompt("Válassza ki a forgatás szögét (vonal, szöveg, block, vonallánc, 3D vonallánc):")
            ' SS01 is cleared and recreated on every pass, so SelectOnScreen always starts from an
            ' empty set.
            SelectionSetdelete("SS01")
            MySSet = doc.SelectionSets.Add("SS01")
            elszam = 0

            ' A kijelölés lekérdezése és a feltételhez kötött keresés

            MySSet.SelectOnScreen()
            ' With zero or several objects picked, the user is asked whether to retry. An error
            ' from the prompt, or an answer starting with N or n, leaves the routine without
            ' rotating anything.
            If MySSet.Count <> 1 Then
                Try
                    valaszt = doc.Utility.GetString(1, "Egy objektumot válasszon, újraválaszt [Igen/Nem]<Igen>:")
                Catch
                    Exit Sub
                End Try
                If Mid(valaszt, 1, 1) = "N" Or Mid(valaszt, 1, 1) = "n" Then
                    Exit Sub
                End If
            Else

                For Each objektum In MySSet
                    ' Text, multiline text and block references supply their own Rotation,
                    ' unchanged, as the target angle.
                    If objektum.ObjectName.ToString = "AcDbText" Then
                        elszam = 1
                        szoveg = objektum
                        forgszog = szoveg.Rotation
                    End If
                    ' A line's Angle is folded the same way as in vonalforg: values strictly
                    ' between π/2 and 3π/2 lose π, so 3.5 becomes 0.358. As a result, the same
                    ' line gives one direction whichever end it was drawn from.
                    If objektum.ObjectName.ToString = "AcDbLine" Then
                        elszam = 1
                        vonal = objektum
                        forgszog = vonal.Angle
                        If forgszog > PI / 2 And forgszog < 4.71238898038469 Then
                            forgszog -= PI
                        End If
                    End If
                    If objektum.ObjectName.ToString = "AcDbMText" Then
                        elszam = 1  'MTEXT
                        mtszoveg = objektum
                        forgszog = mtszoveg.Rotation
                    End If
                    If objektum.ObjectName.ToString = "AcDbBlockReference" Then
                        elszam = 1
                        block = objektum
                        forgszog = block.Rotation
                    End If
                    ' A lightweight polyline with exactly two vertices (four coordinates) acts
                    ' like a line, and its angle is measured with vonalforg from the first vertex
                    ' to the second. Any other vertex count stores the marker -1000 and keeps the
                    ' polyline in kspolyvonal, so that each object in the second phase can get its
                    ' own direction.
                    If objektum.ObjectName.ToString = "AcDbPolyline" Then
                        elszam = 1  '  POLY VONAL
                        kspolyvonal = objektum
                        ' metszesek is reused here only to hold the polyline's coordinate list.
                        metszesek = kspolyvonal.Coordinates
                        If metszesek.length = 4 Then
                            koord(0) = metszesek(0)
                            koord(1) = metszesek(1)
                            vkoord(0) = metszesek(2)
                            vkoord(1) = metszesek(3)
                            forgszog = vonalforg(koord, vkoord)
                        Else
                            forgszog = -1000
                        End If
                    End If
                    ' A 3D polyline is treated the same way. Six coordinates mean two vertices,
                    ' which are read at indexes 0,1 and 3,4 so that Z is skipped. Any other count
                    ' stores -2000 and keeps the polyline in kspolyvonal3D.
                    If objektum.ObjectName.ToString = "AcDb3dPolyline" Then
                        elszam = 1  '  3D POLY VONAL
                        kspolyvonal3D = objektum
                        metszesek = kspolyvonal3D.Coordinates
                        If metszesek.length = 6 Then
                            koord(0) = metszesek(0)
                            koord(1) = metszesek(1)
                            vkoord(0) = metszesek(3)
                            vkoord(1) = metszesek(4)
                            forgszog = vonalforg(koord, vkoord)
                        Else
                            forgszog = -2000
                        End If
                    End If
                Next
            End If
        Loop Until elszam <> 0
        ' The reference selection is no longer needed. The SelectionSetdelete call below then
        ' finds no SS01, and Add creates a fresh set.
        MySSet.Delete()


        ' FORGATANDÓ OBJEKTUMA(K) KIVÁLASZTÁSA
        Try
            doc.Utility.Prompt("Válassza ki a forgatandó objektumokat (szöveg, block):")

            SelectionSetdelete("SS01")
            MySSet = doc.SelectionSets.Add("SS01")

            MySSet.SelectOnScreen()

            ' Each picked object is handled according to its type, and objects of other types are
            ' passed over. irvonal counts the handled objects but does not influence any result.
            For Each objektum In MySSet
                ' A kiválasztott szöveg és attribútumai forgatása
                If objektum.ObjectName.ToString = "AcDbText" Then
                    irvonal = irvonal + 1
                    szoveg = objektum
                    ' Real angles lie far above -1000, so this branch applies the fixed reference
                    ' angle as an absolute Rotation. Only the two polyline markers fall through to
                    ' the else branch.
                    If forgszog > -1000 Then
                        szoveg.Rotation = forgszog
                    Else
                        If forgszog = -1000 Then
                            ' This finds the polyline's local direction near this text. It takes
                            ' the vertex nearest the insertion point, then finds where the
                            ' polyline crosses a circle of radius 0.1 around that vertex. That
                            ' gives one crossing point on each segment meeting at the vertex.
                            koord = polykoordlegkozelebbi(kspolyvonal, szoveg.InsertionPoint)
                            keritokor = doc.ModelSpace.AddCircle(koord, 0.1)
                            ' The intersection is computed on a copy with Elevation 0. The circle
                            ' lies at Z 0, because koord's Z is never set, and a polyline at
                            ' another elevation would not meet it. The original polyline is left
                            ' untouched, and both the copy and the circle are deleted once the
                            ' crossings are read.
                            vspolyvonal = kspolyvonal.Copy()
                            vspolyvonal.Elevation = 0
                            ' IntersectWith returns the crossings as one flat list of X,Y,Z
                            ' triples, hence the step of 3 in the loop below. With gcExtendNone,
                            ' only the real segments are tested, not their extensions.
                            metszesek = vspolyvonal.IntersectWith(keritokor, GcExtendOption.gcExtendNone)
                            keritokor.Delete()
                            mintavolsag = 1000000
                            vspolyvonal.Delete()
                            ' Of all the crossings, the one nearest the insertion point is kept.
                            ' This chooses the segment lying on the text's side of the vertex. If
                            ' there are no crossings, pvonal keeps whatever point it held before.
                            If metszesek.length > 0 Then
                                For i = 0 To metszesek.length - 1 Step 3
                                    pkor(0) = metszesek(i)
                                    pkor(1) = metszesek(i + 1)
                                    tavolsag = tavketpont(pkor, szoveg.InsertionPoint)
                                    If tavolsag < mintavolsag Then
                                        pvonal(0) = pkor(0)
                                        pvonal(1) = pkor(1)
                                        mintavolsag = tavolsag
                                    End If
                                Next
                            End If
                            ' Example: vertex (10,0) between segments to (0,0) and (20,10), with
                            ' text at (15,4). The crossings are about (9.9,0) and (10.089,0.045),
                            ' at distances 6.48 and 6.30, so the second is taken and vonalforg
                            ' gives 0.464 rad. Had (9.9,0) won, its Angle of π would have been
                            ' folded to 0.
                            forgszog = vonalforg(koord, pvonal)
                            szoveg.Rotation = forgszog
                            ' forgszog now holds the measured angle, so the marker is restored
                            ' before the next object. Otherwise every later object would receive
                            ' this object's angle through the first branch.
                            forgszog = -1000
                        End If
                        ' For a 3D polyline the same method is used. A 3D polyline has no single
                        ' Elevation, so the copy is flattened instead by setting every third
                        ' coordinate (each vertex's Z) to 0 and writing the list back to
                        ' Coordinates.
                        If forgszog = -2000 Then
                            ' koord comes from polykoordlegkozelebbi3D with Z 0, so the circle
                            ' again lies in the Z 0 plane shared by the flattened copy.
                            koord = polykoordlegkozelebbi3D(kspolyvonal3D, szoveg.InsertionPoint)
                            keritokor = doc.ModelSpace.AddCircle(koord, 0.1)
                            vspolyvonal3D = kspolyvonal3D.Copy()
                            metszespolyvojel3D = vspolyvonal3D.Coordinates
                            For i = 0 To metszespolyvojel3D.length - 1 Step 3
                                metszespolyvojel3D(i + 2) = 0
                            Next
                            vspolyvonal3D.Coordinates = metszespolyvojel3D
                            metszesek = vspolyvonal3D.IntersectWith(keritokor, GcExtendOption.gcExtendNone)
                            keritokor.Delete()
                            mintavolsag = 1000000
                            ' The flattened copy is deleted right after the intersection, so the
                            ' drawing keeps no extra entities.
                            vspolyvonal3D.Delete()
                            If metszesek.length > 0 Then
                                For i = 0 To metszesek.length - 1 Step 3
                                    pkor(0) = metszesek(i)
                                    pkor(1) = metszesek(i + 1)
                                    tavolsag = tavketpont(pkor, szoveg.InsertionPoint)
                                    If tavolsag < mintavolsag Then
                                        pvonal(0) = pkor(0)
                                        pvonal(1) = pkor(1)
                                        mintavolsag = tavolsag
                                    End If
                                Next
                            End If
                            forgszog = vonalforg(koord, pvonal)
                            szoveg.Rotation = forgszog
                            ' Restores the -2000 marker for the next object, for the same reason
                            ' as in the 2D case.
                            forgszog = -2000
                        End If
                    End If
                End If  ' szoveg vége
                ' Multiline text is handled exactly like single-line text. Its own InsertionPoint
                ' drives both the nearest-vertex search and the choice of side.
                If objektum.ObjectName.ToString = "AcDbMText" Then
                    irvonal = irvonal + 1
                    mtszoveg = objektum
                    If forgszog > -1000 Then
                        mtszoveg.Rotation = forgszog
                    Else
                        If forgszog = -1000 Then
                            ' Lightweight-polyline case for multiline text: the same
                            ' nearest-vertex, small-circle and flattened-copy steps, followed by
                            ' restoring -1000.
                            koord = polykoordlegkozelebbi(kspolyvonal, mtszoveg.InsertionPoint)
                            keritokor = doc.ModelSpace.AddCircle(koord, 0.1)
                            vspolyvonal = kspolyvonal.Copy()
                            vspolyvonal.Elevation = 0
                            metszesek = vspolyvonal.IntersectWith(keritokor, GcExtendOption.gcExtendNone)
                            keritokor.Delete()
                            mintavolsag = 1000000
                            vspolyvonal.Delete()
                            If metszesek.length > 0 Then
                                For i = 0 To metszesek.length - 1 Step 3
                                    pkor(0) = metszesek(i)
                                    pkor(1) = metszesek(i + 1)
                                    tavolsag = tavketpont(pkor, mtszoveg.InsertionPoint)
                                    If tavolsag < mintavolsag Then
                                        pvonal(0) = pkor(0)
                                        pvonal(1) = pkor(1)
                                        mintavolsag = tavolsag
                                    End If
                                Next
                            End If
                            forgszog = vonalforg(koord, pvonal)
                            mtszoveg.Rotation = forgszog
                            forgszog = -1000
                        End If
                        If forgszog = -2000 Then
                            ' 3D-polyline case for multiline text: Z is zeroed on the copy, the
                            ' crossing nearest the insertion point is chosen, and -2000 is
                            ' restored.
                            koord = polykoordlegkozelebbi3D(kspolyvonal3D, mtszoveg.InsertionPoint)
                            keritokor = doc.ModelSpace.AddCircle(koord, 0.1)
                            vspolyvonal3D = kspolyvonal3D.Copy()
                            metszespolyvojel3D = vspolyvonal3D.Coordinates
                            For i = 0 To metszespolyvojel3D.length - 1 Step 3
                                metszespolyvojel3D(i + 2) = 0
                            Next
                            vspolyvonal3D.Coordinates = metszespolyvojel3D
                            metszesek = vspolyvonal3D.IntersectWith(keritokor, GcExtendOption.gcExtendNone)
                            keritokor.Delete()
                            mintavolsag = 1000000
                            vspolyvonal3D.Delete()
                            If metszesek.length > 0 Then
                                For i = 0 To metszesek.length - 1 Step 3
                                    pkor(0) = metszesek(i)
                                    pkor(1) = metszesek(i + 1)
                                    tavolsag = tavketpont(pkor, mtszoveg.InsertionPoint)
                                    If tavolsag < mintavolsag Then
                                        pvonal(0) = pkor(0)
                                        pvonal(1) = pkor(1)
                                        mintavolsag = tavolsag
                                    End If
                                Next
                            End If
                            forgszog = vonalforg(koord, pvonal)
                            mtszoveg.Rotation = forgszog
                            forgszog = -2000
                        End If
                    End If
                End If 'mtext vége
                ' Block references follow the same rules, measured from the block's insertion
                ' point. Rotation is set absolutely, so any earlier rotation of the block is
                ' replaced rather than added to.
                If objektum.ObjectName.ToString = "AcDbBlockReference" Then
                    irvonal = irvonal + 1
                    block = objektum
                    If forgszog > -1000 Then
                        block.Rotation = forgszog
                    Else
                        If forgszog = -1000 Then
                            ' Polyline direction for a block, taken near its insertion point and
                            ' measured on a copy with Elevation 0.
                            koord = polykoordlegkozelebbi(kspolyvonal, block.InsertionPoint)
                            keritokor = doc.ModelSpace.AddCircle(koord, 0.1)
                            vspolyvonal = kspolyvonal.Copy()
                            vspolyvonal.Elevation = 0
                            metszesek = vspolyvonal.IntersectWith(keritokor, GcExtendOption.gcExtendNone)
                            keritokor.Delete()
                            mintavolsag = 1000000
                            vspolyvonal.Delete()
                            If metszesek.length > 0 Then
                                For i = 0 To metszesek.length - 1 Step 3
                                    pkor(0) = metszesek(i)
                                    pkor(1) = metszesek(i + 1)
                                    tavolsag = tavketpont(pkor, block.InsertionPoint)
                                    If tavolsag < mintavolsag Then
                                        pvonal(0) = pkor(0)
                                        pvonal(1) = pkor(1)
                                        mintavolsag = tavolsag
                                    End If
                                Next
                            End If
                            forgszog = vonalforg(koord, pvonal)
                            block.Rotation = forgszog
                            forgszog = -1000
                        End If
                        If forgszog = -2000 Then
                            ' 3D-polyline direction for a block, measured on a copy with every Z
                            ' set to 0.
                            koord = polykoordlegkozelebbi3D(kspolyvonal3D, block.InsertionPoint)
                            keritokor = doc.ModelSpace.AddCircle(koord, 0.1)
                            vspolyvonal3D = kspolyvonal3D.Copy()
                            metszespolyvojel3D = vspolyvonal3D.Coordinates
                            For i = 0 To metszespolyvojel3D.length - 1 Step 3
                                metszespolyvojel3D(i + 2) = 0
                            Next
                            vspolyvonal3D.Coordinates = metszespolyvojel3D
                            metszesek = vspolyvonal3D.IntersectWith(keritokor, GcExtendOption.gcExtendNone)
                            keritokor.Delete()
                            mintavolsag = 1000000
                            vspolyvonal3D.Delete()
                            If metszesek.length > 0 Then
                                For i = 0 To metszesek.length - 1 Step 3
                                    pkor(0) = metszesek(i)
                                    pkor(1) = metszesek(i + 1)
                                    tavolsag = tavketpont(pkor, block.InsertionPoint)
                                    If tavolsag < mintavolsag Then
                                        pvonal(0) = pkor(0)
                                        pvonal(1) = pkor(1)
                                        mintavolsag = tavolsag
                                    End If
                                Next
                            End If
                            forgszog = vonalforg(koord, pvonal)
                            block.Rotation = forgszog
                            forgszog = -2000
                        End If
                    End If
                End If 'block vége
            Next   'End For
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Turns each picked text, multiline text and block reference by an extra angle, given in
    ''' degrees as a string, instead of setting an absolute one. Texts turn about the centre of
    ''' their bounding box, so they stay visually in place. Block references only have their
    ''' Rotation increased, so they turn about their insertion point. Errors end the routine without
    ''' a message.
    ''' </summary>
    Sub trr2(forgplus As String)
        Dim doc As GcadVbaLib.GcadDocument = AcadThisDrawing()
        Dim MySSet As GcadVbaLib.IGcadSelectionSet
        Dim selectmode As GcadVbaLib.GcSelect
        Dim elszam As Integer
        Dim valaszt As String
        Dim objektum As GcadVbaLib.GcadObject
        Dim szoveg As GcadVbaLib.GcadText
        Dim mtszoveg As GcadVbaLib.GcadMText
        Dim vonal As GcadVbaLib.GcadLine
        Dim block As GcadVbaLib.GcadBlockReference
        Dim kspolyvonal3D, vspolyvonal3D As Gcad3DPolyline
        Dim kspolyvonal, vspolyvonal As GcadVbaLib.GcadLWPolyline
        Dim keritokor As GcadVbaLib.GcadCircle
        Dim metszespolyvojel3D As Object
        Dim koord(2), vkoord(2) As Double
        Dim metszesek As Object
        Dim tavolsag, mintavolsag As Double
        Dim pkor(2), pvonal(2) As Double
        Dim alpha As Double
        elszam = 0

        Dim forgszog As Double
        Dim irvonal As Integer = 0


        selectmode = GcSelect.gcSelectionSetAll


        ' FORGATANDÓ OBJEKTUMA(K) KIVÁLASZTÁSA
        Try
            doc.Utility.Prompt("Válassza ki a forgatandó objektumokat (szöveg, block):")

            SelectionSetdelete("SS01")
            MySSet = doc.SelectionSets.Add("SS01")

            MySSet.SelectOnScreen()

            ' doboz, palfa and bp are declared once and refilled for every object. bp's Z is never
            ' set, so the pivot always lies at Z 0.
            Dim doboz(2), palfa(2) As Double
            Dim bp(2) As Double
            ' The degrees string goes through Val, which reads a period as the decimal point and
            ' stops at the first character it cannot parse. The value is then converted to
            ' radians: "90" gives 1.5708, "-45" gives -0.7854, and "12,5" gives only 12 degrees.
            ' The result is held in mintavolsag.
            mintavolsag = Val(forgplus) / 180 * Math.PI

            For Each objektum In MySSet
                ' A kiválasztott szöveg és attribútumainak forgatása
                If objektum.ObjectName.ToString = "AcDbText" Then
                    szoveg = objektum

                    ' GetBoundingBox fills doboz with the lower-left corner and palfa with the
                    ' upper-right corner. Their midpoint is used as the pivot; for example,
                    ' corners (0,0) and (4,2) give (2,1).
                    szoveg.GetBoundingBox(doboz, palfa)
                    ' Az elforgatás alapjának kiszámítása: szöveg határolókeretének a közepe
                    bp(0) = (doboz(0) + palfa(0)) / 2
                    bp(1) = (doboz(1) + palfa(1)) / 2
                    ' Rotate turns the text about bp by the angle, changing both its position and
                    ' its Rotation.
                    szoveg.Rotate(bp, mintavolsag)
                End If
                If objektum.ObjectName.ToString = "AcDbMText" Then
                    mtszoveg = objektum

                    ' Multiline text is likewise turned about the middle of its bounding box.
                    mtszoveg.GetBoundingBox(doboz, palfa)
                    ' Az elforgatás alapjának kiszámítása: a szöveg határoló keretének a közepe
                    bp(0) = (doboz(0) + palfa(0)) / 2
                    bp(1) = (doboz(1) + palfa(1)) / 2
                    mtszoveg.Rotate(bp, mintavolsag)
                End If
                ' A kiválasztott blokk forgatása
                If objektum.ObjectName.ToString = "AcDbBlockReference" Then
                    block = objektum

                    ' Adding to Rotation turns the block about its own insertion point. For
                    ' example, a block at 0.5 rad turned by 90 degrees ends at 2.0708 rad.
                    block.Rotation = block.Rotation + mintavolsag

                End If
            Next   'End For

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Rotates a chosen set of objects about a user-picked point, by the difference between a
    ''' reference angle and a base object's current angle. The first pick gives l, as in trr. The
    ''' second pick gives forgszog, the base object's own angle; when l is a polyline marker, it
    ''' also replaces l with the polyline's local direction near the base object. The third pick is
    ''' then rotated by l minus forgszog, so that the base object ends up aligned with the
    ''' reference.
    ''' </summary>
    Sub trrKP()
        Dim doc As GcadVbaLib.GcadDocument = AcadThisDrawing()
        Dim MySSet As GcadVbaLib.IGcadSelectionSet
        Dim selectmode As GcadVbaLib.GcSelect
        Dim elszam As Integer
        Dim valaszt As String
        Dim objektum As GcadVbaLib.GcadObject
        Dim szoveg As GcadVbaLib.GcadText
        Dim mtszoveg As GcadVbaLib.GcadMText
        Dim vonal As GcadVbaLib.GcadLine
        Dim block As GcadVbaLib.GcadBlockReference
        Dim kspolyvonal3D, vspolyvonal3D As Gcad3DPolyline
        Dim kspolyvonal, vspolyvonal As GcadVbaLib.GcadLWPolyline
        Dim keritokor As GcadVbaLib.GcadCircle
        Dim metszespolyvojel3D As Object
        Dim koord(2), vkoord(2) As Double
        Dim vegpont(2), felezo(2) As Double
        Dim metszesek As Object
        Dim tavolsag, mintavolsag As Double
        Dim pkor(2), pvonal(2) As Double
        Dim alpha As Double
        elszam = 0

        Dim forgszog As Double
        Dim irvonal As Integer = 0
        Dim l, p As Double
        Dim i As Integer

        selectmode = GcSelect.gcSelectionSetAll

        'Vonal, vagy irány vagy polyvonal azonosítása, szög vagy polyvonal meghatározása

        Do
            ' This is the same reference pick as in trr. The loop ends once exactly one recognised
            ' object has set forgszog, and -1000 or -2000 mark a polyline whose direction is
            ' decided later.
            doc.Utility.Prompt("Válassza ki a forgatás szögét (vonal, szöveg, block, vonallánc, 3D vonallánc):")
            SelectionSetdelete("SS01")
            MySSet = doc.SelectionSets.Add("SS01")
            elszam = 0

            ' A kijelölés lekérdezése és a feltételhez kötött keresés

            MySSet.SelectOnScreen()
            If MySSet.Count <> 1 Then
                Try
                    valaszt = doc.Utility.GetString(1, "Egy objektumot válasszon, újraválaszt [Igen/Nem]<Igen>:")
                Catch
                    Exit Sub
                End Try
                If Mid(valaszt, 1, 1) = "N" Or Mid(valaszt, 1, 1) = "n" Then
                    Exit Sub
                End If
            Else

                For Each objektum In MySSet
                    If objektum.ObjectName.ToString = "AcDbText" Then
                        elszam = 1
                        szoveg = objektum
                        forgszog = szoveg.Rotation
                    End If
                    If objektum.ObjectName.ToString = "AcDbLine" Then
                        elszam = 1
                        vonal = objektum
                        forgszog = vonal.Angle
                        If forgszog > PI / 2 And forgszog < 4.71238898038469 Then
                            forgszog -= PI
                        End If
                    End If
                    If objektum.ObjectName.ToString = "AcDbMText" Then
                        elszam = 1  'MTEXT
                        mtszoveg = objektum
                        forgszog = mtszoveg.Rotation
                    End If
                    If objektum.ObjectName.ToString = "AcDbBlockReference" Then
                        elszam = 1
                        block = objektum
                        forgszog = block.Rotation
                    End If
                    If objektum.ObjectName.ToString = "AcDbPolyline" Then
                        elszam = 1  '  POLY VONAL
                        kspolyvonal = objektum
                        metszesek = kspolyvonal.Coordinates
                        If metszesek.length = 4 Then
                            koord(0) = metszesek(0)
                            koord(1) = metszesek(1)
                            vkoord(0) = metszesek(2)
                            vkoord(1) = metszesek(3)
                            forgszog = vonalforg(koord, vkoord)
                        Else
                            forgszog = -1000
                        End If
                    End If
                    If objektum.ObjectName.ToString = "AcDb3dPolyline" Then
                        elszam = 1  '  3D POLY VONAL
                        kspolyvonal3D = objektum
                        metszesek = kspolyvonal3D.Coordinates
                        If metszesek.length = 6 Then
                            koord(0) = metszesek(0)
                            koord(1) = metszesek(1)
                            vkoord(0) = metszesek(3)
                            vkoord(1) = metszesek(4)
                            forgszog = vonalforg(koord, vkoord)
                        Else
                            forgszog = -2000
                        End If
                    End If
                Next
            End If
        Loop Until elszam <> 0
        ' l keeps the reference angle or marker, because forgszog is reused for the base object's
        ' angle in the next loop.
        l = forgszog
        MySSet.Delete()

        ' FORGATANDÓ OBJEKTUM KIVÁLASZTÁSA
        Do
            ' The second pick is one base object. Only text, line, multiline text and block
            ' reference are recognised; any other type leaves elszam at 0 and the pick is asked
            ' again.
            doc.Utility.Prompt("Válassza ki a ráforgatandó  alapobjektumot (vonal, szöveg, block):")
            SelectionSetdelete("SS01")
            MySSet = doc.SelectionSets.Add("SS01")
            elszam = 0

            ' A kijelölés lekérdezése és a feltételhez kötött keresés
            MySSet.SelectOnScreen()
            If MySSet.Count <> 1 Then
                Try
                    valaszt = doc.Utility.GetString(1, "Egy objektumot válasszon, újraválaszt [Igen/Nem]<Igen>:")
                Catch
                    Exit Sub
                End Try
                If Mid(valaszt, 1, 1) = "N" Or Mid(valaszt, 1, 1) = "n" Then
                    Exit Sub
                End If
            Else


                For Each objektum In MySSet
                    If objektum.ObjectName.ToString = "AcDbText" Then
                        elszam = 1
                        szoveg = objektum
                        ' If l is a real angle, the text's Rotation is used as the current angle.
                        ' If l is a marker, forgszog still holds that same marker and selects the
                        ' polyline kind. l is then replaced by the polyline's direction near the
                        ' text's insertion point.
                        If l > -1000 Then
                            forgszog = szoveg.Rotation
                        Else
                            If forgszog = -1000 Then
                                koord = polykoordlegkozelebbi(kspolyvonal, szoveg.InsertionPoint)
                                keritokor = doc.ModelSpace.AddCircle(koord, 0.1)
                                vspolyvonal = kspolyvonal.Copy()
                                vspolyvonal.Elevation = 0
                                metszesek = vspolyvonal.IntersectWith(keritokor, GcExtendOption.gcExtendNone)
                                keritokor.Delete()
                                mintavolsag = 1000000
                                vspolyvonal.Delete()
                                If metszesek.length > 0 Then
                                    For i = 0 To metszesek.length - 1 Step 3
                                        pkor(0) = metszesek(i)
                                        pkor(1) = metszesek(i + 1)
                                        tavolsag = tavketpont(pkor, szoveg.InsertionPoint)
                                        If tavolsag < mintavolsag Then
                                            pvonal(0) = pkor(0)
                                            pvonal(1) = pkor(1)
                                            mintavolsag = tavolsag
                                        End If
                                    Next
                                End If
                                ' l now holds a real angle, so the later difference l - forgszog
                                ' no longer involves the marker.
                                l = vonalforg(koord, pvonal)
                                forgszog = szoveg.Rotation
                            End If
                            If forgszog = -2000 Then
                                ' 3D-polyline case for a text base: the flattened-copy and
                                ' small-circle method from trr, measured near the text's insertion
                                ' point.
                                koord = polykoordlegkozelebbi3D(kspolyvonal3D, szoveg.InsertionPoint)
                                keritokor = doc.ModelSpace.AddCircle(koord, 0.1)
                                vspolyvonal3D = kspolyvonal3D.Copy()
                                metszespolyvojel3D = vspolyvonal3D.Coordinates
                                For i = 0 To metszespolyvojel3D.length - 1 Step 3
                                    metszespolyvojel3D(i + 2) = 0
                                Next
                                vspolyvonal3D.Coordinates = metszespolyvojel3D
                                metszesek = vspolyvonal3D.IntersectWith(keritokor, GcExtendOption.gcExtendNone)
                                keritokor.Delete()
                                mintavolsag = 1000000
                                vspolyvonal3D.Delete()
                                If metszesek.length > 0 Then
                                    For i = 0 To metszesek.length - 1 Step 3
                                        pkor(0) = metszesek(i)
                                        pkor(1) = metszesek(i + 1)
                                        tavolsag = tavketpont(pkor, szoveg.InsertionPoint)
                                        If tavolsag < mintavolsag Then
                                            pvonal(0) = pkor(0)
                                            pvonal(1) = pkor(1)
                                            mintavolsag = tavolsag
                                        End If
                                    Next
                                End If
                                l = vonalforg(koord, pvonal)
                                forgszog = szoveg.Rotation
                            End If
                        End If
                    End If

                    ' A line has no insertion point, so its midpoint felezo is used for the
                    ' nearest-vertex and side search. For example, start (0,0) and end (4,2) give
                    ' (2,1).
                    If objektum.ObjectName.ToString = "AcDbLine" Then
                        elszam = 1
                        vonal = objektum
                        vkoord = vonal.StartPoint
                        vegpont = vonal.EndPoint
                        felezo(0) = (vkoord(0) + vegpont(0)) / 2
                        felezo(1) = (vkoord(1) + vegpont(1)) / 2
                        If l > -1000 Then
                            ' The base line's angle is folded the same way as the reference. This
                            ' keeps both sides of the difference in the same ranges.
                            forgszog = vonal.Angle
                            If forgszog > PI / 2 And forgszog < 4.71238898038469 Then
                                forgszog -= PI
                            End If
                        Else
                            If forgszog = -1000 Then
                                ' Finds the polyline vertex nearest to the line's midpoint.
                                koord = polykoordlegkozelebbi(kspolyvonal, felezo)
                                keritokor = doc.ModelSpace.AddCircle(koord, 0.1)
                                vspolyvonal = kspolyvonal.Copy()
                                vspolyvonal.Elevation = 0
                                metszesek = vspolyvonal.IntersectWith(keritokor, GcExtendOption.gcExtendNone)
                                keritokor.Delete()
                                mintavolsag = 1000000
                                vspolyvonal.Delete()
                                If metszesek.length > 0 Then
                                    For i = 0 To metszesek.length - 1 Step 3
                                        pkor(0) = metszesek(i)
                                        pkor(1) = metszesek(i + 1)
                                        tavolsag = tavketpont(pkor, felezo)
                                        If tavolsag < mintavolsag Then
                                            pvonal(0) = pkor(0)
                                            pvonal(1) = pkor(1)
                                            mintavolsag = tavolsag
                                        End If
                                    Next
                                End If
                                ' After l is measured, the line's own angle is still needed as
                                ' forgszog, so it is read and folded just like in the first
                                ' branch.
                                l = vonalforg(koord, pvonal)
                                forgszog = vonal.Angle
                                If forgszog > PI / 2 And forgszog < 4.71238898038469 Then
                                    forgszog -= PI
                                End If
                            End If
                            ' 3D-polyline case for a line base, measured near its midpoint, with
                            ' each vertex's Z set to 0 on the copy.
                            If forgszog = -2000 Then
                                koord = polykoordlegkozelebbi3D(kspolyvonal3D, felezo)
                                keritokor = doc.ModelSpace.AddCircle(koord, 0.1)
                                vspolyvonal3D = kspolyvonal3D.Copy()
                                metszespolyvojel3D = vspolyvonal3D.Coordinates
                                For i = 0 To metszespolyvojel3D.length - 1 Step 3
                                    metszespolyvojel3D(i + 2) = 0
                                Next
                                vspolyvonal3D.Coordinates = metszespolyvojel3D
                                metszesek = vspolyvonal3D.IntersectWith(keritokor, GcExtendOption.gcExtendNone)
                                keritokor.Delete()
                                mintavolsag = 1000000
                                vspolyvonal3D.Delete()
                                If metszesek.length > 0 Then
                                    For i = 0 To metszesek.length - 1 Step 3
                                        pkor(0) = metszesek(i)
                                        pkor(1) = metszesek(i + 1)
                                        tavolsag = tavketpont(pkor, felezo)
                                        If tavolsag < mintavolsag Then
                                            pvonal(0) = pkor(0)
                                            pvonal(1) = pkor(1)
                                            mintavolsag = tavolsag
                                        End If
                                    Next
                                End If
                                l = vonalforg(koord, pvonal)
                                forgszog = vonal.Angle
                                If forgszog > PI / 2 And forgszog < 4.71238898038469 Then
                                    forgszog -= PI
                                End If
                            End If
                        End If


                    End If  ' vonal vége

                    If objektum.ObjectName.ToString = "AcDbMText" Then
                        elszam = 1
                        mtszoveg = objektum
                        ' At this point forgszog still equals l from the first phase, because only
                        ' one object is picked and no other branch has run. This test therefore
                        ' picks the same case as the l test in the text and line branches.
                        If forgszog > -1000 Then
                            forgszog = mtszoveg.Rotation
                        Else
                            If forgszog = -1000 Then
                                koord = polykoordlegkozelebbi(kspolyvonal, mtszoveg.InsertionPoint)
                                keritokor = doc.ModelSpace.AddCircle(koord, 0.1)
                                vspolyvonal = kspolyvonal.Copy()
                                vspolyvonal.Elevation = 0
                                metszesek = vspolyvonal.IntersectWith(keritokor, GcExtendOption.gcExtendNone)
                                keritokor.Delete()
                                mintavolsag = 1000000
                                vspolyvonal.Delete()
                                If metszesek.length > 0 Then
                                    For i = 0 To metszesek.length - 1 Step 3
                                        pkor(0) = metszesek(i)
                                        pkor(1) = metszesek(i + 1)
                                        tavolsag = tavketpont(pkor, mtszoveg.InsertionPoint)
                                        If tavolsag < mintavolsag Then
                                            pvonal(0) = pkor(0)
                                            pvonal(1) = pkor(1)
                                            mintavolsag = tavolsag
                                        End If
                                    Next
                                End If
                                l = vonalforg(koord, pvonal)
                                forgszog = mtszoveg.Rotation
                            End If
                            ' 3D-polyline case for a multiline text base, measured near its
                            ' insertion point.
                            If forgszog = -2000 Then
                                koord = polykoordlegkozelebbi3D(kspolyvonal3D, mtszoveg.InsertionPoint)
                                keritokor = doc.ModelSpace.AddCircle(koord, 0.1)
                                vspolyvonal3D = kspolyvonal3D.Copy()
                                metszespolyvojel3D = vspolyvonal3D.Coordinates
                                For i = 0 To metszespolyvojel3D.length - 1 Step 3
                                    metszespolyvojel3D(i + 2) = 0
                                Next
                                vspolyvonal3D.Coordinates = metszespolyvojel3D
                                metszesek = vspolyvonal3D.IntersectWith(keritokor, GcExtendOption.gcExtendNone)
                                keritokor.Delete()
                                mintavolsag = 1000000
                                vspolyvonal3D.Delete()
                                If metszesek.length > 0 Then
                                    For i = 0 To metszesek.length - 1 Step 3
                                        pkor(0) = metszesek(i)
                                        pkor(1) = metszesek(i + 1)
                                        tavolsag = tavketpont(pkor, mtszoveg.InsertionPoint)
                                        If tavolsag < mintavolsag Then
                                            pvonal(0) = pkor(0)
                                            pvonal(1) = pkor(1)
                                            mintavolsag = tavolsag
                                        End If
                                    Next
                                End If
                                l = vonalforg(koord, pvonal)
                                forgszog = mtszoveg.Rotation
                            End If
                        End If
                    End If 'mtext vége


                    ' Block references behave like texts here. Their Rotation is the current
                    ' angle, and the polyline direction, when needed, is measured near the
                    ' insertion point.
                    If objektum.ObjectName.ToString = "AcDbBlockReference" Then
                        elszam = 1
                        block = objektum
                        If forgszog > -1000 Then
                            forgszog = block.Rotation
                        Else
                            If forgszog = -1000 Then
                                'VONALLÁNC + Z=0
                                koord = polykoordlegkozelebbi(kspolyvonal, block.InsertionPoint)
                                keritokor = doc.ModelSpace.AddCircle(koord, 0.1)
                                vspolyvonal = kspolyvonal.Copy()
                                vspolyvonal.Elevation = 0
                                metszesek = vspolyvonal.IntersectWith(keritokor, GcExtendOption.gcExtendNone)
                                keritokor.Delete()
                                mintavolsag = 1000000
                                vspolyvonal.Delete()
                                If metszesek.length > 0 Then
                                    For i = 0 To metszesek.length - 1 Step 3
                                        pkor(0) = metszesek(i)
                                        pkor(1) = metszesek(i + 1)
                                        tavolsag = tavketpont(pkor, block.InsertionPoint)
                                        If tavolsag < mintavolsag Then
                                            pvonal(0) = pkor(0)
                                            pvonal(1) = pkor(1)
                                            mintavolsag = tavolsag
                                        End If
                                    Next
                                End If
                                l = vonalforg(koord, pvonal)
                                forgszog = block.Rotation
                            End If
                            If forgszog = -2000 Then
                                'VONALLÁNC + Z=0
                                koord = polykoordlegkozelebbi3D(kspolyvonal3D, block.InsertionPoint)
                                keritokor = doc.ModelSpace.AddCircle(koord, 0.1)
                                vspolyvonal3D = kspolyvonal3D.Copy()
                                metszespolyvojel3D = vspolyvonal3D.Coordinates
                                For i = 0 To metszespolyvojel3D.length - 1 Step 3
                                    metszespolyvojel3D(i + 2) = 0
                                Next
                                vspolyvonal3D.Coordinates = metszespolyvojel3D
                                metszesek = vspolyvonal3D.IntersectWith(keritokor, GcExtendOption.gcExtendNone)
                                keritokor.Delete()
                                mintavolsag = 1000000
                                vspolyvonal3D.Delete()
                                If metszesek.length > 0 Then
                                    For i = 0 To metszesek.length - 1 Step 3
                                        pkor(0) = metszesek(i)
                                        pkor(1) = metszesek(i + 1)
                                        tavolsag = tavketpont(pkor, block.InsertionPoint)
                                        If tavolsag < mintavolsag Then
                                            pvonal(0) = pkor(0)
                                            pvonal(1) = pkor(1)
                                            mintavolsag = tavolsag
                                        End If
                                    Next
                                End If
                                l = vonalforg(koord, pvonal)
                                forgszog = block.Rotation
                            End If
                        End If
                    End If 'block vége
                Next
            End If
        Loop Until elszam <> 0
        ' The base selection is dropped before the objects to rotate are picked into a new SS01.
        MySSet.Delete()

        ' FORGATANDÓ OBJEKTUMA(K) KIVÁLASZTÁSA és FORGATÁSSZÖGE
        Dim bp(2) As Double

        ' elszam is nonzero whenever the loop above has ended, so this block runs every time the
        ' routine reaches it.
        If elszam > 0 Then
            Try
                doc.Utility.Prompt("Válassza ki a ráforgatandó  objektumokat :")
                SelectionSetdelete("SS01")
                MySSet = doc.SelectionSets.Add("SS01")
                elszam = 0

                ' A kijelölés lekérdezése
                MySSet.SelectOnScreen()
                ' If nothing is picked, no rotation is done. Example: a reference of 0.5 and a
                ' base text at 0.2 give a turn of 0.3 rad, after which the base's direction
                ' matches the reference.
                If MySSet.Count > 0 Then
                    ' A forgatás szögének kiszámítása a két korábbi tennivaló különbsége:
                    forgszog = l - forgszog
                    ' A forgatás bázis pontjának megállapítása
                    doc.Utility.Prompt("Kérem a forgatás bázispontját:")
                    ' GetPoint waits for a point picked in the drawing, and that point is the
                    ' pivot for every object.
                    bp = doc.Utility.GetPoint()
                    For Each objektum In MySSet
                        ' Uses the generic late-bound rotate call, so any entity type may be
                        ' included. An error from one object stops the loop, leaving the objects
                        ' already turned rotated, and the message box is shown.
                        objektum.rotate(bp, forgszog)
                    Next
                End If
            Catch ex As Exception
                MsgBox("Nem megfelelő elem választás, az egyik objektum nem forgatható !!!")
            End Try
        End If
        ' Removes the last selection set so that SS01 does not stay in the drawing after the
        ' command.
        MySSet.Delete()

    End Sub
    ''' <summary>
    ''' Lets the user pick one single-line or multiline text and type an integer step. Copies are
    ''' then placed one point at a time, and copy number e shows the original value plus e times the
    ''' step. elszam records the kind, 1 for text and 2 for multiline text, and selects which
    ''' placement loop runs.
    ''' </summary>
    Sub szovegnov()
        ' SZÖVEG AZONOSÍTÁS ÉS A + VAGY - ESETÉN A HOZZÁADANDÓ (VAGY KIVONANDÓ) ÉRTÉK KÉRÉSE
        ' EZT KÖVETŐEN EGY VAGY TÖBB LÉPÉSBEN A + OR - MEGHATÁROZOTT 
        ' ÉRTÉKEKKEL TÖBB SZÖVEG GYÁRTÁSA A KÉRDÉSKÖR MENTÉN

        Dim doc As GcadVbaLib.GcadDocument = AcadThisDrawing()
        Dim MySSet As GcadVbaLib.IGcadSelectionSet
        Dim selectmode As GcadVbaLib.GcSelect
        Dim elszam As Integer
        Dim valaszt As String
        Dim objektum As GcadVbaLib.GcadObject
        Dim szoveg As GcadVbaLib.GcadText
        Dim mtszoveg As GcadVbaLib.GcadMText
        Dim vonal As GcadVbaLib.GcadLine
        Dim block As GcadVbaLib.GcadBlockReference
        Dim pala As Double
        Dim i As Integer
        Dim pont(2) As Double
        Dim GroupCode(3) As Short
        Dim DataValue(3) As Object
        Dim hjd As Object
        Dim uj, kibovit As GcadVbaLib.GcadText
        Dim ujmt, kibovitmt As GcadVbaLib.GcadMText
        elszam = 0
        i = 0

        Dim forgszog As Double

        ' Builds a filter in group-code form that matches TEXT or MTEXT. Code -4 opens and closes
        ' the OR group, and each code 0 entry gives an entity type.
        GroupCode(0) = -4
        DataValue(0) = "<OR"
        GroupCode(1) = 0
        DataValue(1) = "TEXT"
        GroupCode(2) = 0
        DataValue(2) = "MTEXT"
        GroupCode(3) = -4
        DataValue(3) = "OR>"

        selectmode = GcSelect.gcSelectionSetAll

        Do
            doc.Utility.Prompt("Válassza ki az alapszöveget:")
            SelectionSetdelete("SS01")
            MySSet = doc.SelectionSets.Add("SS01")
            elszam = 0

            ' A kijelölés lekérdezése és a feltételhez kötött keresés
            MySSet.SelectOnScreen()
            ' As in the rotate commands, only a single object is accepted. A wrong count asks
            ' whether to retry, and an answer of N or n, or an error from the prompt, leaves the
            ' routine.
            If MySSet.Count <> 1 Then
                Try
                    valaszt = doc.Utility.GetString(1, "Egy szöveget válasszon, újraválaszt [Igen/Nem]<Igen>:")
                Catch
                    Exit Sub
                End Try
                If Mid(valaszt, 1, 1) = "N" Or Mid(valaszt, 1, 1) = "n" Then
                    Exit Sub
                End If
            Else

                ' Any type other than text or multiline text leaves elszam at 0, so the pick is
                ' asked again.
                For Each objektum In MySSet
                    If objektum.ObjectName.ToString = "AcDbText" Then
                        elszam = 1
                        szoveg = objektum
                    End If
                    If objektum.ObjectName.ToString = "AcDbMText" Then
                        elszam = 2
                        mtszoveg = objektum
                    End If
                Next
            End If

        Loop Until elszam <> 0

        If elszam = 1 Then
            Try
                doc.Utility.Prompt("Kérem a hozzáadandó (+/-) értéket:")
                ' GetInteger reads the step, which may be negative so that the numbers count down.
                Dim value As Integer = doc.Utility.GetInteger()
                Dim e As Integer = 1
                ' elszam is not changed inside this loop, so it keeps asking for points and
                ' placing copies until a call inside it throws. The Catch then leaves the routine.
                Do
                    ' A szöveg beillesztési pontjának lekérdezése
                    doc.Utility.Prompt("Kérem az új szöveg beillesztési pontját:")
                    pont = doc.Utility.GetPoint()
                    ' Every copy is made from the original text, not from the previous copy. The
                    ' shown value is therefore the original plus e times the step, not a running
                    ' sum of edited copies.
                    uj = szoveg.Copy
                    uj.InsertionPoint = pont
                    ' A kiírt szöveg emelése
                    If uj.TextString.Contains("/") Then
                        ' Text containing a slash keeps everything before the first slash and
                        ' replaces the part after it. For example, "K/3" with step 2 gives "K/5",
                        ' then "K/7". Only the first two pieces of the split are used, so anything
                        ' after a second slash is dropped.
                        hjd = uj.TextString.Split("/")
                        uj.TextString = hjd(0) & "/" & (Val(hjd(1)) + (e * value)).ToString

                        ' If the part after the slash reads as 0 through Val and is one character
                        ' long, it is stepped as a character code instead. For example, "K/a" with
                        ' step 1 gives "K/b", then "K/c". A lone "0" also takes this path, so
                        ' "K/0" with step 1 gives "K/1".
                        If Val(hjd(1)) = 0 Then
                            If hjd(1).length = 1 Then
                                uj.TextString = hjd(0) & "/" & Chr(Asc(hjd(1)) + (e * value))

                            End If
                        End If
                    Else
                        ' A kiírt szöveg emelése, ha szám képében van + '0', nullás karakterlánc megmaradjon
                        If Mid(uj.TextString, 1, 1) = "0" Then
                            ' Only one leading zero is put back, whatever the original width. "05"
                            ' with step 1 gives "06", but "09" gives "010", and "007" gives "08".
                            uj.TextString = "0" + (Val(uj.TextString) + (e * value)).ToString
                        Else
                            ' Val reads the leading number and ignores the rest, so "12A" with
                            ' step 3 gives "15". A text with no leading number counts from 0.
                            uj.TextString = (Val(uj.TextString) + (e * value)).ToString
                        End If
                    End If
                    ' e grows by one for each placed copy, so the n-th copy differs from the
                    ' original by n times the step.
                    e = e + 1
                Loop Until elszam <> 1
            Catch ex As Exception
                Exit Sub
            End Try
        End If

        ' The multiline text path repeats the single-line path using ujmt and the multiline
        ' TextString. The same slash, character-code and leading-zero rules apply.
        If elszam = 2 Then
            Try
                doc.Utility.Prompt("Kérem a hozzáadandó (+/-) értéket:")
                Dim value As Integer = doc.Utility.GetInteger()
                Dim e As Integer = 1
                Do
                    ' A szöveg beillesztési pontjának lekérdezése
                    doc.Utility.Prompt("Kérem az új szöveg beillesztési pontját:")
                    pont = doc.Utility.GetPoint()
                    ' Each multiline copy is again taken from the original mtszoveg and moved to
                    ' the picked point before its text is changed.
                    ujmt = mtszoveg.Copy
                    ujmt.InsertionPoint = pont
                    ' A kiírt szöveg emelése
                    If ujmt.TextString.Contains("/") Then
                        hjd = ujmt.TextString.Split("/")
                        ujmt.TextString = hjd(0) & "/" & (Val(hjd(1)) + (e * value)).ToString
                        If Val(hjd(1)) = 0 Then
                            If hjd(1).length = 1 Then
                                ' Single-character, non-numeric suffixes after the slash are
                                ' stepped by character code here as well, so "K/a" with step 2
                                ' gives "K/c".
                                ujmt.TextString = hjd(0) & "/" & Chr(Asc(hjd(1)) + (e * value))
                            End If
                        End If
                    Else
                        ' A kiírt szöveg emelése, ha szám képében van + '0', nullás karakterlánc megmaradjon
                        If Mid(ujmt.TextString, 1, 1) = "0" Then
                            ujmt.TextString = "0" + (Val(ujmt.TextString) + (e * value)).ToString
                        Else
                            ujmt.TextString = (Val(ujmt.TextString) + (e * value)).ToString
                        End If

                    End If
                    ' Advances the multiplier so that the next copy moves one more step away from
                    ' the original value.
                    e = e + 1
                Loop Until elszam <> 2
            Catch ex As Exception
                ' Any error in the multiline loop ends the routine. Copies placed before the error
                ' stay in the drawing.
                Exit Sub
            End Try
        End If
    End Sub
End Class
