#Region "Imports"

Imports System.ComponentModel, System.Drawing, System.IO, System.Windows.Forms, System.Security.Permissions


#End Region ' Imports

#Region "TextBoxControl-Designer"

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class TextBoxControl
    Inherits UserControl

    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerNonUserCode()> _
     Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then

                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend WithEvents txtBox As TextBox

End Class

#End Region ' TextBoxControl-Designer
