Public Class ActivatePanel
    Inherits UserControl

End Class
