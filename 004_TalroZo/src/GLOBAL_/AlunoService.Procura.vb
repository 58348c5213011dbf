' Searches for students and describes their enrollments across the presencial, EFA, professional
' and recurrent databases. The obsolete DaListaAlunosProcuraBy gathers each enabled system's
' enrollment rows for the year into one DataTable. It flattens those rows into '#'-joined strings
' per student and builds one DTO per student, with the matched search field appended to the name.
' DaListaAlunosProcuraDataTable wraps DaListaAlunosProcuraEFAModular, which turns an
' Entidade-built SQL subquery into EFA enrollment rows and reloads each student through that
' Entidade. DaListaAlunosSistemaEnsino splices the same kind of subquery into each system's IN
' clause and returns the distinct student IDs enrolled in the year; every query binds the shared
' @Procura parameter.
Option Explicit On
Imports InovarDal
Imports SubSonic
Imports System.Linq
Imports MilaLia.Utilizadores
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Shared
Imports InovarRecorrenteDAL
Imports BriteRix
Imports TalroZo.DALDTOs
Imports EnsinoBasicoDAL = InovarDal.DALENSINOBASICO
Imports ProfissionalDAL = BriteRix.DAL
Imports RecorrenteDAL = InovarRecorrenteDAL
Imports DALIDENT = InovarDal.DALIDENT

Namespace GLOBAL_
    Partial Public Class AlunoService

