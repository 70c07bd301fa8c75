''' <summary>
''' Font family names and characters the panels use when they paint their own text.
''' </summary>
Friend NotInheritable Class FontNames

    Public Const Tahoma As String = "Tahoma"

    Friend NotInheritable Class CharVariables
        Public Const Colon As Char = ":"c
        Public Const Space As Char = " "c
    End Class

End Class
