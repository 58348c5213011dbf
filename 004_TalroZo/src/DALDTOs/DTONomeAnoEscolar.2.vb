Imports TalroZo.GLOBAL_

Namespace DALDTOs
Public Class DTONomeAnoEscolar

    Public Property Pk_NomeAnoEscolar As Integer
    Public Property NomeAbreviadoParaTurma As String
    Public Property OrdemNoNivel As Integer
    Public Property Fk_NivelEnsino As Integer
    Public Property NomeDoAnoCompleto As String

    ''' <summary>
    ''' Leaves both keys and OrdemNoNivel at 0 and both names as Nothing.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' The last argument fills NomeDoAnoCompleto. GetListOfAnosNivelEnsinoProfij passes the stored
    ''' abbreviated name there.
    ''' </summary>
    Public Sub New(Pk_NomeAnoEscolar As Integer, NomeAbreviadoParaTurma As String, OrdemNoNivel As Integer, fk_NivelEnsino As Integer, nomeCompleto As String)
        ' Four parameters match their property's name once case is ignored, as VB does. The Me.
        ' prefix is what makes the left side the property; without it, each parameter would just
        ' be assigned to itself.
        Me.Pk_NomeAnoEscolar = Pk_NomeAnoEscolar
        Me.NomeAbreviadoParaTurma = NomeAbreviadoParaTurma
        Me.OrdemNoNivel = OrdemNoNivel
        Me.Fk_NivelEnsino = fk_NivelEnsino
        Me.NomeDoAnoCompleto = nomeCompleto
    End Sub

End Class
End Namespace