#Region "List"

        ''' <summary>
        ''' Returns one DTO per student found by DaIDsAluno, sorted by Nome, describing all of the
        ''' student's enrollments in anoLectivo across the enabled systems. The DTO arguments named
        ''' pai, mae and numProcesso are filled from the enrollment strings traced further down.
        ''' </summary>
        <Obsolete("Usar a função DaListaAlunosProcura")>
        Function DaListaAlunosProcuraBy(
                                       ByVal pkEscola As Integer,
                                       ByVal todosNiveisEnsino As Boolean,
                                       ByVal procura As String,
                                       ByVal anoLectivo As Integer,
                                       ByVal procuraNoAgregado As Boolean,
                                       ByVal inicioAnoLectivo As Date,
                                       ByVal fimAnoLectivo As Date,
                                       ByVal temEFA As Boolean,
                                       ByVal temProfissional As Boolean,
                                       temRecorrente As Boolean) As List(Of DTOProcuraAlunos)

            Dim dTOListAlunos As New List(Of DTOProcuraAlunos)

            Dim us As New UtilService()

            Dim EN As New Entidade()

            ' ListaIDsAlunos drives every batched query and the final per-student loop. Trim lets
            ' a padded number such as " 123 " count as numeric. numero is only compared when
            ' procuraNumero is True.
            Dim ListaIDsAlunos As List(Of Integer) = DaIDsAluno(procura)
            Dim procuraNumero = IsNumeric(Trim(procura))
            Dim numero As Integer = us.CInteger(procura)

            ' Alunos is indexed by student ID at the start of the final loop, so every ID in
            ' ListaIDsAlunos is expected to be found in it.
            Dim Alunos = AlunoFiltradoParaPesquisa.Load(ListaIDsAlunos, False)

            Dim ListaTurmasPorAluno As New Dictionary(Of Integer, List(Of String))

            ' Only three columns are declared here. DataTable.Merge adds any missing columns
            ' (Turma, IDTurma, Pk_Matricula, AppItem) from the first source table that has them,
            ' and sources lacking a column leave DBNull there. With no primary key, Merge appends
            ' rows rather than matching them.
            Dim tListaIDsAnosPresencial = New DataTable()
            tListaIDsAnosPresencial.Columns.Add("IDAno", GetType(Integer))
            tListaIDsAnosPresencial.Columns.Add("Fk_Aluno", GetType(Integer))
            tListaIDsAnosPresencial.Columns.Add("Fk_Escola", GetType(Integer))
            tListaIDsAnosPresencial.AcceptChanges()

            ' IDs are sent in batches of 2000 so each IN list stays bounded. Presencial rows are
            ' limited to the academic year and exclude matriculas whose situation equals 7.
            For Each subList In us.GetSplittedList(ListaIDsAlunos.ToList, 2000)
                tListaIDsAnosPresencial.Merge(
                    EnsinoBasicoDAL.DB.Select(String.Concat(EnsinoBasicoDAL.Matricula.Fk_NivelColumn.QualifiedName, " IDAno"),
                    String.Concat(EnsinoBasicoDAL.Turma.DesignacaoColumn.QualifiedName, " Turma"),
                    String.Concat(EnsinoBasicoDAL.Turma.Pk_TurmaColumn.QualifiedName, " IDTurma"),
                    String.Concat(EnsinoBasicoDAL.Turma.Fk_EscolaColumn.QualifiedName, " Fk_Escola"),
                    String.Concat(EnsinoBasicoDAL.Matricula.Fk_AlunoColumn.QualifiedName, " Fk_Aluno"),
                    String.Concat(EnsinoBasicoDAL.Matricula.Pk_MatriculaColumn.QualifiedName, " Pk_Matricula"),
                    String.Concat(EnsinoBasicoDAL.Matricula.Fk_SituacaoDaMatriculaColumn.QualifiedName, " Fk_SituacaoDaMatricula"),
                    String.Concat(EnsinoBasicoDAL.Matricula.NumeroOrdemTurmaColumn.QualifiedName, " NumeroOrdem"),
                    String.Concat(CStr(AppItem.Presencial), " AppItem")
                    ) _
                    .From(EnsinoBasicoDAL.Turma.Schema) _
                    .InnerJoin(EnsinoBasicoDAL.Matricula.Fk_TurmaColumn, EnsinoBasicoDAL.Turma.Pk_TurmaColumn) _
                    .Where(EnsinoBasicoDAL.Matricula.Columns.Fk_Aluno).In(subList).And(EnsinoBasicoDAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                    .And(EnsinoBasicoDAL.Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7).ExecuteDataSet().Tables(0)
                )
            Next

            ' EFA rows are filtered by dates, not by year: a turma is kept when its period
            ' overlaps the school year (Fim >= dataIni and Inicio <= dataFim). These rows carry
            ' only Turma, Fk_Aluno and a literal AppItem of 8, so IDAno, IDTurma, Fk_Escola and
            ' Pk_Matricula stay empty.
            If temEFA Then
                Dim tListaIDsAnosEFA As DataTable
                For Each subList In us.GetSplittedList(ListaIDsAlunos.ToList, 2000)
                    tListaIDsAnosEFA =
                    Q(BdItem.EFA, "select 'EFA - ' + T.Designacao Turma, IdAluno Fk_Aluno, 8 AppItem " &
                    "from EFA_Turma T join EFA_Matricula M on T.Id = M.IdTurma  WHERE IdAluno In " & UtilService.BuildIN(subList, "") & " And Fim >= @dataIni  And Inicio <= @dataFim",
                    Parameter("dataIni", inicioAnoLectivo.Date),
                    Parameter("dataFim", fimAnoLectivo.Date))
                    tListaIDsAnosPresencial.Merge(tListaIDsAnosEFA)
                Next
            End If


            ' Professional enrollments are reached through the chain Turma, OfertaCurricular,
            ' OfertaTurno, LinhaMatricula and Matricula. DISTINCT collapses the several
            ' LinhaMatricula rows a matricula has in one turma into a single row. No Fk_Escola is
            ' selected, so the school cannot be resolved from these rows.
            If temProfissional Then
                Dim tListaIDsAnosProf As DataTable
                For Each subList In us.GetSplittedList(ListaIDsAlunos.ToList, 2000)
                    tListaIDsAnosProf =
                        ProfissionalDAL.DB.Select("DISTINCT " & ProfissionalDAL.Turma.Fk_AnoColumn.QualifiedName & " IDAno",
                            "'Prof - ' + " & ProfissionalDAL.Turma.DesignacaoColumn.QualifiedName & " Turma",
                            ProfissionalDAL.Turma.Pk_TurmaColumn.QualifiedName & " IDTurma",
                            ProfissionalDAL.Matricula.Fk_AlunoColumn.QualifiedName & " Fk_Aluno",
                            ProfissionalDAL.Matricula.Pk_MatriculaColumn.QualifiedName & " Pk_Matricula",
                            String.Concat(CStr(AppItem.Profissional), " AppItem")
                            ) _
                            .From(ProfissionalDAL.Turma.Schema) _
                            .InnerJoin(ProfissionalDAL.OfertaCurricular.Fk_TurmaColumn, ProfissionalDAL.Turma.Pk_TurmaColumn) _
                            .InnerJoin(ProfissionalDAL.OfertaTurno.Fk_OfertaCurricularColumn, ProfissionalDAL.OfertaCurricular.Pk_OfertaCurricularColumn) _
                            .InnerJoin(ProfissionalDAL.LinhaMatricula.Fk_OfertaTurnoColumn, ProfissionalDAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                            .InnerJoin(ProfissionalDAL.Matricula.Pk_MatriculaColumn, ProfissionalDAL.LinhaMatricula.Fk_MatriculaColumn) _
                            .Where(ProfissionalDAL.Matricula.Columns.Fk_Aluno).In(subList).And(ProfissionalDAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                            .ExecuteDataSet().Tables(0)

                    tListaIDsAnosPresencial.Merge(tListaIDsAnosProf)
                Next
            End If

            ' Recurrent enrollments use the same join chain but select only IDAno, Turma, Fk_Aluno
            ' and AppItem. IDTurma and Pk_Matricula therefore stay empty for these rows.
            If temRecorrente Then
                Dim tListaIDsAnosRec As DataTable
                For Each subList In us.GetSplittedList(ListaIDsAlunos.ToList, 2000)
                    tListaIDsAnosRec =
                    RecorrenteDAL.DAL.DB.Select("DISTINCT " & RecorrenteDAL.DAL.Turma.Fk_AnoColumn.QualifiedName & " IDAno",
                            "'Rec - ' + " & RecorrenteDAL.DAL.Turma.DesignacaoColumn.QualifiedName & " Turma",
                            RecorrenteDAL.DAL.Matricula.Fk_AlunoColumn.QualifiedName & " Fk_Aluno",
                            String.Concat(CStr(AppItem.Recorrente), " AppItem")
                            ) _
                            .From(RecorrenteDAL.DAL.Turma.Schema) _
                            .InnerJoin(RecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn, RecorrenteDAL.DAL.Turma.Pk_TurmaColumn) _
                            .InnerJoin(RecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn, RecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn) _
                            .InnerJoin(RecorrenteDAL.DAL.LinhaMatricula.Fk_OfertaTurnoColumn, RecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                            .InnerJoin(RecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn, RecorrenteDAL.DAL.LinhaMatricula.Fk_MatriculaColumn) _
                            .Where(RecorrenteDAL.DAL.Matricula.Columns.Fk_Aluno).In(subList).And(RecorrenteDAL.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                            .ExecuteDataSet().Tables(0)

                    tListaIDsAnosPresencial.Merge(tListaIDsAnosRec)
                Next
            End If

            ' Vamos buscar a designação do nome do Ano com a nomenclatura da escola
            Dim ListaNomesAnosEscolaridade As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar) = us.DaListaNomeAnoEscolar(DataTables.Distinct(tListaIDsAnosPresencial, "IDAno"))
            ' Schools are loaded once for all distinct Fk_Escola values and then looked up in
            ' memory per student.
            Dim ListaEscolasAgrupamento = New DALIDENT.EscolasAgrupamentoCollection().Where(DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, Comparison.In, DataTables.Distinct(tListaIDsAnosPresencial, "Fk_Escola")).Load().ToList()

            For Each row As DataRow In tListaIDsAnosPresencial.Rows
                ' An IDAno value with no entry in the dictionary, as on EFA rows, gives an empty
                ' year name.
                Dim idAnoLinha As Integer = DataRows.Try(row, "IDAno", 0)
                Dim nomeAnoDesignacao As String = If(ListaNomesAnosEscolaridade.ContainsKey(idAnoLinha), ListaNomesAnosEscolaridade(idAnoLinha).Designacao, "")
                Dim IdAluno As Integer = DataRows.Try(row, "Fk_Aluno", 0)

                ' Six fields in a fixed order: year name, Turma, IDTurma, Fk_Escola, Pk_Matricula,
                ' AppItem. Missing numeric values become 0, for example "7º#7A#15#3#902#1" or
                ' "#EFA - B#0#0#0#8". The split in the final loop reads fields by these positions.
                Dim designacao As String = nomeAnoDesignacao & "#" & DataRows.Try(row, "Turma") & "#" & DataRows.Try(row, "IDTurma", 0) & "#" & DataRows.Try(row, "Fk_Escola", 0) & "#" & DataRows.Try(row, "Pk_Matricula", 0) & "#" & DataRows.Try(row, "AppItem", 0)

                ' Groups the strings by student, so a student enrolled in two systems gets two
                ' entries.
                If ListaTurmasPorAluno.ContainsKey(IdAluno) Then
                    ListaTurmasPorAluno(IdAluno).Add(designacao)
                Else
                    ListaTurmasPorAluno.Item(IdAluno) = New String() {designacao}.ToList()
                End If

            Next

            For Each pkAluno As Integer In ListaIDsAlunos

                ' These defaults remain when a student has no enrollment row, giving empty text
                ' and zeros in the DTO.
                Dim pai As String = ""
                Dim mae As String = ""
                Dim numProcesso As Integer = 0
                Dim idEscolaTurma As Integer = 0
                Dim pkMatricula As Integer = 0
                Dim appItemAluno As Integer = 0
                Dim aluno = Alunos(pkAluno)

                If ListaTurmasPorAluno.ContainsKey(aluno.Pk_IdentAluno) Then
                    ' pai collects year names and mae collects turma names, joined by " / ", while
                    ' each numeric field keeps the last nonzero value. Tracing the two example
                    ' strings gives pai "7º / ", mae "7A / EFA - B", numProcesso 15, idEscolaTurma
                    ' 3, pkMatricula 902 and appItemAluno 8.
                    For Each II In ListaTurmasPorAluno(aluno.Pk_IdentAluno)

                        Dim t = Split(II, "#")

                        pai = String.Concat(pai, If(Trim(pai) = "", "", " / "), t(0))
                        mae = String.Concat(mae, If(Trim(mae) = "", "", " / "), t(1))
                        If (us.CInteger(t(2)) <> 0) Then numProcesso = us.CInteger(t(2))
                        If (us.CInteger(t(3)) <> 0) Then idEscolaTurma = us.CInteger(t(3))
                        If (us.CInteger(t(4)) <> 0) Then pkMatricula = us.CInteger(t(4))
                        If (us.CInteger(t(5)) <> 0) Then appItemAluno = us.CInteger(t(5))

                    Next
                End If

                ' The school comes from the last nonzero Fk_Escola. When nothing matches,
                ' including an id of 0 from systems without a school, an empty EscolasAgrupamento
                ' lets NomeEscola be read without a null check.
                Dim escola As DALIDENT.EscolasAgrupamento = ListaEscolasAgrupamento.FirstOrDefault(Function(itemE) idEscolaTurma = itemE.Pk_EscolaAgrupamento)

                If escola Is Nothing Then escola = New DALIDENT.EscolasAgrupamento

                Dim nomeEscola As String = escola.NomeEscola

                Dim designacaoAlunos = aluno.Nome

                ' For a numeric search, Select Case True runs only the first matching case: a
                ' number equal to both BI and NFiscal shows only BI. Parent tax numbers count only
                ' when procuraNoAgregado is set.
                If procuraNumero = True Then
                    Select Case True
                        Case aluno.Bi = numero
                            designacaoAlunos += vbCrLf & " *      BI: " & aluno.Bi
                        Case aluno.NFiscal = numero
                            designacaoAlunos += vbCrLf & " *      Nº Contrib.: " & aluno.NFiscal
                        Case aluno.NFiscalPai = numero AndAlso procuraNoAgregado
                            designacaoAlunos += vbCrLf & " *      Nº Contrib. (Pai): " & aluno.NFiscalPai
                        Case aluno.NFiscalMae = numero AndAlso procuraNoAgregado
                            designacaoAlunos += vbCrLf & " *      Nº Contrib. (Mãe): " & aluno.NFiscalMae
                        Case us.CInteger(aluno.NArquivoMorto) = numero
                            designacaoAlunos += vbCrLf & " *      Nº Arquivo.: " & aluno.NArquivoMorto
                    End Select
                Else
                    ' For a text search, every field containing the text (case-insensitive) adds
                    ' its own line. InStr returns 0, read as False, for no match or a Nothing
                    ' field, and otherwise a position that counts as True.
                    If InStr(aluno.Pai, procura, CompareMethod.Text) AndAlso procuraNoAgregado Then
                        designacaoAlunos += vbCrLf & " *      Pai: " & aluno.Pai
                    End If
                    If InStr(aluno.Mae, procura, CompareMethod.Text) AndAlso procuraNoAgregado Then
                        designacaoAlunos += vbCrLf & " *      Mãe: " & aluno.Mae
                    End If
                    If InStr(aluno.N_Benef, procura, CompareMethod.Text) Then
                        designacaoAlunos += vbCrLf & " *      Nº Benef.: " & aluno.N_Benef
                    End If
                    If InStr(aluno.Cedula, procura, CompareMethod.Text) Then
                        designacaoAlunos += vbCrLf & " *      Cédula: " & aluno.Cedula
                    End If
                    If InStr(aluno.Passaporte, procura, CompareMethod.Text) Then
                        designacaoAlunos += vbCrLf & " *      Passaporte: " & aluno.Passaporte
                    End If
                    If InStr(aluno.Nib, procura, CompareMethod.Text) Then
                        designacaoAlunos += vbCrLf & " *      NIB: " & aluno.Nib
                    End If
                    If InStr(aluno.NArquivoMorto, procura, CompareMethod.Text) Then
                        designacaoAlunos += vbCrLf & " *      Nº Arquivo: " & aluno.NArquivoMorto
                    End If
                End If

                ' Arguments are positional. The slots named pai, mae and numProcesso receive the
                ' joined year names, the joined turma names and the last IDTurma from above.
                Dim alunoDTO = New DTOProcuraAlunos(aluno.Pk_IdentAluno, aluno.NumeroProcesso, aluno.Nome, designacaoAlunos, nomeEscola, pai, mae, numProcesso, pkMatricula)

                ' A student with no enrollment row gets AppItem value 0 here.
                alunoDTO.AppItem = CType(appItemAluno, AppItem)
                dTOListAlunos.Add(alunoDTO)
            Next

            ' ordenar...
            Return dTOListAlunos.OrderBy(Function(d) d.Nome).ToList

        End Function

        ''' <summary>
        ''' Flattens the EFA search into a DataTable. Rows.Add fills columns by position, so
        ''' ResultadoProcura lands in "Nome" and Ano lands in "Escola".
        ''' </summary>
        Public Function DaListaAlunosProcuraDataTable(ByVal IDEscola As Integer,
                                                       ByVal TodosNiveisEnsino As Boolean,
                                                       ByVal ValorPesquisaNumero As Boolean,
                                                       ByVal TextoProcura As String,
                                                       ByVal AnoLectivo As Integer) As DataTable

            Dim dataTableAlunos As New DataTable
            dataTableAlunos.Columns.Add("PK_Aluno", GetType(Integer))
            dataTableAlunos.Columns.Add("Processo", GetType(Integer))
            dataTableAlunos.Columns.Add("Nome", GetType(String))
            dataTableAlunos.Columns.Add("Escola", GetType(String))
            dataTableAlunos.Columns.Add("Turma", GetType(String))
            dataTableAlunos.AcceptChanges()

            Dim listaAlunosProcura = DaListaAlunosProcuraEFAModular(IDEscola, TodosNiveisEnsino, ValorPesquisaNumero, TextoProcura, AnoLectivo)
            For Each al In listaAlunosProcura
                dataTableAlunos.Rows.Add(al.PK_Aluno, al.Processo, al.ResultadoProcura, al.Ano, al.Turma)
            Next

            Return dataTableAlunos
        End Function

        Public Function DaListaAlunosProcuraEFAModular(ByVal IDEscola As Integer,
                                                       ByVal TodosNiveisEnsino As Boolean,
                                                       ByVal ValorPesquisaNumero As Boolean,
                                                       ByVal TextoProcura As String,
                                                       ByVal AnoLectivo As Integer) As List(Of DTOProcuraAlunos)

            Dim dTOListAlunos As New List(Of DTOProcuraAlunos)

            Dim EN As New Entidade()
            Dim QueryAlunos As String = ""

            Dim FiltroParametro As String = Nothing

            If ValorPesquisaNumero Then
                QueryAlunos = EN.DaQueryListaPK_AlunosFiltroNumero(CInt(TextoProcura), IDEscola, False)
            Else
                QueryAlunos = EN.DaQueryListaPK_AlunosFiltroTexto(TextoProcura, IDEscola, False, False, False, FiltroParametro)
            End If

            ' Only EFA enrollments are returned, one row per EFA_Matricula, so a student with two
            ' matriculas produces two DTOs.
            Dim tabelaAlunos = DaListaAlunosSistemaEnsinoEFAModulares(QueryAlunos, TodosNiveisEnsino, FiltroParametro)

            For Each lnAluno As DataRow In tabelaAlunos.Rows
                Dim AlunoNome As String = DataRows.Try(lnAluno, "Nome")
                Dim turma = ""

                ' EN is a single instance reloaded for each row. Its properties are read
                ' immediately, before the next iteration overwrites them.
                EN.LoadAluno(CInt(lnAluno("FK_Aluno")), AnoLectivo)

                Dim NomeAluno As String = EN.Nome
                ' Numeric matches follow the same first-match rule, but only BI and NFiscal are
                ' checked here, with no parent or archive fields.
                If ValorPesquisaNumero Then
                    Select Case True
                        Case EN.BI = CInt(TextoProcura)
                            NomeAluno = NomeAluno & vbCrLf & " *      BI: " & EN.BI
                        Case EN.NFiscal = CInt(TextoProcura)
                            NomeAluno = NomeAluno & vbCrLf & " *      Nº Contrib.: " & EN.NFiscal
                    End Select
                Else
                    If InStr(EN.N_Benef, TextoProcura, CompareMethod.Text) Then
                        NomeAluno = NomeAluno & vbCrLf & " *      Nº Benef.: " & EN.N_Benef
                    End If
                    If InStr(EN.Cedula, TextoProcura, CompareMethod.Text) Then
                        NomeAluno = NomeAluno & vbCrLf & " *      Cédula: " & EN.Cedula
                    End If
                    If InStr(EN.Passaporte, TextoProcura, CompareMethod.Text) Then
                        NomeAluno = NomeAluno & vbCrLf & " *      Passaporte: " & EN.Passaporte
                    End If
                    If InStr(EN.NIB, TextoProcura, CompareMethod.Text) Then
                        NomeAluno = NomeAluno & vbCrLf & " *      NIB: " & EN.NIB
                    End If
                End If

                ' The escola slot gets "" and the mae slot gets the row's Nome value, unlike the
                ' positions filled in DaListaAlunosProcuraBy.
                Dim al = New DTOProcuraAlunos(EN.PK_Alunos, EN.Processo, EN.Nome, NomeAluno, "", "", AlunoNome, 0, 0)

                dTOListAlunos.Add(al)
            Next

            Return dTOListAlunos
        End Function

        Public Function DaListaAlunosSistemaEnsinoEFAModulares(ByVal QueryAlunos As String, todosAlunos As Boolean, Optional FiltroProcuraParametro As String = Nothing) As DataTable

            Dim queryEFA As String =
                   "select M.IdAluno Fk_Aluno " &
                   "from EFA_Matricula M " &
                   "left join EFA_Turma T on M.IdTurma = T.Id " &
                   "where M.IdAluno in (" & QueryAlunos & ")"
            Return Q(BdItem.EFA, queryEFA, Parameter("Procura", If(FiltroProcuraParametro, "")))

        End Function

        ''' <summary>
        ''' Returns the IDs from QueryAlunos enrolled in AnoLectivo in the presencial system, plus,
        ''' per flag, the EFA, professional and recurrent systems. SubSonic builds each FROM/JOIN
        ''' part, and the WHERE clause is appended as text.
        ''' </summary>
        Public Function DaListaAlunosSistemaEnsino(
                QueryAlunos As String,
                AnoLectivo As Integer,
                inicio As Date,
                fim As Date,
                temEfa As Boolean,
                temProfissional As Boolean,
                temRecorrente As Boolean,
                Optional FiltroProcuraParametro As String = Nothing) As List(Of Integer)

            ' Every query binds @Procura with this value, "" when none is given.
            Dim FiltroProcura = If(FiltroProcuraParametro, "")

            Dim queryPresencial = EnsinoBasicoDAL.DB.Select(EnsinoBasicoDAL.Matricula.Columns.Fk_Aluno).From(EnsinoBasicoDAL.Turma.Schema).InnerJoin(EnsinoBasicoDAL.Matricula.Fk_TurmaColumn, EnsinoBasicoDAL.Turma.Pk_TurmaColumn).BuildSqlStatement() &
                    "WHERE (" & EnsinoBasicoDAL.Matricula.Columns.Fk_Aluno & " IN " &
                    "(" & QueryAlunos & ")) " &
                    "AND (" & EnsinoBasicoDAL.Turma.Columns.AnoLectivo & " = @anoLetivo)"
            Dim dAlunos As List(Of Integer) = DataTables.Distinct(Q(BdItem.EnsinoBasico, queryPresencial, Parameter("anoLetivo", AnoLectivo), Parameter("Procura", FiltroProcura)), EnsinoBasicoDAL.Matricula.Columns.Fk_Aluno).ToList()

            ' An EFA student counts when DataMatricula is before fim and the turma period overlaps
            ' inicio..fim. A null Fim is treated as still running.
            If temEfa Then
                Dim queryEfa = "select IdAluno " &
                    "from EFA_Turma T " &
                    "join EFA_Matricula M " &
                    "on T.Id = m.IdTurma " &
                    "WHERE (IdAluno IN (" & QueryAlunos & ")) " &
                    "AND (DataMatricula < @fim) " &
                    "AND (Inicio <= @fim AND (Fim is null or Fim >= @inicio)) "
                dAlunos.AddRange(DataTables.Distinct(Q(BdItem.EFA, queryEfa, Parameter("inicio", inicio.Date), Parameter("fim", fim.Date), Parameter("Procura", FiltroProcura)), "IdAluno"))
            End If

            If temProfissional Then
                Dim queryProf = ProfissionalDAL.DB.Select("DISTINCT " & ProfissionalDAL.Matricula.Columns.Fk_Aluno).From(ProfissionalDAL.Turma.Schema).InnerJoin(ProfissionalDAL.OfertaCurricular.Fk_TurmaColumn, ProfissionalDAL.Turma.Pk_TurmaColumn).InnerJoin(ProfissionalDAL.OfertaTurno.Fk_OfertaCurricularColumn, ProfissionalDAL.OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(ProfissionalDAL.LinhaMatricula.Fk_OfertaTurnoColumn, ProfissionalDAL.OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(ProfissionalDAL.Matricula.Pk_MatriculaColumn, ProfissionalDAL.LinhaMatricula.Fk_MatriculaColumn).BuildSqlStatement() &
                    "WHERE (" & ProfissionalDAL.Matricula.Columns.Fk_Aluno & " IN " &
                    "(" & QueryAlunos & ")) " &
                    "AND (" & ProfissionalDAL.Turma.Columns.AnoLectivo & " = @anoLetivo)"
                ' The Distinct column name comes from the presencial schema, so this lookup relies
                ' on the professional result using the same column name. The recurrent lookup
                ' below relies on the same rule.
                dAlunos.AddRange(DataTables.Distinct(Q(BdItem.Profissional, queryProf, Parameter("anoLetivo", AnoLectivo), Parameter("Procura", FiltroProcura)), EnsinoBasicoDAL.Matricula.Columns.Fk_Aluno))
            End If

            If temRecorrente Then
                Dim queryRec = RecorrenteDAL.DAL.DB.Select("DISTINCT " & RecorrenteDAL.DAL.Matricula.Columns.Fk_Aluno).From(RecorrenteDAL.DAL.Turma.Schema).InnerJoin(RecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn, RecorrenteDAL.DAL.Turma.Pk_TurmaColumn).InnerJoin(RecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn, RecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(RecorrenteDAL.DAL.LinhaMatricula.Fk_OfertaTurnoColumn, RecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(RecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn, RecorrenteDAL.DAL.LinhaMatricula.Fk_MatriculaColumn).BuildSqlStatement() &
               "WHERE (" & RecorrenteDAL.DAL.Matricula.Columns.Fk_Aluno & " IN " &
               "(" & QueryAlunos & ")) " &
               "AND (" & RecorrenteDAL.DAL.Turma.Columns.AnoLectivo & " = @anoLetivo)"
                dAlunos.AddRange(DataTables.Distinct(Q(BdItem.Recorrente, queryRec, Parameter("anoLetivo", AnoLectivo), Parameter("Procura", FiltroProcura)), EnsinoBasicoDAL.Matricula.Columns.Fk_Aluno))
            End If

            ' The final Distinct removes IDs found in more than one system: a student in both the
            ' presencial and EFA results is returned once.
            Return dAlunos.Distinct.ToList()

        End Function

#End Region

    End Class
End Namespace
