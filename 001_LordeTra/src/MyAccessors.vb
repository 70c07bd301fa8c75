''' <summary>
''' Hands the panels the application's computer and forms objects (My.Computer, My.Forms).
''' </summary>
Friend Module MyAccessors

    Friend Function GetComputer() As Microsoft.VisualBasic.Devices.Computer
        Return My.Computer
    End Function

    Friend Function GetForms() As FormSet
        Return FormSet.Instance
    End Function

    ''' <summary>
    ''' The forms the panels reach through GetForms: the drag hint (DragHintForm) is the
    ''' default instance of TooltipForm.
    ''' </summary>
    Friend NotInheritable Class FormSet
        Friend Shared ReadOnly Instance As New FormSet()

        Friend ReadOnly Property DragHintForm() As TooltipForm
            Get
                Return My.Forms.TooltipForm
            End Get
        End Property

    End Class

End Module
