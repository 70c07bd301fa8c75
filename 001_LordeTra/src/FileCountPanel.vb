Imports System.Drawing.Drawing2D

''' <summary>
''' All content lives in the designer part; the count label shows "(10)" until changed.
''' </summary>
Friend NotInheritable Class FileCountPanel

End Class
