''' <summary>
''' An empty public class that adds no members or behavior.
''' </summary>
Public Class ShadowBackdrop


End Class
