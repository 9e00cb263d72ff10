Imports System.IO
Imports System.Management
Imports System.Security.AccessControl
Imports Gma.System.MouseKeyHook
Imports GrxCAD.ApplicationServices
Imports GrxCAD.DatabaseServices
Imports GrxCAD.Geometry
Imports GrxCAD.Runtime
Imports Microsoft.Win32


''' <summary>
''' Builds a machine-bound licence code for a GrxCAD add-in and checks it against a local key file
''' and a downloaded list. ellenor reads BIOS, capability and CPU registry values and the first
''' network adapter's MAC address. It cleans each through the KG_Convstring helpers and folds them
''' into a dashed 19-character code with KG_SystemBiosVersionJPG, and KG_keygenok turns that code
''' into a 12-character serial. KG_ellenorok, KG_ellenorokNET and KG_ellenorokNETkill compare the
''' serial with stored or downloaded lines, and the kill variant keeps its verdict in the
''' MTJIGSTRING drawing variable. KG_SYS2 writes registry and system-variable markers that KG_SYSF
''' reads back, while merendelo and phprequestki show or send the code.
''' </summary>
Public Class protect
    Private igenylokod As String

    ''' <summary>
    ''' Initializes TheApp, then casts its active document to the GcadDocument automation type that
    ''' the other methods use. AppActivate only brings the CAD window forward, and any failure there
    ''' is ignored, so a document is still returned.
    ''' </summary>
    Public Function AcadThisDrawing()
        TheApp.Initialize()
        Dim doc As GcadVbaLib.GcadDocument
        doc = CType(TheApp.Acad.Application.ActiveDocument, GcadVbaLib.GcadDocument)
        Try
            AppActivate(TheApp.Acad.Application.Name)
        Catch e As Exception
        End Try
        Return doc
    End Function

    ''' <summary>
    ''' Samples 15 characters from two hardware strings and shifts them into a dashed code of five
    ''' 3-character groups, 19 characters in all. KG_SzoBe supplies eleven samples and KG_szobe1
    ''' supplies four. The result is also kept in igenylokod.
    ''' </summary>
    Private Function KG_SystemBiosVersionJPG(ByVal KG_SzoBe As String, KG_szobe1 As String)
        Dim p1 = 75
        Dim p2 = 45
        Dim p3 = 25
        Dim p4 = 30
        Dim p5 = 60
        Dim p6 = 10
        Dim p7 = 1
        Dim p8 = 2
        Dim p9 = 66

        Dim p10 = 55
        Dim p11 = 88
        Dim p12 = 101

        Dim p13 = 30
        Dim p14 = 55
        Dim p15 = 20


        Dim kg_string As String = ""

        ' Each position is a percentage of a length, truncated by Fix and clamped to at least 1,
        ' so it never passes the end. With hossz = 20, p1 gives 15, p2 gives 9 and p9 gives 13
        ' (13.2 truncated). An empty input makes Mid return "", which shortens the code.
        Dim hossz As Integer = KG_SzoBe.Length
        Dim hossz1 As Integer = KG_szobe1.Length

        Dim kg_poz As Integer = Fix(hossz1 / 2)
        If kg_poz < 1 Then kg_poz = 1
        kg_string = kg_string + Mid(KG_szobe1, kg_poz, 1)
        kg_poz = Fix(hossz * p1 / 100)
        If kg_poz < 1 Then kg_poz = 1
        kg_string = kg_string + Mid(KG_SzoBe, kg_poz, 1)
        kg_poz = Fix(hossz * p2 / 100)
        If kg_poz < 1 Then kg_poz = 1
        kg_string = kg_string + Mid(KG_SzoBe, kg_poz, 1)


        ' The dashes end up at positions 4, 8, 12 and 16, and the loop below passes them through
        ' unchanged, so the group layout survives the shift.
        kg_string = kg_string & "-"

        kg_poz = Fix(hossz * p3 / 100)
        If kg_poz < 1 Then kg_poz = 1
        kg_string = kg_string + Mid(KG_SzoBe, kg_poz, 1)
        kg_poz = Fix(1)
        If kg_poz < 1 Then kg_poz = 1
        kg_string = kg_string + Mid(KG_szobe1, kg_poz, 1)
        kg_poz = Fix(hossz * p4 / 100)
        If kg_poz < 1 Then kg_poz = 1
        kg_string = kg_string + Mid(KG_SzoBe, kg_poz, 1)


        kg_string = kg_string & "-"
        kg_poz = Fix(hossz * p5 / 100)
        If kg_poz < 1 Then kg_poz = 1
        kg_string = kg_string + Mid(KG_SzoBe, kg_poz, 1)
        kg_poz = Fix(hossz * p6 / 100)
        If kg_poz < 1 Then kg_poz = 1
        kg_string = kg_string + Mid(KG_SzoBe, kg_poz, 1)

        kg_poz = Fix(hossz1 * p7 / 5)
        If kg_poz < 1 Then kg_poz = 1
        kg_string = kg_string + Mid(KG_szobe1, kg_poz, 1)

        kg_string = kg_string & "-"
        kg_poz = Fix(hossz1 * p8 / 3)
        If kg_poz < 1 Then kg_poz = 1
        kg_string = kg_string + Mid(KG_szobe1, kg_poz, 1)

        kg_poz = Fix(hossz * p9 / 100)
        If kg_poz < 1 Then kg_poz = 1
        kg_string = kg_string + Mid(KG_SzoBe, kg_poz, 1)

        kg_poz = Fix(hossz)
        If kg_poz < 1 Then kg_poz = 1
        kg_string = kg_string + Mid(KG_SzoBe, kg_poz, 1)

        kg_string = kg_string & "-"

        kg_poz = Fix(hossz * p13 / 100)
        If kg_poz < 1 Then kg_poz = 1
        kg_string = kg_string + Mid(KG_SzoBe, kg_poz, 1)
        kg_poz = Fix(hossz * p14 / 100)
        If kg_poz < 1 Then kg_poz = 1
        kg_string = kg_string + Mid(KG_SzoBe, kg_poz, 1)
        kg_poz = Fix(hossz * p15 / 100)
        If kg_poz < 1 Then kg_poz = 1
        kg_string = kg_string + Mid(KG_SzoBe, kg_poz, 1)


        ' Each non-dash character is shifted by its 1-based position minus 2, plus 4 more from
        ' position 7 on. Results in 1-9, A-Z or a-z are kept, and anything else becomes p10, p11
        ' or p12 by range, so no output character is '0'. Example: 'A' (65) at position 1 gives 64
        ' and falls back to p10, 'A' at position 2 stays 'A', and 'a' at position 7 gives 97 + 5 +
        ' 4 = 106, 'j'.
        Dim kg_i As Integer, kg_i2 As Integer
        Dim kg_string2 As String = ""
        Dim kg_van As String
        Dim kg_hossz As Integer
        kg_hossz = kg_string.Length
        For kg_i = 1 To kg_hossz
            kg_van = "NEM"
            If Mid(kg_string, kg_i, 1) <> "-" Then

                kg_i2 = Asc(Mid(kg_string, kg_i, 1))
                kg_i2 = kg_i2 + kg_i - 2
                If kg_i > 6 Then kg_i2 = kg_i2 + 4
                If kg_i2 >= 49 And kg_i2 <= 57 Then
                    kg_string2 = kg_string2 & Chr(kg_i2)
                    kg_van = "OK"

                End If
                If kg_i2 >= 65 And kg_i2 <= 90 Then
                    kg_string2 = kg_string2 & Chr(kg_i2)
                    kg_van = "OK"

                End If
                If kg_i2 >= 97 And kg_i2 <= 122 Then
                    kg_string2 = kg_string2 & Chr(kg_i2)
                    kg_van = "OK"

                End If

                If kg_van = "NEM" Then
                    If kg_i2 >= 0 And kg_i2 <= 80 Then kg_i2 = p10
                    If kg_i2 >= 80 And kg_i2 <= 160 Then kg_i2 = p11
                    If kg_i2 >= 160 Then kg_i2 = p12

                    kg_string2 = kg_string2 & Chr(kg_i2)

                End If
            Else
                kg_string2 = kg_string2 & "-"

            End If

        Next

        kg_string = kg_string2
        igenylokod = kg_string

        Return kg_string
    End Function


    ''' <summary>
    ''' Drops every character found in Jel1, including the digit 0, and reverses what remains, so
    ''' "12.0-3" becomes "123" and then "321". KG_keygenok uses it both to count a code's
    ''' significant characters and to clean the formatted serial.
    ''' </summary>
    Private Function KG_Convstringok(ByVal SzoBe As String)
        Dim VisszaSzoBe As String = ""
        Dim Jel1 As String

        Dim i As Integer
        Dim SzoBeHossz As Integer = SzoBe.Length
        Jel1 = " -()/?:.,*<>@&;!+=[]{}0"

        For i = 1 To SzoBeHossz
            If Not Jel1.Contains(Mid(SzoBe, i, 1)) Then
                VisszaSzoBe = VisszaSzoBe & Mid(SzoBe, i, 1)
            End If
        Next
        VisszaSzoBe = StrReverse(VisszaSzoBe)
        Return VisszaSzoBe
    End Function
    ''' <summary>
    ''' Turns a machine code into a 12-character serial, but only when stripping Jel1 characters
    ''' leaves exactly 15. A full 19-character code from ellenor does this: it has four dashes and
    ''' no zeros. Any other length returns Nothing.
    ''' </summary>
    Private Function KG_keygenok(ByVal KG_kodbe As String)
        Dim serial As Double = 0
        Dim keszserial As String
        Dim hossz As Integer
        Dim i As Integer
        hossz = Len(KG_Convstringok(KG_kodbe))


        If hossz = 15 Then

            ' The sum and the products read KG_kodbe through the String indexer, which is
            ' zero-based, so indexes 1 to 15 address the raw code with its dashes rather than the
            ' cleaned text.
            For i = 1 To 15
                serial = serial + Asc(KG_kodbe(i))
            Next

            serial = serial / Asc(KG_kodbe(1)) / Asc(KG_kodbe(3)) / Asc(KG_kodbe(6)) * Asc(KG_kodbe(2)) * Asc(KG_kodbe(9))
            serial = serial * Asc(KG_kodbe(11)) * Asc(KG_kodbe(12)) * Asc(KG_kodbe(5)) * Asc(KG_kodbe(3))
            serial = serial * Asc(KG_kodbe(13)) * Asc(KG_kodbe(14)) * Asc(KG_kodbe(15)) * 2 + Asc(KG_kodbe(15)) * 8 + 12888
            serial = ((serial + 711) * 2 - 456) * 3
            serial = (serial * 3) + 8796354
            ' Fixing ten decimals gives one text per value. KG_Convstringok then removes the
            ' decimal separator (point or comma, both are in Jel1) and every zero, and reverses
            ' the digits. The first 12 characters of that reversed text form the serial.
            keszserial = Format(serial, "###0.0000000000")
            keszserial = KG_Convstringok(keszserial)
            keszserial = Mid(keszserial, 1, 12)

        Else

        End If
        Return keszserial

    End Function
    ''' <summary>
    ''' Keeps ordinary characters, drops the other Jel1 punctuation and replaces each '0' with a
    ''' letter, counting down from code 88. After 67 the counter wraps back to 88, so the sequence
    ''' repeats every 22 zeros. The text is reversed at the end: "A0B0" gives "AXBW" and then
    ''' "WBXA".
    ''' </summary>
    Private Function KG_Convstring(ByVal SzoBe As String)
        Dim VisszaSzoBe As String
        Dim Jel1 As String
        Dim i As Integer
        Dim SzoBeHossz As Integer = SzoBe.Length
        Dim ASCII_CH As Integer = 88
        VisszaSzoBe = ""
        Jel1 = " -()/?:.,*<>@&;!+=[]{}0"
        For i = 1 To SzoBeHossz
            If Not Jel1.Contains(Mid(SzoBe, i, 1)) Then
                VisszaSzoBe = VisszaSzoBe & Mid(SzoBe, i, 1)
            Else
                If Mid(SzoBe, i, 1) = "0" Then
                    VisszaSzoBe = VisszaSzoBe & Chr(ASCII_CH)
                    ASCII_CH = ASCII_CH - 1
                    If ASCII_CH = 66 Then ASCII_CH = 88

                End If


            End If
        Next
        VisszaSzoBe = StrReverse(VisszaSzoBe)
        Return VisszaSzoBe
    End Function
    ''' <summary>
    ''' Cleans like KG_Convstring, but the zero counter never wraps. A colon-separated MAC address
    ''' holds at most 12 zero digits, so the codes stay between 88 and 77.
    ''' </summary>
    Private Function KG_ConvstringMAC(ByVal SzoBe As String)
        Dim VisszaSzoBe As String
        Dim Jel1 As String
        Dim i As Integer
        Dim SzoBeHossz As Integer = SzoBe.Length
        Dim ASCII_CH As Integer = 88
        VisszaSzoBe = ""
        Jel1 = " -()/?:.,*<>@&;!+=[]{}0"

        For i = 1 To SzoBeHossz
            If Not Jel1.Contains(Mid(SzoBe, i, 1)) Then
                VisszaSzoBe = VisszaSzoBe & Mid(SzoBe, i, 1)

            Else
                If Mid(SzoBe, i, 1) = "0" Then
                    VisszaSzoBe = VisszaSzoBe & Chr(ASCII_CH)
                    ASCII_CH = ASCII_CH - 1
                End If

            End If
        Next
        VisszaSzoBe = StrReverse(VisszaSzoBe)
        Return VisszaSzoBe
    End Function

    ''' <summary>
    ''' Builds the machine code. The first input to KG_SystemBiosVersionJPG is the cleaned
    ''' SystemBiosVersion lines followed by the cleaned Capabilities value. The second is the
    ''' cleaned CPU 0 Identifier, FeatureSet and VendorIdentifier text. When a MAC address is found,
    ''' its digits replace the last three groups.
    ''' </summary>
    Public Function ellenor()
        Dim hkeyReg As String
        Dim keyReg As RegistryKey
        Dim keyRoot As RegistryKey
        Dim MTJCCWL As String = ""
        Dim MTJCCWL2 As String
        Dim valueArray() As String
        Dim uzunluk As Integer
        Dim i As Integer
        Dim mtj_papney As String
        Dim mtj_papney2 As String = ""
        Dim up As Integer

        keyRoot = Registry.LocalMachine
        keyReg = keyRoot.OpenSubKey("HARDWARE\DESCRIPTION\System")

        For Each hkeyReg In keyReg.GetValueNames()
            If hkeyReg = "SystemBiosVersion" Then

                ' SystemBiosVersion is read as a string array, and its lines are joined without
                ' separators before cleaning.
                valueArray = CType(keyReg.GetValue(hkeyReg), String())

                uzunluk = UBound(valueArray)
                For i = 0 To uzunluk
                    MTJCCWL = MTJCCWL + valueArray(i)
                Next

                MTJCCWL = CStr(KG_Convstring(MTJCCWL))

            End If
        Next

        keyReg = keyRoot.OpenSubKey("HARDWARE\DESCRIPTION\System")

        For Each hkeyReg In keyReg.GetValueNames()
            If hkeyReg = "Capabilities" Then
                mtj_papney = CStr(keyReg.GetValue(hkeyReg))
                MTJCCWL = MTJCCWL & KG_Convstring(mtj_papney)

            End If
        Next

        ' A missing key makes OpenSubKey return Nothing, and the loop then throws. No Try covers
        ' these registry reads, so the exception reaches the caller: KG_ellenorok and
        ' KG_ellenorokNET turn it into False, and KG_ellenorokNETkill into True.
        keyReg = keyRoot.OpenSubKey("HARDWARE\DESCRIPTION\System\CentralProcessor\0")
        For Each hkeyReg In keyReg.GetValueNames()
            If hkeyReg = "Identifier" Then
                mtj_papney2 = CStr(keyReg.GetValue(hkeyReg))
                mtj_papney2 = CStr(KG_Convstring(mtj_papney2))
            End If
        Next
        ' When Identifier is absent or cleans to an empty string, the BIOS text is used instead,
        ' so the second input is not empty before the feature and vendor text is appended.
        If mtj_papney2 = "" Then mtj_papney2 = MTJCCWL


        MTJCCWL2 = ""

        keyReg = keyRoot.OpenSubKey("HARDWARE\DESCRIPTION\System\CentralProcessor\0")
        For Each hkeyReg In keyReg.GetValueNames()
            If hkeyReg = "FeatureSet" Then
                MTJCCWL2 = CStr(keyReg.GetValue(hkeyReg))
                MTJCCWL2 = CStr(KG_Convstring(MTJCCWL2))
            End If
        Next

        mtj_papney2 = mtj_papney2 + MTJCCWL2

        keyReg = keyRoot.OpenSubKey("HARDWARE\DESCRIPTION\System\CentralProcessor\0")
        For Each hkeyReg In keyReg.GetValueNames()
            If hkeyReg = "VendorIdentifier" Then
                MTJCCWL2 = CStr(keyReg.GetValue(hkeyReg))
                MTJCCWL2 = CStr(KG_Convstring(MTJCCWL2))
            End If
        Next

        mtj_papney2 = mtj_papney2 + MTJCCWL2

        ' Assigning to the function name sets the return value without leaving the function, so
        ' the MAC step below can still rewrite it.
        ellenor = CStr(KG_SystemBiosVersionJPG(MTJCCWL, mtj_papney2))

        ' up counts adapters that report a MAC address, so only the first one WMI returns is used.
        ' WMI failures are swallowed and leave mac empty.
        up = 1
        'Kell mac
        Dim mac As String = ""
        Dim Query As String

        Try
            Query = "SELECT * FROM Win32_NetworkAdapterConfiguration"

            Dim query2 As ManagementObjectSearcher = New ManagementObjectSearcher(Query)
            Dim queryCollection As ManagementObjectCollection = query2.Get()

            For Each mo As ManagementObject In queryCollection
                Dim networkInterface As String = CStr(mo.Item("MacAddress"))

                If networkInterface IsNot Nothing Then
                    If up = 1 Then
                        mac = networkInterface
                    End If
                    up = up + 1

                End If
            Next
        Catch ex As Exception

        End Try


        ' A MAC shorter than 9 characters, or none at all, leaves the hardware-only code
        ' unchanged. Otherwise the first 7 characters (two groups and their dash) are kept, and
        ' the reversed MAC supplies three 3-character groups. That gives 19 characters again, with
        ' the MAC's trailing digits first.
        If Not Len(mac) < 9 Then

            mac = CStr(KG_ConvstringMAC(mac))


            ellenor = Mid(ellenor, 1, 7) & "-" & Mid(mac, 1, 3) & "-" & Mid(mac, 4, 3) & "-" & Mid(mac, 7, 3)
        End If

    End Function


    ''' <summary>
    ''' Looks for the serial in a key file beside the add-in assembly and returns True only on an
    ''' exact match. Any read, parse or hardware-query error gives False.
    ''' </summary>
    Public Function KG_ellenorok(ByVal fname As String)
        KG_ellenorok = False

        Try
            Dim assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim Hely = assembly.CodeBase
            Hely = Mid(Hely, 9, Hely.LastIndexOf("/") - 7)

            Dim reader As StreamReader = New StreamReader(Hely & fname)
            Dim line, kg_rendel As String
            Dim poz1 As Integer, ossz As Integer
            Dim kg_line As Integer
            Dim j As Integer

            line = reader.ReadLine()
            poz1 = Int(Mid(line, 1, 2))
            ossz = Int(Mid(line, 3, 2))
            KG_ellenorok = False
            'azonosito----------------------------
            Dim kg2 As String = ""
            kg2 = CStr(ellenor())
            Dim kg8 As String
            kg8 = CStr(KG_keygenok(kg2))
            kg_rendel = ""
            ' At the start line, the first character of that line and of each following line is
            ' collected. kg_line is then set to 100 so the For loop ends after this pass, and a
            ' start line outside 2 to 100 is never found.
            For kg_line = 2 To 100
                line = reader.ReadLine()
                If kg_line = poz1 Then
                    For j = 1 To ossz
                        kg_rendel = kg_rendel + Mid(line, 1, 1)
                        line = reader.ReadLine()
                    Next
                    kg_line = 100
                End If
            Next
            reader.Close()
            If kg8 = kg_rendel Then KG_ellenorok = True

        Catch ex As Exception
            KG_ellenorok = False
        End Try
    End Function
    ''' <summary>
    ''' Downloads a list of serials, one per line, and returns True if any line equals this
    ''' machine's serial exactly. A failed request or read returns False. TLS 1.2 is set for the
    ''' whole process before the request.
    ''' </summary>
    Public Function KG_ellenorokNET()

        KG_ellenorokNET = False
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        Try
            Dim url = "https://licensing.example/data/srok.txt"
            Dim ws As New System.Net.WebClient
            Dim web As System.IO.Stream = ws.OpenRead(url)
            Dim line As String
            Dim kg_sor As String

            Dim reader As New System.IO.StreamReader(web)
            KG_ellenorokNET = False
            'azonosito----------------------------
            Dim kg2 As String = ""
            kg2 = CStr(ellenor())
            Dim kg8 As String
            kg8 = CStr(KG_keygenok(kg2))
            line = reader.ReadLine
            ' Reading stops at the first empty line. At end of stream ReadLine returns Nothing,
            ' which VB string comparison treats as equal to "", so the loop also ends there.
            While line <> ""
                kg_sor = line

                If kg8 = kg_sor Then KG_ellenorokNET = True
                line = reader.ReadLine()

            End While
            reader.Close()

        Catch ex As Exception
            KG_ellenorokNET = False
        End Try

    End Function
    ''' <summary>
    ''' Checks the same list for revocation. Only lines that start with the serial and carry extra
    ''' text count. KILL makes the result False and stores "ABCD" in MTJIGSTRING, while LIVE stores
    ''' "abcd". Lines equal to the serial and download failures leave the result True.
    ''' </summary>
    Public Function KG_ellenorokNETkill()

        Dim doc As GcadVbaLib.GcadDocument = CType(AcadThisDrawing(), GcadVbaLib.GcadDocument)

        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        KG_ellenorokNETkill = True
        Try
            Dim url = "https://licensing.example/data/srok.txt"
            Dim ws As New System.Net.WebClient
            Dim web As System.IO.Stream = ws.OpenRead(url)
            Dim line As String
            Dim kg_sor As String

            Dim reader As New System.IO.StreamReader(web)
            KG_ellenorokNETkill = True
            'azonosito----------------------------
            Dim kg2 As String = ""
            Dim kg8 As String
            kg2 = CStr(ellenor())


            kg8 = CStr(KG_keygenok(kg2))

            'kill---------------------------
            line = reader.ReadLine
            While line <> ""
                kg_sor = line

                ' If one line holds both words, KILL still sets the result False, but LIVE then
                ' overwrites the variable with "abcd".
                If kg8 = Mid(kg_sor, 1, kg8.Length) Then
                    If kg_sor.Length = kg8.Length Then
                    Else

                        'lejart-------------------------killed
                        If kg_sor.Contains("KILL") Then
                            KG_ellenorokNETkill = False
                            doc.SetVariable("MTJIGSTRING", "ABCD")
                        End If
                        If kg_sor.Contains("LIVE") Then
                            doc.SetVariable("MTJIGSTRING", "abcd")

                        End If
                    End If


                End If

                line = reader.ReadLine()

            End While
            reader.Close()

        Catch ex As Exception
            KG_ellenorokNETkill = True
        End Try

        ' The variable is checked after the Try, so an "ABCD" left by an earlier call keeps the
        ' result False even when the list cannot be fetched, until a LIVE line resets it. The
        ' comparison is case-sensitive under the default Option Compare Binary, so "abcd" does not
        ' count.
        If doc.GetVariable("MTJIGSTRING") = "ABCD" Then KG_ellenorokNETkill = False

    End Function
    ''' <summary>
    ''' Command that shows the order dialog with a request code. The code is the machine code, the
    ''' part of the application caption before its first dash, and "-V22". The same text fills
    ''' Label1 and TextBox9, and ellenor runs once for each.
    ''' </summary>
    <CommandMethod("SpProbaRendel")>
    Public Sub merendelo()
        Dim doc As GcadVbaLib.GcadDocument = CType(AcadThisDrawing(), GcadVbaLib.GcadDocument)
        Dim proba As New protect
        Dim str1 As Object
        Dim protectta As New protectRENDEL

        str1 = TheApp.Acad.Caption.Split("-")

        protectta.Label1.Text = proba.ellenor().ToString + "-" + str1(0).ToString + "-V22"
        protectta.TextBox9.Text = proba.ellenor().ToString + "-" + str1(0).ToString + "-V22"

        protectta.ShowDialog()

    End Sub

    ''' <summary>
    ''' Only the argument "LOFASZ" does anything. It sets HPMAXLINES and MAXSORT to the values
    ''' KG_SYSF expects and writes the two registry values KG_SYSF reads back. These are Options
    ''' under SOFTWARE\CAD Soft and Value under the LanguageProfile subkey of the kg_tipkulcs key in
    ''' the CTF TIP branch.
    ''' </summary>
    Private Sub KG_SYS2(ByVal KG_mehet As String)

        Dim kg_eredmeny As String
        Dim kulcs As Microsoft.Win32.RegistryKey
        Dim keyRoot As RegistryKey
        Dim i As String
        Dim kg_tipkulcs As String = "{6A0DB3B0-7CA7-8233-A628-1FC2E05A754F}"

        Dim doc As GcadVbaLib.GcadDocument

        kg_eredmeny = "NEM"
        doc = DirectCast(AcadThisDrawing(), GcadVbaLib.GcadDocument)


        If KG_mehet = "LOFASZ" Then

            doc.SetVariable("HPMAXLINES", 20004)
            doc.SetVariable("MAXSORT", 1001)

            keyRoot = Registry.CurrentUser
            kulcs = keyRoot.OpenSubKey("SOFTWARE", True)
            kulcs.CreateSubKey("CAD Soft", RegistryKeyPermissionCheck.ReadWriteSubTree)
            kulcs.Close()

            kulcs = keyRoot.OpenSubKey("SOFTWARE\CAD Soft", True)

            i = "FolderOK"
            kulcs.SetValue("Options", i)

            ' Failures while creating the CTF TIP keys are ignored here. The CAD Soft writes above
            ' sit outside this Try and are not caught in this method.
            Try
                kulcs = keyRoot.OpenSubKey("SOFTWARE\Microsoft\CTF\TIP", True)

                kulcs.CreateSubKey(kg_tipkulcs, RegistryKeyPermissionCheck.ReadWriteSubTree)
                kulcs.Close()

                kulcs = keyRoot.OpenSubKey("SOFTWARE\Microsoft\CTF\TIP\" + kg_tipkulcs, True)
                kulcs.CreateSubKey("LanguageProfile", RegistryKeyPermissionCheck.ReadWriteSubTree)
                kulcs.Close()


                kulcs = keyRoot.OpenSubKey("SOFTWARE\Microsoft\CTF\TIP\" + kg_tipkulcs + "\LanguageProfile", True)

                i = "438572"
                kulcs.SetValue("Value", i)
            Catch ex As Exception

            End Try

        End If
    End Sub
    ''' <summary>
    ''' Runs KG_SYS2 with the same argument and returns "NEM" whatever it did.
    ''' </summary>
    Function KG_SYS(ByVal KG_mehet As String)
        KG_SYS2(KG_mehet)

        KG_SYS = "NEM"
    End Function
    ''' <summary>
    ''' Returns "VIZILO" only when all four markers written by KG_SYS2 hold their values, otherwise
    ''' "KACSAMADAR". A missing registry key makes GetValueNames throw inside the Try, which leaves
    ''' kg1 or kg2 empty, so the comparison fails.
    ''' </summary>
    Function KG_SYSF()


        KG_SYSF = "KACSAMADAR"

        Dim kulcs As Microsoft.Win32.RegistryKey
        Dim keyRoot As RegistryKey
        Dim i As String
        Dim KG_SYS2 As String = "{6A0DB3B0-7CA7-8233-A628-1FC2E05A754F}"
        Dim doc As GcadVbaLib.GcadDocument

        doc = DirectCast(AcadThisDrawing(), GcadVbaLib.GcadDocument)
        Dim kg1 As String = ""
        Dim kg2 As String = ""
        Dim kg3 As String = "NEMJO"
        Dim kg4 As String = "NEMJO"

        Try

            keyRoot = Registry.CurrentUser
            kulcs = keyRoot.OpenSubKey("SOFTWARE\CAD Soft", True)
            kg1 = ""
            kg2 = ""
            ' kg3 and kg4 hold the expected values and are set only inside the Try. If the first
            ' key is missing, kg1 stays empty and kg4 keeps "NEMJO", so no pair can match.
            kg3 = "FolderOK"
            For Each i In kulcs.GetValueNames()
                If i = "Options" Then
                    kg1 = CStr(kulcs.GetValue(i))

                End If
            Next

            kulcs = keyRoot.OpenSubKey("SOFTWARE\Microsoft\CTF\TIP\" + KG_SYS2 + "\LanguageProfile", True)
            kg4 = "438572"
            For Each i In kulcs.GetValueNames()
                If i = "Value" Then
                    kg2 = CStr(kulcs.GetValue(i))

                End If
            Next

        Catch ex As Exception

        End Try

        If doc.GetVariable("HPMAXLINES") = 20004 Then
            If doc.GetVariable("MAXSORT") = 1001 Then
                If kg1 = kg3 Then
                    If kg2 = kg4 Then
                        KG_SYSF = "VIZILO"
                    End If
                End If
            End If
        End If


    End Function
    ''' <summary>
    ''' Sends the machine code with the "-V22" suffix to a web endpoint as a query value. The reply
    ''' is read to the end and closed. Any network or server error is swallowed, so the caller
    ''' learns nothing either way.
    ''' </summary>
    Sub phprequestki()
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        Try

            Dim kg2 = ""
            Dim phpname As String
            kg2 = ""
            phpname = "https://licensing.example/data/rcode.php?rcod="
            kg2 = phpname & ellenor().ToString + "-V22"
            Dim phpoutput As System.String
            'megnyitjuk az url-t

            Dim req As System.Net.WebRequest = System.Net.WebRequest.Create(kg2)
            Dim resp As System.Net.WebResponse = req.GetResponse()

            Dim stream As System.IO.Stream = resp.GetResponseStream()
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(stream)
            phpoutput = sr.ReadToEnd()
            sr.Close()
            resp.Close()

        Catch ex As Exception

        End Try
    End Sub
End Class
