Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports GcadVbaLib

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the plug-in's tests share: one Windows Forms UI thread, a new drawing in the stand-in
''' host, the stand-in user's answers on standard input, and a timer that records and closes the
''' modal dialogs (message boxes, folder dialogs, the order dialog).
''' </summary>
Friend Module Cad
    Private ReadOnly ui As Form = StartUi()
    ''' <summary>The texts of the message boxes that were shown, in order.</summary>
    Friend ReadOnly Messages As New List(Of String)
    ''' <summary>The other modal dialogs that were shown, closed but not disposed.</summary>
    Friend ReadOnly Dialogs As New List(Of Form)

    ' Xvfb resets whenever its last client leaves, and Mono's GDI+ opens and closes one connection
    ' just before Windows Forms opens its own, which a reset then refuses ("Could not open
    ' display"); a connection held for the whole run keeps the server from resetting.
    Private Declare Function XOpenDisplay Lib "libX11" (name As IntPtr) As IntPtr

    Private Function StartUi() As Form
        Directory.SetCurrentDirectory("/")
        GcadStandIn.HardwareDescription.WriteWhereMissing()
        XOpenDisplay(IntPtr.Zero)
        Dim ready As New ManualResetEvent(False)
        Dim window As Form = Nothing
        Dim failure As Exception = Nothing
        ' The test host swallows a thread's unhandled exception, so a window that cannot be made
        ' (no X display) is handed to the waiting thread instead of leaving it waiting for ever.
        Dim thread As New Thread(Sub()
                                     Try
                                         window = New Form
                                         Dim handle = window.Handle
                                     Catch ex As Exception
                                         failure = ex
                                     End Try
                                     ready.Set()
                                     If failure Is Nothing Then Application.Run()
                                 End Sub) With {.IsBackground = True}
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        ready.WaitOne()
        If failure IsNot Nothing Then Throw New TargetInvocationException(failure)
        Return window
    End Function

    ''' <summary>Opens a new, empty drawing in its own folder, as the host program does; the
    ''' palettes of earlier drawings are closed.</summary>
    Friend Function NewDrawing() As GcadDocument
        ui.Invoke(Sub() Application.OpenForms.OfType(Of GrxCAD.Windows.PaletteSet).ToList().ForEach(Sub(p) p.Close()))
        Dim folder = Path.Combine(Path.GetTempPath(), "rajz" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim app As New GcadApplication(Path.Combine(folder, "rajz.dwg"))
        GrxCAD.ApplicationServices.Application.AcadApplication = app
        TheApp.Close()
        Return app.ActiveDocument
    End Function

    ''' <summary>Runs the action on the UI thread with the user's answers on standard input; a
    ''' folder dialog is accepted (at the folder it opened at), every other dialog closed.</summary>
    Friend Sub Run(action As Action, ParamArray answers As String())
        Console.SetIn(New StringReader(String.Join(vbLf, answers)))
        Messages.Clear()
        Dialogs.Clear()
        Dim failure As Exception = Nothing
        ui.Invoke(Sub()
                      Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
                      AddHandler timer.Tick, AddressOf CloseDialogs
                      timer.Start()
                      Try
                          action()
                      Catch ex As Exception
                          failure = ex
                      Finally
                          timer.Dispose()
                      End Try
                  End Sub)
        If failure IsNot Nothing Then Throw New TargetInvocationException(failure)
    End Sub

    Private Sub CloseDialogs(sender As Object, e As EventArgs)
        For Each dialog In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList()
            Dim text = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If text IsNot Nothing Then
                Messages.Add(CStr(text.GetValue(dialog)))
            Else
                Dialogs.Add(dialog)
            End If
            Dim ok = dialog.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = "OK")
            If ok IsNot Nothing AndAlso dialog.Controls.OfType(Of TreeView).Any() Then ok.PerformClick() Else dialog.Close()
        Next
    End Sub

    ''' <summary>Shows the palette control in a stand-in palette, as inditUC builds it after the
    ''' licence gate.</summary>
    Friend Function ShowPalette(Of T As {Control, New})(name As String) As T
        Dim control As New T
        Dim palette As New GrxCAD.Windows.PaletteSet(name)
        palette.Add(name, control)
        palette.Visible = True
        Return control
    End Function
End Module
