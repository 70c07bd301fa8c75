Public Class EditHeadlinesPanel
    Inherits UserControl

End Class
