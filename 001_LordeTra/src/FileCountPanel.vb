Imports System.Drawing.Drawing2D

''' <summary>
''' All content lives in the designer part; the count label shows "(10)" until changed.
''' </summary>
Friend NotInheritable Class FileCountPanel

    ' The statistics panel's two counts: folders and files of the catalogue.
    Friend ReadOnly Property CountLabel() As Label
        Get
            Return lbl_opt_FileDirCount
        End Get
    End Property

    Friend ReadOnly Property SizeLabel() As Label
        Get
            Return lbl_opt_FileFileCount
        End Get
    End Property
End Class
