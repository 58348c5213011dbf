' Reads support-class data from the basic-education database: the students a teacher has in a
' discipline, the open support sheets of a support teacher, a student's individual support
' absences, and the difficulties of a support sheet. Each query is built with SubSonic. Some are
' run directly, and others are turned into SQL text, extended with hand-written joins or WHERE
' clauses, and run through SQL.Q with named parameters. Result rows are mapped into DTOs. Names of
' students, disciplines, schools and school years are resolved through dictionaries that
' UtilService fills in one call from the distinct IDs found in the result. The methods do not call
' one another, so each can be changed on its own.
Option Infer On

Imports SisoDb.Linq
Imports i9.Services
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports InovarDal.Utils
Imports TalroZo.TecladoService
Imports InovarDal.DTO
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs.Avaliacoes
Imports Newtonsoft.Json.Schema
Imports InovarDal
Imports System.Diagnostics.Eventing.Reader
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico
Partial Public Class ApoiosService

#Region "PROXIES - PASTA APOIOS"

    ''' <summary>
    ''' Returns one DTO per student enrolled in the given class on shift offers that the teacher
    ''' gives in the discipline. If a student has several enrolments, only the most recent by
    ''' DataMatricula is kept. An empty pksOfertaTurno means every shift offer of that teacher and
    ''' discipline.
    ''' </summary>
    Public Function DaListaAlunosProfessor(pkProfessor As Integer, pksTurma As Integer, pkDisciplina As Integer, pksOfertaTurno As Integer(), anoLectivo As Integer, Optional excluiNF As Boolean = False) As List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)
        Dim resultado As New List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)

        ' Every column is grouped, so the GROUP BY removes duplicate combinations. The joins run
        ' from the teacher's offer to its shift offer, then to the curricular offer and its class,
        ' then to the enrolment lines and enrolments on that shift, and finally to the curricular
        ' matrix that holds the discipline.
        Dim q = (DALENSINOBASICO.DB.Select(New SubSonic.Aggregate(Matricula.DataMatriculaColumn, "DataMatricula", SubSonic.AggregateFunction.GroupBy),
                                          New SubSonic.Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", SubSonic.AggregateFunction.GroupBy),
                                          New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", SubSonic.AggregateFunction.GroupBy),
                                          New SubSonic.Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", SubSonic.AggregateFunction.GroupBy),
                                          New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", SubSonic.AggregateFunction.GroupBy),
                                          New SubSonic.Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula", SubSonic.AggregateFunction.GroupBy),
                                          New SubSonic.Aggregate(Turma.Fk_AnoColumn, "IDAnoEscolar", SubSonic.AggregateFunction.GroupBy),
                                          New SubSonic.Aggregate(Turma.Pk_TurmaColumn, "Pk_Turma", SubSonic.AggregateFunction.GroupBy),
                                          New SubSonic.Aggregate(OfertaProfessor.Fk_ProfessorColumn, SubSonic.AggregateFunction.GroupBy),
                                          New SubSonic.Aggregate(Turma.Pk_TurmaColumn, SubSonic.AggregateFunction.GroupBy),
                                          New SubSonic.Aggregate(MatrizCurricular.Fk_DisciplinaColumn, SubSonic.AggregateFunction.GroupBy),
                                          New SubSonic.Aggregate(MatrizCurricular.Pk_MatrizCurricularColumn, SubSonic.AggregateFunction.GroupBy),
                                          New SubSonic.Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, SubSonic.AggregateFunction.GroupBy)
                                          )).From(OfertaProfessor.Schema).
            InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn).
            InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
            InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
            InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
            InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
            InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn)

        ' Enrolments whose situation id is 5 are always dropped. pksTurma is a single value here,
        ' so the In clause matches one class.
        q.Where(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
          .And(Turma.Columns.Pk_Turma).In(pksTurma) _
          .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
          .And(Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(5)

        ' With excluiNF, the per-line enrolment situation must also differ from 5, in addition to
        ' the enrolment-level check above.
        If excluiNF Then
            q.And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5)
        End If

        ' Count runs on the array, so pksOfertaTurno must not be Nothing; an empty array skips the
        ' shift filter.
        If pksOfertaTurno.Count > 0 Then
            q.And(OfertaTurno.Columns.Pk_OfertaTurno).In(pksOfertaTurno)
        End If

        ' The descending date order matters: the loop keeps the first row of each student, so the
        ' newest enrolment wins.
        q.OrderDesc(Matricula.Columns.DataMatricula)
        Dim dt = q.ExecuteDataSet().Tables(0)

        ' Both lookups are filled once from the distinct IDs in the result. The loop indexes them
        ' directly, so every IDAluno and IDSituacao returned must have an entry, or a
        ' KeyNotFoundException is thrown.
        Dim hashAlunos As Dictionary(Of Integer, DALIDENT.IdentAluno) = UtilService.DaIdentAlunos(dt.Distinct(Of Integer)("IDAluno"))
        Dim hashSituacao As Dictionary(Of Integer, DALMISI.SituacaoMatricula) = UtilService.HashSituacao(dt.Distinct(Of Integer)("IDSituacao"))
        Dim utilServices As New GLOBAL_.UtilService
        Dim processedAlunosID As New List(Of Integer)

        For Each row As DataRow In dt.Rows
            Dim idAluno As Integer = row.Try("IDAluno", 0)

            ' A student can appear in several rows, one per enrolment, enrolment line or shift
            ' offer. Only the first row seen is turned into a DTO.
            If processedAlunosID.Contains(idAluno) Then Continue For

            Dim aluno = hashAlunos(idAluno)
            Dim situacao As DALMISI.SituacaoMatricula = hashSituacao(row.Try("IDSituacao", 0))

            'CALCULAR A IDADE
            Dim idadeAluno As Integer = 0

            If IsDate(aluno.Nascimento) Then
                ' Age is counted at 1 September of the school year. For anoLectivo 2023 the
                ' reference text is "01-09-2023". A student without a valid birth date keeps age
                ' 0.
                idadeAluno = utilServices.CalculaIdade(aluno.Nascimento.Date, utilServices.CDateMinha("01-09-" & anoLectivo))
            End If

            ' The argument before the situation id is always passed as 0 here.
            resultado.Add(New BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor(row.Try("NumeroOrdem", 0),
                                                                       row.Try("IDAluno", 0),
                                                                       aluno.Nome,
                                                                       idadeAluno,
                                                                       situacao.Abreviatura,
                                                                       aluno.NumeroProcesso,
                                                                       row.Try("IDMatricula", 0),
                                                                       row.Try("IDLinhaMatricula", 0),
                                                                       row.Try("Pk_Turma", 0),
                                                                       row.Try("IDAnoEscolar", 0),
                                                                       0,
                                                                       situacao.Pk_SituacaoMatricula))

            processedAlunosID.Add(idAluno)
        Next

        Return resultado
    End Function

    ''' <summary>
    ''' Returns the earliest PropostoEm date among the lines of one support sheet, without its time
    ''' part.
    ''' </summary>
    Public Function dataDataDaPrimeiraDoficuldadeApoio(ByVal idFichaApoio As Integer) As Date
        ' MIN is an aggregate without GROUP BY, so the table always has exactly one row. A sheet
        ' with no lines yields NULL there, and 1900-01-01 is returned.
        Dim tabela = DB.Select(New SubSonic.Aggregate(LinhasApoio.Columns.PropostoEm, "minData", SubSonic.AggregateFunction.Min)) _
                    .From(LinhasApoio.Schema) _
                    .Where(LinhasApoio.Columns.Fk_FichaApoio).IsEqualTo(idFichaApoio) _
                    .ExecuteDataSet().Tables(0)

        Return tabela.Rows(0).Try("minData", New Date(1900, 1, 1)).Date
    End Function

    ''' <summary>
    ''' An id of 0 returns False without querying. Otherwise the method counts the support lines
    ''' that point to the difficulty, and any count above zero means it is in use.
    ''' </summary>
    Public Function DificuldadeTemProcessoAssociados(ByVal idDificuldade As Integer) As Boolean
        If idDificuldade = 0 Then Return False

        Dim result = (DB.Select(SubsonicExtensions.Count(LinhasApoio.Pk_LinhasApoioColumn, "")) _
                     .From(LinhasApoio.Schema) _
                     .Where(LinhasApoio.Columns.Fk_Dificuldade).IsEqualTo(idDificuldade) _
                     .ExecuteScalar(Of Integer)()) > 0

        Return result
    End Function

    ''' <summary> Listar os alunos em apoio com uma ficha aberta, a frequentar alguma disciplina de apoio de um determinado professor </summary>
    Public Function DaListaAulasApoio(idProfessor As Integer, anoLectivo As Integer) As List(Of BriteRix.DALDTOs.DTOAlunoEmApoio)
        Dim resultado As New List(Of BriteRix.DALDTOs.DTOAlunoEmApoio)()

        ' SubSonic builds only the SELECT, FROM and the simple joins, and the result is taken as
        ' SQL text. This lets a two-condition join and a parameterised WHERE be appended below.
        ' "Distinct" is placed before the first column, so the whole select is DISTINCT.
        Dim selectPart = DB.Select(
              "Distinct " & Turma.Columns.Fk_Ano & " AS IDAno",
              Turma.Columns.Designacao & " AS Turma",
              Matricula.Fk_AlunoColumn.QualifiedName & " AS IDAluno",
              Turma.AnoLectivoColumn.QualifiedName,
              Turma.Columns.Fk_Escola & " AS IDEscola",
              Turma.Columns.Pk_Turma & " AS IDTurma",
              Matricula.Columns.NumeroOrdemTurma & " AS NumeroOrdem",
              FichaApoio.Columns.Fk_TipoApoio & " AS Fk_TipoApoio ",
              FichaApoio.Columns.Pk_FichaApoio & " AS Pk_FichaApoio ",
              FichaApoio.Fk_DisciplinaColumn.QualifiedName & " AS Fk_Disciplina ",
              FichaApoio.Columns.Fk_ProfessorApoio & " AS Fk_Professor ",
              FichaApoio.Columns.Grupo & " AS Grupo ",
              FichaApoio.Columns.TerminadoEm,
              FichaApoio.Columns.AprovadoExecutivo & " AS Frequenta",
              FichaApoio.Columns.IniciadoEm
        ).From(FichaApoio.Schema).
            InnerJoin(Matricula.Fk_AlunoColumn, FichaApoio.Fk_AlunoColumn).
            InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
            InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
            InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
            InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
            BuildSqlStatement()

        ' The matrix join requires both the curricular offer's matrix and the sheet's discipline
        ' to match. Only rows where the student takes the sheet's discipline in that class remain.
        ' The trailing spaces keep the appended fragments apart.
        selectPart &=
            "INNER JOIN " & DALENSINOBASICO.Tables.MatrizCurricular & "  ON " &
            OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " AND " &
            FichaApoio.Fk_DisciplinaColumn.QualifiedName & " = " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " "

        ' The rows kept are the support teacher's sheets in the given school year (checked on both
        ' the class and the sheet), in the "em apoio" state, with enrolment situation id other
        ' than 7.
        selectPart &=
            "Where (" & FichaApoio.Fk_ProfessorApoioColumn.QualifiedName & " = @idProfessor) " &
            "And (" & Turma.AnoLectivoColumn.QualifiedName & " = @anoLectivo ) " &
            "And (" & FichaApoio.AnoLectivoColumn.QualifiedName & " = @anoLectivo) " &
            "And (" & FichaApoio.EstadoFichaColumn.QualifiedName & " = @estado) AND (" & Matricula.Fk_SituacaoDaMatriculaColumn.QualifiedName & " <> 7) "

        ' @anoLectivo appears twice in the text but is bound once. The state is passed lowercased,
        ' as "em apoio".
        Dim dt = SQL.Q(BdItem.LocalEnsinoBasico, selectPart, SQL.Parameter("idProfessor", idProfessor), SQL.Parameter("anoLectivo", anoLectivo), SQL.Parameter("estado", "Em Apoio".ToLower()))
        Dim uniqueIDAlunos As List(Of Integer) = dt.Distinct(Of Integer)("IDAluno")
        Dim hashAlunos As Dictionary(Of Integer, DALIDENT.IdentAluno) = UtilService.DaIdentAlunos(uniqueIDAlunos)
        Dim hashDisciplina As Dictionary(Of Integer, String) = UtilService.HashNomesDisciplinas(dt.Distinct(Of Integer)("Fk_Disciplina"))
        Dim hashEscola As Dictionary(Of Integer, DALIDENT.EscolasAgrupamento) = UtilService.HashEscolaAgrupamento(dt.Distinct(Of Integer)("IDEscola"))
        Dim hashAnos As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar) = UtilService.HashNomeAnoEscolar(dt.Distinct(Of Integer)("IDAno"))

        ' Unlike DaListaAlunosProfessor, lookups missing from the dictionaries fall back to empty
        ' names and 0 instead of throwing.
        For Each linha As DataRow In dt.Rows
            Dim IDAluno = linha.Try("IDAluno", 0)
            Dim IDAno = linha.Try("IDAno", 0)
            Dim IDEscola = linha.Try("IDEscola", 0)
            Dim IDDisciplina = linha.Try("Fk_Disciplina", 0)
            Dim idTurma = linha.Try("IDTurma", 0)
            Dim nomeTurma = linha.Try("Turma", "")
            Dim nomeAno = ""
            Dim nomeEscola = ""
            Dim nomeDisciplina = hashDisciplina.Try(IDDisciplina, "")
            Dim numProceso = 0
            Dim NomeAluno = ""

            If hashAlunos.ContainsKey(IDAluno) Then
                Dim ToAdd = hashAlunos(IDAluno)
                numProceso = ToAdd.NumeroProcesso
                NomeAluno = ToAdd.Nome
            End If

            If hashAnos.ContainsKey(IDAno) Then nomeAno = hashAnos(IDAno).NomeAbreviadoParaTurma
            If hashEscola.ContainsKey(IDEscola) Then nomeEscola = hashEscola(IDEscola).NomeEscola

            ' The class label is the year's short name, a space and the class designation. For
            ' example, a year named "X" and class "B" give "X B". A missing year gives " B". The
            ' two fixed zeros are passed as is.
            resultado.Add(New BriteRix.DALDTOs.DTOAlunoEmApoio(
                        linha.Try("Pk_FichaApoio", 0),
                        numProceso,
                        IDAluno,
                        NomeAluno,
                        linha.Try("Fk_Professor", 0),
                        IDDisciplina,
                        nomeDisciplina,
                        linha.Try(Of String)("Grupo", ""),
                        linha.Try(Of Boolean)("Frequenta", False),
                        nomeEscola,
                        idTurma,
                        nomeAno & " " & nomeTurma,
                        0,
                        0,
                        linha.Try(Of Date?)(FichaApoio.Columns.IniciadoEm, Nothing),
                        linha.Try("NumeroOrdem", 0),
                        linha.Try("Fk_TipoApoio", 0),
                        linha.Try(Of Date?)(FichaApoio.Columns.TerminadoEm, Nothing)
                        )
                    )
        Next

        ' Removes duplicates by the DTO's PK_Aluno_Em_Apoio and keeps the first item of each
        ' group. LINQ grouping keeps groups in order of first appearance, so the result follows
        ' the query's row order.
        Return (From lista In resultado Group By PK_Aluno_Em_Apoio = lista.PK_Aluno_Em_Apoio Into Group Select Group.First).ToList()

    End Function

    ''' <summary>
    ''' Lists a student's individual support absences in one discipline whose DataFalta lies between
    ''' the two dates, both included. Only the date part of each bound is sent.
    ''' </summary>
    Public Function DaListaFaltasApoioPorIDAlunoIDDisciplina(pkAluno As Integer, pkDisciplina As Integer, DataInicio As Date, DataFim As Date) As List(Of DALDTOs.DTOMarcacaoFaltasAluno)
        Dim resultado As New List(Of DALDTOs.DTOMarcacaoFaltasAluno)
        Dim UtilServ As New GLOBAL_.UtilService

        Dim agg = DB.Select(DALENSINOBASICO.SumarioFaltaApoioIndividual.HoraInicioColumn.QualifiedName & " HoraInicio",
                                   DALENSINOBASICO.SumarioFaltaApoioIndividual.HoraTermoColumn.QualifiedName & " HoraTermo",
                                   SumarioFaltaApoioIndividual.Columns.Pk_SumarioFaltaApoioIndividual & " AS Pk_SumarioFaltaApoioIndividual",
                                   SumarioFaltaApoioIndividual.Columns.Fk_TipoFalta & " AS Fk_TipoFalta",
                                   SumarioFaltaApoioIndividual.Columns.Fk_Aluno & " AS Fk_Aluno",
                                   SumarioFaltaApoioIndividual.Columns.DataFalta & " AS DataFalta",
                                   Disciplina.Columns.NomeExtenso & " AS NomeExtenso").From(SumarioFaltaApoioIndividual.Schema).
                                   InnerJoin(SumarioApoioIndividual.Pk_SumarioApoioIndividualColumn, SumarioFaltaApoioIndividual.Fk_SumarioApoioColumn).
                                   InnerJoin(Disciplina.Pk_DisciplinaColumn, SumarioFaltaApoioIndividual.Fk_DisciplinaColumn).BuildSqlStatement()


        ' CONVERT style 105 is the dd-mm-yyyy form. The discipline column is qualified with its
        ' table name, while DataFalta and Fk_Aluno are left unqualified.
        agg += "WHERE (" & SumarioFaltaApoioIndividual.Columns.DataFalta & " BETWEEN CONVERT(DATETIME,@DataInicio,105) AND CONVERT(DATETIME,@DataFim,105)) " &
                       "AND (" & SumarioFaltaApoioIndividual.Columns.Fk_Aluno & " = @pkAluno) " &
                       "AND (" & DALENSINOBASICO.Tables.SumarioFaltaApoioIndividual & "." & SumarioFaltaApoioIndividual.Columns.Fk_Disciplina & " = @pkDisciplina) "


        ' This runs on the basic-education provider connection, with the four values bound as
        ' named parameters rather than written into the text.
        Dim linhas = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, agg, SQL.Parameter("DataInicio", DataInicio.Date), _
                           SQL.Parameter("DataFim", DataFim.Date), _
                           SQL.Parameter("pkAluno", pkAluno), _
                           SQL.Parameter("pkDisciplina", pkDisciplina))


        For Each x As DataRow In linhas.Rows


                ' Empty start and end times become "Sem inicio" and "Sem termo". A missing date
                ' becomes 1900-01-01. The discipline id comes from the argument, since the WHERE
                ' clause makes every row match it. The remaining fixed zeros are passed as is.
                resultado.Add(New DALDTOs.DTOMarcacaoFaltasAluno(
                                                    x.Try(SumarioFaltaApoioIndividual.Columns.Pk_SumarioFaltaApoioIndividual, 0),
                                                    0,
                                                    x.Try(SumarioFaltaApoioIndividual.Columns.Fk_TipoFalta, 0),
                                                    pkDisciplina,
                                                    x.Try(Of String)(Disciplina.Columns.NomeExtenso, ""),
                                                    If(x.Try(Of String)("HoraInicio", "") = "", "Sem inicio", x.Try(Of String)("HoraInicio", "")),
                                                    If(x.Try(Of String)("HoraTermo", "") = "", "Sem termo", x.Try(Of String)("HoraTermo", "")),
                                                    x.Try(Of Date)(SumarioFaltaApoioIndividual.Columns.DataFalta, New Date(1900, 1, 1)).Date,
                                                    0))

        Next

        Return resultado
    End Function

    ''' <summary>
    ''' Marked obsolete with the error flag, so any call fails to compile. The body is empty.
    ''' </summary>
    <Obsolete("Usar a função ""ApagaFaltaApoio""", True)>
    Public Sub ApagaFaltasAulaApoio(IDFaltaAulaApoio As Integer)

    End Sub

    ''' <summary>
    ''' Also an obsolete stub with the error flag. Callers must switch to the named replacement.
    ''' </summary>
    <Obsolete("Usar a função ""GravaMarcacaoFaltas""", True)>
    Public Sub GravaMarcacaoFaltasApoios(dFaltas As Dictionary(Of Integer, Integer))

    End Sub

    ''' <summary>
    ''' Groups the difficulties recorded on one support sheet by category id. Each tuple holds the
    ''' category description, the difficulty description and the support line's observations. A
    ''' sheet with no lines gives an empty dictionary. There is no ORDER BY, so each list keeps the
    ''' order the database returns.
    ''' </summary>
    Public Function GetDificuldadesAgrupadasPelaCategoria(idFichaDeApoio As Integer) As Dictionary(Of Integer, List(Of Tuple(Of String, String, String)))
        Dim resultado As New Dictionary(Of Integer, List(Of Tuple(Of String, String, String)))


        Dim dt = DB.Select(CategoriasDificuldade.Columns.Pk_CategoriaDificuldade,
                           LinhasApoio.Columns.Observacoes,
                           CategoriasDificuldade.DescricaoColumn.QualifiedName & " as categoria ",
                           Dificuldade.DescricaoColumn.QualifiedName & " as dificuldade ") _
                           .From(CategoriasDificuldade.Schema) _
                           .InnerJoin(Dificuldade.Fk_CategoriaDificuldadeColumn, CategoriasDificuldade.Pk_CategoriaDificuldadeColumn) _
                           .InnerJoin(LinhasApoio.Fk_DificuldadeColumn, Dificuldade.Pk_DificuldadeColumn) _
                           .InnerJoin(FichaApoio.Pk_FichaApoioColumn, LinhasApoio.Fk_FichaApoioColumn) _
                           .Where(FichaApoio.Columns.Pk_FichaApoio).IsEqualTo(idFichaDeApoio) _
                           .ExecuteDataSet().Tables(0)

        For Each linha As DataRow In dt.Rows
            Dim IDCategoriaDificuldade = linha.Try(CategoriasDificuldade.Columns.Pk_CategoriaDificuldade, 0)
            Dim nomeCategoria = linha.Try(Of String)("categoria", "")
            Dim nomeDificuldade = linha.Try(Of String)("dificuldade", "")
            Dim observacoes = linha.Try(Of String)(LinhasApoio.Columns.Observacoes, "")

            ' The first row of a category creates its list. Later rows of the same category are
            ' appended to it.
            If Not resultado.ContainsKey(IDCategoriaDificuldade) Then
                Dim tuplos As New List(Of Tuple(Of String, String, String))
                tuplos.Add(Tuple.Create(nomeCategoria, nomeDificuldade, observacoes))
                resultado(IDCategoriaDificuldade) = tuplos
            Else
                resultado(IDCategoriaDificuldade).Add(Tuple.Create(nomeCategoria, nomeDificuldade, observacoes))
            End If

        Next

        Return resultado
    End Function

    ''' <summary>
    ''' Returns the support sheets of a student in one school year, reduced to teacher, discipline,
    ''' group and start and end dates. DISTINCT merges sheets that agree on all five values.
    ''' </summary>
    Friend Shared Function GetFichasApoioAluno(alunoId As Integer, anoLectivo As Integer) As List(Of DALDTOs.DTOApoioSimples)
        Return DB.Select("Distinct " & FichaApoio.Columns.Fk_ProfessorApoio,
                         FichaApoio.Columns.Fk_Disciplina,
                         FichaApoio.Columns.Grupo,
                         FichaApoio.Columns.IniciadoEm,
                         FichaApoio.Columns.TerminadoEm) _
                        .From(FichaApoio.Schema) _
                        .Where(FichaApoio.Columns.Fk_Aluno).IsEqualTo(alunoId) _
                        .And(FichaApoio.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                        .ExecuteTypedList(Of DALDTOs.DTOApoioSimples)()

    End Function

#End Region

End Class
End Namespace
