Imports System.Data.SqlClient
Imports TalroZo.Importacao.MatriculaElectronica.DTO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports System.Xml
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico.SumariosService
Imports InovarDal
Imports InovarDal.DALIDENT

Namespace Importacao.MatriculaElectronica
''' <summary>
''' Enrolment importer for the regular regime. The constructors hand the XML, the enrolment ids, the
''' spreadsheet and the user context to MatriculasBase, and the members below work on that inherited
''' state (_doc, _dados, lIdMatricElec, ldto and the identity lists).
''' </summary>
Public Class MatriculasRegimeNormal
    Inherits MatriculasBase
    Implements IMatriculasElectronicas


    ''' <summary>
    ''' Wraps _dados. Valida clears and refills this same table, so a caller that holds the
    ''' reference sees the new rows.
    ''' </summary>
    Public Property Dados() As System.Data.DataTable Implements IMatriculasElectronicas.Dados
        Get
            Return _dados
        End Get
        Set(ByVal value As System.Data.DataTable)
            _dados = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes unknownStudents under the name the interface requires; GetDadosRelatorio reads the
    ''' field itself.
    ''' </summary>
    Public Property lunknownStudents As List(Of String) Implements IMatriculasElectronicas.lunknownStudents
        Get
            Return unknownStudents
        End Get
        Set(value As List(Of String))
            unknownStudents = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes updatedIdentities under the interface name; GetDadosRelatorio passes the field
    ''' through Report.
    ''' </summary>
    Public Property lupdatedIdentities As List(Of Integer) Implements IMatriculasElectronicas.lupdatedIdentities
        Get
            Return updatedIdentities
        End Get
        Set(value As List(Of Integer))
            updatedIdentities = value
        End Set
    End Property

    ''' <summary>
    ''' Leaves all import inputs unset; the overloads below are the ones that pass XML, ids and
    ''' context to the base class.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Overload for enrolment ids keyed by Integer.
    ''' </summary>
    Public Sub New(ByVal doc As System.Xml.XmlElement, ByVal lIdMatricEletronicas As Dictionary(Of Integer, DadosMatriculaImportar), _xls As System.Data.DataSet, ByVal anoletivo As Integer, ByVal pkAnoLetivo As Integer, ByVal _user As String, ByVal _ip As String, ByVal _escolaID As Integer, ByVal _ano As Integer, ByVal _userId As Integer)
        MyBase.New(doc, lIdMatricEletronicas, _xls, anoletivo, pkAnoLetivo, _user, _ip, _escolaID, _ano, _userId)
    End Sub

    ''' <summary>
    ''' Overload for enrolment ids keyed by String; otherwise identical to the one above.
    ''' </summary>
    Public Sub New(ByVal doc As System.Xml.XmlElement, ByVal lIdMatricEletronicasV2 As Dictionary(Of String, DadosMatriculaImportar), _xls As System.Data.DataSet, ByVal anoletivo As Integer, ByVal pkAnoLetivo As Integer, ByVal _user As String, ByVal _ip As String, ByVal _escolaID As Integer, ByVal _ano As Integer, ByVal _userId As Integer)
        MyBase.New(doc, lIdMatricEletronicasV2, _xls, anoletivo, pkAnoLetivo, _user, _ip, _escolaID, _ano, _userId)
    End Sub

    ''' <summary>
    ''' Dá os dados de um aluno para a importação das matrículas electrónicas
    ''' </summary>
    ''' <param name="condicao">String com a condição do where</param>
    ''' <param name="anoLectivo">Ano lectivo da importação</param>
    ''' <returns>DTO com a informação do aluno, nomeadamente o Nome, Processo, Escola e Turma</returns>
    Public Function DaDadosAlunoParaImportacaoMatriculasElectronicas(ByVal condicao As String, ByVal anoLectivo As Integer, ByVal anoCurricular As Boolean) As Aluno Implements IMatriculasElectronicas.DaDadosAlunoParaImportacaoMatriculasElectronicas

        Dim service As GLOBAL_.UtilService = New GLOBAL_.UtilService
        Dim result As Aluno = New Aluno

        ' condicao is appended verbatim after the FROM clause, so it must begin with WHERE, as
        ' Valida builds it. Only the first returned row is used when several pupils match.
        Using dtaluno As System.Data.DataTable = SQL.Q(Global.InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, DB.Select(DALIDENT.IdentAluno.Columns.NumeroProcesso & " Processo",
                                                                                        DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " PK_Aluno",
                                                                                        DALIDENT.IdentAluno.Columns.Nome & " Nome").From(DALIDENT.IdentAluno.Schema).BuildSqlStatement() & condicao, SQL.EmptyParam)

            ' With no match, result keeps PK_Aluno 0 and Processo 0, which Valida treats as a
            ' pupil that was not found.
            If dtaluno.Rows.Count > 0 Then
                ' Each column is read with a fallback value: 0 for the numbers and an empty string
                ' for the name.
                result.Processo = service.TryGetValue(Of Integer)((dtaluno.Rows(0)("Processo")), 0)
                result.PK_Aluno = service.TryGetValue(Of Integer)((dtaluno.Rows(0)("PK_Aluno")), 0)
                result.Nome = service.TryGetValue(Of String)((dtaluno.Rows(0)("Nome")), "")
            End If
        End Using

        ' Runs even when no pupil matched, in which case it is asked for pupil 0.
        Dim mat As DTOMatriculaTurma = New EnsinoBasico.MatriculasNovoLayoutService().DaMatriculaETurma(result.PK_Aluno, anoLectivo, False)

        ' With no enrolment in anoLectivo, the school, class and PK_Matricula stay unset. Valida
        ' uses PK_Matricula > 0 to tell enrolled pupils from new ones.
        If Not mat Is Nothing Then
            Dim escola As EscolasAgrupamento = New EscolasAgrupamento(mat.Fk_Escola)
            result.Turma = mat.AnoTurma
            result.Escola = escola.NomeEscola
            result.CodEscola = escola.CodigoEscola
            result.PK_Matricula = mat.Pk_Matricula
            result.Pk_Turma = mat.Pk_Turma
        End If

        Return result

    End Function

    ''' <summary>
    ''' Returns up to 2000 pupils matching condicao, each paired with at most one enrolment in
    ''' anoLectivo, with its school and class label.
    ''' </summary>
    Public Function DaDadosAlunosPossiveis(ByVal condicao As String, ByVal anoLectivo As Integer) As List(Of Aluno) Implements IMatriculasElectronicas.DaDadosAlunosPossiveis

        Dim service As GLOBAL_.UtilService = New GLOBAL_.UtilService

        Dim result As List(Of Aluno) = New List(Of DTO.Aluno)
        ' TOP 2000 caps the candidate list. condicao is appended after FROM, as in the
        ' single-pupil lookup above.
        Dim dtAlunosGo As System.Data.DataTable = SQL.Q(Global.InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, DB.Select("TOP 2000 " & DALIDENT.IdentAluno.Columns.NumeroProcesso & " Processo",
                                                                                                               DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " PK_Aluno",
                                                                                                               DALIDENT.IdentAluno.Columns.Nome & " Nome").
                                                                                   From(DALIDENT.IdentAluno.Schema).BuildSqlStatement() & condicao,
                                                                                    SQL.EmptyParam)

        ' A single query fetches the enrolments of all candidates at once, limited to the year and
        ' to situation ids 1 and 6. DISTINCT drops repeated rows from the join.
        Dim dtMatriculas As System.Data.DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " Fk_Aluno",
                                                              DALENSINOBASICO.Turma.Columns.Pk_Turma & " Pk_Turma",
                                                              DALENSINOBASICO.Turma.Columns.Fk_Ano & " Fk_Ano",
                                                              DALENSINOBASICO.Turma.Columns.Fk_Escola & " Fk_Escola",
                                                              DALENSINOBASICO.Turma.Columns.Designacao & " Designacao",
                                                              DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " Pk_Matricula").
                                            From(DALENSINOBASICO.Matricula.Schema).
                                            InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn).
                                            Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).In(dtAlunosGo.Distinct("PK_Aluno")).
                                            And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                                            And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 6).
                                            ExecuteDataSet.Tables(0)

        ' Schools and school years are loaded once into dictionaries keyed by id, so the loop
        ' needs no query per pupil.
        Dim hEscolas As Dictionary(Of Integer, EscolasAgrupamento) = EnsinoBasico.UtilService.HashEscolaAgrupamento(dtMatriculas.Distinct("Fk_Escola"))
        Dim hAnos As Dictionary(Of Integer, NomeAnoEscolar) = EnsinoBasico.UtilService.HashNomeAnoEscolar(dtMatriculas.Distinct("Fk_Ano"))

        For Each rowA As DataRow In dtAlunosGo.Rows

            Dim alunoDto As Aluno = New Aluno
            ' DataTable.Select filters the in-memory enrolments of this pupil. The id is numeric,
            ' so it is concatenated without quotes.
            Dim dr As DataRow() = dtMatriculas.Select("Fk_Aluno = " & rowA.Try("PK_Aluno", 0))
            alunoDto.PK_Aluno = rowA.Try("PK_Aluno", 0)
            alunoDto.Processo = rowA.Try("Processo", 0)
            alunoDto.Nome = service.TryGetValue(Of String)((rowA("Nome")), "")

            ' When a pupil has several enrolments in the year, only the first row is shown. Pupils
            ' without one are still added, with empty school and class.
            If dr.Length > 0 Then
                Dim escola As EscolasAgrupamento = hEscolas.Item(dr(0).Try("Fk_Escola", 0))
                ' The label removes "ano" from the short year name, trims it, and appends the
                ' designation. For example, "7º ano" and "A" give "7º - A".
                alunoDto.Turma = Trim(Replace(hAnos.Item(dr(0).Try("Fk_Ano", 0)).NomeAbreviadoParaTurma, "ano", "")) & " - " & dr(0).Try("Designacao")
                alunoDto.Escola = escola.NomeEscola
                alunoDto.CodEscola = escola.CodigoEscola
                alunoDto.PK_Matricula = dr(0).Try("Pk_Matricula", 0)
                alunoDto.Pk_Turma = dr(0).Try("Pk_Turma", 0)
            End If

            result.Add(alunoDto)

        Next

        Return result

    End Function

    ''' <summary>
    ''' Rebuilds _dados from the XML. A known pupil who already has an enrolment gets one row. Any
    ''' other pupil gets one row per school where they were placed. Problems are collected in the
    ''' returned Avisos.
    ''' </summary>
    Public Function Valida(ByVal refresh As Boolean, ByVal anoCurricular123 As Boolean) As Avisos Implements IMatriculasElectronicas.Valida

        Dim result As Avisos = New Avisos

        ' Without XML the table is left untouched and only the error comes back.
        If _doc Is Nothing Then
            result.Erros.Add("Ficheiro xml sem dados")
            result.Avisa = True
            Return result
        End If

        ' Clear followed by AcceptChanges leaves the table with no rows and no pending changes
        ' before it is refilled.
        _dados.Clear()
        _dados.AcceptChanges()

        ' Only direct Matricula children of _doc are read.
        For Each el As XmlNode In _doc.SelectNodes("Matricula")

            Dim informacaoAdicionalNode As XmlElement = el("InformacaoAdicional")

            ' Applications whose MudancaModalidade is "Cursos Profissionais" are skipped entirely.
            If TryGetInnerText(informacaoAdicionalNode("MudancaModalidade"), "") = "Cursos Profissionais" Then
                Continue For
            End If

            Dim idMatricula As String = el("IdMatricula").InnerText

            ' Only enrolments whose id is among those given to the constructor are processed.
            If Not lIdMatricElec.ContainsKey(idMatricula) Then
                Continue For
            End If

            Dim alunoNode As XmlElement = el("Aluno")
            Dim nDoc As String = Trim(alunoNode("NumDoc").InnerText)
            Dim nif As String = alunoNode("NumNif").InnerText
            Dim dAluno As Aluno = New Aluno
            ' The first lookup uses the document and tax numbers. If the builder returns an empty
            ' string, dAluno stays a blank Aluno with PK_Aluno 0 and the name lookup below runs.
            Dim cSQL As String = GetSQLPesquisaAlunoDocumentos(nif, nDoc)

            If Not String.IsNullOrEmpty(cSQL) Then
                dAluno = DaDadosAlunoParaImportacaoMatriculasElectronicas(cSQL, Me.AnoLetivo, False) ' anoCurricular poderá não vir presente (CEF)
            End If

            Dim nome As String = Trim(alunoNode("NomeProprio").InnerText) & " " & Trim(alunoNode("Apelido").InnerText)

            ' Fallback lookup by upper-cased full name, sex and birth date. cSQL is overwritten,
            ' so the stored row keeps the condition that was used last.
            If dAluno.PK_Aluno = 0 Then
                ' Style 105 makes SQL Server read the birth date as dd-mm-yyyy.
                cSQL = "WHERE UPPER(LTRIM(RTRIM(" & DALIDENT.IdentAluno.Columns.Nome & "))) LIKE '" & nome.ReplaceMany("%", "'", " ").ToUpper() & "' AND " &
                       DALIDENT.IdentAluno.Columns.Sexo & " = '" & alunoNode("Sexo").InnerText.Replace("'", "''") & "' AND " &
                       DALIDENT.IdentAluno.Columns.Nascimento & " = CONVERT(DATETIME, '" & alunoNode("DataNascimento").InnerText.Replace("'", "''") & "', 105)"
                dAluno = DaDadosAlunoParaImportacaoMatriculasElectronicas(cSQL, Me.AnoLetivo, False) ' anoCurricular poderá não vir presente (CEF)
            End If

            ' In refresh mode, pupils who already have an enrolment this year produce no row.
            If dAluno.PK_Matricula > 0 AndAlso refresh Then
                Continue For
            End If

            ' Avisa is set as soon as one processed pupil has process number 0, for example when
            ' neither lookup matched.
            If Not result.Avisa AndAlso dAluno.Processo = 0 Then
                result.Avisa = True
            End If

            If dAluno.PK_Matricula > 0 Then
                ' Values are added by position, so their order must match the columns of _dados.
                ' An enrolled pupil gets preference 0, the seventh column True, and the existing
                ' enrolment and class ids.
                Dim r As DataRow = _dados.Rows.Add(dAluno.Processo, nDoc, nome, dAluno.Escola, dAluno.CodEscola, 0, True, el("IdMatricula").InnerText, 0, "", dAluno.Turma, False, dAluno.PK_Matricula, dAluno.PK_Aluno, cSQL, dAluno.Pk_Turma)
            Else
                ' Any failure for this pupil, including a missing school element or a non-numeric
                ' preference, is added to Erros and the loop moves on. Rows already added for that
                ' pupil stay in the table.
                Try
                    Dim el_colocados As XmlNodeList = el.SelectNodes("Escola")
                    For Each _node As XmlNode In el_colocados

                        ' Implicit String-to-Integer conversion; a non-numeric value throws and is
                        ' caught below.
                        Dim pref As Integer = _node("Preferencia").InnerText

                        Dim _col As Boolean
                        ' A school with no Colocado element, or with Colocado false, produces no
                        ' row.
                        If _node.InnerXml.Contains("<Colocado>") Then
                            _col = EnsinoBasico.UtilService.CBoolean(_node("Colocado").InnerText)
                            If Not _col Then Continue For 'Ignoro as escolas que não têm o node Colocado
                        Else
                            'Erro. O xml tem que ter o element Colocado para cada Escola
                            'Resolução de momento:
                            Continue For
                        End If

                        ' When the application lists a single school, it counts as first
                        ' preference whatever the XML says.
                        If el_colocados.Count = 1 Then pref = 1

                        Dim nEsc As XmlElement = _node("NomeEscola")
                        Dim cEsc As XmlElement = _node("CodEscola")

                        If nEsc Is Nothing Then Throw New Exception("O elemento NomeEscola não foi encontrado")
                        If cEsc Is Nothing Then Throw New Exception("O elemento CodEscola não foi encontrado")

                        ' One row per placed school. The twelfth column is True only for
                        ' preference 1 when the pupil exists. For example, a known pupil placed at
                        ' preferences 1 and 2 gives one row flagged True and one flagged False.
                        Dim r As DataRow = _dados.Rows.Add(dAluno.Processo, nDoc, nome, nEsc.InnerText, cEsc.InnerText, pref, False, el("IdMatricula").InnerText, 0, "", dAluno.Turma, pref = 1 AndAlso dAluno.PK_Aluno > 0, 0, dAluno.PK_Aluno, cSQL, dAluno.Pk_Turma)

                    Next
                Catch ex As Exception
                    result.Erros.Add("{0}{1}{2}".FormatWith(nome, vbNewLine, ex.Message))
                End Try
            End If
        Next
        ' Commits the added rows so the table carries no pending changes.
        _dados.AcceptChanges()

        Return result

    End Function
    ''' <summary>
    ''' Runs the two-argument Import with an empty course list. It then passes ldto, the school, the
    ''' year and the user context to ServiceRegimeRegularV2.ImportV2, and writes the import log.
    ''' </summary>
    Public Overloads Sub Import(rs() As DataRow, ByVal alteraAbonoeASE As Boolean)
        Import(rs, New List(Of DTOCurso))
        Dim service As ServiceRegimeRegularV2 = New ServiceRegimeRegularV2()
        service.ImportV2(ldto, EscolaID, Me.AnoLetivo, Me.PK_AnoLetivo, Me.FkAno, True, IP, user, userId, alteraAbonoeASE)
        SaveLogImportacao(Me.user, Me.IP, alteraAbonoeASE)
    End Sub

    ''' <summary>
    ''' ldto is reset before and after the call. The update therefore only sees DTOs built from
    ''' these rows, and none are left over for a later Import. The ids of updated pupils go to the
    ''' update log.
    ''' </summary>
    Public Function AtualizaDadosIdentificacaoMaisEncEdu(ByVal rs() As System.Data.DataRow, ByVal alteraAbonoeASE As Boolean) As AtualizarDadosResult Implements IMatriculasElectronicas.AtualizaDadosIdentificacaoMaisEncEdu
        Me.ldto = New List(Of DTO.Matricula)
        Import(rs, New List(Of DTOCurso))
        Dim service As New ServiceRegimeRegularV2
        Dim result As AtualizarDadosResult = service.AtualizaDadosIdentificacaoMaisEncEdu(ldto, EscolaID, FkAno, True, IP, user, userId, alteraAbonoeASE)
        Me.ldto = New List(Of DTO.Matricula)
        SaveLogAtualizacao(Me.user, Me.IP, alteraAbonoeASE, result.IdsAlunosAtualizado())
        Return result
    End Function


    ''' <summary>
    ''' Groups pupils by a "school / year - class" key, each entry listed as "process - name". For
    ''' example, two pupils in the same class give one key with two entries.
    ''' </summary>
    Public Function Report(ByVal pksMatriculas As IEnumerable(Of Integer)) As Dictionary(Of String, List(Of String)) Implements IMatriculasElectronicas.Report
        Dim res As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))

        ' DISTINCT on pupil and class means a pupil appears once per class, even when several of
        ' the given ids point to it.
        Dim dtMatriculas As System.Data.DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " Fk_Aluno",
                                                              DALENSINOBASICO.Turma.Columns.Designacao & " Designacao",
                                                              DALENSINOBASICO.Turma.Columns.Fk_Ano & " Fk_Ano",
                                                              DALENSINOBASICO.Turma.Columns.Fk_Escola & " Fk_Escola").
                                            From(DALENSINOBASICO.Matricula.Schema).
                                            InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn).
                                            Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).In(pksMatriculas).
                                            ExecuteDataSet.Tables(0)

        ' Lookups are built once from the distinct ids. If an id is missing from a dictionary, the
        ' indexer below throws KeyNotFoundException.
        Dim hAnos As Dictionary(Of Integer, InovarDal.DALIDENT.NomeAnoEscolar) = EnsinoBasico.UtilService.HashNomeAnoEscolar(dtMatriculas.Distinct("Fk_Ano"))
        Dim hEscolas As Dictionary(Of Integer, EscolasAgrupamento) = EnsinoBasico.UtilService.HashEscolaAgrupamento(dtMatriculas.Distinct("Fk_Escola"))
        Dim hAlunos As Dictionary(Of Integer, IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(dtMatriculas.Distinct("Fk_Aluno"))
        For Each row As System.Data.DataRow In dtMatriculas.Rows
            Dim desc As String = hEscolas(row.Try("Fk_Escola", 0)).NomeEscola & " / " & hAnos(row.Try("Fk_Ano", 0)).NomeAbreviadoParaTurma & " - " & row.Try("Designacao")
            Dim a As IdentAluno = hAlunos(row.Try("Fk_Aluno", 0))
            Dim descAluno As String = a.NumeroProcesso & " - " & a.Nome

            ' The first pupil of a class creates its list, and later ones are appended.
            If res.ContainsKey(desc) Then
                res(desc).Add(descAluno)
            Else
                res(desc) = {descAluno}.ToList()
            End If
        Next

        Return res
    End Function

    ''' <summary>
    ''' Returns the base-class list of identities created by the import, under the interface name.
    ''' </summary>
    Public Function DaCreatedIdentities() As List(Of Integer) Implements IMatriculasElectronicas.DaCreatedIdentities
        Return DaIdentidadesCriadas()
    End Function

    Public Function DaCursosInovar() As List(Of DTOCurso) Implements IMatriculasElectronicas.DaCursosInovar
        Throw New Exception("Método DaCursosInovar não implementada.")
    End Function

    ''' <summary>
    ''' Key 0 offers the "Nova turma" choice ahead of the existing classes. Classes of the basic
    ''' type in anoLetivo whose year is in idsAno are added by id, and the indexer overwrites a
    ''' repeated id instead of throwing.
    ''' </summary>
    Public Function DaTurmasInovar(ByVal idsAno As List(Of Integer), ByVal anoLetivo As Integer) As Dictionary(Of Integer, String) Implements IMatriculasElectronicas.DaTurmasInovar
        Dim res As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String) From {{0, "Nova turma"}}
        Dim srvTurma As EnsinoBasico.TurmaService = New EnsinoBasico.TurmaService
        Dim lDtoTurmas = From t In srvTurma.DaListaTurmas(TipoTurma.Basico, anoLetivo) Where idsAno.Contains(t.FK_Ano)

        For Each t In lDtoTurmas
            res(t.PK_Turma) = t.NomeTurmaComNomeAnoEscolar
        Next

        Return res
    End Function

    ''' <summary>
    ''' Shadows the base method and forwards to it, so this class can implement the interface
    ''' member.
    ''' </summary>
    Public Shadows Sub SetLogImportacaoEscalao(ByVal atualizacao As Boolean, ByVal escalao As Boolean, ByVal idsAtualizados As List(Of Integer), user As String, ip As String) Implements IMatriculasElectronicas.SetLogImportacaoEscalao
        MyBase.SetLogImportacaoEscalao(atualizacao, escalao, idsAtualizados, user, ip)
    End Sub

    Public Function ObterEGravarFotos(progressReport As MilaLia.Core.Shared.ProgressReporter) As ValidationResult Implements Importacao.MatriculaElectronica.IMatriculasElectronicas.ObterEGravarFotos
        Return Nothing
    End Function

    ''' <summary>
    ''' For an update, the report is built from resAtualizacao. For an import, it combines the
    ''' Report groupings of the created and updated identity lists with the names of unknown
    ''' students.
    ''' </summary>
    Public Function GetDadosRelatorio(atualizacao As Boolean, Optional resAtualizacao As AtualizarDadosResult = Nothing) As List(Of String) Implements Importacao.MatriculaElectronica.IMatriculasElectronicas.GetDadosRelatorio
        If atualizacao Then
            Return GetDadosParaRelatorioAtualizacao(resAtualizacao)
        End If

        Return GetDadosParaRelatorioImportacao(Report(DaIdentidadesCriadas), Report(Me.updatedIdentities), Me.unknownStudents)
    End Function

End Class
End Namespace
