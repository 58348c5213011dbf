Imports TalroZo.Importacao.MatriculaElectronica.DTO
Imports TalroZo.GLOBAL_
Imports InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports BriteRix
Imports System.Xml
Imports InovarDal.DALIDENT
Imports System.Linq.Enumerable

Namespace Importacao.MatriculaElectronica

Public Class MatriculaProfissionalV2
    Inherits MatriculasBaseV2
    Implements IMatriculasElectronicas

    Public Property Dados As DataTable Implements IMatriculasElectronicas.Dados
        Get
            Return _dados
        End Get
        Set(ByVal value As DataTable)
            _dados = value
        End Set
    End Property

    Public Property lunknownStudents As List(Of String) Implements IMatriculasElectronicas.lunknownStudents
        Get
            Return unknownStudents
        End Get
        Set(ByVal value As List(Of String))
            unknownStudents = value
        End Set
    End Property

    Public Property lupdatedIdentities As List(Of Integer) Implements IMatriculasElectronicas.lupdatedIdentities
        Get
            Return updatedIdentities
        End Get
        Set(ByVal value As List(Of Integer))
            updatedIdentities = value
        End Set
    End Property

    Sub New(ByVal doc As XmlElement, ByVal lIdMatricEletronicas As Dictionary(Of String, DadosMatriculaImportar), ByVal _xls As DataSet, ByVal anoletivo As Integer, ByVal pkAnoLetivo As Integer, ByVal _user As String, ByVal _ip As String, ByVal _escolaID As Integer, ByVal _ano As Integer, ByVal _userId As Integer)
        MyBase.New(doc, lIdMatricEletronicas, _xls, anoletivo, pkAnoLetivo, _user, _ip, _escolaID, _ano, _userId)
    End Sub

    ''' <summary>
    ''' Looks up one student and that student's enrolment. The condition text is appended directly
    ''' after the generated SELECT ... FROM, so callers must pass a complete WHERE clause. If no row
    ''' matches, PK_Aluno stays 0 and every enrolment field keeps its default value.
    ''' </summary>
    Public Function DaDadosAlunoParaImportacaoMatriculasElectronicas(ByVal condicao As String, ByVal anoLectivo As Integer, ByVal anoCurricular123 As Boolean) As Aluno Implements IMatriculasElectronicas.DaDadosAlunoParaImportacaoMatriculasElectronicas
        Dim util As New UtilService
        Dim dadosAluno As New Aluno

        Using dtAluno = SQL.Q(Ident, DB.Select(IdentAluno.Columns.NumeroProcesso & " Processo",
                                               IdentAluno.Columns.Pk_IdentAluno & " PK_Aluno",
                                               IdentAluno.Columns.Nome & " Nome").From(IdentAluno.Schema).BuildSqlStatement() + condicao, SQL.EmptyParam)
            ' Only the first matching row is read. Any further students that satisfy the same
            ' condition are ignored.
            If dtAluno.Rows.Count > 0 Then
                dadosAluno.Processo = util.TryGetValue(Of Integer)(dtAluno.Rows(0)("Processo"), 0)
                dadosAluno.PK_Aluno = util.TryGetValue(Of Integer)(dtAluno.Rows(0)("PK_Aluno"), 0)
                dadosAluno.Nome = util.TryGetValue(Of String)(dtAluno.Rows(0)("Nome"), "")
            End If
        End Using

        ' The enrolment lookup runs even when no student was found, in which case it receives
        ' PK_Aluno 0. School data is filled only when an enrolment comes back.
        Dim matricula = TalroZo.GLOBAL_.Profissional.ProfissionalMatriculaService.DaPKMatricula(dadosAluno.PK_Aluno, anoLectivo, anoCurricular123)
        If matricula IsNot Nothing Then
            Dim escola As New EscolasAgrupamento(matricula.Fk_Escola)
            dadosAluno.Turma = matricula.AnoTurma
            dadosAluno.Escola = escola.NomeEscola
            ' CInt raises an exception if the school code is not numeric text.
            dadosAluno.CodEscola = CInt(escola.CodigoEscola)
            dadosAluno.PK_Matricula = matricula.Pk_Matricula
        End If
        Return dadosAluno
    End Function

    ''' <summary>
    ''' Rebuilds _dados from the XML document, with one row per candidate school or existing
    ''' enrolment. It returns warnings and errors. Avisa is set to True when any processed student
    ''' has no process number.
    ''' </summary>
    Public Function Valida(ByVal refresh As Boolean, ByVal anoCurricular123 As Boolean) As Avisos Implements IMatriculasElectronicas.Valida
        Dim av As New Avisos
        ' With no document, the method returns at once with one error, and _dados keeps whatever
        ' it held before.
        If _doc Is Nothing Then
            Dim msg = "Ficheiro xml sem dados"
            av.Erros.Add(msg)
            av.Avisa = True
            Return av
        End If
        ' The table is emptied and committed so that each validation starts from zero rows.
        _dados.Clear() : _dados.AcceptChanges()

        Dim lcursos = DaCursosInovar()

        ' Only the first Matricula node is examined. If it holds a non-empty MatriculaT element,
        ' the list switches to that node's MatriculaT children. Otherwise the Matricula nodes
        ' themselves are processed.
        Dim nodes As XmlNodeList = _doc.SelectNodes("Matricula")
        For Each n As XmlNode In nodes
            Dim MatriculaT = n("MatriculaT")
            If MatriculaT IsNot Nothing AndAlso MatriculaT.HasChildNodes Then
                nodes = n.SelectNodes("MatriculaT")
            End If
            Exit For
        Next

        ' Each IdMatricula is handled once, and the first occurrence wins. An id is marked as seen
        ' before the lookup below, so a later duplicate is skipped even when the first one was
        ' unknown.
        Dim IdMAtriculas = New List(Of String)
        For Each node As XmlNode In nodes
            Dim idmatricula = node("IdMatricula").InnerText
            If IdMAtriculas.Contains(idmatricula) Then Continue For
            IdMAtriculas.Add(idmatricula)

            ' Nodes whose id is not a key of lIdMatricElecStr produce no row and no warning.
            If Not lIdMatricElecStr.ContainsKey(idmatricula) Then Continue For

            Dim m = lIdMatricElecStr(idmatricula)

            Dim alunoXml = node("Aluno")
            ' NumDoc and the name, sex and birth-date elements are read without a Nothing check.
            ' They are outside the Try below, so any exception here ends the whole validation.
            Dim NumDoc = Trim(alunoXml("NumDoc").InnerText)

            Dim inovarAluno = New Aluno

            Dim NumNif = If(alunoXml("NumNif") IsNot Nothing, Trim(alunoXml("NumNif").InnerText), "")
            ' A NIF of "0" is treated as absent, so the search falls back to the document number
            ' alone.
            If Trim(NumNif) = "0" Then NumNif = ""

            ' An empty condition means there was nothing to search by. In that case the student
            ' stays unfound and the name search below runs.
            Dim condicao = GetSQLPesquisaAlunoDocumentos(NumNif, NumDoc)
            If Not String.IsNullOrEmpty(condicao) Then
                inovarAluno = DaDadosAlunoParaImportacaoMatriculasElectronicas(condicao, AnoLetivo, anoCurricular123)
            End If

            Dim nome = Trim(alunoXml("NomeProprio").InnerText) & " " & Trim(alunoXml("Apelido").InnerText)
            ' The fallback matches the trimmed, upper-cased name together with sex and birth date.
            ' CONVERT style 105 reads the date as dd-mm-yyyy, so "15-03-2008" means 15 March 2008.
            If inovarAluno.PK_Aluno = 0 Then 'Se não encontrou pelo doc pesquisa pelo nome, data nasc e sexo
                condicao = "WHERE UPPER(LTRIM(RTRIM(" & IdentAluno.Columns.Nome & "))) LIKE '" & nome.ReplaceMany("%", "'", " ").ToUpper & "'" &
                                    " AND " & IdentAluno.Columns.Sexo & " = '" & alunoXml("Sexo").InnerText.Replace("'", "''") & "' AND " & IdentAluno.Columns.Nascimento & " = CONVERT(DATETIME, '" & alunoXml("DataNascimento").InnerText.Replace("'", "''") & "', 105)"

                inovarAluno = DaDadosAlunoParaImportacaoMatriculasElectronicas(condicao, AnoLetivo, anoCurricular123)
            End If

            ' In refresh mode, students who already have an enrolment are left out of the table
            ' entirely.
            If inovarAluno.PK_Matricula > 0 AndAlso refresh Then
                Continue For
            End If

            If Not av.Avisa AndAlso inovarAluno.Processo = 0 Then av.Avisa = True

            ' The portal course name is mapped to a course from lcursos. Item1 is the name and
            ' Item2 is the id written to the row.
            Dim inovarcurso = CorrespondenciasHelper.TryGetNomeCursoPortal_IdCursoInovar(m.NomeCurso, lcursos)

            Dim nomecurso = inovarcurso.Item1
            Dim idcurso = inovarcurso.Item2

            ' An already-enrolled student gets a single row. That row has preference 0, column 6
            ' set to True, the enrolment key, and column 11 set to False.
            If inovarAluno.PK_Matricula > 0 Then
                _dados.Rows.Add(New Object() {inovarAluno.Processo, NumDoc, nome, inovarAluno.Escola, inovarAluno.CodEscola,
                                              0, True, idmatricula, idcurso, nomecurso, inovarAluno.Turma, False, inovarAluno.PK_Matricula, inovarAluno.PK_Aluno, condicao})
            Else
                ' Without an enrolment, one row is added for each Escola node where the student
                ' was placed.
                Try
                    Dim escolas = node.SelectNodes("Escola")
                    For Each n As XmlNode In escolas
                        Dim pref = TalroZo.EnsinoBasico.UtilService.CInteger(n("Preferencia").InnerText)

                        'Colocado
                        If n.InnerXml.Contains("<Colocado>") Then
                            Dim newColocado As Boolean = MatriculasBaseBase.StringToBool(MatriculasBaseBase.TryGetInnerText(n("Colocado"), ""))
                            If Not newColocado Then Continue For
                        Else
                            Continue For
                        End If

                        ' When only one school is listed, it is treated as first preference,
                        ' whatever Preferencia says.
                        If escolas.Count = 1 Then pref = 1

                        Dim e = n("NomeEscola")
                        Dim c = n("CodEscola")

                        ' A missing name or code raises an exception that the Catch below turns
                        ' into an error. Rows already added for this student's earlier schools
                        ' stay in the table.
                        If e Is Nothing Then
                            Throw New Exception("O elemento NomeEscola não foi encontrado")
                        End If

                        If c Is Nothing Then
                            Throw New Exception("O elemento CodEscola não foi encontrado")
                        End If

                        ' Column 11 is True only for the first-preference school of a student who
                        ' was found. For example, preference 2, or PK_Aluno 0, gives False.
                        _dados.Rows.Add(New Object() {inovarAluno.Processo, NumDoc, nome, e.InnerText, c.InnerText, pref, False,
                            idmatricula, idcurso, nomecurso, inovarAluno.Turma, (pref = 1 AndAlso inovarAluno.PK_Aluno > 0),
                            0,
                            inovarAluno.PK_Aluno, condicao})

                    Next

                Catch ex As Exception
                    ' The error text is the student's name, a line break, and the exception
                    ' message.
                    av.Erros.Add("{0}{1}{2}".FormatWith(nome, vbNewLine, ex.Message))
                End Try

            End If

        Next
        ' The rows are committed so that later edits to the table can be told apart from the
        ' loaded state.
        _dados.AcceptChanges()

        Return av

    End Function

    ''' <summary>
    ''' Returns up to 2000 candidate students matching the WHERE clause. Each candidate's school and
    ''' class are taken from their enrolment history.
    ''' </summary>
    Public Function DaDadosAlunosPossiveis(ByVal condicao As String, ByVal anoLectivo As Integer) As List(Of Aluno) Implements IMatriculasElectronicas.DaDadosAlunosPossiveis
        Dim util As New UtilService

        Dim lAlunos = New List(Of Aluno)


        Dim dtAluno = SQL.Q(Ident, DB.Select("TOP 2000 " & IdentAluno.Columns.NumeroProcesso & " Processo",
                                           IdentAluno.Columns.Pk_IdentAluno & " PK_Aluno",
                                           IdentAluno.Columns.Nome & " Nome").From(IdentAluno.Schema).BuildSqlStatement() + condicao, SQL.EmptyParam)

        ' One query fetches the history for all candidates, joining enrolment, enrolment line,
        ' shift offer, curricular offer and class. This avoids one query per student.
        Dim dthistmatriculas = DAL.DB.Select(
            "Distinct " & DAL.Matricula.Columns.Fk_Aluno,
            DAL.Turma.Columns.Fk_Ano,
            DAL.Turma.Columns.Fk_EscolaAgrupamento & " Fk_Escola",
            DAL.Turma.Columns.Designacao,
            DAL.Matricula.Columns.Pk_Matricula & " Pk_Matricula",
            DAL.Turma.Columns.Pk_Turma & " Pk_Turma"
            ).From(DAL.Matricula.Schema).
                InnerJoin(DAL.LinhaMatricula.Fk_MatriculaColumn, DAL.Matricula.Pk_MatriculaColumn).
                InnerJoin(DAL.OfertaTurno.Pk_OfertaTurnoColumn, DAL.LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(DAL.Turma.Pk_TurmaColumn, DAL.OfertaCurricular.Fk_TurmaColumn).
                Where(DAL.Matricula.Columns.Fk_Aluno).In(DataTables.Distinct(dtAluno, "PK_Aluno")).ExecuteDataSet.Tables(0)

        ' The school and year lookups are built once, from the distinct ids in the history, and
        ' then indexed inside the loop.
        Dim hashescolas = EnsinoBasico.UtilService.HashEscolaAgrupamento(DataTables.Distinct(dthistmatriculas, "Fk_Escola"))
        Dim hashanos = EnsinoBasico.UtilService.HashNomeAnoEscolar(DataTables.Distinct(dthistmatriculas, "Fk_Ano"))

        For Each row As DataRow In dtAluno.Rows
            Dim novoAluno = New Aluno

            ' Filters the history rows in memory for this student.
            Dim histmatriculas = dthistmatriculas.Select("Fk_Aluno = " & CStr(DataRows.Try(row, "PK_Aluno", 0)))

            novoAluno.PK_Aluno = DataRows.Try(row, "PK_Aluno", 0)
            novoAluno.Processo = DataRows.Try(row, "Processo", 0)
            novoAluno.Nome = util.TryGetValue(Of String)(row("Nome"), "")

            ' Only the first history row returned is used. Students with no history keep empty
            ' school and class fields.
            If histmatriculas.Count > 0 Then
                Dim escola = hashescolas(DataRows.Try(histmatriculas(0), "Fk_Escola", 0))

                ' The word "ano" is removed from the short year name before the class designation
                ' is appended. For example, "10º ano" with designation "A" gives "10º - A".
                novoAluno.Turma = Trim(Replace(hashanos(DataRows.Try(histmatriculas(0), "Fk_Ano", 0)).NomeAbreviadoParaTurma, "ano", "")) _
                    & " - " & DataRows.Try(histmatriculas(0), "Designacao")

                novoAluno.Escola = escola.NomeEscola
                novoAluno.CodEscola = CInt(escola.CodigoEscola)
                novoAluno.PK_Matricula = DataRows.Try(histmatriculas(0), "Pk_Matricula", 0)
            End If
            lAlunos.Add(novoAluno)
        Next

        Return lAlunos

    End Function


    ''' <summary>
    ''' Imports the selected rows. The per-row course codes are applied, then the
    ''' professional-regime service is called and a log entry is saved.
    ''' </summary>
    Public Overloads Sub Import(ByVal rs() As DataRow, ByVal alteraAbonoeASE As Boolean)

        ' ldto is read right after this base call, so this call has to come first. The empty
        ' course list is passed because course codes are set from the rows below.
        Import(rs, New List(Of DTOCurso))

        For Each row In rs
            Dim idaluno = DataRows.Try(row, "PK_Aluno", 0)
            Dim doc = DataRows.Try(row, "Doc")

            ' Rows with a known student are matched by PK_Aluno, and the rest by document number.
            ' Find returns the first match, so only one entry per key gets the course code. Rows
            ' with no matching entry are skipped.
            If idaluno > 0 Then
                Dim m = ldto.Find(Function(c) c.Aluno_PK_Aluno = idaluno)
                If m Is Nothing Then Continue For
                m.CodCurso = DataRows.Try(row, "CodCurso", 0)
            Else
                Dim m = ldto.Find(Function(c) c.Aluno_Doc = doc)
                If m Is Nothing Then Continue For
                m.CodCurso = DataRows.Try(row, "CodCurso", 0)
            End If
        Next

        ' Only classes passing the same year filter as DaCursosInovar are handed to ImportV2.
        Dim lTurmas = DaTurmasProfissional()
        Dim service As New ServiceRegimeProfissionalV2
        service.ImportV2(ldto, EscolaID, AnoLetivo, PK_AnoLetivo, FkAno, True, IP, user, lTurmas, userId, alteraAbonoeASE)

        SaveLogImportacao(user, IP, alteraAbonoeASE)

    End Sub

    ''' <summary>
    ''' Updates identification and guardian data for the given rows. ldto is reset before the run so
    ''' that entries from an earlier import are not sent again.
    ''' </summary>
    Public Function AtualizaDadosIdentificacaoMaisEncEdu(ByVal rs() As DataRow, ByVal alteraAbonoeASE As Boolean) As AtualizarDadosResult Implements IMatriculasElectronicas.AtualizaDadosIdentificacaoMaisEncEdu
        ldto = New List(Of TalroZo.Importacao.MatriculaElectronica.DTO.Matricula)
        Import(rs, New List(Of DTOCurso))
        Dim resAtualizacao = New ServiceRegimeProfissionalV2().AtualizaDadosIdentificacaoMaisEncEdu(ldto, EscolaID,
                                                                                                     True, IP, user, userId, alteraAbonoeASE)

        ' The list is cleared again afterwards, so later calls start with no entries.
        ldto = New List(Of TalroZo.Importacao.MatriculaElectronica.DTO.Matricula)

        SaveLogAtualizacao(user, IP, alteraAbonoeASE, resAtualizacao.IdsAlunosAtualizado())

        Return resAtualizacao

    End Function

    ''' <summary>
    ''' Groups students by "school / year - class" for the given enrolment keys. Each value is a
    ''' list of "process - name" texts, kept in the order the query returns the rows.
    ''' </summary>
    Public Overloads Function Report(ByVal pksMatriculas As IEnumerable(Of Integer)) As Dictionary(Of String, List(Of String)) Implements IMatriculasElectronicas.Report

        Dim resultados = New Dictionary(Of String, List(Of String))

        Dim dthistmatriculas = DAL.DB.Select(
            "Distinct " & DAL.Matricula.Columns.Fk_Aluno,
            DAL.Turma.Columns.Fk_Ano,
            DAL.Turma.Columns.Fk_EscolaAgrupamento & " Fk_Escola",
            DAL.Turma.Columns.Designacao
            ).From(DAL.Matricula.Schema).
                InnerJoin(DAL.LinhaMatricula.Fk_MatriculaColumn, DAL.Matricula.Pk_MatriculaColumn).
                InnerJoin(DAL.OfertaTurno.Pk_OfertaTurnoColumn, DAL.LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(DAL.Turma.Pk_TurmaColumn, DAL.OfertaCurricular.Fk_TurmaColumn).
                Where(DAL.Matricula.Columns.Pk_Matricula).In(pksMatriculas).ExecuteDataSet.Tables(0)

        ' All lookups are keyed by the distinct ids found in the query result, so each row's ids
        ' are present in them.
        Dim hashanos = EnsinoBasico.UtilService.HashNomeAnoEscolar(DataTables.Distinct(dthistmatriculas, "Fk_Ano"))
        Dim hashhistmatriculas = EnsinoBasico.UtilService.HashEscolaAgrupamento(DataTables.Distinct(dthistmatriculas, "Fk_Escola"))
        Dim hashalunos = EnsinoBasico.UtilService.DaIdentAlunos(DataTables.Distinct(dthistmatriculas, "Fk_Aluno"))

        For Each m As DataRow In dthistmatriculas.Rows
            Dim ano = hashhistmatriculas(DataRows.Try(m, "Fk_Escola", 0)).NomeEscola & " / " & hashanos(DataRows.Try(m, "Fk_Ano", 0)).NomeAbreviadoParaTurma & " - " & DataRows.Try(m, "Designacao")
            Dim al = hashalunos(DataRows.Try(m, "Fk_Aluno", 0))
            Dim alunoTexto = CStr(al.NumeroProcesso) & " - " & al.Nome

            If resultados.ContainsKey(ano) Then
                resultados(ano).Add(alunoTexto)
            Else
                ' The first student found for a group creates that group's list.
                resultados(ano) = {alunoTexto}.ToList
            End If

        Next

        Return resultados

    End Function

    Public Function DaCreatedIdentities() As List(Of Integer) Implements IMatriculasElectronicas.DaCreatedIdentities
        Return DaIdentidadesCriadas()
    End Function


    ''' <summary>
    ''' Builds the course list that Valida uses for mapping. Only classes whose year key is 101 are
    ''' kept. Distinct depends on how DTOCurso defines equality.
    ''' </summary>
    Private Function DaCursosInovar() As List(Of DTOCurso) Implements IMatriculasElectronicas.DaCursosInovar

        Dim lTurmas = GLOBAL_.Profissional.ProfisionalService.DevolveTurmasProfissional(EscolaID, AnoLetivo, False, False)
        Return lTurmas.
                Where(Function(turma) turma.FK_Ano = 101).
                Select(Function(turma) New DTOCurso With {.NomeCurso = turma.Curso, .PK_Curso = turma.FK_Curso}).
                Distinct.ToList
    End Function

    ''' <summary>
    ''' Uses the same class source and year filter as DaCursosInovar, but projects each class to
    ''' year, course and class keys for ImportV2.
    ''' </summary>
    Private Function DaTurmasProfissional() As List(Of DTOTurmas)

        Dim lTurmas = GLOBAL_.Profissional.ProfisionalService.DevolveTurmasProfissional(EscolaID, AnoLetivo, False, False)

        Return lTurmas.
                Where(Function(turma) turma.FK_Ano = 101).
                Select(Function(turma) New DTOTurmas With {.PK_Ano = turma.FK_Ano, .PK_Curso = turma.FK_Curso, .PK_Turma = turma.PK_Turma}).
                Distinct.ToList
    End Function

    Public Function DaTurmasInovar(ByVal idAno As List(Of Integer), ByVal anoLetivo As Integer) As Dictionary(Of Integer, String) Implements IMatriculasElectronicas.DaTurmasInovar
        Throw New Exception("Método DaTurmasInovar não implementada.")
    End Function

    Public Overloads Sub SetLogImportacaoEscalao(ByVal atualizacao As Boolean, ByVal escalao As Boolean, ByVal idsAtualizados As System.Collections.Generic.List(Of Integer), ByVal user As String, ByVal ip As String) Implements TalroZo.Importacao.MatriculaElectronica.IMatriculasElectronicas.SetLogImportacaoEscalao
        MyBase.SetLogImportacaoEscalao(atualizacao, escalao, idsAtualizados, user, ip)
    End Sub

    Public Function ObterEGravarFotos(ByVal progressReport As Global.MilaLia.Core.Shared.ProgressReporter) As Global.TalroZo.ValidationResult Implements IMatriculasElectronicas.ObterEGravarFotos

        Return Nothing

    End Function


    ''' <summary>
    ''' In update mode, only resAtualizacao is used. In import mode, the report combines the created
    ''' identities, the updated identities and the unknown students.
    ''' </summary>
    Public Overloads Function GetDadosRelatorio(ByVal atualizacao As Boolean, Optional ByVal resAtualizacao As AtualizarDadosResult = Nothing) As System.Collections.Generic.List(Of String) Implements IMatriculasElectronicas.GetDadosRelatorio

        If atualizacao Then
            Return Me.GetDadosParaRelatorioAtualizacao(resAtualizacao)
        Else
            Return Me.GetDadosParaRelatorioImportacao(Me.Report(Me.DaIdentidadesCriadas), Me.Report(Me.updatedIdentities), Me.unknownStudents)
        End If

    End Function

End Class


End Namespace
