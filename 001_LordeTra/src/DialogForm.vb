Public Class DialogForm
    Inherits Form

End Class
