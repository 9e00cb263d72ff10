' Registers CAD commands that each open a docked palette hosting one user control. Every command
' first runs the same licence gate. It then builds its palette set and control only once and keeps
' them in its own pair of fields. Later runs of that command on the same instance just make the
' existing palette visible again. No two commands share fields, so the two commands that host
' UCblockCsereMadat build and keep separate controls and palettes.
Imports System.Runtime.InteropServices.Marshal
Imports GrxCAD
Imports GrxCAD.DatabaseServices
Imports GrxCAD.EditorInput
Imports GrxCAD.Geometry
Imports GrxCAD.Overrule
Imports GrxCAD.Runtime
Imports GrxCAD.Windows

Public Class inditUC
    ''' <summary>
    ''' Initialises TheApp and returns the active document. Unlike the map command's version, it
    ''' does not activate the application window.
    ''' </summary>
    Public Function AcadThisDrawing()
        Call TheApp.Initialize()
        Dim ThisDrawing As GcadVbaLib.GcadDocument = TheApp.Acad.Application.ActiveDocument
        Return ThisDrawing
    End Function

    ''' <summary>
    ''' Each pal/uc pair belongs to exactly one command below. Nothing in this class sets them back
    ''' to Nothing, so each palette and its control are created at most once per inditUC instance
    ''' and reused afterwards.
    ''' </summary>
    WithEvents pal2 As Windows.PaletteSet
    WithEvents uc2 As Control
    WithEvents pal4 As Windows.PaletteSet
    WithEvents uc4 As Control
    WithEvents pal3 As Windows.PaletteSet
    WithEvents uc3 As Control

    WithEvents pal33 As Windows.PaletteSet
    WithEvents uc33 As Control
    WithEvents pal5 As Windows.PaletteSet
    WithEvents uc5 As Control
    WithEvents pal6 As Windows.PaletteSet
    WithEvents uc6 As Control
    ''' <summary>
    ''' The licence gate is the same in every command. Both KG_ellenorok calls read the same file.
    ''' The command exits early when merendelo has run or when KG_ellenorokNETkill returns false,
    ''' and phprequestki is called only once both checks let it through.
    ''' </summary>
    <CommandMethod("SpShBlokkcsere")> _
    Public Sub ShowPaletteBCs1()
        Dim Password As New protect
        If Password.KG_ellenorok("SyteVik.lic") = True Then Password.KG_SYS("LOFASZ")
        If Password.KG_ellenorok("SyteVik.lic") = False Then
            If Password.KG_SYSF.ToString = "KACSAMADAR" Then
                If Password.KG_ellenorokNET() = False Then
                    Password.merendelo()
                    Exit Sub
                End If
            End If
        End If
        If Password.KG_ellenorokNETkill() = False Then Exit Sub

        Password.phprequestki()

        Dim sPalnev As String = "E-KÖZMŰ BLOKK CSERE"
        ' okdialog is only a flag: "OK" means pal2 has not been built yet, and "NEM" means it
        ' exists and only needs showing.
        Dim okdialog As String = "NEM"

        If pal2 Is Nothing Then
            okdialog = "OK"
        End If
        If okdialog = "NEM" Then
            pal2.Visible = True
        End If
        If okdialog = "OK" Then
            ' The control is created before the palette because its Width and Height set the
            ' palette's minimum size.
            uc2 = New UCblockCsereMadat
            pal2 = New Windows.PaletteSet(sPalnev)
            pal2.Style = (PaletteSetStyles.NameEditable Or
                PaletteSetStyles.ShowCloseButton Or
                PaletteSetStyles.ShowPropertiesMenu Or
                PaletteSetStyles.ShowAutoHideButton)
            ' The minimum size is the control's size plus 40 in height, so the palette cannot
            ' shrink below the whole control plus that margin.
            pal2.MinimumSize = New Size(uc2.Width, uc2.Height + 40)
            pal2.Add(sPalnev, uc2)
            ' Visible is set true, then false, then true, leaving the palette shown. Every command
            ' here uses the same sequence.
            pal2.Visible = True
            pal2.Visible = False
            pal2.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Same lazy creation as the block replacement command, but with pal4 and a UCblockRotate
    ''' control under its own title.
    ''' </summary>
    <CommandMethod("SpShBlokkforgatás")> _
    Public Sub ShowPaletteBR()
        Dim Password As New protect
        If Password.KG_ellenorok("SyteVik.lic") = True Then Password.KG_SYS("LOFASZ")
        If Password.KG_ellenorok("SyteVik.lic") = False Then
            If Password.KG_SYSF.ToString = "KACSAMADAR" Then
                If Password.KG_ellenorokNET() = False Then
                    Password.merendelo()
                    Exit Sub
                End If
            End If
        End If
        If Password.KG_ellenorokNETkill() = False Then Exit Sub

        Password.phprequestki()

        Dim sPalnev As String = "E-KÖZMŰ BLOKK FORGATÁS"
        Dim okdialog As String = "NEM"

        ' When pal4 already exists, only its visibility is set and no new control is made, so any
        ' state the existing UCblockRotate holds is kept between runs.
        If pal4 Is Nothing Then
            okdialog = "OK"
        End If
        If okdialog = "NEM" Then
            pal4.Visible = True
        End If
        If okdialog = "OK" Then
            uc4 = New UCblockRotate
            pal4 = New Windows.PaletteSet(sPalnev)
            pal4.Style = (PaletteSetStyles.NameEditable Or
                PaletteSetStyles.ShowCloseButton Or
                PaletteSetStyles.ShowPropertiesMenu Or
                PaletteSetStyles.ShowAutoHideButton)
            pal4.MinimumSize = New Size(uc4.Width, uc4.Height + 40)
            pal4.Add(sPalnev, uc4)
            pal4.Visible = True
            pal4.Visible = False
            pal4.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Opens the list palette: a UC2 control held in pal3, built once and shown again on later
    ''' runs.
    ''' </summary>
    <CommandMethod("SpShList")> _
    Public Sub ShowPalette()
        Dim Password As New protect
        If Password.KG_ellenorok("SyteVik.lic") = True Then Password.KG_SYS("LOFASZ")
        If Password.KG_ellenorok("SyteVik.lic") = False Then
            If Password.KG_SYSF.ToString = "KACSAMADAR" Then
                If Password.KG_ellenorokNET() = False Then
                    Password.merendelo()
                    Exit Sub
                End If
            End If
        End If
        If Password.KG_ellenorokNETkill() = False Then Exit Sub

        Password.phprequestki()

        Dim sPalnev As String = "SHAPE IMPORT lista"
        Dim okdialog As String = "NEM"

        ' pal3 is the only field checked. uc3 is assigned in the same branch, so the two are
        ' always set together.
        If pal3 Is Nothing Then
            okdialog = "OK"
        End If
        If okdialog = "NEM" Then
            pal3.Visible = True
        End If
        If okdialog = "OK" Then
            uc3 = New UC2
            pal3 = New Windows.PaletteSet(sPalnev)
            pal3.Style = (PaletteSetStyles.NameEditable Or
                PaletteSetStyles.ShowCloseButton Or
                PaletteSetStyles.ShowPropertiesMenu Or
                PaletteSetStyles.ShowAutoHideButton)
            pal3.MinimumSize = New Size(uc3.Width, uc3.Height + 40)
            pal3.Add(sPalnev, uc3)
            pal3.Visible = True
            pal3.Visible = False
            pal3.Visible = True
        End If

    End Sub
    ''' <summary>
    ''' Opens the palette titled SHAPE IMPORT, which hosts a UCfeliratok control kept in pal33 and
    ''' uc33.
    ''' </summary>
    <CommandMethod("SpShapeImport")> _
    Public Sub ShowPaletteFelirat()
        Dim Password As New protect
        If Password.KG_ellenorok("SyteVik.lic") = True Then Password.KG_SYS("LOFASZ")
        If Password.KG_ellenorok("SyteVik.lic") = False Then
            If Password.KG_SYSF.ToString = "KACSAMADAR" Then
                If Password.KG_ellenorokNET() = False Then
                    Password.merendelo()
                    Exit Sub
                End If
            End If
        End If
        If Password.KG_ellenorokNETkill() = False Then Exit Sub

        Password.phprequestki()

        Dim sPalnev As String = "SHAPE IMPORT"
        Dim okdialog As String = "NEM"

        ' Later runs only set pal33 visible, so a renamed palette (the style allows name editing)
        ' keeps its new name.
        If pal33 Is Nothing Then
            okdialog = "OK"
        End If
        If okdialog = "NEM" Then
            pal33.Visible = True
        End If
        If okdialog = "OK" Then
            uc33 = New UCfeliratok
            pal33 = New Windows.PaletteSet(sPalnev)
            pal33.Style = (PaletteSetStyles.NameEditable Or
                PaletteSetStyles.ShowCloseButton Or
                PaletteSetStyles.ShowPropertiesMenu Or
                PaletteSetStyles.ShowAutoHideButton)
            pal33.MinimumSize = New Size(uc33.Width, uc33.Height + 40)
            pal33.Add(sPalnev, uc33)
            pal33.Visible = True
            pal33.Visible = False
            pal33.Visible = True
        End If

    End Sub
    ''' <summary>
    ''' Opens the palette that hosts a UCuzem control, held in pal5 and uc5 and created on the first
    ''' run only.
    ''' </summary>
    <CommandMethod("SpShUzem")> _
    Public Sub ShowPaletteSZOLG()
        Dim Password As New protect
        If Password.KG_ellenorok("SyteVik.lic") = True Then Password.KG_SYS("LOFASZ")
        If Password.KG_ellenorok("SyteVik.lic") = False Then
            If Password.KG_SYSF.ToString = "KACSAMADAR" Then
                If Password.KG_ellenorokNET() = False Then
                    Password.merendelo()
                    Exit Sub
                End If
            End If
        End If
        If Password.KG_ellenorokNETkill() = False Then Exit Sub

        Password.phprequestki()

        Dim sPalnev As String = "SHAPE IMPORT Szolgáltató"
        Dim okdialog As String = "NEM"

        ' As in the other commands, creation and showing are mutually exclusive: exactly one
        ' branch runs per call.
        If pal5 Is Nothing Then
            okdialog = "OK"
        End If
        If okdialog = "NEM" Then
            pal5.Visible = True
        End If
        If okdialog = "OK" Then
            uc5 = New UCuzem
            pal5 = New Windows.PaletteSet(sPalnev)
            pal5.Style = (PaletteSetStyles.NameEditable Or
                PaletteSetStyles.ShowCloseButton Or
                PaletteSetStyles.ShowPropertiesMenu Or
                PaletteSetStyles.ShowAutoHideButton)
            pal5.MinimumSize = New Size(uc5.Width, uc5.Height + 40)
            pal5.Add(sPalnev, uc5)
            pal5.Visible = True
            pal5.Visible = False
            pal5.Visible = True
        End If

    End Sub
    ''' <summary>
    ''' A second block replacement command with its own title and fields. Running it never touches
    ''' pal2 or uc2.
    ''' </summary>
    <CommandMethod("SpBlokkCsereSH")> _
    Public Sub ShowPalette2newBCS()
        Dim Password As New protect
        If Password.KG_ellenorok("SyteVik.lic") = True Then Password.KG_SYS("LOFASZ")
        If Password.KG_ellenorok("SyteVik.lic") = False Then
            If Password.KG_SYSF.ToString = "KACSAMADAR" Then
                If Password.KG_ellenorokNET() = False Then
                    Password.merendelo()
                    Exit Sub
                End If
            End If
        End If
        If Password.KG_ellenorokNETkill() = False Then Exit Sub

        Password.phprequestki()

        ' Same pattern with pal6 and UCblockCsereMadat.
        Dim sPalnev As String = "Blokk csere"
        Dim okdialog As String = "NEM"

        If pal6 Is Nothing Then
            okdialog = "OK"
        End If
        If okdialog = "NEM" Then
            pal6.Visible = True
        End If
        If okdialog = "OK" Then
            ' A new UCblockCsereMadat instance is made here, separate from the one that pal2
            ' hosts.
            uc6 = New UCblockCsereMadat
            pal6 = New Windows.PaletteSet(sPalnev)
            pal6.Style = (PaletteSetStyles.NameEditable Or
                PaletteSetStyles.ShowCloseButton Or
                PaletteSetStyles.ShowPropertiesMenu Or
                PaletteSetStyles.ShowAutoHideButton)
            pal6.MinimumSize = New Size(uc6.Width, uc6.Height + 40)
            pal6.Add(sPalnev, uc6)
            pal6.Visible = True
            pal6.Visible = False
            pal6.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' The fields for the printing palette, declared next to the command that uses them. They
    ''' follow the same create-once rule as the pairs above.
    ''' </summary>
    WithEvents palPlot As Windows.PaletteSet
    WithEvents ucPlot As Control

    ''' <summary>
    ''' Opens the strip-map printing palette, which hosts a UCplot control.
    ''' </summary>
    <CommandMethod("SpNyomtatásSH")>
    Public Sub ShowPaletteTULplot()
        Dim Password As New protect
        If Password.KG_ellenorok("SyteVik.lic") = True Then Password.KG_SYS("LOFASZ")
        If Password.KG_ellenorok("SyteVik.lic") = False Then
            If Password.KG_SYSF.ToString = "KACSAMADAR" Then
                If Password.KG_ellenorokNET() = False Then
                    Password.merendelo()
                    Exit Sub
                End If
            End If
        End If
        If Password.KG_ellenorokNETkill() = False Then Exit Sub

        Password.phprequestki()

        Dim sPalnev As String = "SÁVTÉRKÉP NYOMTATÁS"
        Dim okdialog As String = "NEM"

        ' On the first run palPlot is Nothing, so the control and palette are built; afterwards
        ' only Visible is set.
        If palPlot Is Nothing Then
            okdialog = "OK"
        End If
        If okdialog = "NEM" Then
            palPlot.Visible = True
        End If
        If okdialog = "OK" Then
            ucPlot = New UCplot
            palPlot = New Windows.PaletteSet(sPalnev)
            palPlot.Style = (PaletteSetStyles.NameEditable Or
                PaletteSetStyles.ShowCloseButton Or
                PaletteSetStyles.ShowPropertiesMenu Or
                PaletteSetStyles.ShowAutoHideButton)
            ' Same sizing as the other palettes: the control's width and its height plus 40.
            palPlot.MinimumSize = New Size(ucPlot.Width, ucPlot.Height + 40)
            palPlot.Add(sPalnev, ucPlot)
            palPlot.Visible = True
            palPlot.Visible = False
            palPlot.Visible = True
        End If

    End Sub

End Class
