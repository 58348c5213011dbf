' Collects per-class data for assessment instruments: professional module grades, the qualitative
' grading scale, deletion of a scheduled assessment, and lookups of a class's teaching level,
' school, domains, discipline names and offered disciplines. Most public lookups branch on
' AppItem. The Profissional branch reads BriteRix.DAL entities and is usually gated by
' SubSistema.TemProfissional. Other origins read the GalmelioDal and InovarDal basic-education
' entities. GetDominiosDaTurma reuses GetIDNivelEnsinoTurma and GetIDEscolaTurma as filters, and
' DaDisciplinasDaTurmas dispatches to DaDisciplinasDaTurmasAlunos or a professional variant. No
' state is shared, and every call queries the database afresh.
Imports System.Data.SqlTypes
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.ModelosDeInstrumentosDeAvaliacao
Imports TalroZo.ModelosDeInstrumentosDeAvaliacao
Imports System.Data.OleDb
Imports BriteRix.DAL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.Profissional
Partial Public Class InstrumentosDeAvaliacao

    ''' <summary>
    ''' Builds a single Periodos for a synthetic instrument named "Nota" with code 0, dated at the
    ''' school year's P3DataFim, and fills it with one Resultados per matching enrollment-module
    ''' row. The returned list holds exactly one period in both outcomes, with Notas either empty or
    ''' filled, so callers can always read the first element.
    ''' </summary>
    Private Shared Function DaNotasModuloProfissional(ByVal pkTurma As Integer, ByVal pkDisciplina As Integer, ByVal pkModulo As Integer, ByVal pkGrupoOpcaoDisciplinar As Integer, ByVal pksOfertaTurno As IEnumerable(Of Integer), ByVal anoLetivo As Integer) As List(Of Periodos)

        Dim periodosComNota As New List(Of Periodos)
        ' Loads the school year by matching the Ano column against anoLetivo; only its P3DataFim
        ' is used, as the period date.
        Dim al As New AnoLectivo(AnoLectivo.Columns.Ano, anoLetivo)

        Dim instrumentoNota As New ModelosDeInstrumentosDeAvaliacao.Instrumento With {
            .Nome = "Nota",
            .CodigoInstrumento = 0
        }

        Dim periodo As New Periodos With {
            .Modelo = instrumentoNota,
            .Data = al.P3DataFim,
            .Notas = New List(Of Resultados),
            .IDDisciplina = pkDisciplina,
            .IDModulo = pkModulo
        }

        ' DISTINCT is prefixed to the first column, so it applies to the whole select list. The
        ' joins walk from Matricula through LinhaMatricula, LinhaMatriculaModulo, OfertaTurno,
        ' OfertaCurricular, DistribuicaoCurricular and MatrizCurricular, and LinhaMatriculaModulo
        ' also joins to DistribuicaoModulo. The CargaHorariaTempos > 0 filter drops module
        ' distributions that have no teaching time.
        Dim sqlDistinct =
            BriteRix.DAL.DB.Select("DISTINCT " & BriteRix.DAL.Matricula.Columns.Pk_Matricula,
            BriteRix.DAL.OfertaCurricular.Columns.Fk_Turma,
            BriteRix.DAL.Matricula.Columns.Fk_Aluno,
            BriteRix.DAL.Matricula.Columns.NumeroOrdemTurma,
            BriteRix.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula,
            BriteRix.DAL.LinhaMatriculaModulo.Columns.Nota,
            BriteRix.DAL.LinhaMatriculaModulo.Columns.NotaPorEquivalencia,
            BriteRix.DAL.LinhaMatriculaModulo.Columns.DataNota,
            BriteRix.DAL.LinhaMatriculaModulo.Columns.Fk_SituacaoModulo,
            BriteRix.DAL.OfertaTurno.NumeroColumn.QualifiedName + " " + BriteRix.DAL.OfertaTurno.Columns.Numero).From(BriteRix.DAL.Matricula.Schema).
        InnerJoin(BriteRix.DAL.LinhaMatricula.Fk_MatriculaColumn, BriteRix.DAL.Matricula.Pk_MatriculaColumn).
        InnerJoin(BriteRix.DAL.LinhaMatriculaModulo.Fk_LinhaMatriculaColumn, BriteRix.DAL.LinhaMatricula.Pk_LinhaMatriculaColumn).
        InnerJoin(BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn, BriteRix.DAL.LinhaMatricula.Fk_OfertaTurnoColumn).
        InnerJoin(BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn).
        InnerJoin(BriteRix.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, BriteRix.DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn).
        InnerJoin(BriteRix.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, BriteRix.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn).
        InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, BriteRix.DAL.LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn).
        Where(BriteRix.DAL.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).
        And(BriteRix.DAL.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).
        And(DistribuicaoModulo.Columns.Fk_ModuloCurricular).IsEqualTo(pkModulo).
        And(DistribuicaoModulo.Columns.CargaHorariaTempos).IsGreaterThan(0)

        ' A group id of 0 means no option-group filter is applied.
        If pkGrupoOpcaoDisciplinar <> 0 Then
            sqlDistinct = sqlDistinct.And(BriteRix.DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(pkGrupoOpcaoDisciplinar)
        End If

        ' The shift filter is added only when the sequence is non-empty and its first element is
        ' non-zero, so a leading 0 disables it entirely: {0, 5} applies no filter, while {5, 0}
        ' filters on both values.
        If Not IsNothing(pksOfertaTurno) AndAlso pksOfertaTurno.Any AndAlso pksOfertaTurno.FirstOrDefault <> 0 Then
            sqlDistinct = sqlDistinct.And(BriteRix.DAL.OfertaTurno.Columns.Pk_OfertaTurno).In(pksOfertaTurno)
        End If

        Dim table = sqlDistinct.ExecuteDataSet().Tables(0)

        ' With no rows the same single period is returned with an empty Notas list, so the empty
        ' and filled results have the same shape.
        If table.Rows.Count = 0 Then
            Return New Periodos() {periodo}.ToList()
        End If

        ' Student identities are fetched once, for the distinct Fk_Aluno values in the result, and
        ' are then indexed by student id inside the loop.
        Dim alunos = EnsinoBasico.UtilService.DaIdentAlunos(table.Distinct(BriteRix.DAL.Matricula.Columns.Fk_Aluno))
        ' Situation labels are keyed by ID. Entry 0 is set to an empty string so that a row with
        ' no module situation, whose default is 0, looks up a blank label.
        Dim situacoesMatricula = New BriteRix.DAL.MatriculaService().DaListaValoresSituacaoMatricula(2).ToDictionary(Of Integer, String)("ID", "Situacao")
        situacoesMatricula(0) = ""

        ' avaliações 
        For Each row As DataRow In table.Rows
            Dim aluno As GalmelioDal.DALIDENT.IdentAluno = alunos(DataRows.Try(row, BriteRix.DAL.Matricula.Columns.Fk_Aluno, 0))
            ' A missing enrollment situation defaults to 5, while a missing module situation
            ' defaults to 0.
            Dim idsituacaomatricula = DataRows.Try(row, BriteRix.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula, 5)
            Dim idsituacaomodulo = DataRows.Try(row, BriteRix.DAL.LinhaMatriculaModulo.Columns.Fk_SituacaoModulo, 0)

            Dim situacao = situacoesMatricula(idsituacaomatricula)
            ' Module situation ids are resolved against the same enrollment-situation dictionary
            ' as the enrollment ids.
            Dim situacaoModulo = situacoesMatricula(idsituacaomodulo)
            Dim ordemMatricula = DataRows.Try(row, BriteRix.DAL.Matricula.Columns.NumeroOrdemTurma, 0)
            Dim nota = DataRows.Try(Of Double)(row, BriteRix.DAL.LinhaMatriculaModulo.Columns.Nota, 0.0)
            Dim dataNota = DataRows.Try(Of DateTime)(row, BriteRix.DAL.LinhaMatriculaModulo.Columns.DataNota, DateTime.MinValue)

            ' The module label replaces the enrollment label only when the enrollment situation is
            ' 1 and the module has a situation. For example, enrollment 1 with module 3 shows the
            ' label for 3, and enrollment 2 keeps its own label whatever the module holds.
            If idsituacaomatricula = 1 AndAlso idsituacaomodulo <> 0 Then
                situacao = situacaoModulo
            End If

            ' The grade text is empty whenever DataNota is missing, even if the Nota column has a
            ' value. Otherwise the double is formatted with ToString under the current culture.
            ' Numero and Ordem both take the class order number.
            Dim nota1 As New Resultados With {
                .IDAluno = aluno.Pk_IdentAluno,
                .Nota = If(dataNota <> DateTime.MinValue, nota.ToString(), ""),
                .Nome = aluno.Nome,
                .Numero = ordemMatricula,
                .Ordem = ordemMatricula,
                .Situacao = situacao,
                .Processo = aluno.NumeroProcesso
            }

            periodo.Notas.Add(nota1)

        Next

        periodosComNota.AddRange(New Periodos() {periodo})

        Return periodosComNota
    End Function

    ''' <summary>
    ''' Returns the school's qualitative grading scale: rows of TipoAvaliacao 5 linked to the given
    ''' teaching level, restricted to official or non-official entries and ordered by Ordem. Each
    ''' row becomes an AvaliacaoQualitativa with an empty Notas list.
    ''' </summary>
    Public Shared Function DaAvaliacaoQualitativaCurso(ByVal pkEscola As Integer, pkNivelEnsino As Integer, oficiais As Boolean) As List(Of AvaliacaoQualitativa)
        Dim lstResult As New List(Of AvaliacaoQualitativa)
        Dim sqlTable As SubSonic.SqlQuery
        ' Columns are aliased to short names because the mapping loop reads them by those names
        ' through DataRows.Try.
        sqlTable = InovarDal.DALENSINOBASICO.DB.Select(TabelaAvaliacaoQuantitativaQualitativa.Columns.Pk_TabelaAvaliacaoQuantitativaQualitativa & " PK_TipoAvaliacao",
                               TabelaAvaliacaoQuantitativaQualitativa.Columns.Valor & " Valor",
                               TabelaAvaliacaoQuantitativaQualitativa.Columns.Descricao & " Descricao",
                               TabelaAvaliacaoQuantitativaQualitativa.Columns.NotaPositiva & " NotaPositiva",
                               TabelaAvaliacaoQuantitativaQualitativa.Columns.Ordem & " Ordem",
                               TabelaAvaliacaoQuantitativaQualitativa.Columns.Activo & " Activo").
                        From(TabelaAvaliacaoQuantitativaQualitativa.Schema).
                        InnerJoin(AvaliacaoQualitativaNivelEnsino.Fk_TabelaAvaliacaoQuantitativaQualitativaColumn, TabelaAvaliacaoQuantitativaQualitativa.Pk_TabelaAvaliacaoQuantitativaQualitativaColumn).
                        Where(TabelaAvaliacaoQuantitativaQualitativa.Columns.Fk_TipoAvaliacao).IsEqualTo(5).
                        And(TabelaAvaliacaoQuantitativaQualitativa.Columns.Fk_Escola).IsEqualTo(pkEscola).
                        And(AvaliacaoQualitativaNivelEnsino.Columns.Fk_NivelEnsino).IsEqualTo(pkNivelEnsino)

        ' When oficiais is true, any non-zero Oficial value matches; when it is false, only
        ' exactly 0 matches. The return value of And is discarded, so the condition takes effect
        ' through the builder modifying sqlTable itself.
        If oficiais Then
            sqlTable.And(TabelaAvaliacaoQuantitativaQualitativa.Columns.Oficial).IsNotEqualTo(0)
        Else
            sqlTable.And(TabelaAvaliacaoQuantitativaQualitativa.Columns.Oficial).IsEqualTo(0)
        End If

        Dim sql As String = InovarDal.DALENSINOBASICO.DB.Select(TabelaAvaliacaoQuantitativaQualitativa.Columns.Pk_TabelaAvaliacaoQuantitativaQualitativa & " PK_TipoAvaliacao",
                               TabelaAvaliacaoQuantitativaQualitativa.Columns.Valor & " Valor",
                               TabelaAvaliacaoQuantitativaQualitativa.Columns.Descricao & " Descricao",
                               TabelaAvaliacaoQuantitativaQualitativa.Columns.NotaPositiva & " NotaPositiva",
                               TabelaAvaliacaoQuantitativaQualitativa.Columns.Ordem & " Ordem",
                               TabelaAvaliacaoQuantitativaQualitativa.Columns.Activo & " Activo").
                        From(TabelaAvaliacaoQuantitativaQualitativa.Schema).
                        InnerJoin(AvaliacaoQualitativaNivelEnsino.Fk_TabelaAvaliacaoQuantitativaQualitativaColumn, TabelaAvaliacaoQuantitativaQualitativa.Pk_TabelaAvaliacaoQuantitativaQualitativaColumn).BuildSqlStatement

        ' Sorting ascending by Ordem fixes the list order. The Using block disposes the DataTable
        ' once every row has been copied into lstResult.
        Using dr As DataTable = sqlTable.OrderAsc(TabelaAvaliacaoQuantitativaQualitativa.Columns.Ordem).ExecuteDataSet().Tables(0)
            For Each row As DataRow In dr.Rows
                lstResult.Add(New AvaliacaoQualitativa With {
                    .DescricaoMensao = DataRows.Try(Of String)(row, "Descricao", ""),
                    .Mencao = DataRows.Try(Of String)(row, "Valor", ""),
                    .Positiva = DataRows.Try(Of Boolean)(row, "NotaPositiva", False),
                    .Ordem = DataRows.Try(row, "Ordem", 0),
                    .Notas = New List(Of Integer)
                })
            Next
        End Using
        Return lstResult
    End Function

    ''' <summary>
    ''' Deletes a scheduled assessment. The log entry is written first, from a ProfessorTeste built
    ''' from inst.ID, and then the record is deleted. Each attached note with a non-zero ID is
    ''' deleted afterwards with the same user and ip, and notes with ID 0 are skipped.
    ''' </summary>
    Public Shared Sub ApagaMarcacao(ByVal inst As InstrumentoParaAvaliar, user As String, ip As String)

        Dim log As New EnsinoBasico.LogService(user, ip)
        log.SetLog(Of ProfessorTeste)("4E658996-49DC-4C78-B424-940FC76F1779", New ProfessorTeste(inst.ID))
        SubSonic.ActiveRecord(Of ProfessorTeste).Delete(inst.ID)

        ' ToList takes a snapshot of the filtered notes before ForEach deletes each one.
        inst.Notas.Where(Function(n) n.ID <> 0).ToList().ForEach(Sub(n)
                                                                     n.Delete(user, ip)
                                                                 End Sub)
    End Sub

    ''' <summary>
    ''' For Profissional, returns the first of the professional NiveisMisicorrespondentes values,
    ''' but only when the subsystem is present and the class exists (IsNew False); otherwise it
    ''' returns 0. Any other origin asks TurmaService for the class's level.
    ''' </summary>
    Public Shared Function GetIDNivelEnsinoTurma(idTurma As Integer, AplicacaoOrigem As AppItem) As Integer
        Dim idNivelEnsino As Integer = 0
        If AplicacaoOrigem = AppItem.Profissional Then
            If SubSistema.TemProfissional(False) Then
                Dim oTurma As New BriteRix.DAL.Turma(idTurma)
                If oTurma.IsNew = False Then
                    Return ModelosDeInstrumentosDeAvaliacao.NivelDeEnsino.Profissional.NiveisMisicorrespondentes.FirstOrDefault
                End If
            End If
        Else
            Dim servicoTurma = New EnsinoBasico.TurmaService()
            idNivelEnsino = servicoTurma.DaIDNivelEnsinoPelaTurma(idTurma)
        End If
        Return idNivelEnsino
    End Function

    ''' <summary>
    ''' Resolves the class to a school-grouping id and then returns that grouping's Fk_Escola. A
    ''' class id of 0, or a grouping id of 0, returns 0 without loading the grouping.
    ''' </summary>
    Public Shared Function GetIDEscolaTurma(idTurma As Integer, AplicacaoOrigem As AppItem) As Integer
        If idTurma = 0 Then
            Return 0
        End If

        Dim idEscolaAgrupamento As Integer
        If AplicacaoOrigem = AppItem.Profissional Then
            If SubSistema.TemProfissional(False) Then
                Dim oTurma As New BriteRix.DAL.Turma(idTurma)
                idEscolaAgrupamento = oTurma.Fk_EscolaAgrupamento
            Else
                idEscolaAgrupamento = 0
            End If
        Else
            ' In the basic-education branch, the class's Fk_Escola is used as the
            ' EscolasAgrupamento id that is loaded below.
            Dim oTurma As New GalmelioDal.DALENSINOBASICO.Turma(idTurma)
            idEscolaAgrupamento = oTurma.Fk_Escola
        End If
        If idEscolaAgrupamento = 0 Then
            Return 0
        End If
        Dim oEscolaAgrup As New GalmelioDal.DALIDENT.EscolasAgrupamento(idEscolaAgrupamento)
        Return oEscolaAgrup.Fk_Escola
    End Function

    ''' <summary>
    ''' For Profissional, returns the domains for the class's NumeroOfertaCurso, keyed by their
    ''' professional domain id. Otherwise returns the area-parameter rows for the class's level,
    ''' school and school year, keyed by their own id, with DescricaoArea as the value.
    ''' </summary>
    Public Shared Function GetDominiosDaTurma(ByVal idTurma As Integer, anoletivo As Integer, AplicacaoOrigem As AppItem) As Dictionary(Of Integer, String)
        Dim grupos As AreaParametroCurriculoDisciplinaCollection
        If AplicacaoOrigem = AppItem.Profissional Then
            Dim service = New DominiosService()
            Dim oTurma As New BriteRix.DAL.Turma(idTurma)
            Dim lista = service.GetDominios(oTurma.NumeroOfertaCurso)
            Return lista.ToDictionary(Function(k) k.Pk_DominiosParaCriteriosProfissional, Function(v) v.Descricao)
        Else
            ' The level and school helpers receive the same origin, which is never Profissional in
            ' this branch, so both take their basic-education paths.
            grupos = InovarDal.DALENSINOBASICO.DB.Select().
                        From(AreaParametroCurriculoDisciplina.Schema).
                        Where(AreaParametroCurriculoDisciplina.Columns.Fk_NivelEnsino).IsEqualTo(GetIDNivelEnsinoTurma(idTurma, AplicacaoOrigem)).
                        And(AreaParametroCurriculoDisciplina.Columns.Fk_Escola).IsEqualTo(GetIDEscolaTurma(idTurma, AplicacaoOrigem)).
                        And(AreaParametroCurriculoDisciplina.Columns.AnoLectivoAreaParametro).IsEqualTo(anoletivo).
                        ExecuteAsCollection(Of AreaParametroCurriculoDisciplinaCollection)()
            Return grupos.ToDictionary(Function(k) k.Pk_AreaParametroCurriculoDisciplina, Function(v) v.DescricaoArea)

        End If


    End Function

    ''' <summary>
    ''' Returns the discipline's NomeExtenso from the store that matches the origin. For
    ''' Profissional it returns "n/a" when the professional subsystem is absent.
    ''' </summary>
    Public Shared Function GetDesignacaoDisciplina(idDisciplina As Integer, AplicacaoOrigem As AppItem) As String
        If AplicacaoOrigem = AppItem.Profissional Then
            If SubSistema.TemProfissional(False) Then
                Dim disc As New BriteRix.DAL.Disciplina(idDisciplina)
                Return disc.NomeExtenso
            Else
                Return "n/a"
            End If
        Else
            Dim disc As New GalmelioDal.DALENSINOBASICO.Disciplina(idDisciplina)
            Return disc.NomeExtenso
        End If

    End Function

    ''' <summary>
    ''' Same branching as GetDesignacaoDisciplina, but returns Sigla instead of NomeExtenso.
    ''' </summary>
    Public Shared Function GetDesignacaoSigla(idDisciplina As Integer, AplicacaoOrigem As AppItem) As String
        If AplicacaoOrigem = AppItem.Profissional Then
            If SubSistema.TemProfissional(False) Then
                Dim disc As New BriteRix.DAL.Disciplina(idDisciplina)
                Return disc.Sigla
            Else
                Return "n/a"
            End If
        Else
            Dim disc As New GalmelioDal.DALENSINOBASICO.Disciplina(idDisciplina)
            Return disc.Sigla
        End If
    End Function

    ''' <summary>
    ''' The basic-education path always passes False, so technological-component disciplines are
    ''' kept.
    ''' </summary>
    Public Shared Function DaDisciplinasDaTurmas(idTurma As Integer, AplicacaoOrigem As AppItem) As List(Of OfertasDaTurma)
        If AplicacaoOrigem = AppItem.Profissional Then
            Return DaDisciplinasDaTurmasProfissional(idTurma)
        Else
            Return DaDisciplinasDaTurmasAlunos(idTurma, False)
        End If
    End Function

    ''' <summary>
    ''' Lists the class's disciplines through TurmaService and turns each one into an
    ''' OfertasDaTurma. It appends the option group's abbreviation when one exists, sets the
    ''' discipline type and attaches the ids of the shifts that belong to the offer.
    ''' </summary>
    Public Shared Function DaDisciplinasDaTurmasAlunos(ByVal idTurma As Integer, excluirComponenteTecnologica As Boolean) As List(Of OfertasDaTurma)
        Dim Ofertas As New List(Of OfertasDaTurma)

        Dim servicoTurma = New EnsinoBasico.TurmaService()
        Dim oDisciplinas = servicoTurma.ListarDisciplinasDaTurma(idTurma)

        ' Returns an empty list early, before building an In query over offer ids.
        If Not oDisciplinas.Any() Then
            Return Ofertas
        End If

        ' All shifts for the listed curricular offers are loaded in a single query and then
        ' filtered in memory for each discipline.
        Dim ls = New GalmelioDal.DALENSINOBASICO.OfertaTurnoCollection().Where(GalmelioDal.DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular, SubSonic.Comparison.In, oDisciplinas.Select(Function(x) x.PK_OfertaCurricular).Distinct()).Load().GetList()

        For Each discTurma As EnsinoBasico.TurmaService.DTODisciplinaDaTurma In oDisciplinas

            ' When exclusion is requested, any discipline whose curriculum matrix uses UFCDs is
            ' skipped.
            If excluirComponenteTecnologica AndAlso EnsinoBasico.ServiceCEF.GetDisciplinaUsaUFCDs(discTurma.PK_MatrizCurricular) Then
                Continue For
            End If

            Dim idOferta = discTurma.PK_OfertaCurricular
            ' IsNew is true when no option group matches the id, and in that case the names stay
            ' unchanged. Otherwise discipline "X" with group abbreviation "G" becomes "X (G)", and
            ' the abbreviation is suffixed in the same way.
            Dim gp As New GalmelioDal.DALMISI.GrupoOpcaoDisciplinar(discTurma.PK_GrupoOpcaoDisciplinar)
            Dim d As String = discTurma.Disciplina
            Dim dm As String = discTurma.Abreviatura
            If Not gp.IsNew Then
                d += " (" & gp.Abreviatura & ")"
                dm += " (" & gp.Abreviatura & ")"
            End If

            Dim Oferta As New OfertasDaTurma() With {
                    .Abreviatura = dm,
                    .Disciplina = d,
                    .IDGrupoOpcaoDisciplinar = discTurma.PK_GrupoOpcaoDisciplinar,
                    .IDDisciplina = discTurma.PK_Disciplina,
                    .Ordem = discTurma.Ordem,
                    .IDMatrizCurricular = discTurma.PK_MatrizCurricular,
                    .AplicacaoOrigem = AppItem.EnsinoBasico,
                    .IdOfertaCurricular = discTurma.PK_OfertaCurricular
                }
            ' Loads the type correspondence by matrix id, which adds one query per discipline, and
            ' copies its Fk_TipoDisciplina into IdTipo.
            Dim mc As New CorrespondenciaTipoDisciplinasSecundario(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, discTurma.PK_MatrizCurricular)
            Oferta.IdTipo = mc.Fk_TipoDisciplina

            ' Keeps only the preloaded shifts of this offer and stores their distinct ids.
            Dim turnosDaOferta = ls.FindAll(Function(o) o.Fk_OfertaCurricular = idOferta)
            Oferta.IDsOfertaTurno = turnosDaOferta.Select(Function(x) x.Pk_OfertaTurno).Distinct().ToArray()

            Ofertas.Add(Oferta)
        Next

        Return Ofertas
    End Function

End Class
