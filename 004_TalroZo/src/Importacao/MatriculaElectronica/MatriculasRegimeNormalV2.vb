Imports TalroZo.GLOBAL_
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.EnsinoBasico
Imports InovarDal.DALIDENT
Imports System.Xml

Namespace Importacao.MatriculaElectronica
''' <summary>
''' Handles electronic enrolments for the normal regime. Valida reads the XML and fills _dados with
''' one row per enrolment that has to be handled: either the enrolment the student already has, or
''' each school the student was placed in. The Import overloads then pass the resulting ldto to
''' ServiceRegimeRegularV2 and write a log entry.
''' </summary>
Public Class MatriculasRegimeNormalV2
    Inherits MatriculasBaseV2
    Implements IMatriculasElectronicas

    Public Sub New()
    End Sub

    Public Sub New(doc As XmlElement, lIdMatricEletronicas As Dictionary(Of String, DadosMatriculaImportar), _xls As DataSet, anoletivo As Integer, pkAnoLetivo As Integer, _user As String, _ip As String, _escolaID As Integer, _ano As Integer, _userId As Integer)
        ' Passes every argument to the base constructor unchanged.
        MyBase.New(doc, lIdMatricEletronicas, _xls, anoletivo, pkAnoLetivo, _user, _ip, _escolaID, _ano, _userId)
    End Sub

    ''' <summary>
    ''' Appends condicao, a WHERE clause, to a SELECT on the identity table. It then looks up the
    ''' enrolment and class for that student in anoLectivo. If nothing matches, the returned Aluno
    ''' keeps its defaults, so PK_Aluno and PK_Matricula stay 0.
    ''' </summary>
    Public Function DaDadosAlunoParaImportacaoMatriculasElectronicas(condicao As String, anoLectivo As Integer,
                                                                     anoCurricular As Boolean) As DTO.Aluno Implements IMatriculasElectronicas.DaDadosAlunoParaImportacaoMatriculasElectronicas
        Dim util As New GLOBAL_.UtilService()
        Dim aluno As New DTO.Aluno()

        'Verificar se existe aluno com esses dados
        Using dt As DataTable = MilaLia.Core.SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, GalmelioDal.DALIDENT.DB.Select(IdentAluno.Columns.NumeroProcesso & " Processo",
                                                                                  IdentAluno.Columns.Pk_IdentAluno & " PK_Aluno",
                                                                                  IdentAluno.Columns.Nome & " Nome") _
                                               .From(IdentAluno.Schema).BuildSqlStatement() & condicao, MilaLia.Core.SQL.EmptyParam)

            ' Only the first row is used when the condition matches several students.
            If dt.Rows.Count > 0 Then

                aluno.Processo = util.TryGetValue(Of Integer)(dt.Rows(0)("Processo"), 0)
                aluno.PK_Aluno = util.TryGetValue(Of Integer)(dt.Rows(0)("PK_Aluno"), 0)
                aluno.Nome = util.TryGetValue(Of String)(dt.Rows(0)("Nome"), "")

            End If
        End Using

        'Verificar se o aluno está matriculado neste ano lectivo
        Dim mats = New MatriculasNovoLayoutService().DaMatriculaETurma(aluno.PK_Aluno, anoLectivo, False)

        ' When no enrolment comes back, Turma, Escola and PK_Matricula stay unset. Valida reads
        ' PK_Matricula 0 as "not enrolled".
        If mats IsNot Nothing Then

            Dim escola = New EscolasAgrupamento(mats.Fk_Escola)

            aluno.Turma = mats.AnoTurma
            aluno.Escola = escola.NomeEscola
            ' CInt raises an exception if CodigoEscola does not convert to an Integer.
            aluno.CodEscola = CInt(escola.CodigoEscola)
            aluno.PK_Matricula = mats.Pk_Matricula
            aluno.Pk_Turma = mats.Pk_Turma

        End If

        Return aluno
    End Function

    ''' <summary>
    ''' Batch form of the lookup above. It runs three kinds of query: one for the students, one for
    ''' all of their enrolments, and lookups for the school and year names. After that, the loop
    ''' over students needs no further queries.
    ''' </summary>
    Public Function DaDadosAlunosPossiveis(condicao As String, anoLectivo As Integer) As List(Of DTO.Aluno) Implements IMatriculasElectronicas.DaDadosAlunosPossiveis
        Dim util As New GLOBAL_.UtilService()
        Dim retorno As New List(Of DTO.Aluno)

        ' TOP 2000 caps how many matching students come back.
        Dim dtAlunos As DataTable = MilaLia.Core.SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, GalmelioDal.DALIDENT.DB.Select("TOP 2000 " & IdentAluno.Columns.NumeroProcesso & " Processo",
                                                                                  IdentAluno.Columns.Pk_IdentAluno & " PK_Aluno",
                                                                                  IdentAluno.Columns.Nome & " Nome") _
                                               .From(IdentAluno.Schema).BuildSqlStatement() & condicao, MilaLia.Core.SQL.EmptyParam)

        ' Reads the enrolments in anoLectivo for the students found above, keeping only those
        ' whose situation is 1 or 6.
        Dim dtTurma As DataTable = GalmelioDal.DALENSINOBASICO.DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno & " Fk_Aluno",
                                     Turma.Columns.Pk_Turma & " Pk_Turma",
                                     Turma.Columns.Fk_Ano & " Fk_Ano",
                                     Turma.Columns.Fk_Escola & " Fk_Escola",
                                     Turma.Columns.Designacao & " Designacao",
                                     Matricula.Columns.Pk_Matricula & " Pk_Matricula") _
                                     .From(Matricula.Schema) _
                                     .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                                     .Where(Matricula.Columns.Fk_Aluno).In(dtAlunos.Distinct("PK_Aluno")) _
                                     .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                     .And(Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 6) _
                                     .ExecuteDataSet.Tables(0)

        ' Both lookups are keyed by the Fk_Escola and Fk_Ano values gathered from dtTurma, and the
        ' loop indexes them with those values.
        Dim escolas = EnsinoBasico.UtilService.HashEscolaAgrupamento(dtTurma.Distinct("Fk_Escola"))
        Dim AnosES = EnsinoBasico.UtilService.HashNomeAnoEscolar(dtTurma.Distinct("Fk_Ano"))

        For Each at As DataRow In dtAlunos.Rows

            Dim aluno As New DTO.Aluno
            ' The filter text is built from the integer key, for example "Fk_Aluno = 42". If a
            ' student has several rows, only rs(0) is used.
            Dim rs() = dtTurma.Select("Fk_Aluno = " & at.Try("PK_Aluno", 0))

            aluno.PK_Aluno = at.Try("PK_Aluno", 0)
            aluno.Processo = at.Try("Processo", 0)
            aluno.Nome = util.TryGetValue(Of String)(at("Nome"), "")

            'Verificar se o aluno está matriculado neste ano lectivo
            If rs.Length > 0 Then
                Dim escola = escolas(rs(0).Try("Fk_Escola", 0))

                ' Removes the lowercase text "ano" from the short year name and appends the class
                ' letter. For example, "7º ano" with Designacao "B" gives "7º - B".
                aluno.Turma = Trim(Replace(AnosES(rs(0).Try("Fk_Ano", 0)).NomeAbreviadoParaTurma, "ano", "")) & " - " & rs(0).Try("Designacao")
                aluno.Escola = escola.NomeEscola
                aluno.CodEscola = CInt(escola.CodigoEscola)
                aluno.PK_Matricula = rs(0).Try("Pk_Matricula", 0)
                aluno.Pk_Turma = rs(0).Try("Pk_Turma", 0)

            End If

            ' Every student found is added, whether enrolled or not. Those not enrolled keep
            ' PK_Matricula 0.
            retorno.Add(aluno)

        Next

        Return retorno
    End Function

    ''' <summary>
    ''' Dado um ficheiro xml para ser importado num determinado ano lectivo, faz a validação do mesmo
    ''' </summary>
    ''' <returns>Avisos e erros encontrados na validação</returns>
    ''' <remarks>preenche _dados com as matrículas electrónicas do xml que existem em lIdMatricElecStr</remarks>
    Public Function Valida(refresh As Boolean, anoCurricular123 As Boolean) As DTO.Avisos Implements IMatriculasElectronicas.Valida
        ' Warnings and errors gather here. Avisa becomes true when a student has no process number
        ' or the document is missing.
        Dim avisos As New DTO.Avisos

        ' With no document, Valida returns an error without touching _dados.
        If _doc Is Nothing Then
            avisos.Erros.Add("Ficheiro xml sem dados")
            avisos.Avisa = True
            Return avisos
        End If

        ' AcceptChanges after Clear makes sure the rows from a previous run do not remain as
        ' pending deletions.
        _dados.Clear()
        _dados.AcceptChanges()

        '1º GERAR OS ALUNOS: ao contrário do regime profissional não há IdentidadesAluno
        'alunos a importar (só estão contempladas matrículas no regime normal)
        Dim alunos As XmlNodeList = _doc.SelectNodes("Matricula")
        ' Only the first Matricula node is checked. If it has a MatriculaT child with content, the
        ' list becomes that node's MatriculaT children. Otherwise the Matricula nodes themselves
        ' are processed.
        For Each an As XmlNode In alunos
            Dim listaMatriculaT As XmlElement = an("MatriculaT")

            If listaMatriculaT IsNot Nothing AndAlso listaMatriculaT.HasChildNodes = True Then
                alunos = an.SelectNodes("MatriculaT")
            End If

            Exit For
        Next

        'ID agrupados, para que não sejam repetidos
        Dim lIDAgrupados As New List(Of String)

        For Each an As XmlNode In alunos

            Dim infAdicionais As XmlElement = an("InformacaoAdicional")
            'modalidade de ensino
            If TryGetInnerText(infAdicionais("MudancaModalidade"), "") = "Cursos Profissionais" Then
                ' Enrolments whose MudancaModalidade is "Cursos Profissionais" are skipped
                ' entirely.
                Continue For
            End If
            'identificador da matricula electronica
            Dim idME As String = an("IdMatricula").InnerText

            ' The id is recorded before the check against the portal list. A repeated id is
            ' therefore ignored even when its first occurrence was dropped further down.
            If lIDAgrupados.Contains(idME) Then
                Continue For
            Else
                lIDAgrupados.Add(idME)
            End If

            'Se a matricula electrónica não existir no ficheiro Excel, do portal, não é importada
            If lIdMatricElecStr.ContainsKey(idME) = False Then
                ' Only ids present in lIdMatricElecStr go on to be processed.
                Continue For
            End If

            'dados do aluno
            Dim aluno = an("Aluno")
            ' A missing NumDoc element raises an exception here, outside the Try below, so the
            ' exception leaves Valida.
            Dim numdoc As String = Trim(aluno("NumDoc").InnerText)

            'Acerto para a situação em que o Nif vem com o caracter "0"
            Dim nif As String = If(aluno("NumNif") IsNot Nothing, Trim(aluno("NumNif").InnerText), "")
            ' A NIF of "0" is treated as no NIF at all.
            nif = If(Trim(nif) = "0", "", nif)

            Dim aluSt As New DTO.Aluno

            ' Builds the search from the NIF and the document number. When the condition comes
            ' back empty, no lookup is made and aluSt stays a blank Aluno.
            Dim condicao = MatriculasBaseBase.GetSQLPesquisaAlunoDocumentos(nif, numdoc)
            If Not String.IsNullOrEmpty(condicao) Then aluSt = DaDadosAlunoParaImportacaoMatriculasElectronicas(condicao, AnoLetivo, False)

            ' The full name is NomeProprio, a single space, then Apelido, each trimmed. It is used
            ' both for the fallback search and in every row added.
            Dim nomecompleto As String = Trim(aluno("NomeProprio").InnerText) & " " & Trim(aluno("Apelido").InnerText)
            If aluSt.PK_Aluno = 0 Then
                'Vamos procurar por nome/sexo/nascimento
                condicao = "WHERE UPPER(LTRIM(RTRIM(" & IdentAluno.Columns.Nome & "))) LIKE '" & nomecompleto.ReplaceMany("%", "'", " ").ToUpper() & "' " &
                    "AND " & IdentAluno.Columns.Sexo & " = '" & aluno("Sexo").InnerText.Replace("'", "''") & "' " &
                    "AND " & IdentAluno.Columns.Nascimento & " = CONVERT(DATETIME, '" & aluno("DataNascimento").InnerText.Replace("'", "''") & "', 105)"
                ' Fallback search by name, sex and birth date. Quotes are doubled in Sexo and
                ' DataNascimento. CONVERT style 105 reads the date as dd-mm-yyyy.
                aluSt = DaDadosAlunoParaImportacaoMatriculasElectronicas(condicao, AnoLetivo, False)
            End If

            ' In refresh mode, students who are already enrolled produce no row at all.
            If aluSt.PK_Matricula > 0 AndAlso refresh = True Then
                Continue For
            End If

            ' Avisa is set to true once any kept enrolment has no process number, which means the
            ' student could not be found by either search.
            If avisos.Avisa = False AndAlso aluSt.Processo = 0 Then avisos.Avisa = True
            If aluSt.PK_Matricula > 0 Then 'Aluno está matriculado
                ' The values are positional and must follow the column order of _dados. The school
                ' and class come from the existing enrolment, the preference is 0, and condicao is
                ' stored so the row can repeat the search later.
                Dim dr = _dados.Rows.Add(aluSt.Processo, numdoc, nomecompleto, aluSt.Escola, aluSt.CodEscola, 0, True, idME, 0, "", aluSt.Turma, False, aluSt.PK_Matricula, aluSt.PK_Aluno, condicao, aluSt.Pk_Turma)
                dr = Nothing
            Else

                'no regime normal não há identidadealuno. As matrículas estão nas escolas
                'ie é preciso fazer a geração a partir das matrículaT
                'caso contrário, proceder com a geração do aluno e das escolas numa 2ª passagem
                Try
                    ' For a student who is not enrolled, one row is added for each school where
                    ' the student was placed.
                    Dim esc As XmlNodeList = an.SelectNodes("Escola")
                    For Each ano1 As XmlNode In esc 'Varre os xml nodes para Escolas de cada aluno/Matricula

                        Dim pref = TalroZo.EnsinoBasico.UtilService.CInteger(ano1("Preferencia").InnerText)
                        'se contiver a tag <Colocado> na escola, não caso contrário continue
                        If ano1.InnerXml.Contains("<Colocado>") Then
                            Dim aveColocado = StringToBool(TryGetInnerText(ano1("Colocado"), ""))
                            If aveColocado = False Then
                                Continue For
                            End If
                        Else
                            Continue For
                        End If
                        ' When the enrolment lists exactly one school, that school is taken as
                        ' preference 1, whatever Preferencia says.
                        If esc.Count = 1 Then pref = 1 'assume-se que se tiver só uma é a colocação
                        Dim NomeEscola = ano1("NomeEscola")
                        Dim CodEscola = ano1("CodEscola")
                        If NomeEscola Is Nothing Then Throw New Exception("O elemento NomeEscola não foi encontrado")
                        If CodEscola Is Nothing Then Throw New Exception("O elemento CodEscola não foi encontrado")

                        ' The twelfth value is true only for the preference-1 school of a student
                        ' who already has an identity.
                        Dim dr = _dados.Rows.Add(aluSt.Processo, numdoc, nomecompleto,
                                                 NomeEscola.InnerText, CodEscola.InnerText, pref, False, idME, 0, "",
                                                 aluSt.Turma, pref = 1 AndAlso aluSt.PK_Aluno > 0, 0, aluSt.PK_Aluno, condicao, aluSt.Pk_Turma)
                        dr = Nothing
                    Next
                Catch ex As Exception
                    ' An exception stops the remaining schools for this enrolment. Rows already
                    ' added for it stay, and the message is the full name, a line break and the
                    ' exception text.
                    avisos.Erros.Add("{0}{1}{2}".FormatWith(nomecompleto, vbCrLf, ex.Message))
                End Try
            End If
        Next

        ' Marks all rows added in this pass as unchanged.
        _dados.AcceptChanges()

        Return avisos
    End Function

    ''' <summary>
    ''' Importa os dados do xml, para a base de dados
    ''' </summary>
    Public Overloads Sub Import(rs() As System.Data.DataRow, alteraAbonoeASE As Boolean)
        'vamos gerar as delegacoes conforme as respectivas turmas
        Dim _dtoCursos As List(Of DTOCurso) = New List(Of DTOCurso)
        ' Calls the base overload with an empty course list. The ldto it leaves behind is what the
        ' service receives next.
        Import(rs, _dtoCursos)

        ' configuramos as delegacoes conforme as respectivas turmas
        ' e actualizamos o modelo dos alunos
        Dim service As New ServiceRegimeRegularV2
        ' Hands the enrolments to the regular-regime service together with the school, the school
        ' year, the user and the network context.
        service.ImportV2(ldto, EscolaID, AnoLetivo, PK_AnoLetivo, FkAno, True, IP, user, userId, alteraAbonoeASE)

        ' The import log is written only after the service call returns without an exception.
        SaveLogImportacao(user, IP, alteraAbonoeASE)
    End Sub

    Public Overloads Function AtualizaDadosIdentificacaoMaisEncEdu(rs() As System.Data.DataRow, alteraAbonoeASE As Boolean) As AtualizarDadosResult Implements IMatriculasElectronicas.AtualizaDadosIdentificacaoMaisEncEdu
        ' Starts from an empty ldto so enrolments from an earlier call are not sent again. ldto is
        ' emptied once more after the service call.
        ldto = New List(Of DTO.Matricula)
        Import(rs, New List(Of DTOCurso))
        Dim service As New ServiceRegimeRegularV2

        Dim result = service.AtualizaDadosIdentificacaoMaisEncEdu(ldto, EscolaID, FkAno,
                                                                  True, IP, user, userId, alteraAbonoeASE)

        ldto = New List(Of DTO.Matricula)

        ' Logs only the student ids that the service reports as updated.
        SaveLogAtualizacao(user, IP, alteraAbonoeASE, result.IdsAlunosAtualizado)

        Return result
    End Function

    Property Dados As DataTable Implements IMatriculasElectronicas.Dados
        Get
            Return _dados
        End Get
        Set(value As DataTable)
            _dados = value
        End Set
    End Property

    ''' <summary>
    ''' Groups the students of the given enrolments under a "school / year - class" label. For
    ''' example, the key "Escola X / 7º ano - B" maps to entries such as "123 - Nome", where 123 is
    ''' the process number.
    ''' </summary>
    Public Function Report(pksMatriculas As IEnumerable(Of Integer)) As Dictionary(Of String, List(Of String)) Implements IMatriculasElectronicas.Report
        Dim dados As New Dictionary(Of String, List(Of String))

        Dim dtTurma As DataTable = GalmelioDal.DALENSINOBASICO.DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno & " Fk_Aluno",
                                     Turma.Columns.Designacao & " Designacao",
                                     Turma.Columns.Fk_Ano & " Fk_Ano",
                                     Turma.Columns.Fk_Escola & " Fk_Escola") _
                                       .From(Matricula.Schema) _
                                       .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                                       .Where(Matricula.Columns.Pk_Matricula).In(pksMatriculas) _
                                       .ExecuteDataSet.Tables(0)

        Dim AnosES = EnsinoBasico.UtilService.HashNomeAnoEscolar(dtTurma.Distinct("Fk_Ano"))
        Dim escolas = EnsinoBasico.UtilService.HashEscolaAgrupamento(dtTurma.Distinct("Fk_Escola"))
        Dim alunos = EnsinoBasico.UtilService.DaIdentAlunos(dtTurma.Distinct("Fk_Aluno"))

        For Each aluno As DataRow In dtTurma.Rows
            ' Unlike the class label built in DaDadosAlunosPossiveis, this one keeps the year name
            ' exactly as stored.
            Dim kturma = escolas(aluno.Try("Fk_Escola", 0)).NomeEscola & " / " & AnosES(aluno.Try("Fk_Ano", 0)).NomeAbreviadoParaTurma & " - " & aluno.Try("Designacao")
            Dim ialuno As IdentAluno = alunos(aluno.Try("Fk_Aluno", 0))
            Dim kaluno As String = ialuno.NumeroProcesso & " - " & ialuno.Nome
            ' The first student under a label creates the list. Later students with the same label
            ' are appended to it.
            If dados.ContainsKey(kturma) Then
                dados(kturma).Add(kaluno)
            Else
                dados(kturma) = New String() {kaluno}.ToList
            End If
        Next
        Return dados
    End Function

    Public Function DaCreatedIdentities() As List(Of Integer) Implements IMatriculasElectronicas.DaCreatedIdentities
        Return DaIdentidadesCriadas()
    End Function

    Property lunknownStudents As List(Of String) Implements IMatriculasElectronicas.lunknownStudents
        Get
            Return unknownStudents
        End Get
        Set(value As List(Of String))
            unknownStudents = value
        End Set
    End Property

    Property lupdatedIdentities As List(Of Integer) Implements IMatriculasElectronicas.lupdatedIdentities
        Get
            Return updatedIdentities
        End Get
        Set(value As List(Of Integer))
            updatedIdentities = value
        End Set
    End Property

    Public Function DaCursosGalmelio() As List(Of DTOCurso) Implements IMatriculasElectronicas.DaCursosInovar
        Throw New Exception("Método DaCursosGalmelio não implementada.")
    End Function

    Public Function DaTurmasGalmelio(idsAno As List(Of Integer), anoLetivo As Integer) As Dictionary(Of Integer, String) Implements IMatriculasElectronicas.DaTurmasInovar
        Dim turmasGalmelio As New Dictionary(Of Integer, String)
        ' Key 0 is reserved for the "Nova turma" choice. Assigning through the indexer below means
        ' a repeated PK_Turma overwrites the earlier name instead of failing.
        turmasGalmelio.Add(0, "Nova turma")

        Dim _turmas As List(Of DALDTOs.DTOTurmas) = New EnsinoBasico.TurmaService().DaListaTurmas(1, anoLetivo, idsAno)
        For Each t As DALDTOs.DTOTurmas In _turmas
            turmasGalmelio(t.PK_Turma) = t.NomeTurmaComNomeAnoEscolar
        Next

        Return turmasGalmelio
    End Function

    Public Sub SetLogImportacaoEscalao(atualizacao As Boolean, escalao As Boolean, idsAtualizados As List(Of Integer), user As String, ip As String) Implements IMatriculasElectronicas.SetLogImportacaoEscalao
        MyBase.SetLogImportacaoEscalao(atualizacao, escalao, idsAtualizados, user, ip)
    End Sub

    Public Function ObterEGravarFotos(progressReport As MilaLia.Core.[Shared].ProgressReporter) As ValidationResult Implements IMatriculasElectronicas.ObterEGravarFotos
        'N/D nesta versão
        Return Nothing
    End Function

    Public Function GetDadosRelatorio(atualizacao As Boolean, Optional resAtualizacao As AtualizarDadosResult = Nothing) As List(Of String) Implements IMatriculasElectronicas.GetDadosRelatorio
        ' For an update, only the update result is reported. Otherwise the report combines the
        ' created identities, the updated identities and the unknown students.
        If atualizacao Then
            Return GetDadosParaRelatorioAtualizacao(resAtualizacao)
        End If

        Return GetDadosParaRelatorioImportacao(Report(DaIdentidadesCriadas), Report(updatedIdentities), unknownStudents)
    End Function


End Class
End Namespace
