Public Class ProjectFile
    Inherits Table

End Class
