Public Class EmailToolbar2
    Inherits UserControl

End Class
