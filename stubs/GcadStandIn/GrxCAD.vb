' Stand-in for the CAD host's .NET API (GrxCAD.*): the application and its active document, the
' editor's object selection (read from standard input), transactions, the CommandMethod attribute
' and the palette window.
Imports GcadVbaLib

Namespace GrxCAD.ApplicationServices

    Public NotInheritable Class Application
        ''' <summary>The host application (an IGcadApplication); the host program sets it.</summary>
        Public Shared Property AcadApplication As Object

        Public Shared ReadOnly Property DocumentManager As New DocumentCollection
    End Class

    Public Class DocumentCollection
        Public ReadOnly Property MdiActiveDocument As Document
            Get
                Return New Document(DirectCast(Application.AcadApplication, IGcadApplication).ActiveDocument)
            End Get
        End Property
    End Class

    Public Class Document
        Public ReadOnly Property Editor As EditorInput.Editor
        Public ReadOnly Property Database As New DatabaseServices.Database

        Friend Sub New(drawing As GcadDocument)
            Editor = New EditorInput.Editor(drawing)
        End Sub
    End Class

End Namespace

Namespace GrxCAD.DatabaseServices

    Public Class Database
        Public ReadOnly Property TransactionManager As New TransactionManager
    End Class

    Public Class TransactionManager
        Public Function StartTransaction() As Transaction
            Return New Transaction
        End Function
    End Class

    ''' <summary>The stand-in changes the drawing at once; a transaction only has to be disposed.</summary>
    Public Class Transaction
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>An entity's handle; its text is what HandleToObject takes.</summary>
    Public Structure Handle
        Private ReadOnly text As String

        Public Sub New(text As String)
            Me.text = text
        End Sub

        Public Overrides Function ToString() As String
            Return text
        End Function
    End Structure

    Public Structure ObjectId
        Public ReadOnly Property Handle As Handle

        Public Sub New(handle As Handle)
            Me.Handle = handle
        End Sub
    End Structure

End Namespace

Namespace GrxCAD.EditorInput

    Public Enum PromptStatus
        [Error] = -5002
        OK = 5100
    End Enum

    Public Class PromptSelectionOptions
        Public Property MessageForAdding As String
        Public Property SingleOnly As Boolean
    End Class

    Public Class SelectedObject
        Public ReadOnly Property ObjectId As DatabaseServices.ObjectId

        Friend Sub New(id As DatabaseServices.ObjectId)
            ObjectId = id
        End Sub
    End Class

    Public Class SelectionSet
        Private ReadOnly items As List(Of SelectedObject)

        Friend Sub New(items As List(Of SelectedObject))
            Me.items = items
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As SelectedObject
            Get
                Return items(index)
            End Get
        End Property
    End Class

    Public Class PromptSelectionResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property Value As SelectionSet

        Friend Sub New(status As PromptStatus, value As SelectionSet)
            Me.Status = status
            Me.Value = value
        End Sub
    End Class

    Public Class Editor
        Private ReadOnly drawing As GcadDocument

        Friend Sub New(drawing As GcadDocument)
            Me.drawing = drawing
        End Sub

        ''' <summary>The user types entity handles separated by spaces, or ALL; an empty line
        ''' selects nothing and the status is not OK.</summary>
        Public Function GetSelection(options As PromptSelectionOptions) As PromptSelectionResult
            Console.WriteLine(options.MessageForAdding)
            Dim picked = Geometry.ReadPick(drawing)
            If picked.Count = 0 Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Return New PromptSelectionResult(PromptStatus.OK, New SelectionSet(picked.Select(
                Function(e) New SelectedObject(New DatabaseServices.ObjectId(New DatabaseServices.Handle(e.Handle)))).ToList()))
        End Function
    End Class

End Namespace

Namespace GrxCAD.Runtime

    ''' <summary>Marks a method that the host runs when the user types its name.</summary>
    <AttributeUsage(AttributeTargets.Method)>
    Public Class CommandMethodAttribute
        Inherits Attribute

        Public ReadOnly Property GlobalName As String

        Public Sub New(globalName As String)
            Me.GlobalName = globalName
        End Sub
    End Class

End Namespace

Namespace GrxCAD.Windows

    <Flags>
    Public Enum PaletteSetStyles
        ShowPropertiesMenu = 2
        ShowAutoHideButton = 4
        ShowCloseButton = 8
        NameEditable = 16
    End Enum

    ''' <summary>A tool window holding the palette's control.</summary>
    Public Class PaletteSet
        Inherits Form

        Public Property Style As PaletteSetStyles

        Public Sub New(name As String)
            Text = name
            FormBorderStyle = FormBorderStyle.SizableToolWindow
        End Sub

        Public Sub Add(name As String, control As Control)
            control.Dock = DockStyle.Fill
            ClientSize = control.Size
            Controls.Add(control)
        End Sub
    End Class

End Namespace
