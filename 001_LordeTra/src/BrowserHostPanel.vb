Public Class BrowserHostPanel
    Inherits UserControl

End Class
