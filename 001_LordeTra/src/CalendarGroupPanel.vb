Public Class CalendarGroupPanel
    Inherits UserControl

End Class
