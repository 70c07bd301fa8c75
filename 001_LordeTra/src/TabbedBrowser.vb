Public Class TabbedBrowser
    Inherits UserControl

End Class
