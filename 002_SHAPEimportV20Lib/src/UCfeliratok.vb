' User control with a panel and a check box; the constructor builds its layout, and Dispose frees
' designer components before the base control cleans up.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports Microsoft.Win32.SafeHandles
Imports Microsoft.Win32
Imports System

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class UCfeliratok
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents CheckBox16_V23 As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Declared with no type, so it holds an Object and any member access on it is late bound.
    ''' </summary>
    Dim GLOB_LAYERS
    Dim GLOB_LAYERS_hossz As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Inside Finally, so the base control is disposed even if freeing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
