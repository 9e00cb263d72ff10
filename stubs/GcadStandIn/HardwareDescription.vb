' Stand-in environment: the hardware description that Windows keeps in its registry and Mono's
' registry lacks. It is written, where missing, from this machine's own /proc/cpuinfo and
' /sys/class/dmi/id. It identifies the machine and passes no check.
Imports Microsoft.Win32

Namespace GcadStandIn

    Public NotInheritable Class HardwareDescription
        Private Const SystemKey = "HARDWARE\DESCRIPTION\System"
        Private Shared ReadOnly FeatureFlags As String() = {"fpu", "vme", "de", "pse", "tsc", "msr", "pae", "mce",
            "cx8", "apic", "sep", "mtrr", "pge", "mca", "cmov", "pat", "pse36", "clflush", "mmx", "fxsr", "sse", "sse2",
            "ht", "nx", "lm", "pni", "ssse3", "sse4_1", "sse4_2", "popcnt", "aes", "avx"}

        ''' <summary>Writes the values that are missing under HKLM\HARDWARE\DESCRIPTION\System.</summary>
        Public Shared Sub WriteWhereMissing()
            Dim cpu = ReadCpuInfo()
            Dim bios = {"bios_vendor", "bios_version", "bios_date"}.Select(AddressOf ReadDmi).Where(Function(v) v <> "").ToArray()
            ' Where the machine exposes no DMI BIOS strings, the processor's model name stands in
            ' for SystemBiosVersion, while Windows holds the BIOS's own version strings there.
            If bios.Length = 0 Then bios = {cpu("model name")}
            Dim flags = cpu("flags").Split(" "c)
            Dim features = 0
            For i As Integer = 0 To FeatureFlags.Length - 1
                If flags.Contains(FeatureFlags(i)) Then features = features Or (1 << i)
            Next
            Using system = Registry.LocalMachine.CreateSubKey(SystemKey)
                WriteIfMissing(system, "SystemBiosVersion", bios, RegistryValueKind.MultiString)
                WriteIfMissing(system, "Capabilities", CInt(Val(cpu("cpuid level"))), RegistryValueKind.DWord)
            End Using
            Using processor = Registry.LocalMachine.CreateSubKey(SystemKey & "\CentralProcessor\0")
                ' Windows writes this identifier as Intel64, AMD64 or x86 followed by family,
                ' model and stepping; here the prefix is x86_64 or x86, chosen by the operating
                ' system's bitness rather than the processor vendor.
                WriteIfMissing(processor, "Identifier", If(Environment.Is64BitOperatingSystem, "x86_64", "x86") &
                    " Family " & cpu("cpu family") & " Model " & cpu("model") & " Stepping " & cpu("stepping"), RegistryValueKind.String)
                WriteIfMissing(processor, "FeatureSet", features, RegistryValueKind.DWord)
                WriteIfMissing(processor, "VendorIdentifier", cpu("vendor_id"), RegistryValueKind.String)
            End Using
        End Sub

        Private Shared Sub WriteIfMissing(key As RegistryKey, name As String, value As Object, kind As RegistryValueKind)
            If key.GetValue(name) Is Nothing Then key.SetValue(name, value, kind)
        End Sub

        ''' <summary>The first processor's "name : value" lines; a missing name reads as "".</summary>
        Private Shared Function ReadCpuInfo() As Dictionary(Of String, String)
            Dim values As New Dictionary(Of String, String)
            For Each line In IO.File.ReadLines("/proc/cpuinfo")
                Dim colon = line.IndexOf(":"c)
                If colon < 0 Then Continue For
                Dim name = line.Substring(0, colon).Trim()
                If Not values.ContainsKey(name) Then values(name) = line.Substring(colon + 1).Trim()
            Next
            For Each name In {"model name", "flags", "cpuid level", "cpu family", "model", "stepping", "vendor_id"}
                If Not values.ContainsKey(name) Then values(name) = ""
            Next
            Return values
        End Function

        Private Shared Function ReadDmi(name As String) As String
            Dim path = "/sys/class/dmi/id/" & name
            Return If(IO.File.Exists(path), IO.File.ReadAllText(path).Trim(), "")
        End Function
    End Class

End Namespace
