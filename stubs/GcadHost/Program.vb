' Stand-in for the CAD host program: it does the host's part and no more. It opens one drawing,
' loads the plug-in, finds its CommandMethod commands and runs each command name typed on standard
' input on the UI thread, with a Windows Forms message loop running so palettes and dialogs live.
' While a command runs, its prompts read the following lines; "QUIT" or end of input ends it.
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports GrxCAD.Runtime

Module Program
    Private ReadOnly commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>One instance of each command class per document, as the host keeps them.</summary>
    Private ReadOnly instances As New Dictionary(Of Type, Object)

    <STAThread>
    Sub Main(args As String())
        If args.Length < 1 Then
            Console.WriteLine("GcadHost.exe <drawing path> [plug-in dll]")
            Exit Sub
        End If
        GcadStandIn.HardwareDescription.WriteWhereMissing()
        GrxCAD.ApplicationServices.Application.AcadApplication = New GcadVbaLib.GcadApplication(Path.GetFullPath(args(0)))
        Dim plugin = If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SHAPEimportV20Lib.dll"))
        For Each type In Assembly.LoadFrom(Path.GetFullPath(plugin)).GetTypes()
            For Each method In type.GetMethods()
                Dim command = method.GetCustomAttribute(Of CommandMethodAttribute)()
                If command IsNot Nothing Then commands(command.GlobalName) = method
            Next
        Next
        Console.WriteLine("Commands: " & String.Join(" ", commands.Keys))

        ' A hidden form whose handle lets the reader thread run commands on the UI thread.
        Dim ui As New Form
        Dim handle = ui.Handle
        Dim reader As New Thread(
            Sub()
                Do
                    Console.Write("Command: ")
                    Dim line = Console.In.ReadLine()
                    If line Is Nothing OrElse line.Trim().ToUpperInvariant() = "QUIT" Then Exit Do
                    If line.Trim() <> "" Then ui.Invoke(Sub() Run(line.Trim()))
                Loop
                ui.Invoke(Sub() Application.ExitThread())
            End Sub) With {.IsBackground = True}
        reader.Start()
        Application.Run()
    End Sub

    Private Sub Run(name As String)
        If Not commands.ContainsKey(name) Then
            Console.WriteLine("Unknown command: " & name)
            Exit Sub
        End If
        Dim method = commands(name)
        Try
            If Not instances.ContainsKey(method.DeclaringType) Then instances(method.DeclaringType) = Activator.CreateInstance(method.DeclaringType)
            method.Invoke(instances(method.DeclaringType), Nothing)
        Catch ex As Exception
            Console.WriteLine("Command " & name & " failed: " & If(ex.InnerException, ex).ToString())
        End Try
    End Sub
End Module
