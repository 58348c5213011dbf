Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.GLOBAL_

Namespace API.SIGEWeb
    ''' <summary>
    ''' The students' user records for SIGE, built as Utilizadores builds the staff's: one objUtilizador per
    ''' student (ExternalID = the student's key, as Fotos.GetFoto reads it back) with the classes of the
    ''' school year the student is enrolled in (regular, vocational, adult; found through TurmasFinder), the
    ''' parents' names and the guardian. Rests on Utilizadores' shape, on ExportacaoMunicipioService's
    ''' enrolment queries and on the records the callers pass; errors come back in the response, as there.
    ''' </summary>
    Partial Public Class UtilizadoresAlunos

        ''' <summary>
        ''' The students enrolled in one class (its external id, as Turmas.BuildExternalID makes it).
        ''' </summary>
        Public Function GetUtilizadores_AlunosDaTurma(ByVal AnoLetivo As Integer, ByVal ExternalIDTurma As String, ByVal dataFiltro As DateTime?) As responseUtilizadores
            ' The class's external id is rebuilt by joining the prefix text and the numeric class
            ' id with no padding or separator. So a prefix P with class 12 matches only "P12", and
            ' each enrolment row is tested on its own.
            Return Build(AnoLetivo, Function(m) (m.Prefixo & m.IDTurma) = ExternalIDTurma, dataFiltro)
        End Function

        ''' <summary>
        ''' Returns the students whose identity keys are in IDsAlunos, with the classes they are
        ''' enrolled in that school year.
        ''' </summary>
        Public Function GetUtilizadores_Alunos(ByVal AnoLetivo As Integer, ByVal IDsAlunos As List(Of Integer), ByVal dataFiltro As DateTime?) As responseUtilizadores
            ' A Nothing list becomes empty, so no enrolment passes the filter and the response
            ' holds no users. Duplicate ids collapse in the set.
            Dim ids As New HashSet(Of Integer)(If(IDsAlunos, New List(Of Integer)))
            Return Build(AnoLetivo, Function(m) ids.Contains(m.IDAluno), dataFiltro)
        End Function

        ''' <summary>
        ''' One enrolment-to-class row from MatriculasDoAno. Prefixo records which subsystem's
        ''' database it came from, and Build uses it to pick the finder for the class.
        ''' </summary>
        Friend Class MatriculaAno
            Public Prefixo As String
            Public IDMatricula As Integer
            Public IDTurma As Integer
            Public IDAluno As Integer
            Public IDEncarregado As Integer
        End Class

        ''' <summary>
        ''' Loads the year's enrolments, keeps those the filter accepts, and emits one user per
        ''' student key. If anything throws, the response carries False, the exception text and the
        ''' users already built before the failure.
        ''' </summary>
        Private Function Build(ByVal AnoLetivo As Integer, ByVal filtro As Func(Of MatriculaAno, Boolean), ByVal dataFiltro As DateTime?) As responseUtilizadores
            Dim LObjsUtilizadores As New List(Of objUtilizador)
            Dim sucesso As Boolean = False
            Dim mensagemErro As String = ""
            Try
                ' Every enrolment of the year is read from all subsystems, and the filter is then
                ' applied in memory.
                Dim matriculas As List(Of MatriculaAno) = MatriculasDoAno(AnoLetivo).Where(filtro).ToList()
                Dim finder As New TurmasFinder()
                Dim escolas As New EscolasFinder()
                ' The same finders and the same teacher dictionary are handed to every TryGet call
                ' for every student. Whatever the finder puts in profs is therefore carried from
                ' one student to the next.
                Dim profs As New Dictionary(Of Integer, String)

                ' Grouping by student means that enrolments in several classes, or in several
                ' subsystems, still give one user with all their classes.
                For Each grupo In matriculas.GroupBy(Function(m) m.IDAluno)
                    Dim ia As New DALIDENT.IdentAluno(grupo.Key)
                    ' Students whose identity record does not load are left out of the export.
                    If ia.IsNew Then Continue For
                    ' With a date filter, only students the helper reports as changed since that
                    ' date are built. A missing ModifiedOn is passed as Nothing, and the helper
                    ' decides what that means.
                    If dataFiltro.HasValue AndAlso Not Helpers.CheckIfRegistoAlterado(dataFiltro.Value, If(ia.ModifiedOnHasValue, ia.ModifiedOn, CType(Nothing, DateTime?))) Then Continue For

                    Dim turmasAluno As New List(Of objTurma)
                    ' Each finder receives only the class ids of its own subsystem. A student with
                    ' no enrolment there gives it an empty list.
                    turmasAluno.AddRange(finder.TryGetTurmasRegular(grupo.Where(Function(m) m.Prefixo = Turmas.PrefixoRegular).Select(Function(m) m.IDTurma).ToList(), AnoLetivo, escolas, Nothing, Nothing, profs))
                    turmasAluno.AddRange(finder.TryGetTurmasProfissional(grupo.Where(Function(m) m.Prefixo = Turmas.PrefixoProfissional).Select(Function(m) m.IDTurma).ToList(), AnoLetivo, escolas, profs))
                    turmasAluno.AddRange(finder.TryGetTurmasRecorrente(grupo.Where(Function(m) m.Prefixo = Turmas.PrefixoRecorrente).Select(Function(m) m.IDTurma).ToList(), AnoLetivo, profs))

                    Dim cp As New DALMISI.T_Codigos_Postai(ia.Id_Codigo_Postal)
                    Dim nac As New DALMISI.Nacionalidade_Misi(ia.Id_Nacionalidade)
                    Dim nat As New DALMISI.Nacionalidade_Misi(ia.Id_NaturalidadePais)
                    Dim sexo As TipodeSexo = TipodeSexo.Indefinido
                    ' Leading and trailing spaces are trimmed, so " F " becomes Feminino. Any
                    ' value other than F or M, including empty, stays Indefinido.
                    Select Case Trim(ia.Sexo)
                        Case "F" : sexo = TipodeSexo.Feminino
                        Case "M" : sexo = TipodeSexo.Masculino
                    End Select

                    Dim ee As objEncarregadoEducacao = Nothing
                    ' The first positive guardian id wins, in the order MatriculasDoAno appended
                    ' the rows: regular, then vocational, then adult. For example, a regular row
                    ' with 0 and a vocational row with 57 give 57. When every row holds 0, there
                    ' is no guardian.
                    Dim idEE As Integer = grupo.Select(Function(m) m.IDEncarregado).FirstOrDefault(Function(x) x > 0)
                    If idEE > 0 Then
                        Dim enc As New DALIDENT.EncarregadoEducacao(idEE)
                        If Not enc.IsNew Then
                            Dim cpe As New DALMISI.T_Codigos_Postai(enc.Fk_CodigoPostal)
                            ' The postal code is joined and then stripped of spaces and hyphens at
                            ' the ends. So "4000" with an empty CP3 gives "4000-" and then "4000",
                            ' and two empty parts give "".
                            ee = New objEncarregadoEducacao(enc.Nome, CStr(enc.Nif), enc.Telefone, enc.Telemovel, enc.Email, enc.Residencia, Trim(cpe.Codigo & "-" & cpe.CP3).Trim("-"c), cpe.Localidade, Nothing)
                        End If
                    End If

                    ' ExternalID is the student key as text. The name fills both name fields, and
                    ' 1900-01-01 stands in for a missing birth date and for both document dates.
                    ' Parents carry only their names, the ASE level is 0 and every exit permission
                    ' is False. The document type is sent only when positive, otherwise Nothing.
                    LObjsUtilizadores.Add(New objUtilizador(CStr(ia.Pk_IdentAluno), TipodeUtilizador.Aluno, ia.Nome, ia.Nome, ia.NumeroProcesso, sexo,
                                                            If(ia.NascimentoHasValue, ia.Nascimento.Date, New Date(1900, 1, 1)), ia.NFiscal, ia.Residencia,
                                                            cp.Localidade, cp.Codigo, cp.CP3, cp.Localidade, ia.OutroDocIdent,
                                                            New Date(1900, 1, 1), New Date(1900, 1, 1), "",
                                                            nac.Nacionalidade, nat.Nacionalidade, ia.Telemovel, ia.Email,
                                                            turmasAluno,
                                                            New objProgenitor(ia.Pai, "", "", "", "", "", ""), New objProgenitor(ia.Mae, "", "", "", "", "", ""), ee,
                                                            0, "", False, False, False, False, False, False, False, False, False, False, False, False,
                                                            If(ia.Id_TipoDocIdent > 0, ia.Id_TipoDocIdent, CType(Nothing, Integer?)), "", ""))
                Next
                sucesso = True
            Catch ex As Exception
                sucesso = False
                ' The whole exception text, stack trace included, becomes the response message.
                mensagemErro = ex.ToString
            End Try
            ' The list is returned even when sucesso is False, so a caller may receive a partial
            ' set of users together with the error.
            Return New responseUtilizadores(sucesso, mensagemErro, LObjsUtilizadores)
        End Function

        ''' <summary>
        ''' Every enrolment of the school year in the subsystems the school has: the regular ones by the
        ''' enrolment's class, the vocational and adult ones by their enrolment lines' classes.
        ''' </summary>
        Friend Function MatriculasDoAno(ByVal AnoLetivo As Integer) As List(Of MatriculaAno)
            ' Rows are appended regular first, then vocational, then adult. Build depends on this
            ' order when it chooses the guardian.
            Dim L As New List(Of MatriculaAno)
            If SubSistema.TemRegular Then
                ' The DAL's qualified column names are aliased to PK_Matricula, FK_Aluno, PK_Turma
                ' and FK_EE, which lets one row reader serve this query and the shared one below.
                ' The join on the class restricts the rows to the requested school year.
                Dim q As String = "SELECT " & DALENSINOBASICO.Matricula.Pk_MatriculaColumn.QualifiedName & " PK_Matricula, " & DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & " FK_Aluno, " & DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName & " PK_Turma, " &
                                  DALENSINOBASICO.Matricula.Fk_EncarregadoEducacaoColumn.QualifiedName & " FK_EE " &
                                  "FROM " & DALENSINOBASICO.Tables.Matricula & " INNER JOIN " & DALENSINOBASICO.Tables.Turma & " ON " &
                                  DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName & " = " & DALENSINOBASICO.Turma.Pk_TurmaColumn.QualifiedName & " " &
                                  "WHERE (" & DALENSINOBASICO.Turma.AnoLectivoColumn.QualifiedName & " = @AnoLetivo)"
                ' Each r.Try is given 0 as its fallback, so a missing value becomes 0 in the
                ' record.
                For Each r As DataRow In SQL.Q(BdItem.EnsinoBasico_Regular, q, SQL.Parameter("AnoLetivo", AnoLetivo)).Rows
                    L.Add(New MatriculaAno With {.Prefixo = Turmas.PrefixoRegular, .IDMatricula = r.Try("PK_Matricula", 0), .IDAluno = r.Try("FK_Aluno", 0), .IDTurma = r.Try("PK_Turma", 0), .IDEncarregado = r.Try("FK_EE", 0)})
                Next
            End If
            ' DISTINCT collapses the many lines of one enrolment that lead to the same class into
            ' one row per enrolment and class. The guardian column is aliased FK_EE to match the
            ' regular query.
            Dim qM As String = "SELECT DISTINCT M_Matricula.PK_Matricula, M_Matricula.FK_Aluno, M_Turma.PK_Turma, M_Matricula.EncarregadoEducacao FK_EE FROM M_Matricula " &
                               "JOIN M_LinhaMatricula ON M_Matricula.PK_Matricula = M_LinhaMatricula.FK_Matricula " &
                               "JOIN M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno " &
                               "JOIN M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular " &
                               "JOIN M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma " &
                               "WHERE (M_Turma.AnoLectivo = @AnoLetivo)"
            If SubSistema.TemProfissional Then
                ' The vocational and adult subsystems run the same SQL text, each against its own
                ' database. The prefix alone records where a row came from.
                For Each r As DataRow In SQL.Q(BdItem.EnsinoBasico_Profissional, qM, SQL.Parameter("AnoLetivo", AnoLetivo)).Rows
                    L.Add(New MatriculaAno With {.Prefixo = Turmas.PrefixoProfissional, .IDMatricula = r.Try("PK_Matricula", 0), .IDAluno = r.Try("FK_Aluno", 0), .IDTurma = r.Try("PK_Turma", 0), .IDEncarregado = r.Try("FK_EE", 0)})
                Next
            End If
            If SubSistema.TemRecorrente Then
                For Each r As DataRow In SQL.Q(BdItem.EnsinoBasico_Recorrente, qM, SQL.Parameter("AnoLetivo", AnoLetivo)).Rows
                    L.Add(New MatriculaAno With {.Prefixo = Turmas.PrefixoRecorrente, .IDMatricula = r.Try("PK_Matricula", 0), .IDAluno = r.Try("FK_Aluno", 0), .IDTurma = r.Try("PK_Turma", 0), .IDEncarregado = r.Try("FK_EE", 0)})
                Next
            End If
            ' Subsystems the school lacks add nothing, so with none enabled the list is empty.
            Return L
        End Function

    End Class
End Namespace
