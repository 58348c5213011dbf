' Builds the student search results for a list of student ids within one academic year. It loads
' search data for the ids, then gathers each student's enrolment rows from the basic branch, and
' optionally the EFA, professional and recurrent branches, into one merged DataTable. Lookups for
' enrolment situations, schools and school-year names are then built from the distinct values in
' that table. The rows are reduced to per-student helper records, the most recent enrolment is
' picked, and a summary text of classes and situations is composed. Results are returned as
' DTOProcuraAlunos sorted by name, with students not returned by AlunoFiltradoParaPesquisa.Load
' left out.
Imports InovarDal
Imports SubSonic
Imports TalroZo.ExtensionMethods
Imports TalroZo.EnsinoBasico
Imports TalroZo.DALDTOs
Imports TalroZo.CredencialAcesso
Imports MilaLia.Avaliacoes
Imports MilaLia.Notificacoes
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports DALProfissional = BriteRix.DAL
Imports DALRecorrente = InovarRecorrenteDAL.DAL

Namespace GLOBAL_
    ''' <summary>
    ''' Serviço com regras de negócio sobre os Alunos no sistema
    ''' </summary>
    ''' 
    Partial Public Class AlunoService


#Region "MÉTODOS PRIVADOS"


#End Region

#Region "Métodos PÚBLICOS PARA PROCURA DE ALUNOS"

