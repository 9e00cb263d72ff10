' Keeps one shared host application reference: Initialize fills it once and keeps it only if the
' window caption contains "2022", Close clears it so Initialize checks again, and GetEditor works
' apart from it.
Imports ArcShapeFileNetLx64.ArcShapeFileNx64
Imports GrxCAD.EditorInput
Imports GrxCAD.DatabaseServices
Public Class TheApp
    Public Shared Acad As GcadVbaLib.IGcadApplication

    Public Shared Function Initialize() As Boolean
        Dim revision$ = "NEM"
        Try
            ' A reference that is already set skips the caption check and returns True.
            If IsNothing(Acad) Then
                Acad = GrxCAD.ApplicationServices.Application.AcadApplication
                If Acad.Application.Caption.Contains("2022") Then revision = "OK"
                If revision = "NEM" Then
                    MsgBox("Nem 2022-es verzió !!!")
                    ' Clearing the reference makes the next Initialize call repeat the check.
                    Acad = Nothing
                    Return False
                End If
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Shared Sub Close()
        Acad = Nothing
    End Sub

    ''' <summary>
    ''' Visszadja aktuális rajz GrxCAD Editor objektumát.
    ''' </summary>
    ''' <returns>GrxCAD.EditorInput.Editor</returns>
    Public Shared Function GetEditor() As Editor
        Return GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
    End Function

End Class
