Public Class LinkStrip
    Inherits UserControl

End Class