#Region "Private"

        ''' <summary>
        ''' Dada uma lista de idents de alunos, filtra de acordo com a procura e o ano lectivo e retorna uma lista de alunos.
        ''' </summary>
        ''' <param name="idsAlunos"></param>
        ''' <param name="pkEscola"></param>
        ''' <param name="procura"></param>
        ''' <param name="anoLectivo"></param>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        Private Function FillListaAlunosProcura(idsAlunos As List(Of Integer), pkEscola As Integer, procura As String, anoLectivo As Integer, procuraNoAgregado As Boolean, inicioAnoLectivo As Date, fimAnoLectivo As Date,
                                                temEFA As Boolean, temProfissional As Boolean, temRecorrente As Boolean, todosNiveisEnsino As Boolean, nomeTurmaComTipoEnsino As Boolean) As List(Of DTOProcuraAlunos)
            ' A null list, or a list with no id greater than zero, returns an empty list before
            ' any query runs, so the code below can assume at least one positive id.
            If idsAlunos Is Nothing OrElse Not idsAlunos.Any(Function(x) x > 0) Then
                Return New List(Of DTOProcuraAlunos)
            End If
            Dim Alunos As New List(Of DTOProcuraAlunos)
            Dim ou As New UtilService
            ' The search text is trimmed before the numeric test, so " 123 " counts as numeric.
            ' The negated result is passed to Load, so the second argument is True only for
            ' non-numeric searches.
            Dim isNum As Boolean = IsNumeric(Trim(procura))
            Dim alunosFiltrados As Dictionary(Of Int32, AlunoService.AlunoFiltradoParaPesquisa) = AlunoService.AlunoFiltradoParaPesquisa.Load(idsAlunos, (Not isNum))
            ' Two per-student maps are kept. The first holds ordinary enrolment rows. The second
            ' holds rows flagged by the course-livre check and is used only for students who end
            ' up with nothing in the first.
            Dim listaAlunoAuxilio As New Dictionary(Of Integer, List(Of AuxilioPesquisaAluno))
            Dim listaAlunoAuxilioPontos As New Dictionary(Of Integer, List(Of AuxilioPesquisaAluno))
            Dim ids As List(Of Integer) = idsAlunos.ToList
            ' When only one id is searched, the branch prefix is turned off, so professional,
            ' recurrent and EFA class names come back without "Prof - ", "Rec - " or "EFA - ".
            If idsAlunos.Count = 1 Then
                ' POR ALGUM MOTIVO (que ja devia ser conhecido) quando se adiciona turma / escola / nivel ensino o prefixo UMA TURMA fica só com o nome, ao contrário do que acontece quando são mais que uma...
                nomeTurmaComTipoEnsino = False
            End If
            ' Situation lookups are stored per AppItem and keyed by situation primary key. The row
            ' loop later picks a dictionary using each row's AppItem.
            Dim dtMatriculas As New Dictionary(Of AppItem, Dictionary(Of Int32, DTOSituacaoMatricula))
            Dim dtLinhasMatriculaAvaliacoesAluno As New DataTable
            ' IDAno, Fk_Aluno and Fk_Escola are declared up front with Int32 types. Later merges
            ' from branches that return other column sets then share typed columns, and Distinct
            ' on those columns works on the whole merged table.
            dtLinhasMatriculaAvaliacoesAluno.Columns.Add("IDAno", GetType(Int32))
            dtLinhasMatriculaAvaliacoesAluno.Columns.Add("Fk_Aluno", GetType(Int32))
            dtLinhasMatriculaAvaliacoesAluno.Columns.Add("Fk_Escola", GetType(Int32))
            dtLinhasMatriculaAvaliacoesAluno.AcceptChanges()
            ' Ids are queried in sublists of 2000 from GetSplittedList, which keeps each IN clause
            ' bounded. Each sublist's result is merged into the same table.
            For Each itemSublist In ou.GetSplittedList(ids, 2000)
                ' Joins Matricula to LinhaMatricula, OfertaTurno, OfertaCurricular and Turma, and
                ' filters by student chunk and by the Turma academic year. DISTINCT collapses the
                ' duplicates produced by several curricular lines in the same class. The literal
                ' AppItem column tags the rows so they can be told apart from other branches after
                ' the merge.
                dtLinhasMatriculaAvaliacoesAluno.Merge(DALENSINOBASICO.DB.Select(
                "DISTINCT " & DALENSINOBASICO.Turma.Fk_AnoColumn.QualifiedName & " IDAno",
                    DALENSINOBASICO.Turma.DesignacaoColumn.QualifiedName & " Turma",
                    DALENSINOBASICO.Turma.Pk_TurmaColumn.QualifiedName & " IDTurma",
                    DALENSINOBASICO.Turma.Fk_EscolaColumn.QualifiedName & " Fk_Escola",
                    DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & " Fk_Aluno",
                    DALENSINOBASICO.Matricula.Pk_MatriculaColumn.QualifiedName & " Pk_Matricula",
                    DALENSINOBASICO.Matricula.Fk_SituacaoDaMatriculaColumn.QualifiedName & " Fk_SituacaoDaMatricula",
                    DALENSINOBASICO.Matricula.DataSituacaoDaMatriculaColumn.QualifiedName & " DataSituacaoDaMatricula",
                    DALENSINOBASICO.Matricula.NumeroOrdemTurmaColumn.QualifiedName & " NumeroOrdem",
                    2 & " AppItem",
                    DALENSINOBASICO.Matricula.Columns.DataMatricula & " DataMatricula").From(DALENSINOBASICO.Matricula.Schema).
                    InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn).
                    InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
                    InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).
                    InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).
                    Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).In(itemSublist).
                    And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet.Tables(0))
            Next
            ' EFA classes are selected by date overlap, not by the anoLectivo number. A class
            ' counts if it ends on or after the year start and starts on or before the year end.
            If temEFA Then
                ' EFAS
                Dim prefixoTurmaTipoEnsnino As String = If(nomeTurmaComTipoEnsino, "EFA - ", "")
                For Each itemSublist In ou.GetSplittedList(ids, 2000)
                    ' The prefix and both dates are bound as parameters, but the id list is
                    ' concatenated into the SQL text through UtilService.BuildIN. The EFA rows
                    ' carry no IDAno, so their year name later falls back to an empty string.
                    dtLinhasMatriculaAvaliacoesAluno.Merge(SQL.Q(BdItem.EFA, "select DISTINCT @prefixoTurma + T.Designacao Turma" &
                    ", IdAluno Fk_Aluno" &
                    ", 8 AppItem" &
                    ", M.DataMatricula DataMatricula" &
                    ", T.Id IDTurma" &
                    ", M.Id Pk_Matricula" &
                    ", M.Fk_Situacao Fk_SituacaoDaMatricula" &
                    ", M.DataSituacao DataSituacaoDaMatricula" &
                    " from EFA_Turma T join EFA_Matricula M on T.Id = M.IdTurma " &
                    " WHERE IdAluno In " & UtilService.BuildIN(itemSublist, "") &
                    " And Fim >= @dataIni " &
                    " And Inicio <= @dataFim", SQL.Parameter(Of String)("prefixoTurma", prefixoTurmaTipoEnsnino),
                            SQL.Parameter(Of Date)("dataIni", inicioAnoLectivo.Date), SQL.Parameter(Of Date)("dataFim", fimAnoLectivo.Date)))
                Next
            End If
            ' This dictionary is built after the EFA merge. Its situation ids therefore include
            ' both basic and EFA rows, and rows cast to Efa_Ef3 are mapped to Ensino_Basico below
            ' so they can use it.
            If dtLinhasMatriculaAvaliacoesAluno.Rows.Count > 0 Then
                dtMatriculas.Add(AppItem.Ensino_Basico, MatriculaService.DaDadosSituacaoMatricula(AppItem.Ensino_Basico, dtLinhasMatriculaAvaliacoesAluno.Distinct("Fk_SituacaoDaMatricula").ToList()).ToDictionary(Function(x) x.PK_SituacaoMatricula))
            End If
            If temProfissional Then
                ' Unlike the EFA prefix, this one is an SQL string fragment concatenated into the
                ' column expression. When the flag is off it becomes an empty string, leaving the
                ' plain Designacao column.
                Dim prefixoTurmaTipoEnsnino As String = If(nomeTurmaComTipoEnsino, "'Prof - ' + ", "")
                Dim idSituacoesDistinct As New List(Of Integer)
                For Each itemSublist In ou.GetSplittedList(ids, 2000)
                    ' The professional query has no Fk_Escola or NumeroOrdem columns, so after
                    ' merging those cells are empty. HabilitacaoPrincipalSeNecessario is returned
                    ' with nulls turned into 0 so the integer tests below never see DBNull.
                    Dim dt As DataTable = DALProfissional.DB.Select("DISTINCT " & DALProfissional.Turma.Fk_AnoColumn.QualifiedName & " IDAno",
                    prefixoTurmaTipoEnsnino & DALProfissional.Turma.DesignacaoColumn.QualifiedName & " Turma",
                    DALProfissional.Turma.Pk_TurmaColumn.QualifiedName & " IDTurma",
                    DALProfissional.Matricula.Fk_AlunoColumn.QualifiedName & " Fk_Aluno",
                    DALProfissional.Matricula.Pk_MatriculaColumn.QualifiedName & " Pk_Matricula",
                    1 & " AppItem",
                    DALProfissional.Matricula.Columns.DataMatricula & " DataMatricula",
                    "ISNULL(" & DALProfissional.Matricula.HabilitacaoPrincipalSeNecessarioColumn.QualifiedName & ",0) AS HabilitacaoPrincipalSeNecessario ",
                    DALProfissional.LinhaMatricula.Columns.Fk_SituacaoMatricula & " Fk_SituacaoDaMatricula",
                    DALProfissional.LinhaMatricula.Columns.DataSituacao & " DataSituacaoDaMatricula").From(DALProfissional.Turma.Schema).
                        InnerJoin(DALProfissional.OfertaCurricular.Fk_TurmaColumn, DALProfissional.Turma.Pk_TurmaColumn).
                        InnerJoin(DALProfissional.OfertaTurno.Fk_OfertaCurricularColumn, DALProfissional.OfertaCurricular.Pk_OfertaCurricularColumn).
                        InnerJoin(DALProfissional.LinhaMatricula.Fk_OfertaTurnoColumn, DALProfissional.OfertaTurno.Pk_OfertaTurnoColumn).
                        InnerJoin(DALProfissional.Matricula.Pk_MatriculaColumn, DALProfissional.LinhaMatricula.Fk_MatriculaColumn).
                        Where(DALProfissional.Matricula.Columns.Fk_Aluno).In(itemSublist).
                        And(DALProfissional.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet.Tables(0)

                    ' Rows are grouped per student so the pruning below can look at all of one
                    ' student's rows together within the current chunk.
                    Dim dictAluno As Dictionary(Of Integer, List(Of DataRow)) =
                    dt.Rows.Cast(Of DataRow).GroupBy(Function(r) CInt(r("Fk_Aluno"))).ToDictionary(Function(g) g.Key, Function(g) g.ToList)
                    For Each idAluno In itemSublist
                        Dim linhasAluno As List(Of DataRow) = If(dictAluno.ContainsKey(idAluno), dictAluno(idAluno), New List(Of DataRow))
                        ' Pruning happens only when a student has more than one row and at least
                        ' one has a non-zero HabilitacaoPrincipalSeNecessario. For example, rows
                        ' with values 0 and 7 leave only the 7 row. A single row, or rows that are
                        ' all zero, are kept untouched.
                        If linhasAluno.Count > 1 AndAlso linhasAluno.Any(Function(r) CInt(r("HabilitacaoPrincipalSeNecessario")) <> 0) Then
                            ' vamos considerar duas linhas matriculas porque num ano letivo anterior ao de implementação de PassagemPara e SituacaoMatricula, 
                            ' este tipo de matriculas era desencadeador de 2 LinhaMatriculas: uma com passagem "IMP *" que manteve situacaoMatricula inicial e outra que tinha a passagem real consequente com situação posterior
                            ' Entao nestes casos, ficamos apenas com a segunda que determina a situação real
                            For Each linha As DataRow In linhasAluno.Where(Function(r) CInt(r("HabilitacaoPrincipalSeNecessario")) = 0).ToArray
                                ' The candidate rows are copied with ToArray before removal, so
                                ' the table can be changed while those rows are iterated.
                                dt.Rows.Remove(linha)
                            Next
                        End If
                    Next
                    ' Situation ids are collected across chunks and resolved once after the loop,
                    ' rather than once per chunk as for the basic branch.
                    If dt.Rows.Count > 0 Then
                        idSituacoesDistinct.AddRange(dt.Distinct("Fk_SituacaoDaMatricula"))
                        dtLinhasMatriculaAvaliacoesAluno.Merge(dt)
                    End If
                Next
                If idSituacoesDistinct.Count > 0 Then
                    dtMatriculas.Add(AppItem.Ensino_Profissional, MatriculaService.DaDadosSituacaoMatricula(AppItem.Ensino_Profissional, idSituacoesDistinct).ToDictionary(Function(x) x.PK_SituacaoMatricula))

                End If
            End If
            ' The recurrent query returns no IDTurma, Fk_Escola or Pk_Matricula. Its rows
            ' therefore end up with 0 for those values through the Try defaults in the row loop.
            If temRecorrente Then
                Dim prefixoTurmaTipoEnsnino As String = If(nomeTurmaComTipoEnsino, "'Rec - ' + ", "")
                'Recorrente
                Dim idSituacoesDistinct As New List(Of Integer)
                For Each itemSublist In ou.GetSplittedList(ids, 2000)
                    Dim dt As DataTable = DALRecorrente.DB.Select("DISTINCT " & DALRecorrente.Turma.Fk_AnoColumn.QualifiedName & " IDAno",
                    prefixoTurmaTipoEnsnino & DALRecorrente.Turma.DesignacaoColumn.QualifiedName & " Turma",
                    DALRecorrente.Matricula.Fk_AlunoColumn.QualifiedName & " Fk_Aluno",
                    14 & " AppItem",
                    DALRecorrente.Matricula.Columns.DataMatricula & " DataMatricula",
                    DALRecorrente.LinhaMatricula.Columns.Fk_SituacaoMatricula & " Fk_SituacaoDaMatricula",
                    DALRecorrente.LinhaMatricula.Columns.DataSituacao & " DataSituacaoDaMatricula").From(DALRecorrente.Turma.Schema).
                        InnerJoin(DALRecorrente.OfertaCurricular.Fk_TurmaColumn, DALRecorrente.Turma.Pk_TurmaColumn).
                        InnerJoin(DALRecorrente.OfertaTurno.Fk_OfertaCurricularColumn, DALRecorrente.OfertaCurricular.Pk_OfertaCurricularColumn).
                        InnerJoin(DALRecorrente.LinhaMatricula.Fk_OfertaTurnoColumn, DALRecorrente.OfertaTurno.Pk_OfertaTurnoColumn).
                        InnerJoin(DALRecorrente.Matricula.Pk_MatriculaColumn, DALRecorrente.LinhaMatricula.Fk_MatriculaColumn).
                        Where(DALRecorrente.Matricula.Columns.Fk_Aluno).In(itemSublist).
                        And(DALRecorrente.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet.Tables(0)
                    If dt.Rows.Count > 0 Then
                        idSituacoesDistinct.AddRange(dt.Distinct("Fk_SituacaoDaMatricula"))
                        dtLinhasMatriculaAvaliacoesAluno.Merge(dt)
                    End If
                Next
                If idSituacoesDistinct.Count > 0 Then
                    dtMatriculas.Add(AppItem.OfertaFormativa, MatriculaService.DaDadosSituacaoMatricula(AppItem.OfertaFormativa, idSituacoesDistinct).ToDictionary(Function(x) x.PK_SituacaoMatricula))
                End If
            End If
            ' Schools are looked up from the distinct Fk_Escola values of every merged row. The
            ' map is keyed by Agrup_ID, keeping the first school for each key so duplicate keys
            ' cannot break ToDictionary.
            Dim listaDtoEscolas As List(Of DTOEscola) = (New EscolaService).GetListaDtoEscolas(dtLinhasMatriculaAvaliacoesAluno.Distinct("Fk_Escola").ToList())
            Dim dEscolas As Dictionary(Of Integer, DTOEscola) = listaDtoEscolas.GroupBy(Function(e) e.Agrup_ID).ToDictionary(Function(g) g.Key, Function(g) g.First)
            ' Year ids become NomeAnoEscolar records, and the next line derives the short
            ' class-year names. Both are keyed by IDAno and read in the row loop.
            Dim hashNivelAnos As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar) = EnsinoBasico.UtilService.HashNomeAnoEscolar(dtLinhasMatriculaAvaliacoesAluno.Distinct("IDAno"))
            Dim dNomeAbrevTurmas As Dictionary(Of Integer, String) = NomeAnoEscolarService.ConvertEmNomeAbreviadoTurma(hashNivelAnos)
            ' Per-class caches for the curriculum check. Classes found to be articulated artistic
            ' courses are stored with their converted year name, and the others are stored in the
            ' HashSet. As a result, GetCodigoInternoCursoDaTurma runs at most once per class.
            Dim dTurmasAlunosTratamentoEspecial As New Dictionary(Of Integer, TurmaNivelAnoEscolar)
            Dim turmasComCurriculoNormal As New HashSet(Of Integer)
            'se o nível de ensino não tiver associado um ano escolar, usamos os dados relativos à matrícula
            For Each item As DataRow In dtLinhasMatriculaAvaliacoesAluno.Rows
                ' Try falls back to 0 when the column is missing or empty, which is the case for
                ' branches whose query lacks IDTurma or IDAno.
                Dim idTurma As Integer = item.Try("IDTurma", 0)
                Dim idAnoEscolar As Integer = item.Try("IDAno", 0)
                Dim nomeAno As String = ""
                Dim obtido As Boolean = False
                'prioridade de preenchimento ao ano de turma relativo a currículos alternativos
                Dim ae As DALIDENT.NomeAnoEscolar
                If hashNivelAnos.ContainsKey(idAnoEscolar) Then
                    ae = hashNivelAnos(idAnoEscolar)
                    ' The artistic-course check applies only to years whose level is one of the
                    ' three listed. For other levels, obtido stays False and the abbreviated name
                    ' is used.
                    If ae.Fk_NivelEnsino.IsIn({3, 4, 5}) Then
                        'se pertence a um destes níveis de ensino temos de verificar a turma é com currículo alternativo ou não
                        Dim turmaNivelAno As TurmaNivelAnoEscolar = Nothing
                        ' A cache hit sets obtido to True, so the converted name from the first
                        ' row of that class is reused for every later row.
                        obtido = dTurmasAlunosTratamentoEspecial.TryGetValue(idTurma, turmaNivelAno)
                        If Not obtido Then
                            If Not turmasComCurriculoNormal.Contains(idTurma) Then
                                Dim codigoInternoCurso = EnsinoBasico.CurriculosService.GetCodigoInternoCursoDaTurma(idTurma)
                                obtido = CursoArtisticoHelper.EArtisticoArticulado(codigoInternoCurso)
                                If obtido Then
                                    ' For an articulated artistic course, the year's Designacao is
                                    ' converted by ConverteAnosGrau and cached together with year,
                                    ' level and class ids.
                                    nomeAno = CursoArtisticoHelper.ConverteAnosGrau(ae.Designacao)
                                    dTurmasAlunosTratamentoEspecial.Add(idTurma, New TurmaNivelAnoEscolar(idAnoEscolar, ae.Fk_NivelEnsino, idTurma, nomeAno))
                                Else
                                    turmasComCurriculoNormal.Add(idTurma)
                                End If
                            End If
                        Else
                            If turmaNivelAno IsNot Nothing Then
                                nomeAno = turmaNivelAno.NomeAno
                            End If
                        End If
                    End If
                End If
                ' This is the fallback when no special name was obtained. A year id with no
                ' abbreviated name, such as 0 for EFA rows, gives an empty AnoTurma.
                If Not obtido Then nomeAno = If(dNomeAbrevTurmas.ContainsKey(idAnoEscolar), dNomeAbrevTurmas(idAnoEscolar), "")
                Dim fkAluno As Integer = item.Try("Fk_Aluno", 0)
                Dim idAppItem As Integer = item.Try("AppItem", 0)
                ' One helper record is created per merged row. A missing DataMatricula becomes
                ' 1900-01-01, so rows without a date sort last in the newest-first ordering below.
                Dim auxSit As New AuxilioPesquisaAluno() With {.AnoTurma = nomeAno, .Turma = item.Try(Of String)("Turma", ""), .FK_Turma = idTurma,
                .FK_Escola = item.Try("Fk_Escola", 0), .PK_Matricula = item.Try("Pk_Matricula", 0), .AppItem = idAppItem, .DataMatricula = item.Try(Of Date)("DataMatricula", New Date(1900, 1, 1))}
                Dim appItemMatricula As AppItem = CType(idAppItem, AppItem)
                Select Case appItemMatricula
                    Case AppItem.Ensino_Profissional
                        ' Professional year names drop the ordinal sign, so an AnoTurma of "10º"
                        ' becomes "10".
                        If Not String.IsNullOrWhiteSpace(auxSit.AnoTurma) AndAlso auxSit.AnoTurma.Contains("º") Then
                            auxSit.AnoTurma = auxSit.AnoTurma.Replace("º", "")
                        End If
                    ' Only the dictionary key is remapped here. The record keeps its original
                    ' AppItem value, which is later copied to the DTO.
                    Case AppItem.Efa_Ef3
                        appItemMatricula = AppItem.Ensino_Basico
                End Select
                ' The course-livre check uses the raw AppItem, so EFA rows are never flagged even
                ' though they share the basic situation dictionary.
                Dim temMatriculaCanImp As Boolean = (idAppItem = AppItem.Ensino_Basico AndAlso CursoLivreService.IsCursoLivreByIdAno(idAnoEscolar))
                If dtMatriculas.ContainsKey(appItemMatricula) Then
                    Dim idSituacao As Integer = item.Try("Fk_SituacaoDaMatricula", 0)
                    Dim davItem As DTOSituacaoMatricula = Nothing
                    ' An unknown situation id leaves davItem as Nothing, and the row then gets no
                    ' abbreviation or description.
                    dtMatriculas(appItemMatricula).TryGetValue(idSituacao, davItem)
                    If davItem IsNot Nothing Then
                        auxSit.AbrevSituacao = davItem.Abreviatura
                        Dim dataSituacao As Date = item.Try(Of Date)("DataSituacaoDaMatricula", New Date(1900, 1, 1))
                        ' Year 1900 is the Try default and means "no date". Only a real date
                        ' produces the bracketed text, for example " (Description 05/03/2024)",
                        ' together with DataSituacao.
                        If dataSituacao.Year <> 1900 Then
                            auxSit.DescricaoSituacaoFormatada = String.Format(" ({0} {1})", davItem.Descricao, dataSituacao.To_ddmmyyyy_ZeroPadded)
                            auxSit.DataSituacao = dataSituacao
                        End If
                    End If
                End If
                ' Flagged rows are kept apart so they can be used only as a fallback for students
                ' who have no other rows.
                If temMatriculaCanImp Then
                    ' Se for apenas uma matricula CanImp (nao tiver direito a outro tipo ensino) vamos considerar estes alunos "importados"
                    If Not listaAlunoAuxilioPontos.ContainsKey(fkAluno) Then listaAlunoAuxilioPontos(fkAluno) = New List(Of AuxilioPesquisaAluno)
                    listaAlunoAuxilioPontos(fkAluno).Add(auxSit)
                Else
                    If listaAlunoAuxilio.ContainsKey(fkAluno) Then
                        ' Rows without an abbreviation are always appended. A row whose
                        ' abbreviation already exists replaces the earlier one only when its
                        ' situation date is strictly later. For example, an existing "NF" dated
                        ' 01/02 is replaced by a new "NF" dated 01/03.
                        Dim existente = If(String.IsNullOrEmpty(auxSit.AbrevSituacao), Nothing, listaAlunoAuxilio(fkAluno).FirstOrDefault(Function(a) a.AbrevSituacao = auxSit.AbrevSituacao))
                        If existente IsNot Nothing Then
                            If auxSit.DataSituacao > existente.DataSituacao Then
                                listaAlunoAuxilio(fkAluno).Remove(existente)
                                listaAlunoAuxilio(fkAluno).Add(auxSit)
                            Else
                                listaAlunoAuxilio(fkAluno).Add(auxSit)
                            End If
                        Else
                            listaAlunoAuxilio(fkAluno).Add(auxSit)
                        End If
                    Else
                        ' The first row for a student starts that student's list.
                        listaAlunoAuxilio(fkAluno) = {auxSit}.ToList
                    End If
                End If
            Next
            ' A student's flagged rows are used only when no ordinary row exists for that student.
            ' Otherwise the ordinary list wins and the flagged rows are dropped.
            For Each aluno In listaAlunoAuxilioPontos
                If Not listaAlunoAuxilio.ContainsKey(aluno.Key) Then listaAlunoAuxilio(aluno.Key) = aluno.Value
            Next
            ' Runs once before the result loop, which calls DaResultadoPesquisaPor with the same
            ' procura and branch flags. When all levels are searched, 0 is passed instead of the
            ' academic year.
            If procuraNoAgregado Then FillDadosEE_ParaPesquisa(procura, temProfissional, temRecorrente, If(todosNiveisEnsino, 0, anoLectivo))
            ' The pre-enrolment codes take priority over the not-attended code when the summary
            ' text is composed below.
            Dim codigosSituacoesPreInscritoPre As New HashSet(Of String)(New String() {"X", "P", "NP"})
            Dim codigosSituacoesNaoFrequentou As New HashSet(Of String)(New String() {"NF"})
            ' The loop goes through the caller's id list, so the results cover exactly those ids
            ' before the final sort.
            For Each idAluno In idsAlunos
                Dim dadosAlunoNaTurmaInfoTagged As String = ""
                Dim idTurmaDoAluno As Integer = 0
                Dim idEscolaDoAluno As Integer = 0
                Dim pkMatriculaDoAluno As Integer = 0
                Dim appItemDoAluno As Integer = 0
                If listaAlunoAuxilio.ContainsKey(idAluno) Then
                    Dim dadosExibaoTurmas = listaAlunoAuxilio(idAluno)
                    ' The newest enrolment by DataMatricula provides the class, school, enrolment
                    ' and AppItem of the result. A zero value in any of these fields leaves the
                    ' default 0 in place.
                    Dim ultimasSituacoesVerificar = dadosExibaoTurmas.OrderByDescending(Function(x) x.DataMatricula).ToList
                    Dim auxUltimaSit As AuxilioPesquisaAluno = ultimasSituacoesVerificar.FirstOrDefault
                    If auxUltimaSit IsNot Nothing Then
                        If auxUltimaSit.FK_Turma <> 0 Then
                            idTurmaDoAluno = auxUltimaSit.FK_Turma
                        End If
                        If auxUltimaSit.FK_Escola <> 0 Then
                            idEscolaDoAluno = auxUltimaSit.FK_Escola
                        End If
                        If auxUltimaSit.PK_Matricula <> 0 Then
                            pkMatriculaDoAluno = auxUltimaSit.PK_Matricula
                        End If
                        If auxUltimaSit.AppItem <> 0 Then
                            appItemDoAluno = auxUltimaSit.AppItem
                        End If
                    End If
                    Dim ultimasSituacoes As List(Of AuxilioPesquisaAluno) = ultimasSituacoesVerificar
                    ' Both filters run over the full newest-first list, not just the latest row,
                    ' so every matching enrolment adds to the summary.
                    Dim auxSitPre As List(Of AuxilioPesquisaAluno) = ultimasSituacoes.FindAll(Function(x) codigosSituacoesPreInscritoPre.Contains(x.AbrevSituacao))
                    Dim auxSitNF As List(Of AuxilioPesquisaAluno) = ultimasSituacoes.FindAll(Function(x) codigosSituacoesNaoFrequentou.Contains(x.AbrevSituacao))
                    Dim listaInfoAluno As New List(Of String)
                    ' Pre-enrolment rows show only year and class, for example "7º" and "A" giving
                    ' "7º A". Not-attended rows also add the formatted situation description.
                    If auxSitPre.Count > 0 Then
                        listaInfoAluno = auxSitPre.Select(Function(x) (x.AnoTurma & " " & x.Turma).Trim()).ToList()
                    ElseIf auxSitNF.Count > 0 Then
                        If auxSitNF.Any(Function(x) x.AbrevSituacao <> "MT") Then
                            auxSitNF.RemoveAll(Function(x) x.AbrevSituacao = "MT")
                        End If
                        listaInfoAluno = auxSitNF.Select(Function(x) (x.AnoTurma & " " & x.Turma & x.DescricaoSituacaoFormatada).Trim()).ToList()
                    End If
                    ' Duplicate texts are removed before joining with " / ", so two rows for the
                    ' same class appear once. A student with neither kind of situation keeps an
                    ' empty summary.
                    If listaInfoAluno.Count > 0 Then dadosAlunoNaTurmaInfoTagged = String.Join(" / ", listaInfoAluno.Distinct)
                End If
                Dim auxAluno As AlunoFiltradoParaPesquisa = Nothing
                ' Ids missing from the loaded search data produce no result, even when they have
                ' enrolment rows.
                If alunosFiltrados.TryGetValue(idAluno, auxAluno) Then
                    Dim strIco = auxAluno.DaResultadoPesquisaPor(procura, procuraNoAgregado, temProfissional, temRecorrente)
                    ' The school name is looked up through the Agrup_ID map using the latest row's
                    ' Fk_Escola. Professional and recurrent rows give 0, which usually finds no
                    ' school and leaves the name empty.
                    Dim dtoEscola = If(dEscolas.ContainsKey(idEscolaDoAluno), dEscolas(idEscolaDoAluno), Nothing)
                    Dim nomeEscolaAuxilio = If(dtoEscola IsNot Nothing, dtoEscola.Nome, "")
                    Dim dtoAux As New DTOProcuraAlunos(auxAluno.Pk_IdentAluno, auxAluno.NumeroProcesso, auxAluno.Nome, strIco, nomeEscolaAuxilio, "", dadosAlunoNaTurmaInfoTagged, idTurmaDoAluno, pkMatriculaDoAluno)
                    dtoAux.AppItem = CType(appItemDoAluno, AppItem)
                    Alunos.Add(dtoAux)
                End If
            Next
            ' Results are ordered by name only, so the order among students with the same name is
            ' not set by this code.
            Return Alunos.OrderBy(Function(d) d.Nome).ToList
        End Function

#End Region

#End Region

    End Class
End Namespace
