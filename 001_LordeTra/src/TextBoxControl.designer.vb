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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtBox = New TextBox()
        Me.SuspendLayout()
        Me.txtBox.Dock = DockStyle.Fill
        Me.txtBox.Name = "txtBox"
        Me.Controls.Add(Me.txtBox)
        Me.Name = "TextBoxControl"
        Me.Size = New Size(150, 20)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents txtBox As TextBox

End Class

#End Region ' TextBoxControl-Designer
