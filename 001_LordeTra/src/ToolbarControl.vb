Public Class ToolbarControl
    Inherits UserControl

End Class
