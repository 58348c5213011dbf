Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DataStructRegular
Imports InovarDal.IdentOrmModel.CriteriosSemestre
Imports MilaLia.Core.Shared
Imports ServiceStack.OrmLite

Namespace PropostaNotaCriteriosDeAvaliacao
    ''' <summary>
    ''' The grade the evaluation criteria propose for a student of a subject in a class assessed by
    ''' the classic three terms: the student's instrument results (InstrumentosDeAvaliacao, on the
    ''' 0-100 scale) averaged by instrument with the instrument's weight in the term, by domain with
    ''' the domain's weight, as the subject's criteria setup gives them (the computation the
    ''' semester counterpart Semestres.Criterios.PropostasService2 lays out), shown on 0-20 for the
    ''' secondary level and else as the curriculum's level (CorrespondenciaNiveisBasico thresholds).
    ''' </summary>
    Public Class Service

        Public Class CalculoDeNota
            Public Property NotaRaw As String
            Public Property Nota As String = ""
            Public Property Rascunho As String = ""
            Public Property RascunhoDetalhe As New List(Of RascunhoCriterios)
        End Class

        ''' <summary>The marks a proposal rests on: by domain, by instrument.</summary>
        Public Class RascunhoCriterios
            Public Property Dominio As String
            Public Property instrumentos As New List(Of Instrumento)
            Public Class Instrumento
                Public Property instrumento As String
                Public Property avaliacoes As New List(Of Avaliacao)
                Public Class Avaliacao
                    Public Property avaliacao As String
                End Class
            End Class
        End Class

        Private ReadOnly _resultados As List(Of InstrumentosDeAvaliacao.InstrumentoResultado)
        Private ReadOnly _criterios As AnosCriteriosAvaliacaoSemestres
        Private ReadOnly _niveis As CriteriosDeAvaliacao.Models.CorrespondenciaNiveisBasico
        Private ReadOnly _zeroVinte As Boolean
        Private ReadOnly _fimPeriodos As Date()

        Public Sub New(idTurma As Integer, idDisciplina As Integer, idModulo As Integer, idTipoDisciplina As Integer, idGrupoOpcaoDisciplinar As Integer,
                       anoLetivo As Integer, idsOfertaTurno As IEnumerable(Of Integer), app As AppItem)
            _resultados = InstrumentosDeAvaliacao.InstrumentosResultados(idTurma, idDisciplina, idModulo, idGrupoOpcaoDisciplinar, idTipoDisciplina,
                                                                         If(idsOfertaTurno, New List(Of Integer)), anoLetivo, app)
            Dim turma As New Turma(idTurma)
            Dim dt = DB.Select(MatrizCurricular.Fk_CursoColumn.QualifiedName & " Fk_Curso").From(OfertaCurricular.Schema).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                Where(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(idTurma).
                And(MatrizCurricular.Fk_DisciplinaColumn).IsEqualTo(idDisciplina).ExecuteDataSet().Tables(0)
            Dim idCurriculo = If(dt.Rows.Count = 0, 0, dt.Rows(0).Try("Fk_Curso", 0))
            Dim idApp = CInt(app)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                _criterios = db.SelectParam(Of AnosCriteriosAvaliacaoSemestres)(Function(x) x.IDCurriculo = idCurriculo AndAlso x.AnoLetivo = anoLetivo AndAlso
                                                                              x.IDAno = turma.Fk_Ano AndAlso x.IDDisciplina = idDisciplina AndAlso
                                                                              x.IDGrupoOpcaoDisciplinar = idGrupoOpcaoDisciplinar AndAlso x.IDTipoDisciplina = idTipoDisciplina AndAlso
                                                                              x.IDModulo = idModulo AndAlso x.AplicacaoOrigem = idApp).FirstOrDefault()
            End Using
            _niveis = CriteriosDeAvaliacao.Models.CorrespondenciaNiveisBasico.Get(idCurriculo, anoLetivo)
            ' The levels graded 0-20 are the secondary ones (the curriculum's level 5).
            _zeroVinte = idCurriculo > 0 AndAlso New Curso(idCurriculo).Fk_NivelEnsino = 5
            Dim conf = DadosExtraTurmaFactory.GetService(app).Get(Of ConfigTurmaAvaliacao)(idTurma)
            _fimPeriodos = If(conf Is Nothing, {Date.MaxValue, Date.MaxValue, Date.MaxValue}, {conf.Fim1P, conf.Fim2P, conf.Fim3P})
        End Sub

        ''' <summary>
        ''' The proposal for the student (by process number) at the term (1 to 3): the results up to
        ''' the term's end, each instrument weighted by its weight in that term, each domain by its
        ''' weight, over the domains that have results.
        ''' </summary>
        Public Function CalculaNota(processo As Integer, periodo As Integer) As CalculoDeNota
            Dim res As New CalculoDeNota
            If _criterios Is Nothing OrElse periodo < 1 OrElse periodo > 3 Then Return res
            Dim fim = _fimPeriodos(periodo - 1)
            If fim.Year <= 1900 Then fim = Date.MaxValue
            Dim doAluno = _resultados.Where(Function(r) r.Processo = processo AndAlso r.Data.Date <= fim.Date).ToList()

            Dim soma = 0.0, somaPesos = 0.0
            For Each dominio In _criterios.Dominios.Where(Function(d) d.Peso > 0)
                Dim rasc As New RascunhoCriterios With {.Dominio = dominio.Dominio}
                Dim somaDom = 0.0, pesosDom = 0.0
                For Each inst In dominio.Instrumentos
                    Dim peso = inst.Pesos.Where(Function(p) p.Periodo = periodo).Sum(Function(p) p.Peso)
                    If peso <= 0 Then Continue For
                    Dim codigo = inst.CodigoIntrumento
                    Dim marcas = doAluno.Where(Function(r) r.IDDominio = dominio.IDDominio AndAlso r.Codigo.ToString() = codigo).ToList()
                    If marcas.Count = 0 Then Continue For
                    somaDom += marcas.Average(Function(r) r.NotaBaseCem) * peso
                    pesosDom += peso
                    Dim ri As New RascunhoCriterios.Instrumento With {.instrumento = inst.Instrumento}
                    ri.avaliacoes.AddRange(marcas.Select(Function(r) New RascunhoCriterios.Instrumento.Avaliacao With {.avaliacao = Math.Round(r.NotaBaseCem, 2).ToString()}))
                    rasc.instrumentos.Add(ri)
                Next
                If pesosDom <= 0 Then Continue For
                soma += (somaDom / pesosDom) * dominio.Peso
                somaPesos += dominio.Peso
                res.RascunhoDetalhe.Add(rasc)
            Next
            If somaPesos <= 0 Then Return res

            Dim base100 = soma / somaPesos
            res.NotaRaw = If(_zeroVinte, (base100 / 5).ToString("G17"), base100.ToString("G17"))
            res.Nota = Equivalencia(base100)
            res.Rascunho = String.Join(vbCrLf, res.RascunhoDetalhe.Select(Function(d) d.Dominio & vbCrLf &
                                         String.Join(vbCrLf, d.instrumentos.Select(Function(i) "   " & i.instrumento & vbCrLf &
                                                     String.Join(vbCrLf, i.avaliacoes.Select(Function(a) "       " & a.avaliacao))))))
            Return res
        End Function

        ''' <summary>0-20 rounded (at most 20) for the secondary level; else the level whose threshold (Inicio) the value reaches, highest first.</summary>
        Private Function Equivalencia(base100 As Double) As String
            If _zeroVinte Then Return Math.Min(20, CInt(Math.Round(base100 / 5, MidpointRounding.AwayFromZero))).ToString()
            If _niveis Is Nothing OrElse _niveis.Niveis Is Nothing Then Return ""
            For Each n In _niveis.Niveis.Where(Function(x) Not String.IsNullOrWhiteSpace(x.Inicio)).
                    OrderByDescending(Function(x) Val(x.Inicio.Replace(",", ".")))
                If Val(n.Inicio.Replace(",", ".")) <= Math.Round(base100, 5) Then Return n.Nivel.ToString()
            Next
            Return ""
        End Function

    End Class
End Namespace
