''' <summary>
''' The modules a teacher's shift does not teach, kept as JSON in ProfessorTurno.ModulosNaoLecionados.
''' </summary>
Partial Public Class ModuloNaoLecionadoService

    ''' <summary>
    ''' One module of the shift's list and whether it is not taught.
    ''' </summary>
    Public Class ModuloNaoLecionado
        Public Property IdModulo As Integer
        Public Property NaoLecionado As Boolean
    End Class

End Class
