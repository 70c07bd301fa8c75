Public Class ActionQueue
    Inherits Table

End Class
