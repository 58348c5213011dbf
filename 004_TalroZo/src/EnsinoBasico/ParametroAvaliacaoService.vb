Imports InovarDal.DALENSINOBASICO
Imports TalroZo.EnsinoBasico.ParametroAvaliacao

Namespace EnsinoBasico
    ''' <summary>The assessment parameters and an enrolment's grades in them.</summary>
    Partial Public Class ParametroAvaliacaoService

        ''' <summary>
        ''' The parameters an enrolment can be graded in for a term, each with its grade there (ParametroAvaliacaoNota of
        ''' the enrolment and term, MomentoAvaliacao = periodo): with TipoParametro.G every global parameter of the
        ''' catalogue (ParametroAvaliacao), graded or not; with N only those graded. The global parameters belong to no
        ''' subject: every caller passes idDisciplina and idGrupo 0, and the grades table keeps no subject.
        ''' </summary>
        Public Function DaListaParametrosPossiveisMatricula(pkMatricula As Integer, idDisciplina As Integer, idGrupo As Integer, tipo As TipoParametro, periodo As Integer) As List(Of DTOParametroAvaliacaoNota)
            Dim notas = DB.Select().From(ParametroAvaliacaoNotum.Schema).
                Where(ParametroAvaliacaoNotum.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                And(ParametroAvaliacaoNotum.Columns.MomentoAvaliacao).IsEqualTo(periodo).
                ExecuteTypedList(Of ParametroAvaliacaoNotum)()
            Dim res As New List(Of DTOParametroAvaliacaoNota)
            If tipo = TipoParametro.G Then
                Dim catalogo = DB.Select().From(InovarDal.DALENSINOBASICO.ParametroAvaliacao.Schema).OrderAsc(InovarDal.DALENSINOBASICO.ParametroAvaliacao.Columns.Pk_ParametroAvaliacao).
                    ExecuteTypedList(Of InovarDal.DALENSINOBASICO.ParametroAvaliacao)()
                For Each p In catalogo
                    Dim nota = notas.FirstOrDefault(Function(n) n.Fk_ParametroAvaliacao = p.Pk_ParametroAvaliacao)
                    res.Add(New DTOParametroAvaliacaoNota With {
                        .PK_ParametroAvaliacaoNota = If(nota Is Nothing, 0, nota.Pk_ParametroAvaliacaoNota),
                        .FK_ParametroAvaliacao = p.Pk_ParametroAvaliacao,
                        .Parametro = p.Parametro,
                        .Nota = If(nota Is Nothing, "", nota.Nota),
                        .NotaDescricao = If(nota Is Nothing, "", nota.NotaDescricao),
                        .NotaPositiva = nota IsNot Nothing AndAlso nota.NotaPositiva})
                Next
            Else
                For Each nota In notas
                    res.Add(New DTOParametroAvaliacaoNota With {
                        .PK_ParametroAvaliacaoNota = nota.Pk_ParametroAvaliacaoNota,
                        .FK_ParametroAvaliacao = nota.Fk_ParametroAvaliacao,
                        .Parametro = nota.Parametro,
                        .Nota = nota.Nota,
                        .NotaDescricao = nota.NotaDescricao,
                        .NotaPositiva = nota.NotaPositiva})
                Next
            End If
            Return res
        End Function

    End Class
End Namespace
