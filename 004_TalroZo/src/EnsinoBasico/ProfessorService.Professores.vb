Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico
    Partial Public Class ProfessorService

        ''' <summary>
        ''' The teacher with this key as DaListaProfessores gives them (discipline groups joined with " | ");
        ''' Nothing when there is no such teacher.
        ''' </summary>
        Public Shared Function GetProfessor(pkProfessor As Integer) As DTOProfessores
            If pkProfessor <= 0 Then Return Nothing
            Dim professor As New InovarDal.DALIDENT.Professor(pkProfessor)
            If professor.IsNew Then Return Nothing
            Dim grupo As List(Of String) = GrupoDisciplinarService.HashIdsGruposByDocente({pkProfessor}.ToList).Try(pkProfessor, New List(Of String)())
            Return New DTOProfessores(professor.Nome, professor.NomeReduzido, professor.NumeroContribuinte, If(professor.Email, ""),
                professor.Fk_Escola, professor.Pk_Professor, professor.Telefone, professor.NumID, professor.Apagado, professor.Fk_Pessoal,
                professor.ProfessorExternoEscola, If(professor.NumeroDeProcessoHasValue, professor.NumeroDeProcesso, 0), String.Join(" | ", grupo))
        End Function

    End Class
End Namespace
