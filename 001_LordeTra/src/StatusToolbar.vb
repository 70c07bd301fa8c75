Public Class StatusToolbar
    Inherits UserControl

End Class
