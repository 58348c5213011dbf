Namespace DALDTOsSASE
    ''' <summary>
    ''' One month's transport pass of a student's transport record (S_Passe joined to its ficha, pass type,
    ''' boarding point and company), as the SASE transport prints read it.
    ''' </summary>
    Public Class DTOPasseTransporteV2
        Public Property PK_PasseTransporte As Integer
        Public Property FK_FichaTransporte As Integer
        Public Property FK_Aluno As Integer
        Public Property FK_Turma As Integer
        Public Property FK_AnoEscolar As Integer
        Public Property FK_Transportadora As Integer
        Public Property Nome_Transportadora As String
        Public Property FK_LocalEntrada As Integer
        Public Property Nome_LocalEntrada As String
        Public Property FK_TipoPasse As Integer
        Public Property Nome_TiposPasses As String
        Public Property NumeroPasse As String
        Public Property Mes As Integer
        Public Property ValorTotal As Double
        Public Property ValorAPagar As Double
        Public Property LevantouPasse_DoMes As Boolean
        Public Property RequisitaPasse_MesSeguinte As Boolean
    End Class
End Namespace
