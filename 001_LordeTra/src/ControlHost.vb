Public Class ControlHost
    Inherits UserControl

End Class
