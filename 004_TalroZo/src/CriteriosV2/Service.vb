' Builds the data that evaluation criteria screens use for a class: the domain and subdomain list,
' a teacher's instruments, qualitative mentions, the students to evaluate with their period
' grades, and the discipline and year lists used to set up or copy criteria. Almost every method
' first branches on the app value, because the regular and professional databases are shaped
' differently. On the professional side the class's course-offer number serves as the curriculum,
' and year and school year are forced to 0. GetCursoEAnoDaTurma resolves a class for the criteria
' checks, and GetDisciplinasAnosCurriculoHelper feeds both discipline listings. No state is kept
' between calls.
Imports SubSonic
Imports SubSonic.Query
Imports System.Data
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.DALENSINOBASICO

Imports System.Linq
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports ServiceStack.Text

Imports InovarDal.IdentOrmModel

Namespace CriteriosV2

    ''' <summary>
    ''' Holds only shared methods and nested result classes, so callers never create an instance and
    ''' no call depends on an earlier one.
    ''' </summary>
    Public Class Service

        ''' <summary>
        ''' Resolves the class's curriculum, loads the criteria matching the filters, and turns each
        ''' distinct criterion into a DominioESub carrying its domain's abbreviation, description
        ''' and order plus its subdomain entity. Returns an empty list when the factory gives
        ''' Nothing. The result is sorted by domain order, then subdomain order.
        ''' </summary>
        Public Shared Function GetListaSubdominios(ByVal idTurma As Integer, ByVal app As MilaLia.Core.Shared.AppItem, ByVal idDisciplina As Integer, ByVal idGrupo As Integer, _
                                                   ByVal idTipo As Integer, ByVal idAno As Integer, ByVal idModulo As Integer, _
                                                   ByVal idOrganizacao As Integer, _
                                                   ByVal anoLetivo As Integer) As List(Of DominioESub)

            Dim lRetorno As New List(Of DominioESub)
            ' Stays 0 when the app is neither regular nor professional, so the criteria lookup
            ' then runs with curriculum 0.
            Dim idCurriculo = 0
            ' A separate copy so the professional branch can zero the year used for the criteria
            ' lookup while the domain lookup further down still receives the caller's anoLetivo.
            Dim anoLetivoC = anoLetivo

            If app = MilaLia.Core.Shared.AppItem.Inovar_Regular Then
                idCurriculo = New EnsinoBasico.CurriculosService().DaPKCursoPelaTurma(idTurma)
            ElseIf app = MilaLia.Core.Shared.AppItem.Inovar_Profissional Then
                ' Professional classes use their course-offer number as the curriculum, and their
                ' criteria are looked up with school year and year both 0, matching how Save
                ' stores professional criteria with AnoLetivo 0.
                idCurriculo = New BriteRix.DAL.Turma(idTurma).NumeroOfertaCurso
                anoLetivoC = 0
                idAno = 0
            End If

            ' The arguments are passed in a different order from this method's own parameters
            ' (organisation before module), so keep this order when changing either signature.
            Dim criterios = InovarDal.DataAcessFactorys.CriteriosV2Factory.GetCriterios(idCurriculo, anoLetivoC, idDisciplina, idGrupo, idTipo, idAno, idOrganizacao, idModulo, app)

            If criterios Is Nothing Then
                Return lRetorno
            End If

            ' Grouping by area id and keeping the first item makes ToDictionary safe when the
            ' helper returns the same area more than once; duplicates are dropped instead of
            ' raising a duplicate-key error.
            Dim dominios As Dictionary(Of Integer, DALDTOs.DTOAreasParametrosCurriculos) = CriteriosDeAvaliacao.DominiosHelper.GetListaDominios(idCurriculo, anoLetivo, app) _
                                                                                        .GroupBy(Function(x) x.Pk_AreaParametroCurriculoDisciplina) _
                                                                                        .ToDictionary(Function(y) y.Key,
                                                                                                      Function(z) z.First())

            ' All subdomains referenced by the criteria are loaded in one call, and each row is
            ' then matched in memory by id.
            Dim subdominios = InovarDal.DataAcessFactorys.CriteriosV2Factory.GetSubdominios(criterios.Select(Function(x) x.IDSubDominio).ToList())

            ' An anonymous type whose fields are all Key compares by value on all five fields, so
            ' Distinct drops criteria rows that repeat the same domain, subdomain, id and dates;
            ' for example, two rows with domain 4, subdomain 9 and criterion 12 over the same
            ' dates produce one entry.
            Dim lDomESub = criterios.Select(Function(l) New With {Key l.IDDominio, Key l.IDSubDominio, Key l.Id, Key l.DataInico, Key l.DataFim}).Distinct()

            For Each crit In lDomESub

                Dim idDominio = crit.IDDominio
                Dim idSubdominio = crit.IDSubDominio
                Dim idCrit = crit.Id

                ' Criteria whose domain is not among the curriculum's domains are skipped silently
                ' rather than added with empty domain data.
                If (Not dominios.Any(Function(x) x.Key = idDominio)) Then
                    Continue For
                End If

                Dim area As DALDTOs.DTOAreasParametrosCurriculos = dominios(idDominio)

                ' Subdominio ends up Nothing when no loaded subdomain has the criterion's
                ' IDSubDominio.
                lRetorno.Add(New DominioESub() With {
                                 .IdCriterio = idCrit,
                                 .Inicio = crit.DataInico,
                                 .Fim = crit.DataFim,
                                 .IdDominio = idDominio,
                                 .Dominio = area.AbreviaturaArea,
                                 .DominioDesc = area.DescricaoArea,
                                 .Ordem = area.OrdemArea,
                                 .Subdominio = subdominios.FirstOrDefault(Function(x) x.Id = idSubdominio)
                             })
            Next

            ' Example: domains with order 2 and 1 each holding subdomains of order 3 and 1 come
            ' out as (1,1), (1,3), (2,1), (2,3).
            Return lRetorno.OrderBy(Function(x) x.Ordem).ThenBy(Function(x) x.Subdominio.Ordem).ToList()
        End Function

        ''' <summary>
        ''' One row per criterion: the criterion id and its optional validity dates, the domain id
        ''' with its display texts and order, and the full subdomain entity.
        ''' </summary>
        Public Class DominioESub

            Public Property IdCriterio As Integer
            Public Property Subdominio As InovarDal.IdentOrmModel.SubDominios
            Public Property IdDominio As Integer
            Public Property Dominio As String
            Public Property DominioDesc As String
            Public Property Inicio As Date?
            Public Property Fim As Date?
            Public Property Ordem As Integer

        End Class


        ''' <summary>
        ''' Imports instruments for a teacher on first use. If the teacher already has any, they are
        ''' returned untouched. Otherwise the instrument models of the school year that apply to the
        ''' class's teaching level are copied as active instruments owned by the teacher, saved, and
        ''' read back. When nothing applies, an empty list is saved and returned, so the next call
        ''' tries the import again.
        ''' </summary>
        Public Shared Function GetListaDeInstrumentos(ByVal anoLetivo As Integer, ByVal idTurma As Integer, ByVal app As MilaLia.Core.Shared.AppItem, idProfessor As Integer) As List(Of CriteriosAvalV2Instrumentos)


            Dim lRetorno = InovarDal.DataAcessFactorys.CriteriosV2Factory.GetInstrumentosDoProfessor(idProfessor)

            'Se o professor ja estiver importado não reimportar
            If lRetorno.Any() Then
                Return lRetorno
            End If

            ' importar instrumentos através de um novo modulo 

            Dim modDeInstr = New ModelosDeInstrumentosDeAvaliacao(anoLetivo)
            ' Only the first teaching level of the class is considered; a class without one gets
            ' an empty list and nothing is saved.
            Dim nvEnsino =
            ModelosDeInstrumentosDeAvaliacao.NivelDeEnsino.GetNivelEnsinoTurma(idTurma, app) _
                                            .FirstOrDefault()

            If nvEnsino Is Nothing Then
                Return New List(Of InovarDal.IdentOrmModel.CriteriosAvalV2Instrumentos)
            End If

            ' Keeps only models whose Aplicavel contains the level's Codigo.
            Dim lInstrumentosAImportar = modDeInstr.GetInstrumentos() _
                                                 .Where(Function(x) x.Aplicavel.Contains(nvEnsino.Codigo))


            Dim instrumentosAGuardar As New List(Of CriteriosAvalV2Instrumentos)
            For Each pk In lInstrumentosAImportar
                ' Only the model's name is copied; each new instrument is marked active and bound
                ' to this teacher.
                instrumentosAGuardar.Add(New CriteriosAvalV2Instrumentos() With {
                                            .Ativo = True,
                                            .Instrumento = pk.Nome,
                                            .IdProfessor = idProfessor
                                         })
            Next

            InovarDal.DataAcessFactorys.CriteriosV2Factory.SaveInstrumentos(instrumentosAGuardar)

            ' The result is what the factory reads back after saving, not the in-memory list built
            ' above.
            Return InovarDal.DataAcessFactorys.CriteriosV2Factory.GetInstrumentosDoProfessor(idProfessor)

        End Function

        ''' <summary>
        ''' Produces the qualitative mentions for the class's teaching level. The primary source is
        ''' the level's configured mention list, where each mention expands its Inicio..Fim bounds
        ''' into the list of integer grades it covers. Only when that yields nothing does it fall
        ''' back to the school's course-level qualitative scale, ordered by Ordem; in that path
        ''' Notas is not filled but Positiva is copied.
        ''' </summary>
        Public Shared Function GetMencoes(ByVal idTurma As Integer, ByVal app As MilaLia.Core.Shared.AppItem) As List(Of InstrumentosDeAvaliacao.AvaliacaoQualitativa)
            Dim lRetorno As New List(Of InstrumentosDeAvaliacao.AvaliacaoQualitativa)
            ' First raises an exception when the class has no teaching level, unlike
            ' GetListaDeInstrumentos, which returns an empty list in that case.
            Dim nivelEnsino = ModelosDeInstrumentosDeAvaliacao.NivelDeEnsino.GetNivelEnsinoTurma(idTurma, app).First
            Dim lList = MencoesInstrumentosDeAvaliacao.Get(nivelEnsino)
            ' A missing list is treated like an empty one, so the fallback below still runs.
            If lList Is Nothing Then
                lList = New List(Of MencoesInstrumentosDeAvaliacao.AvaliacaoQualitativa)
            End If
            For Each nota In lList
                Dim avalQual As New InstrumentosDeAvaliacao.AvaliacaoQualitativa
                avalQual.Mencao = nota.Valor
                avalQual.DescricaoMensao = nota.Descricao
                avalQual.Ordem = nota.Ordem
                avalQual.Notas = New List(Of Integer)
                ' CInt rounds to the nearest integer with halves going to the even number, so
                ' fractional bounds such as 9.5 and 10.5 both become 10.
                Dim inicio As Integer = CInt(nota.Inicio)
                Dim fim As Integer = CInt(nota.Fim)
                ' Inclusive on both ends: Inicio 10 and Fim 13 give Notas 10, 11, 12, 13; when
                ' Inicio is greater than Fim the loop runs zero times and Notas stays empty.
                For index = inicio To fim
                    avalQual.Notas.Add(index)
                Next
                lRetorno.Add(avalQual)
            Next


            ' Reached with an empty list only when the configured source had no mentions.
            If (lRetorno Is Nothing OrElse lRetorno.Count = 0) Then
                Dim idNivelEnsino As Integer = 0
                Dim idescola As Integer = 0
                ' The fallback needs the school and teaching-level ids separately, each resolved
                ' from the class.
                idNivelEnsino = InstrumentosDeAvaliacao.GetIDNivelEnsinoTurma(idTurma, app)
                idescola = InstrumentosDeAvaliacao.GetIDEscolaTurma(idTurma, app)
                Dim lMencoes As List(Of InstrumentosDeAvaliacao.AvaliacaoQualitativa)
                lMencoes = InstrumentosDeAvaliacao.DaAvaliacaoQualitativaCurso(idescola, idNivelEnsino, False)


                For Each item In lMencoes.OrderBy(Function(x) x.Ordem)
                    Dim avalQual As New InstrumentosDeAvaliacao.AvaliacaoQualitativa
                    avalQual.Mencao = item.Mencao
                    avalQual.DescricaoMensao = item.DescricaoMensao
                    avalQual.Positiva = item.Positiva
                    avalQual.Ordem = item.Ordem
                    lRetorno.Add(avalQual)
                Next

            End If

            Return lRetorno
        End Function

        ''' <summary>
        ''' Any app value other than professional goes to the regular query, so new app values fall
        ''' into the regular branch.
        ''' </summary>
        Public Shared Function AlunosAAvaliar(app As MilaLia.Core.Shared.AppItem, idsOfertaTurno As IEnumerable(Of Integer)) As List(Of Resultado)

            If (app = MilaLia.Core.Shared.AppItem.Inovar_Profissional) Then
                Return AlunosAAvaliarProfissional(idsOfertaTurno)
            Else
                Return AlunosAAvaliarRegular(idsOfertaTurno)
            End If

        End Function

        ''' <summary>
        ''' Returns one Resultado per student enrolled in the given shift offers, with the enrolment
        ''' id, class order number, student level and a situation with its date. The first row found
        ''' for each student supplies all of these values.
        ''' </summary>
        Private Shared Function AlunosAAvaliarRegular(idsOfertaTurno As IEnumerable(Of Integer)) As List(Of Resultado)

            Dim lRetorno = New List(Of Resultado)()

            ' The SubSonic builder produces the SELECT and joins, and the WHERE is appended as
            ' text: enrolment situation in the set the utility service reports as enrolled, offer
            ' shift in the given ids, and discipline-line situation other than 5. The aliases are
            ' the exact names read later with Try, so renaming one requires changing both places.
            ' DISTINCT still leaves several rows per student when they differ in any selected
            ' column, such as their line situation or the offer's class.
            Dim strSql As String =
                DB.Select("DISTINCT " & Matricula.Columns.Pk_Matricula & " PK_Matricula", Matricula.Columns.Fk_Aluno & " FK_Aluno", LinhaMatricula.Columns.Fk_SituacaoMatricula & " Fk_SituacaoDisciplina", LinhaMatricula.Columns.DataSituacao & " DataSituacaoDisciplina", Matricula.Columns.Fk_SituacaoDaMatricula & " Fk_Situacao", Matricula.Columns.NumeroOrdemTurma & " Ordem", Matricula.Columns.DataSituacaoDaMatricula & " DataSituacao", Matricula.Columns.Fk_Nivel & " IdNivelAluno", OfertaCurricular.Fk_TurmaColumn.QualifiedName & " TurmaDaDisciplinaId", Matricula.Fk_TurmaColumn.QualifiedName & " TurmaDaMatriculaId") _
                                    .From(Matricula.Schema) _
                                    .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                                    .BuildSqlStatement() _
                                    & " WHERE " & Matricula.Columns.Fk_SituacaoDaMatricula & " IN (" & New GLOBAL_.UtilService().GetSituacoesMatriculado().ToCsv() & ")" _
                                    & " AND " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(idsOfertaTurno, "") _
                                    & "AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5"

            ' Runs on the regular database with no parameters, because every value is already
            ' inlined in the text.
            Dim dt As DataTable = SQL.Q(MilaLia.Core.Shared.BdItem.Inovar_Regular, strSql, SQL.EmptyParam)

            ' With no rows there is nothing to look up, so the identity and situation lookups are
            ' skipped.
            If dt.Rows.Count = 0 Then Return lRetorno

            ' Identity data (name, process number) is fetched once for all distinct student ids in
            ' the result, keyed by student id.
            Dim identAluno = EnsinoBasico.UtilService.DaIdentAlunos(dt.Distinct("FK_Aluno"))
            Dim hashSituacao = EnsinoBasico.UtilService.HashSituacao(dt.Distinct("Fk_Situacao").Concat(dt.Distinct("Fk_SituacaoDisciplina")))


            ' Only entries with a positive key are turned into results.
            For Each kv In identAluno.Where(Function(x) x.Key > 0)

                Dim pkAluno = kv.Key

                ' DataTable.Select filters the in-memory rows; every value below comes from the
                ' first matching row only.
                Dim row As DataRow() = dt.Select("FK_Aluno = " & kv.Value.Pk_IdentAluno)

                Dim idMatricula As Integer = row.First().Try("PK_Matricula", 0)
                Dim ordem As Integer = row.First().Try("Ordem", 0)
                Dim nivelid As Integer = row.First().Try("IdNivelAluno", 0)

                ' Falls back to a fixed early date when the column is null, and enrolment
                ' situation falls back to 0.
                Dim data As DateTime = row.First().Try("DataSituacao", #1/1/1900#)
                Dim idsit As Integer = row.First().Try("Fk_Situacao", 0)

                ' When the enrolment situation is 1, the discipline line's situation and date
                ' replace it, each falling back to the enrolment value; for example, enrolment
                ' situation 1 with line situation 3 reports 3 with the line's date.
                If (idsit = 1) Then
                    data = row.First().Try("DataSituacaoDisciplina", data)
                    idsit = row.First().Try("Fk_SituacaoDisciplina", 1)
                End If

                ' Compares the class of the discipline's curricular offer with the enrolment's own
                ' class; they differ when the student takes this discipline in another class.
                Dim idTurmaDaMatricula As Integer = row.First().Try("TurmaDaDisciplinaId", 0)
                Dim pkTurmaDaMAtricula As Integer = row.First().Try("TurmaDaMatriculaId", 0)
                If (idTurmaDaMatricula <> pkTurmaDaMAtricula) Then

                    ' In that case the order number must come from the extra-enrolment record for
                    ' this enrolment and the offer's class, and it is reset to 0 when no such
                    ' record exists.
                    Dim MatAE As MatriculaSecundarioExtra = DB.Select().
                            From(MatriculaSecundarioExtra.Schema).
                            Where(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(idMatricula).
                            And(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(idTurmaDaMatricula).
                            ExecuteSingle(Of MatriculaSecundarioExtra)()
                    ordem = 0
                    If (MatAE IsNot Nothing) Then ordem = MatAE.Numeracao
                End If

                ' IdNivelAluno is filled only here, and NotaAoModulo is left unset on the regular
                ' path.
                lRetorno.Add(New Resultado() With {
                        .DataSituacao = data,
                        .IdSituacao = idsit,
                        .IdAluno = pkAluno,
                        .IdMatricula = idMatricula,
                        .Ordem = ordem,
                        .Nome = kv.Value.Nome,
                        .Processo = kv.Value.NumeroProcesso,
                        .IdNivelAluno = nivelid
                    })

            Next

            Return lRetorno

        End Function

        ''' <summary>
        ''' Same result shape for the professional database, reaching module grades through the
        ''' enrolment line's module rows. Zero ids are removed before the IN filter, and unlike the
        ''' regular query there is no situation filter, so students in any situation are returned.
        ''' </summary>
        Private Shared Function AlunosAAvaliarProfissional(pksOfertaTurno As IEnumerable(Of Integer)) As List(Of Resultado)
            Dim lRetorno = New List(Of Resultado)()

            Dim ds = DB.Select("DISTINCT " & Global.BriteRix.DAL.Matricula.Columns.Pk_Matricula, Global.BriteRix.DAL.OfertaCurricular.Columns.Fk_Turma, Global.BriteRix.DAL.Matricula.Columns.Fk_Aluno, Global.BriteRix.DAL.Matricula.Columns.NumeroOrdemTurma, Global.BriteRix.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula, Global.BriteRix.DAL.LinhaMatricula.Columns.DataSituacao, Global.BriteRix.DAL.LinhaMatriculaModulo.Columns.Nota, Global.BriteRix.DAL.LinhaMatriculaModulo.Columns.NotaPorEquivalencia, Global.BriteRix.DAL.LinhaMatriculaModulo.Columns.DataNota, Global.BriteRix.DAL.LinhaMatriculaModulo.Columns.Fk_SituacaoModulo, Global.BriteRix.DAL.OfertaTurno.NumeroColumn.QualifiedName & " " & Global.BriteRix.DAL.OfertaTurno.Columns.Numero) _
                                .From(Global.BriteRix.DAL.Matricula.Schema) _
                                .InnerJoin(Global.BriteRix.DAL.LinhaMatricula.Fk_MatriculaColumn, Global.BriteRix.DAL.Matricula.Pk_MatriculaColumn) _
                                .InnerJoin(Global.BriteRix.DAL.LinhaMatriculaModulo.Fk_LinhaMatriculaColumn, Global.BriteRix.DAL.LinhaMatricula.Pk_LinhaMatriculaColumn) _
                                .InnerJoin(Global.BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn, Global.BriteRix.DAL.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                .InnerJoin(Global.BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, Global.BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn) _
                                .InnerJoin(Global.BriteRix.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, Global.BriteRix.DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                .InnerJoin(Global.BriteRix.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, Global.BriteRix.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                .InnerJoin(Global.BriteRix.DAL.DistribuicaoModulo.Pk_DistribuicaoModuloColumn, Global.BriteRix.DAL.LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn) _
                                .Where(Global.BriteRix.DAL.OfertaTurno.Columns.Pk_OfertaTurno).In(pksOfertaTurno.Where(Function(x) x <> 0)) _
                                .ExecuteDataSet()
            ' ExecuteDataSet returns a DataSet, and the single SELECT lands in its first table.
            Dim dt = ds.Tables(0)

            If dt.Rows.Count = 0 Then Return lRetorno

            ' Student identities are looked up through the same identity service as the regular
            ' path, keyed by student id.
            Dim identAluno = EnsinoBasico.UtilService.DaIdentAlunos(dt.Distinct(Global.BriteRix.DAL.Matricula.Columns.Fk_Aluno))
            Dim hashSituacao = New Global.BriteRix.DAL.MatriculaService().DaListaValoresSituacaoMatricula(2).ToDictionary(Of Integer, String)("ID", "Situacao")
            hashSituacao(0) = ""

            For Each kv In identAluno.Where(Function(x) x.Key > 0)
                Dim pkAluno = kv.Key

                ' Filters by the column's real name because this query uses no aliases, apart from
                ' the offer-turn number.
                Dim rows As DataRow() = dt.Select(Global.BriteRix.DAL.Matricula.Columns.Fk_Aluno & " = " & kv.Value.Pk_IdentAluno)

                Dim idMatricula = rows.First().Try(Global.BriteRix.DAL.Matricula.Columns.Pk_Matricula, 0)
                Dim ordem = rows.First().Try(Global.BriteRix.DAL.Matricula.Columns.NumeroOrdemTurma, 0)
                ' A null grade becomes 0.0 and is stored as text with the current culture, so 0.0
                ' gives "0" and 12.5 may give "12,5" under a comma-decimal culture.
                Dim nota = rows.First().Try(Global.BriteRix.DAL.LinhaMatriculaModulo.Columns.Nota, 0.0)
                ' The situation and date come straight from the enrolment line, with no
                ' enrolment-level override as in the regular path.
                Dim idsit = rows.First().Try(Global.BriteRix.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula, 0)
                Dim data = rows.First().Try(Global.BriteRix.DAL.LinhaMatricula.Columns.DataSituacao, #1/1/1900#)

                lRetorno.Add(New Resultado() With {
                        .IdMatricula = idMatricula,
                        .IdAluno = pkAluno,
                        .Ordem = ordem,
                        .Nome = kv.Value.Nome,
                        .Processo = kv.Value.NumeroProcesso,
                        .DataSituacao = data,
                        .IdSituacao = idsit,
                        .NotaAoModulo = nota.ToString()
                    })

            Next

            Return lRetorno
        End Function

        ''' <summary>
        ''' Per-student row shared by both queries; the professional path fills NotaAoModulo and the
        ''' regular path fills IdNivelAluno.
        ''' </summary>
        Public Class Resultado
            Public Property IdMatricula As Integer

            Public Property IdAluno As Integer

            Public Property IdNivelAluno As Integer

            Public Property Ordem As Integer

            Public Property Processo As Integer

            Public Property Nome As String

            Public Property DataSituacao As DateTime

            Public Property IdSituacao As Integer


            Public Property NotaAoModulo As String

            ''' <summary>
            ''' Starts as an empty list so callers can add grades without checking for Nothing.
            ''' </summary>
            Public Property lNotas As List(Of CriteriosAvalV2Avaliacao) = New List(Of CriteriosAvalV2Avaliacao)()
        End Class


        ''' <summary>
        ''' Returns one AvaliacaoPeriodo per student grade, labelled with a period name and date
        ''' range. There are three branches. Regular classes with semesters that are not flagged CEF
        ''' take semester grades with bounds from the matching main evaluation moment. Classes with
        ''' semesters that are professional or CEF get a single "Nota" spanning all non-intermediate
        ''' semesters. Everything else uses the three-term configuration of the class.
        ''' </summary>
        Public Shared Function DaNotasPeriodosAlunos(ByVal pkTurma As Integer, ByVal pkDisciplina As Integer, ByVal pkGrupoOpcaoDisciplinar As Integer, ByVal pksOfertaTurno As IEnumerable(Of Integer), ByVal anoLetivo As Integer, ByVal pkTipoDisciplina As Integer, app As MilaLia.Core.Shared.AppItem, pkModulo As Integer) As List(Of AvaliacaoPeriodo)

            Dim retorno As List(Of AvaliacaoPeriodo)

            ' Stays False for non-regular apps, since the level check below only runs for regular
            ' classes.
            Dim escolaInternatoProc As Boolean = False
            Dim idNivelEnsino As Integer
            Dim NivEns As Dictionary(Of EnsinoBasico.NivelEnsino, Boolean)

            If app = MilaLia.Core.Shared.AppItem.Inovar_Regular Then
                idNivelEnsino = New EnsinoBasico.CurriculosService().DaIDNivelEnsinoPelaTurma(pkTurma)
                NivEns = New EnsinoBasico.TurmaServiceNovoLayout().VerificaNivel(idNivelEnsino)
                ' True only when the class's teaching level is flagged as CEF in the level map; a
                ' missing flag counts as False.
                escolaInternatoProc = NivEns.Try(EnsinoBasico.NivelEnsino.CEF, False)
            End If

            retorno = New List(Of AvaliacaoPeriodo)()

            Dim domUsaSemestres = Semestres.MomentosAvaliacaoHelper.VerificaConfiguracaoUsaSemestresByTurmaId(pkTurma, app)
            ' Requires all three conditions; a professional or CEF class with semesters falls to
            ' the ElseIf instead.
            If (domUsaSemestres AndAlso Not escolaInternatoProc AndAlso app = MilaLia.Core.Shared.AppItem.Inovar_Regular) Then
                Dim periodos = InstrumentosSemestres.DaNotasPeriodosAlunos(pkTurma, pkDisciplina, pkGrupoOpcaoDisciplinar, pksOfertaTurno, anoLetivo, pkTipoDisciplina)

                Dim momentosA = Semestres.MomentosAvaliacaoHelper.GetAllMomentosPrincipais(pkTurma, app)

                For Each mom In periodos

                    For Each nota In mom.Notas
                        Dim p = New AvaliacaoPeriodo() With {
                            .IdAluno = nota.IDAluno,
                            .Periodo = mom.ID,
                            .Avaliacao = nota.Nota
                        }

                        ' Start, end and short name are taken from the main evaluation moment
                        ' whose ID equals the semester period's ID.
                        Dim per = momentosA.FirstOrDefault(Function(x) x.ID = mom.ID)
                        p.InicioPeriodo = per.Inicio
                        p.FimPeriodo = per.Fim
                        p.PeriodoNome = per.DesignacaoCurta

                        retorno.Add(p)
                    Next
                Next


                'Inserção neste else
                'N usão semestres - ou 
                'Usam semestres mas e autonomo - A mudança esta aqui dentro
                'semestres e nao autonomo / Diferença ja tratada noutro ponto
            ElseIf (domUsaSemestres AndAlso (app = MilaLia.Core.Shared.AppItem.Inovar_Profissional OrElse escolaInternatoProc)) Then

                ' These branches read grades through the general per-period source, which also
                ' takes the module id.
                Dim periodos = InstrumentosDeAvaliacao.DaNotasPeriodos(pkTurma, pkDisciplina, pkModulo, pkGrupoOpcaoDisciplinar, pksOfertaTurno, anoLetivo, app)

                Dim configs = DadosExtraTurmaFactory.GetService(app).
                                       Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacaoSemestres)(pkTurma)
                ' Only non-intermediate periods count; the span is the earliest start to the
                ' latest end among them, so periods s1–e1 and s2–e2 give s1 to e2 for every grade.
                Dim momPs = configs.Periodos.FindAll(Function(x) x.Intercalar = False)
                For Each mom In periodos

                    For Each nota In mom.Notas
                        Dim p = New AvaliacaoPeriodo() With {
                            .IdAluno = nota.IDAluno,
                            .Periodo = mom.Modelo.Id,
                            .Avaliacao = nota.Nota,
                            .PeriodoNome = "Nota"
                        }
                        p.InicioPeriodo = momPs.Min(Function(x) x.Inicio)
                        p.FimPeriodo = momPs.Max(Function(x) x.Fim)

                        retorno.Add(p)
                    Next
                Next

            Else
                'nao usam semestres
                Dim periodos = InstrumentosDeAvaliacao.DaNotasPeriodos(pkTurma, pkDisciplina, pkModulo, pkGrupoOpcaoDisciplinar, pksOfertaTurno, anoLetivo, app)

                Dim configs = DadosExtraTurmaFactory.GetService(app).
                                       Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao)(pkTurma)
                ' Maps the term ids 1 to 3 to short names; any other id falls back to "Nota"
                ' through Try.
                Dim nomeP As New Dictionary(Of Integer, String)


                nomeP(1) = "1.ºP"
                nomeP(2) = "2.ºP"
                nomeP(3) = "3.ºP"

                For Each mom In periodos

                    For Each nota In mom.Notas
                        Dim p = New AvaliacaoPeriodo() With {
                            .IdAluno = nota.IDAluno,
                            .Periodo = mom.Modelo.Id,
                            .Avaliacao = nota.Nota,
                            .PeriodoNome = nomeP.Try(mom.Modelo.Id, "Nota")
                        }
                        ' CEF classes without semesters get one "Nota" label covering the start of
                        ' term 1 to the end of term 3, whatever their term id.
                        If escolaInternatoProc Then
                            p.PeriodoNome = "Nota"
                            p.InicioPeriodo = configs.Inicio1P
                            p.FimPeriodo = configs.Fim3P
                        Else
                            ' Each term id gets its own configured dates; an unknown id, such as
                            ' 4, spans term 1 start to term 3 end.
                            Select Case mom.Modelo.Id
                                Case 1
                                    p.InicioPeriodo = configs.Inicio1P
                                    p.FimPeriodo = configs.Fim1P
                                Case 2
                                    p.InicioPeriodo = configs.Inicio2P
                                    p.FimPeriodo = configs.Fim2P
                                Case 3
                                    p.InicioPeriodo = configs.Inicio3P
                                    p.FimPeriodo = configs.Fim3P
                                Case Else
                                    p.InicioPeriodo = configs.Inicio1P
                                    p.FimPeriodo = configs.Fim3P
                            End Select
                        End If
                        retorno.Add(p)
                    Next
                Next


            End If

            Return retorno

        End Function

        ''' <summary>
        ''' Avaliacao is text as delivered by the grade source, and PeriodoNome is the label shown
        ''' for that period.
        ''' </summary>
        Public Class AvaliacaoPeriodo

            Public Property Periodo As Integer
            Public Property PeriodoNome As String
            Public Property IdAluno As Integer
            Public Property Avaliacao As String
            Public Property InicioPeriodo As DateTime
            Public Property FimPeriodo As DateTime

        End Class

        ''' <summary>
        ''' When at least one criterion is professional, AnoLetivo is set to 0 on every item of the
        ''' materialised list, regular ones included, before the whole collection is passed to the
        ''' factory. This matches professional criteria being read back with year 0 in
        ''' GetListaSubdominios.
        ''' </summary>
        Public Shared Sub Save(c As IEnumerable(Of CriteriosAvalV2))
            If (c.Any(Function(x) x.AplicacaoOrigem = CInt(MilaLia.Core.Shared.AppItem.Inovar_Profissional))) Then
                Dim lCrit = c.ToList()
                lCrit.ForEach(Sub(x) x.AnoLetivo = 0)
            End If
            InovarDal.DataAcessFactorys.CriteriosV2Factory.Save(c.ToList())

        End Sub

        ''' <summary>
        ''' Checks the regular class table only; a professional class id is not looked up here.
        ''' </summary>
        Public Shared Function TurmaExiste(ByVal idTurma As Integer) As Boolean


            Dim dt As DataTable = DB.Select().
                From(Turma.Schema).
                Where(Turma.Columns.Pk_Turma).IsEqualTo(idTurma).
                ExecuteDataSet().Tables(0)

            Return dt.Rows.Count > 0

        End Function

        ''' <summary>
        ''' Marked obsolete with the error flag, so any call to it fails to compile. It returns each
        ''' option group's abbreviation wrapped in parentheses, keyed by group id.
        ''' </summary>
        <Obsolete("Usar EnsinoBasico.UtilsService.HashNomesGrupoOpcaoDisciplinar", True)>
        Public Shared Function HashGruposOpcao() As Dictionary(Of Integer, String)
            Dim gp = InovarDal.DALMISI.DB.Select().
                From(InovarDal.DALMISI.GrupoOpcaoDisciplinar.Schema).
                ExecuteAsCollection(Of InovarDal.DALMISI.GrupoOpcaoDisciplinarCollection)()

            Return gp.ToDictionary(Function(k) k.Pk_GrupoOpcaoDisciplinar, Function(v) "(" & v.Abreviatura & ")")


        End Function

        ''' <summary>
        ''' Resolves only the curriculum from the class; the caller's anoletivo is used as given,
        ''' not the class's resolved year.
        ''' </summary>
        Public Shared Function GetByTurma(idTurma As Integer, anoletivo As Integer, idOrganizacao As Integer, AplicacaoOrigem As MilaLia.Core.Shared.AppItem) As List(Of CriteriosAvalV2)
            Dim dat = GetCursoEAnoDaTurma(idTurma, AplicacaoOrigem)

            Return [Get](dat.idCurriculo, anoletivo, idOrganizacao, AplicacaoOrigem)
        End Function

        ''' <summary>
        ''' Organisation-scoped overload; the one below omits the organisation filter.
        ''' </summary>
        Public Shared Function [Get](ByVal idCurriculo As Integer, ByVal anoletivo As Integer, idOrganizacao As Integer, AplicacaoOrigem As MilaLia.Core.Shared.AppItem) As List(Of CriteriosAvalV2)
            Return InovarDal.DataAcessFactorys.CriteriosV2Factory.GetCriterios(idCurriculo, anoletivo, idOrganizacao, AplicacaoOrigem)
        End Function
        Public Shared Function [Get](ByVal idCurriculo As Integer, ByVal anoletivo As Integer, AplicacaoOrigem As MilaLia.Core.Shared.AppItem) As List(Of CriteriosAvalV2)
            Return InovarDal.DataAcessFactorys.CriteriosV2Factory.GetCriterios(idCurriculo, anoletivo, AplicacaoOrigem)
        End Function

        ''' <summary>
        ''' The -999999 sentinel for organisation is treated as 0. The feature switch is checked
        ''' with the class's real school year, which stays set even for professional classes whose
        ''' lookup year is 0. It then looks for criteria narrowed to the given discipline, option
        ''' group and discipline type.
        ''' </summary>
        Public Shared Function TemCriteriosConfigurados(idTurma As Integer, idOrganizacao As Integer, AplicacaoOrigem As MilaLia.Core.Shared.AppItem, idDisciplina As Integer, idTipoDisciplina As Integer, idGrupoOpcaoDisciplinar As Integer) As Boolean
            If (idOrganizacao = -999999) Then
                idOrganizacao = 0
            End If

            Dim dat = GetCursoEAnoDaTurma(idTurma, AplicacaoOrigem)
            If (Not InovarDal.DataAcessFactorys.CriteriosV2Factory.UsaCriteriosV2(dat.anoLetivoParaValidacao)) Then
                Return False
            End If
            Dim criteriosAvalV2 As List(Of CriteriosAvalV2) = InovarDal.DataAcessFactorys.CriteriosV2Factory.GetCriterios(dat.idCurriculo, dat.anoLetivo, idDisciplina, idGrupoOpcaoDisciplinar, idTipoDisciplina, dat.idAno, idOrganizacao, AplicacaoOrigem)
            Return criteriosAvalV2.Any()

        End Function

        ''' <summary>
        ''' The organisation comes from the class's semester configuration only when the school year
        ''' uses semesters and that configuration exists; otherwise 0 is used.
        ''' </summary>
        Public Shared Function TemCriteriosConfiguradosVerificaSemestres(anoLetivo As Integer, idTurma As Integer, app As MilaLia.Core.Shared.AppItem) As Boolean
            Dim idOrg As Integer = 0
            If (Semestres.MomentosAvaliacaoHelper.VerificaConfiguracaoUsaSemestres(anoLetivo)) Then
                Dim configTA As InovarDal.DataStructRegular.ConfigTurmaAvaliacaoSemestres = DadosExtraTurmaFactory.GetService(app).Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacaoSemestres)(idTurma)
                If (configTA IsNot Nothing) Then
                    idOrg = configTA.IdOrganizacao
                End If
            End If
            Return TemCriteriosConfigurados(idTurma, idOrg, app)
        End Function
        ''' <summary>
        ''' Same check without discipline filters, so it answers whether any criteria exist for the
        ''' class's curriculum, year and organisation.
        ''' </summary>
        Public Shared Function TemCriteriosConfigurados(idTurma As Integer, idOrganizacao As Integer, AplicacaoOrigem As MilaLia.Core.Shared.AppItem) As Boolean
            If (idOrganizacao = -999999) Then
                idOrganizacao = 0
            End If

            Dim dat = GetCursoEAnoDaTurma(idTurma, AplicacaoOrigem)
            If (Not InovarDal.DataAcessFactorys.CriteriosV2Factory.UsaCriteriosV2(dat.anoLetivoParaValidacao)) Then
                Return False
            End If

            Dim criteriosAvalV2 As List(Of CriteriosAvalV2) = InovarDal.DataAcessFactorys.CriteriosV2Factory.GetCriterios(dat.idCurriculo, dat.anoLetivo, idOrganizacao, AplicacaoOrigem, dat.idAno)

            Return criteriosAvalV2.Any()
        End Function

        ''' <summary>
        ''' Lists each active discipline of the curriculum's matrix with its show-on-grade-sheet
        ''' flag; DISTINCT is over both columns, so a discipline flagged differently in two matrix
        ''' rows appears twice.
        ''' </summary>
        Public Shared Function VisibilidaDisciplinasPauta(idCurriculo As Integer) As List(Of DisciplinasPauta)
            Dim toRet As New List(Of DisciplinasPauta)
            Dim ds = DB.Select(" distinct " & MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.MostraDisciplinaNaPauta).
                            From(MatrizCurricular.Schema).
                            Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurriculo).
                            And(MatrizCurricular.Columns.DisciplinaActiva).IsNotEqualTo(0).
                            ExecuteDataSet()
            For Each rw As DataRow In ds.Tables(0).Rows
                toRet.Add(New DisciplinasPauta() With {
                          .IDDisciplina = rw.Try(MatrizCurricular.Columns.Fk_Disciplina, 0),
                          .MostraNaPauta = rw.Try(MatrizCurricular.Columns.MostraDisciplinaNaPauta, False)
                          })
            Next

            Return toRet

        End Function

        ''' <summary>
        ''' Professional copies are limited to the given curriculum, while regular copies cover
        ''' every course of the same teaching level in that school year, so criteria can be applied
        ''' across sibling courses.
        ''' </summary>
        Public Shared Function GetDisciplinasAnosParaCopia(ByVal idCurriculo As Integer, ByVal anoletivo As Integer, soDisciplinasVisiveisPauta As Boolean, AplicacaoOrigem As MilaLia.Core.Shared.AppItem) As List(Of CriteriosSemestre.AnosDisciplinarParaAplicarConfig)
            Dim toR As New List(Of CriteriosSemestre.AnosDisciplinarParaAplicarConfig)
            If (AplicacaoOrigem = MilaLia.Core.Shared.AppItem.Inovar_Profissional) Then
                toR.AddRange(GetDisciplinasAnosCurriculo(idCurriculo, anoletivo, soDisciplinasVisiveisPauta, AplicacaoOrigem))
            Else

                Dim eser = New EnsinoBasico.CurriculosService
                Dim idNivelEnsino = eser.DaIDNivelEnsinoPeloCurso(idCurriculo)
                Dim idsCursos = eser.DaListaIdsCursosDoNivelEnsino(idNivelEnsino, anoletivo)
                For Each idC In idsCursos
                    toR.AddRange(GetDisciplinasAnosCurriculo(idC, anoletivo, soDisciplinasVisiveisPauta, AplicacaoOrigem))
                Next
            End If

            Return toR
        End Function


        ''' <summary>
        ''' Flattens the year-keyed groups from the helper into copy rows carrying course,
        ''' discipline and year names and their ordering. Discipline names are resolved once for all
        ''' rows before the loop; the course name falls back to an empty string.
        ''' </summary>
        Public Shared Function GetDisciplinasAnosCurriculo(idCurriculo As Integer, anoletivo As Integer, soDisciplinasVisiveisPauta As Boolean, AplicacaoOrigem As MilaLia.Core.Shared.AppItem) As List(Of CriteriosSemestre.AnosDisciplinarParaAplicarConfig)

            Dim toR As New List(Of CriteriosSemestre.AnosDisciplinarParaAplicarConfig)

            Dim toEx As Dictionary(Of Integer, List(Of HelperDisciplinasCurriculo))
            toEx = GetDisciplinasAnosCurriculoHelper(idCurriculo, anoletivo, soDisciplinasVisiveisPauta, AplicacaoOrigem)

            Dim hashDis As Dictionary(Of Integer, String)
            hashDis = HashDisciplina(toEx.Values.SelectMany(Function(x) x).Distinct(Function(x) x.Fk_Disciplina), AplicacaoOrigem)
            Dim hashCurso As Dictionary(Of Integer, String)
            hashCurso = HashCursos({idCurriculo}, AplicacaoOrigem)

            For Each kv In toEx
                For Each v In kv.Value
                    ' Looks up one year name per row; professional rows carry year 0.
                    Dim dadfinais = New GLOBAL_.UtilService().DaListaNomeAnoEscolar({v.Fk_Ano}).First

                    Dim agora = New CriteriosSemestre.AnosDisciplinarParaAplicarConfig() With {
                        .Curso = hashCurso.Try(idCurriculo, ""),
                        .Fk_Ano = v.Fk_Ano,
                        .Fk_Disciplina = v.Fk_Disciplina,
                        .Fk_GrupoOpcaoDisciplinar = v.Fk_GrupoOpcaoDisciplinar,
                        .Fk_TipoDisciplina = v.Fk_TipoDisciplina,
                        .Disciplina = hashDis(v.Fk_Disciplina),
                        .Ano = dadfinais.Value.NomeAbreviadoParaTurma,
                        .OrdemAno = dadfinais.Value.OrdemNoNivel,
                        .OrdemDisciplina = v.Ordem,
                        .IDCurso = idCurriculo,
                        .FK_Modulo = v.Fk_Modulo,
                        .AplicacaoOrigem = AplicacaoOrigem
                    }
                    toR.Add(agora)
                Next

            Next

            Return toR

        End Function

        ''' <summary>
        ''' Same flattening as GetDisciplinasAnosCurriculo, but it builds criteria configuration
        ''' rows that also carry school year, organisation, curriculum and the module name and code,
        ''' without the course name.
        ''' </summary>
        Public Shared Function GetDisciplinasParaCriterios(idCurriculo As Integer, anoletivo As Integer, idOrganizacao As Integer, AplicacaoOrigem As MilaLia.Core.Shared.AppItem, soNaPauta As Boolean) As List(Of CriteriosSemestre.AnosCriteriosAvaliacaoSemestres)

            Dim toR As New List(Of CriteriosSemestre.AnosCriteriosAvaliacaoSemestres)

            Dim toEx As Dictionary(Of Integer, List(Of HelperDisciplinasCurriculo))
            toEx = GetDisciplinasAnosCurriculoHelper(idCurriculo, anoletivo, soNaPauta, AplicacaoOrigem)

            Dim hashDis As Dictionary(Of Integer, String)
            hashDis = HashDisciplina(toEx.Values.SelectMany(Function(x) x).Distinct(Function(x) x.Fk_Disciplina), AplicacaoOrigem)

            For Each kv In toEx
                For Each v In kv.Value
                    Dim dadfinais = New GLOBAL_.UtilService().DaListaNomeAnoEscolar({v.Fk_Ano}).First

                    Dim agora As CriteriosSemestre.AnosCriteriosAvaliacaoSemestres = New CriteriosSemestre.AnosCriteriosAvaliacaoSemestres With {
                        .AnoLetivo = anoletivo,
                        .IDAno = v.Fk_Ano,
                        .IDDisciplina = v.Fk_Disciplina,
                        .IDGrupoOpcaoDisciplinar = v.Fk_GrupoOpcaoDisciplinar,
                        .IDTipoDisciplina = v.Fk_TipoDisciplina,
                        .Disciplina = hashDis(v.Fk_Disciplina),
                        .Ano = dadfinais.Value.NomeAbreviadoParaTurma,
                        .OrdemAno = dadfinais.Value.OrdemNoNivel,
                        .OrdemDisciplina = v.Ordem,
                        .IDModulo = v.Fk_Modulo,
                        .AplicacaoOrigem = AplicacaoOrigem,
                        .IDCurriculo = idCurriculo,
                        .IDOrganizacao = idOrganizacao,
                        .Modulo = v.Modulo,
                        .CodModulo = v.CodModulo
                    }
                    toR.Add(agora)
                Next

            Next

            Return toR

        End Function

        ''' <summary>
        ''' Professional classes are matched only by course-offer number, ignoring idAno and
        ''' anoLectivo, and yield an empty list when the professional subsystem is absent. Regular
        ''' classes are matched by year, school year and course.
        ''' </summary>
        Private Shared Function GetTurmasAnoAnoLectivo(idAno As Integer, anoLectivo As Integer, idCurriculo As Integer, AplicacaoOrigem As MilaLia.Core.Shared.AppItem) As List(Of Integer)
            If (AplicacaoOrigem = MilaLia.Core.Shared.AppItem.Inovar_Profissional) Then
                If (SubSistema.TemProfissional(False)) Then
                    Dim DsProfTurmas = Global.BriteRix.DAL.DB.Select(Global.BriteRix.DAL.Turma.Columns.Pk_Turma).
                From(Global.BriteRix.DAL.Turma.Schema).
                                    InnerJoin(Global.BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn, Global.BriteRix.DAL.Turma.Pk_TurmaColumn).
                                    InnerJoin(Global.BriteRix.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, Global.BriteRix.DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn).
                                    InnerJoin(Global.BriteRix.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, Global.BriteRix.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn).
                                    Where(Global.BriteRix.DAL.Turma.Columns.NumeroOfertaCurso).IsEqualTo(idCurriculo).
                                    ExecuteDataSet().Tables(0)

                    Return DsProfTurmas.Distinct(Global.BriteRix.DAL.Turma.Columns.Pk_Turma)
                Else
                    Return New List(Of Integer)
                End If
            Else
                Dim lTurmasCol As InovarDal.DALENSINOBASICO.TurmaCollection = DB.Select().
                From(InovarDal.DALENSINOBASICO.Turma.Schema).
                                    InnerJoin(InovarDal.DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, InovarDal.DALENSINOBASICO.Turma.Pk_TurmaColumn).
                                    InnerJoin(InovarDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, InovarDal.DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
                                    Where(InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano).IsEqualTo(idAno).
                                    And(InovarDal.DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                                    And(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurriculo).
                                    ExecuteAsCollection(Of InovarDal.DALENSINOBASICO.TurmaCollection)()
                Return lTurmasCol.Distinct(Function(x) x.Pk_Turma).ToList()
            End If


        End Function

        ''' <summary>
        ''' Chooses the professional or regular discipline-name lookup by app.
        ''' </summary>
        Private Shared Function HashDisciplina(ByVal idsDisciplinas As IEnumerable(Of Integer), AplicacaoOrigem As MilaLia.Core.Shared.AppItem) As Dictionary(Of Integer, String)
            If (AplicacaoOrigem = MilaLia.Core.Shared.AppItem.Inovar_Profissional) Then
                Return EnsinoBasico.UtilService.HashNomesDisciplinasProfissional(idsDisciplinas)
            Else
                Return EnsinoBasico.UtilService.HashNomesDisciplinas(idsDisciplinas)
            End If
        End Function

        ''' <summary>
        ''' Labels each course with its Portaria on the professional side and its DecretoLei on the
        ''' regular side, keyed by course id; without the professional subsystem the result is
        ''' empty.
        ''' </summary>
        Private Shared Function HashCursos(ByVal idsCursos As IEnumerable(Of Integer), AplicacaoOrigem As MilaLia.Core.Shared.AppItem) As Dictionary(Of Integer, String)
            If (AplicacaoOrigem = MilaLia.Core.Shared.AppItem.Inovar_Profissional) Then
                If (SubSistema.TemProfissional(False)) Then
                    Dim lX = Global.BriteRix.DAL.DB.Select().
                                            From(Global.BriteRix.DAL.Curso.Schema).
                                            Where(Global.BriteRix.DAL.Curso.Columns.Pk_Curso).In(idsCursos).
                                            ExecuteAsCollection(Of Global.BriteRix.DAL.CursoCollection)()
                    Return lX.ToDictionary(Function(x) x.Pk_Curso, Function(x) x.Portaria)
                Else
                    Return New Dictionary(Of Integer, String)
                End If
            Else
                Dim lX = DB.Select().
                    From(Curso.Schema).
                    Where(Curso.Columns.Pk_Curso).In(idsCursos).
                    ExecuteAsCollection(Of CursoCollection)()
                Return lX.ToDictionary(Function(x) x.Pk_Curso, Function(x) x.DecretoLei)
            End If


        End Function

        ''' <summary>
        ''' Professional year names are built one by one from the configuration row of school 1,
        ''' whose AnoCurricular123 flag selects the naming style; regular names come from the
        ''' year-name table's short class label.
        ''' </summary>
        Private Shared Function HashAnos(ByVal idsAnos As IEnumerable(Of Integer), AplicacaoOrigem As MilaLia.Core.Shared.AppItem) As Dictionary(Of Integer, String)
            If (AplicacaoOrigem = MilaLia.Core.Shared.AppItem.Inovar_Profissional) Then
                If (SubSistema.TemProfissional(False)) Then
                    Dim dic As New Dictionary(Of Integer, String)
                    Dim is123 = New Global.BriteRix.DAL.Configuracao(Global.BriteRix.DAL.Configuracao.Columns.Fk_Escola, 1).AnoCurricular123
                    For Each id In idsAnos
                        dic(id) = Global.BriteRix.DAL.UtilService.GetDescricaoAnoCurricular(id, is123)
                    Next
                    Return dic
                Else
                    Return New Dictionary(Of Integer, String)
                End If
            Else
                Dim lX = InovarDal.DALIDENT.DB.Select().
                    From(InovarDal.DALIDENT.NomeAnoEscolar.Schema).
                    Where(InovarDal.DALIDENT.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar).In(idsAnos).
                    ExecuteAsCollection(Of InovarDal.DALIDENT.NomeAnoEscolarCollection)()
                Return lX.ToDictionary(Function(x) x.Pk_NomeAnoEscolar, Function(x) x.NomeAbreviadoParaTurma)
            End If
        End Function

        ''' <summary>
        ''' Returns the curriculum's discipline rows grouped by year id. Professional rows all sit
        ''' under key 0 with year and type 0 and one row per module. Regular rows are keyed by the
        ''' real year, with modules only for CEF levels. soVisivelNaPauta narrows the rows in both
        ''' branches, but in different ways.
        ''' </summary>
        Public Shared Function GetDisciplinasAnosCurriculoHelper(ByVal idCurriculo As Integer, ByVal anoletivo As Integer, ByVal soVisivelNaPauta As Boolean, AplicacaoOrigem As MilaLia.Core.Shared.AppItem) As Dictionary(Of Integer, List(Of HelperDisciplinasCurriculo))

            If (AplicacaoOrigem = MilaLia.Core.Shared.AppItem.Inovar_Profissional) Then
                If (SubSistema.TemProfissional(False)) Then

                    Dim strSql = Global.BriteRix.DAL.DB.Select(" distinct " & Global.BriteRix.DAL.MatrizCurricular.Columns.Fk_Disciplina, Global.BriteRix.DAL.MatrizCurricular.Columns.Ordem, Global.BriteRix.DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, "0 AS Fk_TipoDisciplina", "0 Fk_Ano", Global.BriteRix.DAL.ModuloCurricular.Columns.Pk_ModuloCurricular & " Fk_Modulo", Global.BriteRix.DAL.ModuloCurricular.DesignacaoColumn.QualifiedName & " Modulo", Global.BriteRix.DAL.ModuloCurricular.CodigoColumn.QualifiedName & " CodModulo").
                            From(Global.BriteRix.DAL.MatrizCurricular.Schema).
                            InnerJoin(Global.BriteRix.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn, Global.BriteRix.DAL.MatrizCurricular.Pk_MatrizCurricularColumn).
                            InnerJoin(Global.BriteRix.DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn, Global.BriteRix.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn).
                            InnerJoin(Global.BriteRix.DAL.Turma.Pk_TurmaColumn, Global.BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn).
                            InnerJoin(Global.BriteRix.DAL.DistribuicaoModulo.Fk_OfertaCurricularColumn, Global.BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn).
                            InnerJoin(Global.BriteRix.DAL.ModuloCurricular.Pk_ModuloCurricularColumn, Global.BriteRix.DAL.DistribuicaoModulo.Fk_ModuloCurricularColumn).
                            BuildSqlStatement()

                    ' Disciplines whose curricular offer has zero workload are always excluded
                    ' here.
                    strSql = strSql & " WHERE " & Global.BriteRix.DAL.Turma.Columns.NumeroOfertaCurso & " = @idCurriculo" _
                            & " AND " & Global.BriteRix.DAL.OfertaCurricular.CargaHorariaColumn.QualifiedName & " <> 0"


                    If (soVisivelNaPauta) Then

                        ' The school-year filter and the module-workload filter apply only when
                        ' soVisivelNaPauta is set; otherwise modules of every school year are
                        ' included.
                        strSql = strSql & " and " & Global.BriteRix.DAL.Turma.Columns.AnoLectivo & " = @anoletivo and " & Global.BriteRix.DAL.DistribuicaoModulo.CargaHorariaColumn.QualifiedName & " <> 0"
                    End If

                    ' Both parameters are always supplied, though @anoletivo appears in the text
                    ' only when the extra filter was appended.
                    Dim dt As DataTable = SQL.Q(MilaLia.Core.Shared.BdItem.Inovar_Profissional, strSql, SQL.Parameter(Of Integer)("idCurriculo", idCurriculo), {SQL.Parameter(Of Integer)("anoletivo", anoletivo)})

                    Dim toRE = dt.ToTypedList(Of HelperDisciplinasCurriculo)()

                    ' Every row goes under the single key 0; with no rows the lookup is empty and
                    ' so is the dictionary.
                    Return toRE.ToLookup(Function(x) 0, Function(y) y).ToDictionary(Function(x) x.Key, Function(y) y.ToList())
                Else
                    Return New Dictionary(Of Integer, List(Of HelperDisciplinasCurriculo))
                End If
            Else
                Dim idNivelRegular As Integer = New EnsinoBasico.CurriculosService().DaIDNivelEnsinoPeloCurso(idCurriculo)
                Dim lEnsinos = New EnsinoBasico.TurmaServiceNovoLayout().VerificaNivel(idNivelRegular)
                ' CEF levels list their vocational modules; the inner join to the module matrix
                ' drops disciplines that have no modules.
                If (lEnsinos.Try(EnsinoBasico.NivelEnsino.CEF, False) = True) Then
                    ' The left join keeps disciplines without a type correspondence, leaving their
                    ' type column null.
                    Dim sqC = DB.Select(" distinct " & MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Ordem, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, Turma.Fk_AnoColumn.QualifiedName & " Fk_Ano", Global.InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Pk_MatrizModuloVocacional & " AS Fk_Modulo", Global.InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Descricao & " AS Modulo").
                            From(MatrizCurricular.Schema).
                            InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                            InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                            InnerJoin(Global.InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                            LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                            Where(Turma.Columns.AnoLectivo).IsEqualTo(anoletivo).
                            And(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurriculo)


                    ' The builder is changed in place, so the And clause joins the WHERE before
                    ' execution.
                    If (soVisivelNaPauta) Then
                        sqC.And(MatrizCurricular.Columns.MostraDisciplinaNaPauta).IsNotEqualTo(0)
                    End If

                    Dim lres As List(Of HelperDisciplinasCurriculo) = sqC.ExecuteTypedList(Of HelperDisciplinasCurriculo)()

                    ' One key per distinct year; rows for years 7 and 8 produce two entries, each
                    ' holding that year's disciplines.
                    Return lres.ToLookup(Function(x) x.Fk_Ano, Function(y) y).ToDictionary(Function(x) x.Key, Function(y) y.ToList())

                Else


                    ' Non-CEF levels have no modules, so the module id is fixed to 0 and its name
                    ' to an empty string.
                    Dim sqC = DB.Select(" distinct " & MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Ordem, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, Turma.Fk_AnoColumn.QualifiedName & " Fk_Ano", "0 AS Fk_Modulo", "'' AS Modulo").
                            From(MatrizCurricular.Schema).
                            InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                            InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                            LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                            Where(Turma.Columns.AnoLectivo).IsEqualTo(anoletivo).
                            And(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurriculo)


                    If (soVisivelNaPauta) Then
                        sqC.And(MatrizCurricular.Columns.MostraDisciplinaNaPauta).IsNotEqualTo(0)
                    End If

                    Dim lres As List(Of HelperDisciplinasCurriculo) = sqC.ExecuteTypedList(Of HelperDisciplinasCurriculo)()

                    Return lres.ToLookup(Function(x) x.Fk_Ano, Function(y) y).ToDictionary(Function(x) x.Key, Function(y) y.ToList())
                End If


            End If
        End Function


        ''' <summary>
        ''' Obsolete with the error flag, so calls do not compile; it labels modules as code, "»"
        ''' and designation, keyed by module id.
        ''' </summary>
        <Obsolete("Usar EnsinoBasico.UtilService.HashNomeModulosProfissional", True)>
        Public Shared Function GetNomeModulos(ByVal lIdModulos As List(Of Integer)) As Dictionary(Of Integer, String)
            Dim lMod = New Global.BriteRix.DAL.ModuloCurricularCollection() _
               .Where(Global.BriteRix.DAL.ModuloCurricular.Columns.Pk_ModuloCurricular, Comparison.In, lIdModulos) _
               .Load()

            Return lMod.ToDictionary(Function(x) x.Pk_ModuloCurricular, Function(t) t.Codigo & " » " & t.Designacao)
        End Function
        ''' <summary>
        ''' Resolves a class into curriculum, year, lookup school year and validation school year.
        ''' Professional classes take the course-offer number as curriculum, force year and lookup
        ''' year to 0, and keep their real school year only for validation. When the professional
        ''' subsystem is absent, or no row is found, a helper with all ids 0 is returned, which
        ''' leaves anoLetivoParaValidacao at 0.
        ''' </summary>
        Protected Friend Shared Function GetCursoEAnoDaTurma(ByVal idTurma As Integer, AplicacaoOrigem As MilaLia.Core.Shared.AppItem) As TurmaCursoAnoHelper
            Dim CursoEAnoDadosBase As TurmaCursoAnoHelper
            If (AplicacaoOrigem = MilaLia.Core.Shared.AppItem.Inovar_Profissional) Then
                If (SubSistema.TemProfissional(False)) Then
                    CursoEAnoDadosBase = Global.BriteRix.DAL.DB.Select(Global.BriteRix.DAL.Turma.Columns.Pk_Turma & " AS idTurma",
                        Global.BriteRix.DAL.Turma.Columns.NumeroOfertaCurso & " AS idCurriculo",
                                "0 AS idAno", "0 AS anoLetivo",
                              Global.BriteRix.DAL.Turma.Columns.AnoLectivo & " AS anoLetivoParaValidacao"
                    ).From(Global.BriteRix.DAL.Turma.Schema).Where(Global.BriteRix.DAL.Turma.Columns.Pk_Turma).IsEqualTo(idTurma).ExecuteSingle(Of TurmaCursoAnoHelper)()
                Else
                    Return New TurmaCursoAnoHelper() With {.AplicacaoOrigem = AplicacaoOrigem, .idAno = 0, .idCurriculo = 0, .idTurma = 0}

                End If
            Else
                ' Grouping by every selected column collapses the repeated rows the join produces,
                ' one per curricular offer of the class, so classes whose offers share one course
                ' yield a single row.
                CursoEAnoDadosBase = DB.Select(New Aggregate(Turma.Columns.Pk_Turma, "idTurma", AggregateFunction.GroupBy),
                                               New Aggregate(Turma.Columns.Fk_Ano, "idAno", AggregateFunction.GroupBy),
                                               New Aggregate(MatrizCurricular.Columns.Fk_Curso, "idCurriculo", AggregateFunction.GroupBy),
                                               New Aggregate(Turma.Columns.AnoLectivo, "anoLetivo", AggregateFunction.GroupBy),
                                               New Aggregate(Turma.Columns.AnoLectivo, "anoLetivoParaValidacao", AggregateFunction.GroupBy)).
                    From(Turma.Schema).
                    InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                    InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                     Where(Turma.Columns.Pk_Turma).IsEqualTo(idTurma).
                ExecuteSingle(Of TurmaCursoAnoHelper)()
            End If

            ' The app value is not part of either query, so it is set afterwards.
            If (CursoEAnoDadosBase IsNot Nothing) Then
                CursoEAnoDadosBase.AplicacaoOrigem = AplicacaoOrigem

                Return CursoEAnoDadosBase
            Else
                Return New TurmaCursoAnoHelper() With {.AplicacaoOrigem = AplicacaoOrigem, .idAno = 0, .idCurriculo = 0, .idTurma = 0}
            End If

        End Function

        ''' <summary>
        ''' Its property names match the aliases in GetCursoEAnoDaTurma's queries, which is how
        ''' ExecuteSingle fills them; renaming either breaks the mapping.
        ''' </summary>
        Protected Friend Class TurmaCursoAnoHelper
            Public Property idTurma As Integer
            Public Property idCurriculo As Integer
            Public Property idAno As Integer
            Public Property anoLetivo As Integer
            Public Property anoLetivoParaValidacao As Integer
            Public Property AplicacaoOrigem As MilaLia.Core.Shared.AppItem
        End Class


    End Class



End Namespace
