Imports InovarDal.DALENSINOBASICO
Imports TalroZo.EnsinoBasico.ParametroAvaliacao

Namespace EnsinoBasico
    Partial Public Class ParametroAvaliacaoService

        ''' <summary>
        ''' The global (G) or normal (N) assessment parameters of a vocational enrolment for a term, each with its grade
        ''' there (ParametroAvaliacaoNota of the enrolment with MomentoAvaliacao = periodo). With incluirNaoAvaliados (as
        ''' the vocational global grades pass) a G list holds every parameter of the catalogue, graded or not; without
        ''' it, and for N, only the graded ones.
        ''' </summary>
        Public Function DaListaParametrosPossiveisMatriculaProfissional(pkMatricula As Integer, idDisciplina As Integer, idGrupo As Integer, tipo As TipoParametro, periodo As Integer,
                                                                        intercalar As Boolean, idTipoDisciplina As Integer, idModulo As Integer, idTurma As Integer,
                                                                        incluirNaoAvaliados As Boolean, idAno As Integer) As List(Of DTOParametroAvaliacaoNota)
            ' idDisciplina, idGrupo, intercalar, idTipoDisciplina, idModulo, idTurma and idAno are taken and unused: the global parameters belong to no subject and the grades table keeps only enrolment and term.
            Dim notas = DB.Select().From(ParametroAvaliacaoNotum.Schema).
                Where(ParametroAvaliacaoNotum.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                And(ParametroAvaliacaoNotum.Columns.MomentoAvaliacao).IsEqualTo(periodo).
                ExecuteTypedList(Of ParametroAvaliacaoNotum)()
            Dim res As New List(Of DTOParametroAvaliacaoNota)
            If tipo = TipoParametro.G AndAlso incluirNaoAvaliados Then
                Dim catalogo = DB.Select().From(InovarDal.DALENSINOBASICO.ParametroAvaliacao.Schema).OrderAsc(InovarDal.DALENSINOBASICO.ParametroAvaliacao.Columns.Pk_ParametroAvaliacao).
                    ExecuteTypedList(Of InovarDal.DALENSINOBASICO.ParametroAvaliacao)()
                For Each p In catalogo
                    Dim nota = notas.FirstOrDefault(Function(n) n.Fk_ParametroAvaliacao = p.Pk_ParametroAvaliacao)
                    res.Add(ParaDtoProfissional(nota, p.Pk_ParametroAvaliacao, p.Parametro))
                Next
            Else
                For Each nota In notas
                    res.Add(ParaDtoProfissional(nota, nota.Fk_ParametroAvaliacao, nota.Parametro))
                Next
            End If
            Return res
        End Function

        Private Shared Function ParaDtoProfissional(nota As ParametroAvaliacaoNotum, idParametro As Integer, parametro As String) As DTOParametroAvaliacaoNota
            Dim pk = If(nota Is Nothing, 0, nota.Pk_ParametroAvaliacaoNota)
            Return New DTOParametroAvaliacaoNota With {
                .PK_ParametroAvaliacaoNota = pk,
                .FK_Nota = pk,
                .FK_ParametroAvaliacao = idParametro,
                .Parametro = parametro,
                .Nota = If(nota Is Nothing, "", nota.Nota),
                .NotaDescricao = If(nota Is Nothing, "", nota.NotaDescricao),
                .NotaPositiva = nota IsNot Nothing AndAlso nota.NotaPositiva}
        End Function

    End Class
End Namespace
