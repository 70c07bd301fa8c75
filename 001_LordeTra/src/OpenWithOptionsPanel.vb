Public Class OpenWithOptionsPanel
    Inherits UserControl

End Class
