''' <summary>
''' The words of the update check's exchange with the maker's server: what is asked and what the
''' server answers. Written as their own names, like the PREMIUMCHECK request beside them.
''' </summary>
Public NotInheritable Class CSTInstants

    Public NotInheritable Class URLCalls
        Public Const GETUPDATECHECK As String = "GETUPDATECHECK"
    End Class

    Public NotInheritable Class TextFlags
        Public Const UPDATED As String = "UPDATED"
        Public Const ISPREMIUM As String = "ISPREMIUM"
    End Class

End Class
