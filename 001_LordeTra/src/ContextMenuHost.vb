Public Class ContextMenuHost
    Inherits UserControl

End Class
