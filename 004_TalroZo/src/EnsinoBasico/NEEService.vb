' Reads NEE process data from the basic-education database and turns it into DTOs, resolving
' student names, school-year names, enrolment situations and teachers from the DALIDENT database.
' The list methods share one pattern. Each runs a single joined SubSonic query, then batch-loads
' related records with one IN query per lookup table. It then walks the DataTable rows building
' DTOs and dropping the repeated rows that the joins produce. The single-process methods each load
' one ProcessoNEE by primary key and read its nullable fields, turning empty values into False, 0
' or empty strings. Only the shared UtilService helper is kept between calls.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico

    Public Class NEEService
        ''' <summary>
        ''' Shared helper whose TryGetValue is used throughout the class to read a possibly empty
        ''' column or property with the fallback passed as its second argument. It holds no per-call
        ''' data, so one instance serves every method.
        ''' </summary>
        Dim utils As New GLOBAL_.UtilService

        ''' <summary>
        ''' Returns one DTO per NEE process whose student is enrolled in a class of the given school
        ''' year and in a shift offering taught by idProfessor. It works in three phases. One joined
        ''' query fetches the process rows, two IN queries resolve student names and school-year
        ''' names in bulk, and then one pass over the rows keeps only the first row of each process.
        ''' </summary>
        Public Function DaListaDeDtoAlunoPropostoParaEnsinoEspecial(anolectivo As Integer, idProfessor As Integer) As List(Of DALDTOs.DtoAlunoPropostoParaEnsinoEspecial)

            ' Keyed by process id so that the extra rows produced by the joins below collapse to a
            ' single DTO per process. The first row seen for a process wins.
            Dim dicReturn As New Dictionary(Of Integer, DALDTOs.DtoAlunoPropostoParaEnsinoEspecial)

            ' The join chain ProcessoNEE, Matricula (by student), Turma, LinhaMatricula,
            ' OfertaTurno, OfertaProfessor ties each process to every teacher of every offering
            ' the student is enrolled in. The WHERE clause is appended as text after
            ' BuildSqlStatement, with year and teacher bound as named parameters. Because
            ' Matricula is joined on the student alone, enrolments from other years are joined
            ' too, and only those whose Turma matches anolectivo survive the filter.
            Dim qrylinhasProcessosNEE As String = DALENSINOBASICO.DB.Select(
                                                      DALENSINOBASICO.ProcessoNEE.Columns.Pk_ProcessoEE,
                                                      DALENSINOBASICO.ProcessoNEE.Columns.FkAluno,
                                                      DALENSINOBASICO.ProcessoNEE.Columns.DataInicio,
                                                      DALENSINOBASICO.ProcessoNEE.Columns.DataFim,
                                                      DALENSINOBASICO.ProcessoNEE.Columns.ObseracoesFC,
                                                      DALENSINOBASICO.ProcessoNEE.Columns.ObseracoesFA,
                                                      DALENSINOBASICO.ProcessoNEE.Columns.ObseracoesAP,
                                                      DALENSINOBASICO.ProcessoNEE.Columns.DataHomologacao,
                                                      DALENSINOBASICO.ProcessoNEE.Columns.DataNecessidadeConfirmada,
                                                      DALENSINOBASICO.Matricula.Columns.Fk_AnoNaTurma,
                                                      DALENSINOBASICO.Turma.Columns.Pk_Turma,
                                                      DALENSINOBASICO.Turma.Columns.Fk_Escola,
                                                      DALENSINOBASICO.Turma.Columns.Designacao,
                                                      DALENSINOBASICO.Turma.Columns.AnoLectivo) _
                                                  .From(DALENSINOBASICO.ProcessoNEE.Schema) _
                                                  .InnerJoin(DALENSINOBASICO.Matricula.Fk_AlunoColumn, DALENSINOBASICO.ProcessoNEE.FkAlunoColumn) _
                                                  .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                                                  .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                                                  .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                                  .InnerJoin(DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn) _
                                                  .BuildSqlStatement & " Where " & DALENSINOBASICO.Turma.AnoLectivoColumn.QualifiedName & " = @anolectivo AND " & DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor & " = @idProfessor"

            ' Runs the built SQL on the Basico connection. The parameter names here must match the
            ' @anolectivo and @idProfessor placeholders written into the string above.
            Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, qrylinhasProcessosNEE, SQL.Parameter("anolectivo", anolectivo), SQL.Parameter("idProfessor", idProfessor))
            ' Distinct student ids feed one IN query instead of one lookup per row. For example,
            ' rows for students 4, 4 and 9 give the list 4, 9.
            Dim distinctIdAluno As List(Of Integer) = dt.Distinct(Of Integer)(DALENSINOBASICO.ProcessoNEE.Columns.FkAluno)
            ' Loads all referenced students in one round trip. The loop then searches this list
            ' with Find, which scans it linearly, so the work grows with students times rows.
            Dim lstAlunos As List(Of DALIDENT.IdentAluno) = DALIDENT.DB.Select().From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(distinctIdAluno).ExecuteAsCollection(Of DALIDENT.IdentAlunoCollection)().GetList()


            ' Same batching for school-year names, matching Matricula.Fk_AnoNaTurma against the
            ' NomeAnoEscolar primary key.
            Dim dictAnos As List(Of Integer) = dt.Distinct(Of Integer)(DALENSINOBASICO.Matricula.Columns.Fk_AnoNaTurma)
            Dim lstAnonaTurma As List(Of DALIDENT.NomeAnoEscolar) = DALIDENT.DB.Select().From(DALIDENT.NomeAnoEscolar.Schema).Where(DALIDENT.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar).In(dictAnos).ExecuteAsCollection(Of DALIDENT.NomeAnoEscolarCollection)().GetList()


            For Each row As DataRow In dt.Rows
                Dim pkProcessoNEE As Integer = DataRows.Try(row, DALENSINOBASICO.ProcessoNEE.Columns.Pk_ProcessoEE, 0)
                ' Skips rows for a process already converted. A student with three enrolment
                ' lines, each offering taught by two teachers, yields six rows for one process,
                ' and only the first becomes a DTO.
                If dicReturn.ContainsKey(pkProcessoNEE) Then Continue For


                Dim pkAluno As Integer = DataRows.Try(row, DALENSINOBASICO.ProcessoNEE.Columns.FkAluno, 0)
                Dim designacaoTurma As String = DataRows.Try(row, DALENSINOBASICO.Turma.Columns.Designacao)
                ' Read with the plain indexer instead of DataRows.Try, so a null Fk_AnoNaTurma
                ' fails the conversion to Integer rather than defaulting to 0.
                Dim pkAnoNaTurma As Integer = row(DALENSINOBASICO.Matricula.Columns.Fk_AnoNaTurma)
                ' Precondition: every year id and student id in the result must exist in the lists
                ' loaded above. Find returns Nothing when nothing matches, and the property is
                ' read directly on its result.
                Dim nomeAnoEscolar As String = lstAnonaTurma.Find(Function(x) x.Pk_NomeAnoEscolar = pkAnoNaTurma).NomeAbreviadoParaTurma
                Dim nomeAluno As String = lstAlunos.Find(Function(p) p.Pk_IdentAluno = pkAluno).Nome


                ' Nullable process columns go through TryGetValue with an empty-string fallback,
                ' so a process without a start date or observations gives empty strings rather
                ' than DBNull.
                Dim datainicio As String = utils.TryGetValue(row.Item(DALENSINOBASICO.ProcessoNEE.Columns.DataInicio), "")
                Dim datafim As String = utils.TryGetValue(row.Item(DALENSINOBASICO.ProcessoNEE.Columns.DataFim), "")
                Dim ObservacoesFA As String = utils.TryGetValue(row.Item(DALENSINOBASICO.ProcessoNEE.Columns.ObseracoesFA), "")
                Dim ObservacoesFC As String = utils.TryGetValue(row.Item(DALENSINOBASICO.ProcessoNEE.Columns.ObseracoesFC), "")
                Dim ObservacoesAP As String = utils.TryGetValue(row.Item(DALENSINOBASICO.ProcessoNEE.Columns.ObseracoesAP), "")
                Dim textoHomologacao As String = utils.TryGetValue(row.Item(DALENSINOBASICO.ProcessoNEE.Columns.DataHomologacao), "")
                Dim dataConfNecessidades As String = utils.TryGetValue(row.Item(DALENSINOBASICO.ProcessoNEE.Columns.DataNecessidadeConfirmada), "")
                ' Pk_Turma defaults to 0 if the column is null.
                Dim pkTurma As Integer = DataRows.Try(row, DALENSINOBASICO.Turma.Columns.Pk_Turma, 0)

                ' The constructor takes the start date and then the AP, FA and FC observations, an
                ' order different from the reads above. Keep the argument positions aligned with
                ' the constructor when editing.
                dicReturn(pkProcessoNEE) = New DALDTOs.DtoAlunoPropostoParaEnsinoEspecial(pkProcessoNEE, pkAluno, nomeAluno, designacaoTurma, nomeAnoEscolar, datainicio, ObservacoesAP, ObservacoesFA, ObservacoesFC, pkTurma)

            Next

            ' One entry per distinct process id found by the query.
            Return dicReturn.Values.ToList

        End Function


        ''' <summary>
        ''' Same as the overload above without the teacher filter: every NEE process of students
        ''' enrolled in a class of the given school year. The OfertaProfessor join remains, so only
        ''' students in offerings with at least one teacher row are returned. Each process still
        ''' appears once per matching teacher before deduplication.
        ''' </summary>
        Public Function DaListaDeDtoAlunoPropostoParaEnsinoEspecial(anolectivo As Integer) As List(Of DALDTOs.DtoAlunoPropostoParaEnsinoEspecial)

            Dim dicReturn As New Dictionary(Of Integer, DALDTOs.DtoAlunoPropostoParaEnsinoEspecial)

            Dim qrylinhasProcessosNEE As String = DALENSINOBASICO.DB.Select(
                                                      DALENSINOBASICO.ProcessoNEE.Columns.Pk_ProcessoEE,
                                                      DALENSINOBASICO.ProcessoNEE.Columns.FkAluno,
                                                      DALENSINOBASICO.ProcessoNEE.Columns.DataInicio,
                                                      DALENSINOBASICO.ProcessoNEE.Columns.DataFim,
                                                      DALENSINOBASICO.ProcessoNEE.Columns.ObseracoesFC,
                                                      DALENSINOBASICO.ProcessoNEE.Columns.ObseracoesFA,
                                                      DALENSINOBASICO.ProcessoNEE.Columns.ObseracoesAP,
                                                      DALENSINOBASICO.ProcessoNEE.Columns.DataHomologacao,
                                                      DALENSINOBASICO.ProcessoNEE.Columns.DataNecessidadeConfirmada,
                                                      DALENSINOBASICO.Matricula.Columns.Fk_AnoNaTurma,
                                                      DALENSINOBASICO.Turma.Columns.Pk_Turma,
                                                      DALENSINOBASICO.Turma.Columns.Fk_Escola,
                                                      DALENSINOBASICO.Turma.Columns.Designacao,
                                                      DALENSINOBASICO.Turma.Columns.AnoLectivo) _
                                                  .From(DALENSINOBASICO.ProcessoNEE.Schema) _
                                                  .InnerJoin(DALENSINOBASICO.Matricula.Fk_AlunoColumn, DALENSINOBASICO.ProcessoNEE.FkAlunoColumn) _
                                                  .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                                                  .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                                                  .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                                  .InnerJoin(DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn) _
                                                  .BuildSqlStatement & " Where " & DALENSINOBASICO.Turma.AnoLectivoColumn.QualifiedName & " = @anolectivo"


            ' Only @anolectivo is bound, matching the shorter WHERE clause built above.
            Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, qrylinhasProcessosNEE, SQL.Parameter("anolectivo", anolectivo))
            Dim distinctIdAluno As List(Of Integer) = dt.Distinct(Of Integer)(DALENSINOBASICO.ProcessoNEE.Columns.FkAluno)
            ' Students and school-year names are batch-loaded exactly as in the teacher-filtered
            ' overload; the same precondition holds that every id in the result has a matching
            ' record.
            Dim lstAlunos As List(Of DALIDENT.IdentAluno) = DALIDENT.DB.Select().From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(distinctIdAluno).ExecuteAsCollection(Of DALIDENT.IdentAlunoCollection)().GetList()


            Dim dictAnos As List(Of Integer) = dt.Distinct(Of Integer)(DALENSINOBASICO.Matricula.Columns.Fk_AnoNaTurma)
            Dim lstAnonaTurma As List(Of DALIDENT.NomeAnoEscolar) = DALIDENT.DB.Select().From(DALIDENT.NomeAnoEscolar.Schema).Where(DALIDENT.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar).In(dictAnos).ExecuteAsCollection(Of DALIDENT.NomeAnoEscolarCollection)().GetList()

            Dim distintProcessosID As List(Of Integer) = dt.Distinct(DALENSINOBASICO.ProcessoNEE.Columns.Pk_ProcessoEE)

            For Each row As DataRow In dt.Rows

                Dim pkProcessoNEE As Integer = DataRows.Try(row, DALENSINOBASICO.ProcessoNEE.Columns.Pk_ProcessoEE, 0)
                ' First row per process wins, as in the other overload.
                If dicReturn.ContainsKey(pkProcessoNEE) Then Continue For

                Dim pkAluno As Integer = DataRows.Try(row, DALENSINOBASICO.ProcessoNEE.Columns.FkAluno, 0)
                Dim designacaoTurma As String = DataRows.Try(row, DALENSINOBASICO.Turma.Columns.Designacao)
                Dim pkAnoNaTurma As Integer = row(DALENSINOBASICO.Matricula.Columns.Fk_AnoNaTurma)
                Dim nomeAnoEscolar As String = lstAnonaTurma.Find(Function(x) x.Pk_NomeAnoEscolar = pkAnoNaTurma).NomeAbreviadoParaTurma
                Dim nomeAluno As String = lstAlunos.Find(Function(p) p.Pk_IdentAluno = pkAluno).Nome


                Dim datainicio As String = utils.TryGetValue(row.Item(DALENSINOBASICO.ProcessoNEE.Columns.DataInicio), "")
                Dim datafim As String = utils.TryGetValue(row.Item(DALENSINOBASICO.ProcessoNEE.Columns.DataFim), "")
                Dim ObservacoesFA As String = utils.TryGetValue(row.Item(DALENSINOBASICO.ProcessoNEE.Columns.ObseracoesFA), "")
                Dim ObservacoesFC As String = utils.TryGetValue(row.Item(DALENSINOBASICO.ProcessoNEE.Columns.ObseracoesFC), "")
                Dim ObservacoesAP As String = utils.TryGetValue(row.Item(DALENSINOBASICO.ProcessoNEE.Columns.ObseracoesAP), "")
                Dim textoHomologacao As String = utils.TryGetValue(row.Item(DALENSINOBASICO.ProcessoNEE.Columns.DataHomologacao), "")
                Dim dataConfNecessidades As String = utils.TryGetValue(row.Item(DALENSINOBASICO.ProcessoNEE.Columns.DataNecessidadeConfirmada), "")

                Dim pkTurma As Integer = DataRows.Try(row, DALENSINOBASICO.Turma.Columns.Pk_Turma, 0)

                ' Same constructor argument order as the teacher-filtered overload: start date,
                ' then AP, FA and FC observations, then class id.
                dicReturn(pkProcessoNEE) = New DALDTOs.DtoAlunoPropostoParaEnsinoEspecial(pkProcessoNEE, pkAluno, nomeAluno, designacaoTurma, nomeAnoEscolar, datainicio, ObservacoesAP, ObservacoesFA, ObservacoesFC, pkTurma)

            Next

            Return dicReturn.Values.ToList

        End Function

        ''' <summary>
        ''' Builds the chapter tree for one factor type. One query lists the active chapters, then
        ''' DaListaDeDtoFactoresEnsinoEspecial fetches each chapter's factors, so a type with five
        ''' chapters costs six queries.
        ''' </summary>
        Public Function DaListaDeDtoCapitulosFactores(tipoFactor As String) As List(Of DALDTOs.DtoCapitulosFactoresEnsinoEspecial)

            Dim lstReturn As New List(Of DALDTOs.DtoCapitulosFactoresEnsinoEspecial)

            ' DISTINCT is written into the select list as raw text. In SQL it applies to the whole
            ' selected row, so a chapter number paired with two different descriptions still
            ' appears twice. Rows whose Ativo is 0 are left out, and any non-zero value counts as
            ' active.
            Dim dt As DataTable = DALENSINOBASICO.DB.Select(
                                       "Distinct ( " & DALENSINOBASICO.FactoresNEE.Columns.Capitulo & " ) ",
                                       DALENSINOBASICO.FactoresNEE.Columns.DescricaoCapitulo,
                                       DALENSINOBASICO.FactoresNEE.Columns.TipoFactor) _
                                   .From(DALENSINOBASICO.FactoresNEE.Schema) _
                                   .Where(DALENSINOBASICO.FactoresNEE.Columns.TipoFactor).IsEqualTo(tipoFactor) _
                                   .And(DALENSINOBASICO.FactoresNEE.Columns.Ativo).IsNotEqualTo(0) _
                                   .ExecuteDataSet.Tables(0)

            ' One DTO per chapter row, each carrying its already loaded factor list.
            For Each row As DataRow In dt.Rows
                ' The chapter is read twice: once as the DTO's chapter field, and once with
                ' default 0 as the key for loading its factors. A null chapter therefore looks up
                ' chapter 0.
                lstReturn.Add(New DALDTOs.DtoCapitulosFactoresEnsinoEspecial(
                              DataRows.Try(row, DALENSINOBASICO.FactoresNEE.Columns.TipoFactor),
                              DataRows.Try(row, DALENSINOBASICO.FactoresNEE.Columns.Capitulo),
                              DataRows.Try(row, DALENSINOBASICO.FactoresNEE.Columns.DescricaoCapitulo),
                              DaListaDeDtoFactoresEnsinoEspecial(tipoFactor, DataRows.Try(row, DALENSINOBASICO.FactoresNEE.Columns.Capitulo, 0))))
            Next
            Return lstReturn

        End Function

        ''' <summary>
        ''' Lists the active factors of one chapter within one factor type, one DTO per row. Both
        ''' filters are bound as parameters through IsEqualTo, and the Ativo rule is the same as in
        ''' the chapter query.
        ''' </summary>
        Public Function DaListaDeDtoFactoresEnsinoEspecial(tipoFactor As String, capitulo As Integer) As List(Of DALDTOs.DtoFactoresEnsinoEspecial)

            Dim lstReturn As New List(Of DALDTOs.DtoFactoresEnsinoEspecial)

            Dim dt As DataTable = DALENSINOBASICO.DB.Select(
                                       DALENSINOBASICO.FactoresNEE.Columns.Pk_FactoresNee,
                                       DALENSINOBASICO.FactoresNEE.Columns.TipoFactor,
                                       DALENSINOBASICO.FactoresNEE.Columns.Capitulo,
                                       DALENSINOBASICO.FactoresNEE.Columns.DescricaoCapitulo,
                                       DALENSINOBASICO.FactoresNEE.Columns.SubCapitulo,
                                       DALENSINOBASICO.FactoresNEE.Columns.Codigo,
                                       DALENSINOBASICO.FactoresNEE.Columns.DescricaoFuncao) _
                                  .From(DALENSINOBASICO.FactoresNEE.Schema) _
                                  .Where(DALENSINOBASICO.FactoresNEE.Columns.TipoFactor).IsEqualTo(tipoFactor) _
                                  .And(DALENSINOBASICO.FactoresNEE.Columns.Capitulo).IsEqualTo(capitulo) _
                                  .And(DALENSINOBASICO.FactoresNEE.Columns.Ativo).IsNotEqualTo(0) _
                                  .ExecuteDataSet.Tables(0)

            ' Rows map one-to-one to DTOs in the order the database returns them, since no ORDER
            ' BY is applied. SubCapitulo is the only text column read with an explicit
            ' empty-string fallback.
            For Each row As DataRow In dt.Rows
                lstReturn.Add(New DALDTOs.DtoFactoresEnsinoEspecial(
                              DataRows.Try(row, DALENSINOBASICO.FactoresNEE.Columns.Pk_FactoresNee, 0),
                              DataRows.Try(row, DALENSINOBASICO.FactoresNEE.Columns.TipoFactor),
                              DataRows.Try(row, DALENSINOBASICO.FactoresNEE.Columns.Capitulo),
                              DataRows.Try(row, DALENSINOBASICO.FactoresNEE.Columns.DescricaoCapitulo),
                              utils.TryGetValue(row.Item(DALENSINOBASICO.FactoresNEE.Columns.SubCapitulo), ""),
                              DataRows.Try(row, DALENSINOBASICO.FactoresNEE.Columns.Codigo),
                              DataRows.Try(row, DALENSINOBASICO.FactoresNEE.Columns.DescricaoFuncao)))
            Next
            Return lstReturn

        End Function

        ''' <summary>
        ''' Executes the RelatoriosNEE select for the process as a scalar converted to Boolean.
        ''' ExecuteScalar reads the first column of the first matching row.
        ''' </summary>
        Public Function EsteProcessoJaTemRelatorios(idProcesso As Integer) As Boolean

            Return DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.RelatoriosNEE.Schema).Where(DALENSINOBASICO.RelatoriosNEE.Columns.Fk_ProcessoNEE).IsEqualTo(idProcesso).ExecuteScalar(Of Boolean)()

        End Function


        ''' <summary>
        ''' Each of these checks loads the whole ProcessoNEE record by primary key and tests whether
        ''' one nullable column holds a value. Calling several in a row loads the record once per
        ''' call.
        ''' </summary>
        Public Function ProcessoJaEstaHomologado(idProcesso As Integer) As Boolean
            Dim processo As New DALENSINOBASICO.ProcessoNEE(idProcesso)
            Return processo.DataHomologacaoHasValue
        End Function

        Public Function ProcessoEstaConfirmado(idProcesso As Integer) As Boolean
            Dim processo As New DALENSINOBASICO.ProcessoNEE(idProcesso)
            Return processo.DataNecessidadeConfirmadaHasValue
        End Function

        ''' <summary>
        ''' Counts as started when DataInicio holds a value.
        ''' </summary>
        Public Function ProcessoEstaInciado(idProcesso As Integer) As Boolean
            Dim processo As New DALENSINOBASICO.ProcessoNEE(idProcesso)
            Return processo.DataInicioHasValue
        End Function


        ''' <summary>
        ''' Despite the similar name, this checks the measures-report date stored on the process
        ''' itself, not RelatoriosNEE rows; EsteProcessoJaTemRelatorios is the check against that
        ''' table.
        ''' </summary>
        Public Function ProcessoJaTemRelatorio(idProcesso As Integer) As Boolean
            Dim processo As New DALENSINOBASICO.ProcessoNEE(idProcesso)
            Return processo.DataRelatorioMedidasAdoptarHasValue
        End Function


        ''' <summary>
        ''' Formats whatever DataHomologacao returns with To_ddmmyyyy_ZeroPadded. Pair it with
        ''' ProcessoJaEstaHomologado when the date may be missing.
        ''' </summary>
        Public Function dataHomologacao(idProcesso As Integer) As String
            Dim processo As New DALENSINOBASICO.ProcessoNEE(idProcesso)
            Return processo.DataHomologacao.To_ddmmyyyy_ZeroPadded()
        End Function

        ''' <summary>
        ''' Same pattern for the confirmation date; ProcessoEstaConfirmado reports whether it is
        ''' set.
        ''' </summary>
        Public Function dataConfirmacaoNececidades(idProcesso As Integer) As String
            Dim processo As New DALENSINOBASICO.ProcessoNEE(idProcesso)
            Return processo.DataNecessidadeConfirmada.To_ddmmyyyy_ZeroPadded()
        End Function

        ''' <summary>
        ''' Returns the factor lines recorded for one process, restricted to one factor type, by
        ''' joining each LinhasProcessoNEE row to its FactoresNEE definition. Unlike the catalogue
        ''' queries there is no Ativo filter, so lines pointing at factors with Ativo 0 are still
        ''' returned.
        ''' </summary>
        Public Function DaListaDeDtoFactoresEnsinoEspecialPorAlunoTipo(tipoFactor As String, idProcessoNEE As Integer) As List(Of DALDTOs.DtoFactoresEnsinoEspecialPorAlunoTipo)

            Dim lstReturn As New List(Of DALDTOs.DtoFactoresEnsinoEspecialPorAlunoTipo)

            Dim dt As DataTable = DALENSINOBASICO.DB.Select(
                                       DALENSINOBASICO.LinhasProcessoNEE.Columns.Pk_LinhasProcessoNEE,
                                       DALENSINOBASICO.LinhasProcessoNEE.Columns.Fk_ProcessoNEE,
                                       DALENSINOBASICO.LinhasProcessoNEE.Columns.Qualificacao,
                                       DALENSINOBASICO.LinhasProcessoNEE.Columns.Fk_Factor,
                                       DALENSINOBASICO.LinhasProcessoNEE.Columns.AprovadoDirectorTurma,
                                       DALENSINOBASICO.LinhasProcessoNEE.Columns.AprovadoDocente,
                                       DALENSINOBASICO.FactoresNEE.Columns.Pk_FactoresNee,
                                       DALENSINOBASICO.FactoresNEE.Columns.TipoFactor,
                                       DALENSINOBASICO.FactoresNEE.Columns.Capitulo,
                                       DALENSINOBASICO.FactoresNEE.Columns.DescricaoCapitulo,
                                       DALENSINOBASICO.FactoresNEE.Columns.SubCapitulo,
                                       DALENSINOBASICO.FactoresNEE.Columns.Codigo,
                                       DALENSINOBASICO.FactoresNEE.Columns.DescricaoFuncao) _
                                  .From(DALENSINOBASICO.LinhasProcessoNEE.Schema) _
                                  .InnerJoin(DALENSINOBASICO.FactoresNEE.Pk_FactoresNeeColumn, DALENSINOBASICO.LinhasProcessoNEE.Fk_FactorColumn) _
                                  .Where(DALENSINOBASICO.FactoresNEE.Columns.TipoFactor).IsEqualTo(tipoFactor) _
                                  .And(DALENSINOBASICO.LinhasProcessoNEE.Columns.Fk_ProcessoNEE).IsEqualTo(idProcessoNEE) _
                                  .ExecuteDataSet.Tables(0)

            ' The two approval flags fall back to False and the qualification to 0 when their
            ' columns are null. Text columns other than SubCapitulo use DataRows.Try without an
            ' explicit default.
            For Each row As DataRow In dt.Rows
                lstReturn.Add(New DALDTOs.DtoFactoresEnsinoEspecialPorAlunoTipo(
                              DataRows.Try(row, DALENSINOBASICO.LinhasProcessoNEE.Columns.Pk_LinhasProcessoNEE, 0),
                              DataRows.Try(row, DALENSINOBASICO.LinhasProcessoNEE.Columns.Fk_Factor, 0),
                              DataRows.Try(row, DALENSINOBASICO.FactoresNEE.Columns.TipoFactor),
                              DataRows.Try(row, DALENSINOBASICO.FactoresNEE.Columns.Capitulo),
                              DataRows.Try(row, DALENSINOBASICO.FactoresNEE.Columns.DescricaoCapitulo),
                              utils.TryGetValue(row.Item(DALENSINOBASICO.FactoresNEE.Columns.SubCapitulo), ""),
                              DataRows.Try(row, DALENSINOBASICO.FactoresNEE.Columns.Codigo),
                              DataRows.Try(row, DALENSINOBASICO.FactoresNEE.Columns.DescricaoFuncao),
                              utils.TryGetValue(row(DALENSINOBASICO.LinhasProcessoNEE.Columns.AprovadoDirectorTurma), False),
                              utils.TryGetValue(row(DALENSINOBASICO.LinhasProcessoNEE.Columns.AprovadoDocente), False),
                              DataRows.Try(row, DALENSINOBASICO.LinhasProcessoNEE.Columns.Qualificacao, 0)))

            Next
            Return lstReturn

        End Function

        ''' <summary>
        ''' Lists every report row of one process. A null DataRelatorio falls back to the 1900 date
        ''' given in the code before formatting, so an undated report shows that day rather than an
        ''' empty string. The PEI dates behave differently: they blank anything in 1900 or earlier.
        ''' </summary>
        Public Function DaListaDeDtoRelatorioNEEPorProcesso(idProcesso As Integer) As List(Of DtoRelatorioNEE)

            Dim returnList As New List(Of DtoRelatorioNEE)

            ' Selects all RelatoriosNEE columns for the process without ordering, so report order
            ' is whatever the database returns.
            Dim dt As DataTable = DALENSINOBASICO.DB.Select() _
                                   .From(DALENSINOBASICO.RelatoriosNEE.Schema) _
                                   .Where(DALENSINOBASICO.RelatoriosNEE.Columns.Fk_ProcessoNEE).IsEqualTo(idProcesso) _
                                   .ExecuteDataSet.Tables(0)

            For Each row As DataRow In dt.Rows
                returnList.Add(
                    New DtoRelatorioNEE(DataRows.Try(row, DALENSINOBASICO.RelatoriosNEE.Columns.Pk_RelatorioNEE, 0),
                                        DataRows.Try(row, DALENSINOBASICO.RelatoriosNEE.Columns.Fk_ProcessoNEE, 0),
                                        utils.TryGetValue(row.Item(DALENSINOBASICO.RelatoriosNEE.Columns.Relatorio), ""),
                                        DataRows.Try(Of DateTime)(row, DALENSINOBASICO.RelatoriosNEE.Columns.DataRelatorio, New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded()))
            Next
            Return returnList

        End Function

        ''' <summary>
        ''' Lists the students of one class taking one subject with one teacher, one DTO per
        ''' student, with age measured at the start of the class's school year. Only enrolments
        ''' whose Matricula situation id equals 1 are kept. Every selected column is a GROUP BY
        ''' aggregate, which reduces the join fan-out to distinct combinations. Rows are ordered by
        ''' student so the loop can drop repeats by comparing each row with the previous student.
        ''' </summary>
        Public Function DaListaAlunosProfessor(
                                                                pkProfessor As Integer,
                                                                pkTurma As Integer,
                                                                pkDisciplina As Integer,
                                                                pksOfertaTurno As IEnumerable(Of Integer),
                                                                Optional excluiNF As Boolean = False
                                                                ) As List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)

            ' Non-positive offering ids are dropped; for example {0, 12, -1} becomes {12}. If
            ' nothing positive remains, no offering filter is applied, and every offering of that
            ' teacher, class and subject is included.
            Dim ofertasTurnoSEL As IEnumerable(Of Integer) = pksOfertaTurno.Where(Function(x) x > 0)
            Dim returnList As New List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)
            ' The aliases given to some grouped columns (NumeroOrdem, IDAluno, IDSituacao,
            ' IDMatricula, IDLinhaMatricula, IDAnoEscolar) are the names the loop reads back, so
            ' renaming one here requires the same change below.
            Dim q As SubSonic.SqlQuery = DALENSINOBASICO.DB.Select(
                                                        New SubSonic.Aggregate(DALENSINOBASICO.Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", SubSonic.AggregateFunction.GroupBy),
                                                        New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Fk_AlunoColumn, "IDAluno", SubSonic.AggregateFunction.GroupBy),
                                                        New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", SubSonic.AggregateFunction.GroupBy),
                                                        New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, "IDMatricula", SubSonic.AggregateFunction.GroupBy),
                                                        New SubSonic.Aggregate(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula", SubSonic.AggregateFunction.GroupBy),
                                                        New SubSonic.Aggregate(DALENSINOBASICO.Turma.Fk_AnoColumn, "IDAnoEscolar", SubSonic.AggregateFunction.GroupBy),
                                                        New SubSonic.Aggregate(DALENSINOBASICO.OfertaProfessor.Fk_ProfessorColumn, SubSonic.AggregateFunction.GroupBy),
                                                        New SubSonic.Aggregate(DALENSINOBASICO.OfertaProfessor.Fk_ProfessorColumn, SubSonic.AggregateFunction.GroupBy),
                                                        New SubSonic.Aggregate(DALENSINOBASICO.Turma.Pk_TurmaColumn, SubSonic.AggregateFunction.GroupBy),
                                                        New SubSonic.Aggregate(DALENSINOBASICO.OfertaProfessor.Fk_ProfessorColumn, SubSonic.AggregateFunction.GroupBy),
                                                        New SubSonic.Aggregate(DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn, SubSonic.AggregateFunction.GroupBy),
                                                        New SubSonic.Aggregate(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, SubSonic.AggregateFunction.GroupBy)
                                                        ) _
                          .From(DALENSINOBASICO.OfertaProfessor.Schema) _
                          .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn) _
                          .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                          .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn) _
                          .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn) _
                          .InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn) _
                          .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                          .Where(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
                          .And(DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(pkTurma) _
                          .And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
                          .And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(1)
            ' When excluiNF is set, enrolment lines whose LinhaMatricula situation id is 5 are
            ' also excluded. This is a separate filter from the Matricula situation test in the
            ' WHERE clause.
            If excluiNF Then q.And(DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5)

            ' Count enumerates the filtered sequence to decide whether to add the IN clause.
            If ofertasTurnoSEL.Count > 0 Then q.And(DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno).In(ofertasTurnoSEL)
            ' Ordering by student keeps all rows of one student adjacent, which the
            ' previous-student check in the loop depends on.
            q.OrderAsc(DALENSINOBASICO.Matricula.Columns.Fk_Aluno)


            Dim dt As DataTable = q.ExecuteDataSet.Tables(0)
            Dim aluno As Integer = 0
            ' Student and situation records are loaded once for all distinct ids in the result and
            ' then looked up by key. An id missing from either dictionary makes the indexer throw.
            Dim dictAlunos As Dictionary(Of Integer, DALIDENT.IdentAluno) = UtilService.DaIdentAlunos(dt.Distinct(Of Integer)("IDAluno"))
            Dim hashSituacao As Dictionary(Of Integer, DALMISI.SituacaoMatricula) = UtilService.HashSituacao(dt.Distinct(Of Integer)("IDSituacao"))
            ' Loaded once because every row belongs to pkTurma; its AnoLectivo fixes the age
            ' reference date.
            Dim loadedTurma As New DALENSINOBASICO.Turma(pkTurma)
            Dim servicoUtil As New GLOBAL_.UtilService

            For Each curRow As DataRow In dt.Rows
                ' Skips repeated rows of the student just processed; ordered ids 7, 7, 9 add
                ' student 7 once and student 9 once. Because aluno starts at 0, a row with student
                ' id 0 would also be skipped.
                If aluno = CInt(curRow("IDAluno")) Then Continue For
                aluno = curRow("IDAluno")
                Dim curAluno As DALIDENT.IdentAluno = dictAlunos(aluno)
                Dim thisSituacao As DALMISI.SituacaoMatricula = hashSituacao(curRow("IDSituacao"))

                Dim idade As Integer = 0
                ' Age is computed only when the birth date passes IsDate and otherwise stays 0.
                ' The reference date is 1 September of the class's AnoLectivo, so students of the
                ' same class are measured on the same day.
                If IsDate(curAluno.Nascimento) Then
                    idade = servicoUtil.CalculaIdade(curAluno.Nascimento.Date, New Date(loadedTurma.AnoLectivo, 9, 1))
                End If
                ' The literal zeros fill DTO fields this query does not supply. Each argument's
                ' position must match the constructor.
                returnList.Add(New BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor(
                               DataRows.Try(curRow, "NumeroOrdem", 0),
                               aluno,
                               curAluno.Nome,
                               idade,
                               thisSituacao.Abreviatura,
                               curAluno.NumeroProcesso,
                               DataRows.Try(curRow, "IDMatricula", 0),
                               DataRows.Try(curRow, "IDLinhaMatricula", 0),
                               pkTurma,
                               DataRows.Try(curRow, "IDAnoEscolar", 0),
                               0,
                               thisSituacao.Pk_SituacaoMatricula, 0
                               ))
            Next
            Return returnList
        End Function

        ''' <summary>
        ''' School-wide variant of DaListaAlunosProfessor. It uses the same grouped join filtered
        ''' only by school, with no teacher, class, subject or Matricula situation filter. A student
        ''' enrolled in several classes of the school appears once, with the class, enrolment and
        ''' year of the first row for that student. The ORDER BY on student id does not fix which of
        ''' that student's rows comes first.
        ''' </summary>
        Public Function DaListaAlunosEscola(idEscola As Integer, Optional ByVal excluiNF As Boolean = False) As List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)

            Dim returnList As New List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)
            ' Pk_Turma is aliased pkTurma here because the class varies per row and is read back
            ' by that name.
            Dim q As SubSonic.SqlQuery = DALENSINOBASICO.DB.Select(
                                                        New SubSonic.Aggregate(DALENSINOBASICO.Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", SubSonic.AggregateFunction.GroupBy),
                                                        New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Fk_AlunoColumn, "IDAluno", SubSonic.AggregateFunction.GroupBy),
                                                        New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", SubSonic.AggregateFunction.GroupBy),
                                                        New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, "IDMatricula", SubSonic.AggregateFunction.GroupBy),
                                                        New SubSonic.Aggregate(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula", SubSonic.AggregateFunction.GroupBy),
                                                        New SubSonic.Aggregate(DALENSINOBASICO.Turma.Fk_AnoColumn, "IDAnoEscolar", SubSonic.AggregateFunction.GroupBy),
                                                        New SubSonic.Aggregate(DALENSINOBASICO.OfertaProfessor.Fk_ProfessorColumn, SubSonic.AggregateFunction.GroupBy),
                                                        New SubSonic.Aggregate(DALENSINOBASICO.OfertaProfessor.Fk_ProfessorColumn, SubSonic.AggregateFunction.GroupBy),
                                                        New SubSonic.Aggregate(DALENSINOBASICO.Turma.Pk_TurmaColumn, "pkTurma", SubSonic.AggregateFunction.GroupBy),
                                                        New SubSonic.Aggregate(DALENSINOBASICO.OfertaProfessor.Fk_ProfessorColumn, SubSonic.AggregateFunction.GroupBy),
                                                        New SubSonic.Aggregate(DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn, SubSonic.AggregateFunction.GroupBy),
                                                        New SubSonic.Aggregate(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, SubSonic.AggregateFunction.GroupBy)
                                                        ) _
                          .From(DALENSINOBASICO.OfertaProfessor.Schema) _
                          .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn) _
                          .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                          .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn) _
                          .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn) _
                          .InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn) _
                          .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                          .Where(DALENSINOBASICO.Turma.Columns.Fk_Escola).IsEqualTo(idEscola)
            ' Same optional exclusion of LinhaMatricula situation id 5 as in the teacher variant.
            If excluiNF Then q.And(DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5)

            q.OrderAsc(DALENSINOBASICO.Matricula.Columns.Fk_Aluno)


            Dim dt As DataTable = q.ExecuteDataSet.Tables(0)
            Dim aluno As Integer = 0
            ' Same batch loading of students and situations; the same missing-key precondition
            ' applies.
            Dim dictAlunos As Dictionary(Of Integer, DALIDENT.IdentAluno) = UtilService.DaIdentAlunos(dt.Distinct(Of Integer)("IDAluno"))
            Dim hashSituacao As Dictionary(Of Integer, DALMISI.SituacaoMatricula) = UtilService.HashSituacao(dt.Distinct(Of Integer)("IDSituacao"))
            Dim servicoUtil As New GLOBAL_.UtilService

            For Each curRow As DataRow In dt.Rows
                ' The previous-student check relies on the ORDER BY above, as in
                ' DaListaAlunosProfessor.
                If aluno = CInt(curRow("IDAluno")) Then Continue For
                ' Loaded per new student because students may belong to different classes, which
                ' costs one extra database read per student returned.
                Dim loadedTurma As New DALENSINOBASICO.Turma(curRow("pkTurma"))
                aluno = curRow("IDAluno")
                Dim curAluno As DALIDENT.IdentAluno = dictAlunos(aluno)
                Dim thisSituacao As DALMISI.SituacaoMatricula = hashSituacao(curRow("IDSituacao"))

                Dim idade As Integer = 0
                If IsDate(curAluno.Nascimento) Then
                    idade = servicoUtil.CalculaIdade(curAluno.Nascimento.Date, New Date(loadedTurma.AnoLectivo, 9, 1))
                End If
                returnList.Add(New BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor(
                               DataRows.Try(curRow, "NumeroOrdem", 0),
                               aluno,
                               curAluno.Nome,
                               idade,
                               thisSituacao.Abreviatura,
                               curAluno.NumeroProcesso,
                               DataRows.Try(curRow, "IDMatricula", 0),
                               DataRows.Try(curRow, "IDLinhaMatricula", 0),
                               DataRows.Try(curRow, "pkTurma", 0),
                               DataRows.Try(curRow, "IDAnoEscolar", 0),
                               0,
                               thisSituacao.Pk_SituacaoMatricula, 0
                               ))
            Next
            Return returnList
        End Function


        ''' <summary>
        ''' Builds the decision DTO from one process. Each nullable need flag becomes False when
        ''' empty, the reasons text becomes an empty string, and the confirmation date is blanked
        ''' when it is missing or equals the 1900 placeholder.
        ''' </summary>
        Public Function DaDtoDecisaoEnsinoEspecial(idProcesso As Integer) As DALDTOs.DtoDecisaoEnsinoEspecial

            Dim processo As New DALENSINOBASICO.ProcessoNEE(idProcesso)
            Dim TemNecessidadesVisao As Boolean = If(processo.TemNecessidadesVisaoHasValue, processo.TemNecessidadesVisao, False)
            Dim TemNecessidadesAudicao As Boolean = If(processo.TemNecessidadesAudicaoHasValue, processo.TemNecessidadesAudicao, False)
            Dim TemNecessidadesMotora As Boolean = If(processo.TemNecessidadesMotoraHasValue, processo.TemNecessidadesMotora, False)
            Dim TemNecessidadesCognitiva As Boolean = If(processo.TemNecessidadesCognitivaHasValue, processo.TemNecessidadesCognitiva, False)
            Dim TemNecessidadesEmocionalPersonalidade As Boolean = If(processo.TemNecessidadesEmocionalPersonalidadeHasValue, processo.TemNecessidadesEmocionalPersonalidade, False)
            Dim TemNecessidadesSaude As Boolean = If(processo.TemNecessidadesSaudeHasValue, processo.TemNecessidadesSaude, False)
            Dim TemNecessidadesComunicacional As Boolean = If(processo.TemNecessidadesComunicacionalHasValue, processo.TemNecessidadesComunicacional, False)
            Dim NecessidadeConfirmada As Boolean = If(processo.NecessidadeConfirmadaHasValue, processo.NecessidadeConfirmada, False)
            Dim RazoesNecessidade As String = utils.TryGetValue(processo.RazoesNecessidade, "")
            Dim DataNecessidadeConfirmada As String


            ' A stored date is turned into text by ToShortDateString, which follows the current
            ' culture, then reparsed by CDateMinha, and that result's ToString is compared with
            ' the literal 01-01-1900. Only an exact text match blanks it. Any other date is
            ' returned in the culture's short date form, not the zero-padded format used elsewhere
            ' in the class.
            If processo.DataNecessidadeConfirmadaHasValue Then
                If GLOBAL_.UtilService.CDateMinha(processo.DataNecessidadeConfirmada.ToShortDateString()).ToString = "01-01-1900" Then
                    DataNecessidadeConfirmada = ""

                Else
                    DataNecessidadeConfirmada = processo.DataNecessidadeConfirmada.ToShortDateString().ToString
                End If

            Else
                DataNecessidadeConfirmada = ""
            End If


            Dim returnDtoDecisaoEnsinoEspecial As New DALDTOs.DtoDecisaoEnsinoEspecial(TemNecessidadesVisao,
                                                                                          TemNecessidadesAudicao,
                                                                                          TemNecessidadesMotora,
                                                                                          TemNecessidadesCognitiva,
                                                                                          TemNecessidadesEmocionalPersonalidade,
                                                                                          TemNecessidadesSaude,
                                                                                          TemNecessidadesComunicacional,
                                                                                          NecessidadeConfirmada,
                                                                                          RazoesNecessidade,
                                                                                          DataNecessidadeConfirmada
                                                                                          )
            Return returnDtoDecisaoEnsinoEspecial

        End Function

        ''' <summary>
        ''' True when idProfessor is the teacher recorded on the process as having made the
        ''' proposal.
        ''' </summary>
        Public Function ProfessorProposta(idProfessor As Integer, idProcessoNEE As Integer) As Boolean

            Dim processo As New DALENSINOBASICO.ProcessoNEE(idProcessoNEE)
            Return processo.Fk_ProfessorProposta = idProfessor

        End Function


        ''' <summary>
        ''' Assembles the PEI DTO from one process. Each date is kept only when present and its year
        ''' is later than 1900, so both null and the 1900 placeholder become empty strings. A
        ''' DataHomologacao in year 1900 gives an empty textoDataHomologacao, while a later one
        ''' gives its To_ddmmyyyy_ZeroPadded text.
        ''' </summary>
        Public Function DaDtoPEIEnsinoEspecial(idProcesso As Integer) As DALDTOs.DtoPEINEE

            Dim processo As New DALENSINOBASICO.ProcessoNEE(idProcesso)


            Dim MedidasAdoptar As String = utils.TryGetValue(processo.MedidasAdoptar, "")
            Dim TemConcordanciaEE As Boolean = If(processo.TemConcordanciaEEHasValue, processo.TemConcordanciaEE, False)
            Dim MedidasAdoptarElaboradoPor As String = utils.TryGetValue(processo.MedidasAdoptarElaboradoPor, "")
            ' CondenadorId and NecessidadeConfirmada fall back to 0 and False through TryGetValue,
            ' not through a HasValue check.
            Dim idCondenador As Integer = utils.TryGetValue(processo.CondenadorId, 0)
            Dim NecessidadeConfirmada As Boolean = utils.TryGetValue(processo.NecessidadeConfirmada, False)
            Dim DataNecessidadeConfirmada As String
            DataNecessidadeConfirmada = If(processo.DataNecessidadeConfirmadaHasValue AndAlso processo.DataNecessidadeConfirmada.Year > 1900, processo.DataNecessidadeConfirmada.To_ddmmyyyy_ZeroPadded(), "")
            Dim DataRelatorioMedidasAdoptar As String
            DataRelatorioMedidasAdoptar = If(processo.DataRelatorioMedidasAdoptarHasValue AndAlso processo.DataRelatorioMedidasAdoptar.Year > 1900, processo.DataRelatorioMedidasAdoptar.To_ddmmyyyy_ZeroPadded(), "")
            Dim DataConcordanciaEE As String
            DataConcordanciaEE = If(processo.DataConcordanciaEEHasValue AndAlso processo.DataConcordanciaEE.Year > 1900, processo.DataConcordanciaEE.To_ddmmyyyy_ZeroPadded(), "")
            Dim textoDataHomologacao As String
            textoDataHomologacao = If(processo.DataHomologacaoHasValue AndAlso processo.DataHomologacao.Year > 1900, processo.DataHomologacao.To_ddmmyyyy_ZeroPadded(), "")

            ' Argument order follows the constructor, not the order of the reads above: the report
            ' date comes before its author, and the confirmation date before its flag.
            Dim pNEEDto As New DALDTOs.DtoPEINEE(MedidasAdoptar,
                                              DataRelatorioMedidasAdoptar,
                                              MedidasAdoptarElaboradoPor,
                                              TemConcordanciaEE,
                                              DataConcordanciaEE,
                                              textoDataHomologacao,
                                              idCondenador,
                                              DataNecessidadeConfirmada,
                                              NecessidadeConfirmada
                                              )

            Return pNEEDto

        End Function

        ''' <summary>
        ''' Reads TemConcordanciaEE with a False fallback, matching how DaDtoPEIEnsinoEspecial
        ''' treats an empty value.
        ''' </summary>
        Public Function temConcordanciaDoEncarregadoDeEducacao(idProcesso As Integer) As Boolean
            Dim processo As New DALENSINOBASICO.ProcessoNEE(idProcesso)
            Return utils.TryGetValue(processo.TemConcordanciaEE, False)
        End Function

        ''' <summary>
        ''' Lists every teacher who appears in at least one OfertaProfessor row, across all years
        ''' and schools. The whole table's teacher column is read, reduced to distinct ids in
        ''' memory, and resolved with one IN query.
        ''' </summary>
        Public Function CarregaListaDtoProfessoreParaCoordenadorNEE() As List(Of DALDTOs.DtoProfessoreParaCoordenadorNEE)

            Dim toreturnRetorno As New List(Of DALDTOs.DtoProfessoreParaCoordenadorNEE)

            Dim dt As DataTable = DALENSINOBASICO.DB.Select(
                                       DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor
                                       ) _
                                  .From(DALENSINOBASICO.OfertaProfessor.Schema) _
                                  .ExecuteDataSet.Tables(0)


            ' A teacher with many offerings appears once; ids 3, 3, 8 become 3, 8.
            Dim lstPkProfessor As List(Of Integer) = dt.Distinct(Of Integer)(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor)

            Dim lstProfessor As List(Of DALIDENT.Professor) =
                DALIDENT.DB.Select() _
                .From(DALIDENT.Professor.Schema) _
                .Where(DALIDENT.Professor.Columns.Pk_Professor).In(lstPkProfessor) _
                .ExecuteAsCollection(Of DALIDENT.ProfessorCollection)().GetList()


            ' Iterates the loaded Professor records rather than the id list, so an id with no
            ' Professor record is absent from the result. Result order follows that query.
            For Each Professor As DALIDENT.Professor In lstProfessor
                Dim pkProfessor As Integer = Professor.Pk_Professor
                toreturnRetorno.Add(New DALDTOs.DtoProfessoreParaCoordenadorNEE(pkProfessor, Professor.Nome))
            Next


            Return toreturnRetorno

        End Function

    End Class

End Namespace
