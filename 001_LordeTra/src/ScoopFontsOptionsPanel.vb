Public Class ScoopFontsOptionsPanel
    Inherits UserControl

End Class
