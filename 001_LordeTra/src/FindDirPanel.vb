Public Class FindDirPanel
    Inherits UserControl

End Class
