' Queries for one class (Turma) that feed screens and reports. They cover its students with their
' MatriculaAlunoCEFECT company, monitor and supervising-teacher data, a student's other enrolments
' in the same school year, the class director, and per-student year and class labels. They also
' cover the OfertaTurno records hanging off each OfertaCurricular. Each method runs its own
' SubSonic query, or one raw SQL string, into a DataTable and reshapes the rows into DTOs or
' dictionaries. Apart from the DaListaDisciplinasAluno wrappers, DaNumeroTurnos is the only method
' that builds on another: it parses the "flag#Numero" strings produced by VerificaSeTemTurnos.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports ServiceStack.Text

Namespace EnsinoBasico
Partial Public Class TurmaServiceNovoLayout

    ''' <summary>
    ''' Builds one DTO per enrolment row of the class. The list is assembled from three sources: the
    ''' class enrolments, student identities from UtilService, and the MatriculaAlunoCEFECT records
    ''' for the class's course, with supervising-teacher names resolved in a single batch lookup.
    ''' </summary>
    Public Function DaListaAlunosCEFECT(ByVal pkTurma As Integer) As List(Of DTOAlunosCEFECT)
        Dim res As New List(Of DTOAlunosCEFECT)

        ' Grouping on order number, student and enrolment gives one row per distinct combination.
        ' A student enrolled twice in the class therefore yields two rows, and so two DTOs.
        Dim dtAlunos As DataTable = DB.Select(SubsonicExtensions.Group(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem"),
                                              SubsonicExtensions.Group(Matricula.Fk_AlunoColumn, "Fk_Aluno"),
                                              SubsonicExtensions.Group(Matricula.Pk_MatriculaColumn, "Pk_Matricula")).
            From(Matricula.Schema).
            InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
            Where(Turma.Columns.Pk_Turma).IsEqualTo(pkTurma).
            ExecuteDataSet().Tables(0)

        Dim listaPkAlunos As List(Of Integer) = dtAlunos.Distinct("Fk_Aluno")
        ' An empty class returns here, before the identity lookups and before an In() filter with
        ' an empty list is built.
        If listaPkAlunos.Count = 0 Then
            Return res
        End If
        Dim dictAlunos As Dictionary(Of Integer, DALIDENT.IdentAluno) = UtilService.DaIdentAlunos(listaPkAlunos)

        Dim service As New CurriculosService
        ' The course of the class limits the MatriculaAlunoCEFECT records to that course only.
        Dim curso As DTOCursoTurma = service.DaCursoDaTurma(pkTurma)

        ' The left joins keep records that have no monitor, or whose monitor has no company; those
        ' columns come back empty and are read through DataRows.Try below.
        Dim dtMatriculasCEF As DataTable = DB.Select(MatriculaAlunoCEFECT.Columns.Pk_MatriculaAlunoCEFECT & " Pk_MatriculaAlunoCEFECT",
                                                     MatriculaAlunoCEFECT.Fk_EmpresaColumn.QualifiedName & " Fk_Empresa",
                                                     Empresa.Columns.DesignacaoSocial & " DesignacaoSocial",
                                                     MatriculaAlunoCEFECT.Columns.Fk_Monitor & " Fk_Monitor",
                                                     MonitorEmpresa.Columns.NomeReduzido & " NomeReduzido",
                                                     MonitorEmpresa.Columns.Nome & " Nome",
                                                     MatriculaAlunoCEFECT.Columns.Fk_ProfessorOrientador & " Fk_ProfessorOrientador",
                                                     MatriculaAlunoCEFECT.Columns.Fk_Aluno & " Fk_Aluno").
            From(MatriculaAlunoCEFECT.Schema).
            LeftOuterJoin(MonitorEmpresa.Pk_MonitorEmpresaColumn, MatriculaAlunoCEFECT.Fk_MonitorColumn).
            LeftOuterJoin(Empresa.Pk_EmpresaColumn, MonitorEmpresa.Fk_EmpresaColumn).
            Where(MatriculaAlunoCEFECT.Columns.Fk_Curso).IsEqualTo(curso.PK_Curso).
            And(MatriculaAlunoCEFECT.Columns.Fk_Aluno).In(listaPkAlunos).
            ExecuteDataSet().Tables(0)

        Dim listaPkProfessoresOrientadores As List(Of Integer) = dtMatriculasCEF.Distinct("Fk_ProfessorOrientador")
        Dim dictProfOrientadores As Dictionary(Of Integer, DALIDENT.Professor) = UtilService.DaIdentProfs(listaPkProfessoresOrientadores)


        For Each r As DataRow In dtAlunos.Rows
            Dim pkAluno As Integer = r("Fk_Aluno")
            Dim pkMatriculaAlunoCEFECT As Integer = 0
            Dim pkEmpresa As Integer = 0
            Dim pkMonitor As Integer = 0
            Dim pkProfOrientador As Integer = 0
            Dim nomeProfOrientador As String = ""
            Dim designacaoSocialEmpresa As String = ""
            Dim nomeMonitor As String = ""
            Dim nomeReduzidoMonitor As String = ""
            Dim nomeReduzidoProfOrientador As String = ""

            ' Only the first matching MatriculaAlunoCEFECT row is used. With none, the IDs stay 0
            ' and the names stay empty.
            Dim listaRegs As DataRow() = dtMatriculasCEF.Select("Fk_Aluno = " & pkAluno)
            If listaRegs.Count > 0 Then
                pkMatriculaAlunoCEFECT = DataRows.Try(listaRegs(0), "Pk_MatriculaAlunoCEFECT", 0)
                pkEmpresa = DataRows.Try(listaRegs(0), "Fk_Empresa", 0)
                designacaoSocialEmpresa = DataRows.Try(listaRegs(0), "DesignacaoSocial")
                pkMonitor = DataRows.Try(listaRegs(0), "Fk_Monitor", 0)
                nomeReduzidoMonitor = DataRows.Try(listaRegs(0), "NomeReduzido")
                nomeMonitor = DataRows.Try(listaRegs(0), "Nome")
                pkProfOrientador = DataRows.Try(listaRegs(0), "Fk_ProfessorOrientador", 0)
                ' A professor that DaIdentProfs does not resolve, including 0 from an empty
                ' column, leaves the names empty.
                If dictProfOrientadores.ContainsKey(pkProfOrientador) Then
                    nomeReduzidoProfOrientador = dictProfOrientadores(pkProfOrientador).NomeReduzido
                    nomeProfOrientador = dictProfOrientadores(pkProfOrientador).Nome
                End If
            End If

            ' Direct indexing needs every student of the class to have been resolved by
            ' DaIdentAlunos.
            Dim aluno As DALIDENT.IdentAluno = dictAlunos(pkAluno)

            ' The first argument is the MatriculaAlunoCEFECT key (0 without a record), while the
            ' last is the class enrolment's own Pk_Matricula.
            res.Add(New DTOAlunosCEFECT(pkMatriculaAlunoCEFECT,
                                aluno.NumeroProcesso,
                                DataRows.Try(r, "NumeroOrdem", 0),
                                pkAluno,
                                aluno.Nome,
                                pkEmpresa,
                                designacaoSocialEmpresa,
                                pkMonitor,
                                nomeMonitor,
                                nomeReduzidoMonitor,
                                pkProfOrientador,
                                nomeProfOrientador,
                                nomeReduzidoProfOrientador,
                                DataRows.Try(r, "Pk_Matricula", 0)))

        Next

        Return res
    End Function

    ''' <summary>
    ''' Maps each other enrolment of the same student in the given school year to its class. The
    ''' given enrolment is excluded, and so is the class pkTurma when it is positive.
    ''' </summary>
    Public Function DaPKMatriculaEPKTurmaAlunoDoutraTurmaMesmoAno(ByVal pkMatricula As Integer, ByVal anoLectivo As Integer, Optional ByVal pkTurma As Integer = 0) As Dictionary(Of Integer, Integer)
        Dim res As New Dictionary(Of Integer, Integer)

        ' The enrolment is loaded only to learn which student to search for.
        Dim mat As New Matricula(pkMatricula)

        Dim query = DB.Select(Matricula.Columns.Pk_Matricula & " Pk_Matricula", Turma.Columns.Pk_Turma & " Pk_Turma").
                      From(Matricula.Schema).
                      InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
                      Where(Matricula.Columns.Fk_Aluno).IsEqualTo(mat.Fk_Aluno).
                      And(Matricula.Columns.Pk_Matricula).IsNotEqualTo(pkMatricula).
                      And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo)

        ' The extra condition is appended to the same query object, so it has to be added before
        ' ExecuteDataSet.
        If (pkTurma > 0) Then
            query.And(Matricula.Columns.Fk_Turma).IsNotEqualTo(pkTurma)
        End If

        Dim dt = query.ExecuteDataSet().Tables(0)

        Return dt.ToDictionary(Of Integer, Integer)("Pk_Matricula", "Pk_Turma")

    End Function

    ''' <summary>
    ''' Loads the class and then its director as a Professor, and returns the director's name.
    ''' </summary>
    Public Function DaDirectorTurma(ByVal pkTurma As Integer) As String
        Dim turmaObj As New Turma(pkTurma)
        Dim prof As New DALIDENT.Professor(turmaObj.Fk_ProfessorDirectorTurma)

        Return prof.Nome

    End Function

    Public Function DaPKDirectorTurma(ByVal pkTurma As Integer) As Integer
        Dim turmaObj As New Turma(pkTurma)
        Return turmaObj.Fk_ProfessorDirectorTurma

    End Function

    ''' <summary>
    ''' Returns, per student ID, a list of three strings: the enrolment key, a school-year label and
    ''' the class designation. Only one student is included when idAluno is positive.
    ''' </summary>
    Public Function DaListaAlunosTurmaParaEB014(ByVal idTurma As Integer, idAluno As Integer) As Dictionary(Of Integer, List(Of String))
        Dim utilServ As New UtilService
        Dim lista = New Dictionary(Of Integer, List(Of String))
        Dim dt = DB.Select(
                 New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "Fk_Aluno", SubSonic.AggregateFunction.GroupBy),
                 New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "Pk_Matricula", SubSonic.AggregateFunction.GroupBy),
                 New SubSonic.Aggregate(Turma.DesignacaoColumn, "Designacao", SubSonic.AggregateFunction.GroupBy),
                 New SubSonic.Aggregate(Matricula.Fk_NivelColumn, "Fk_Ano", SubSonic.AggregateFunction.GroupBy),
                 New SubSonic.Aggregate(Matricula.Fk_TipoEnsinoColumn, "Fk_TipoEnsino", SubSonic.AggregateFunction.GroupBy),
                 New SubSonic.Aggregate(Matricula.Fk_AnoRegularColumn, "Fk_AnoRegular", SubSonic.AggregateFunction.GroupBy)
                 ).
                From(Matricula.Schema).
                InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
                Where(Matricula.Columns.Fk_Turma).IsEqualTo(idTurma)
        If idAluno > 0 Then
            dt.And(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno)
        End If
        Dim dTable = dt.ExecuteDataSet.Tables(0)
        ' Both Fk_Ano and Fk_AnoRegular of every row are gathered, zeros dropped and duplicates
        ' removed, so the year names come from one lookup call.
        Dim dictAnos = utilServ.DaListaNomeAnoEscolar(dTable.Rows.Cast(Of DataRow).SelectMany(Function(x) {DataRows.Try(x, "Fk_Ano", 0), DataRows.Try(x, "Fk_AnoRegular", 0)}).Where(Function(x) x > 0).Distinct.ToList)
        ' An empty NomeAnoEscolar under key 0 lets a zero year ID resolve to a blank object
        ' instead of a missing key.
        dictAnos(0) = New DALIDENT.NomeAnoEscolar()
        For Each r As DataRow In dTable.Rows
            Dim listaInfoAluno As New List(Of String)
            Dim idAnoEscolaridadeMEC As Integer = CursoArtisticoHelper.DaIdAnoEscolaridadeMatricula(DataRows.Try(r, "Fk_Ano", 0), DataRows.Try(r, "Fk_TipoEnsino", 0), DataRows.Try(r, "Fk_AnoRegular", 0), idTurma)
            listaInfoAluno.Add(DataRows.Try(r, "Pk_Matricula", 0))
            ' IDs 5 to 8 use the year's Designacao followed by "º". Every other ID uses the
            ' abbreviated name with " ano" removed, so "X ano" becomes "X".
            If {5, 6, 7, 8}.Contains(idAnoEscolaridadeMEC) Then
                listaInfoAluno.Add(dictAnos(idAnoEscolaridadeMEC).Designacao & "º")
            Else
                listaInfoAluno.Add(dictAnos(idAnoEscolaridadeMEC).NomeAbreviadoParaTurma.Replace(" ano", ""))
            End If
            listaInfoAluno.Add(r("Designacao"))


            ' Keyed by student, so when a student has several enrolment rows the last one read
            ' wins.
            lista(r("Fk_Aluno")) = listaInfoAluno

        Next
        Return lista
    End Function


    ''' <summary>
    ''' Returns one row per (Fk_Turma, Fk_Disciplina) pair that has OfertaTurno records, with the
    ''' highest Numero as column Turnos.
    ''' </summary>
    Public Function DaNumeroMaximoTurnos(idsDisciplinas As List(Of Integer), idsTurmas As List(Of Integer)) As DataTable
        Dim util As New UtilService

        ' Only SELECT and FROM come from the builder. The joins, the WHERE clause with the IDs
        ' written into the text by BuildIN, and the GROUP BY are appended as plain strings, which
        ' is why the query runs with an empty parameter set.
        Dim sqlTexto As String = DB.Select("MAX(" & OfertaTurno.Columns.Numero & ") AS Turnos", MatrizCurricular.Columns.Fk_Disciplina & " AS Fk_Disciplina", OfertaCurricular.Columns.Fk_Turma & " AS Fk_Turma").
                            From(MatrizCurricular.Schema).BuildSqlStatement + " JOIN " + Tables.OfertaCurricular + " ON " + MatrizCurricular.Columns.Pk_MatrizCurricular + " = " + OfertaCurricular.Columns.Fk_MatrizCurricular + " JOIN " +
                            Tables.OfertaTurno + " ON " + OfertaCurricular.Columns.Pk_OfertaCurricular + " = " + OfertaTurno.Columns.Fk_OfertaCurricular + " WHERE " + OfertaCurricular.Columns.Fk_Turma + " IN " + UtilService.BuildIN(idsTurmas, "") _
                            + " AND " + MatrizCurricular.Columns.Fk_Disciplina + " IN " + UtilService.BuildIN(idsDisciplinas, "") + " GROUP BY " + OfertaCurricular.Columns.Fk_Turma + ", " + MatrizCurricular.Columns.Fk_Disciplina

        Return SQL.Q(SubsonicProviderHelpers.Basico, sqlTexto, SQL.EmptyParam)

    End Function


    ''' <summary>
    ''' Takes the entry enumerated last from VerificaSeTemTurnos. Because rows there are ordered by
    ''' offer and then by Numero, this is the highest Numero of the last offer; with entries
    ''' "False#1" and then "True#2", the result is 2.
    ''' </summary>
    Public Function DaNumeroTurnos(pkTurma As Integer, pkDisciplina As Integer) As Integer
        Dim dic As Dictionary(Of Integer, String) = VerificaSeTemTurnos(pkTurma, {pkDisciplina})
        ' Last() throws when the class has no OfertaTurno for the discipline, so at least one must
        ' exist.
        Dim item As KeyValuePair(Of Integer, String) = dic.Last()

        ' The text after "#" is the Numero, converted implicitly to the Integer return type.
        Return Split(item.Value, "#").Last()

    End Function

    Public Function DaNumeroTurnoPelaOferta(ByVal idOfertaTurno As Integer) As Integer
        Dim turno As New OfertaTurno(idOfertaTurno)

        Return turno.Numero
    End Function

    ''' <summary>
    ''' Maps each OfertaTurno key to "flag#Numero", where the flag is True when its OfertaCurricular
    ''' has more than one OfertaTurno. For example, offer 10 with turnos 100 (Numero 1) and 101
    ''' (Numero 2) gives 100 =&gt; "False#1", then 101 =&gt; "True#2" with 100 rewritten to
    ''' "True#1".
    ''' </summary>
    Public Function VerificaSeTemTurnos(idTurma As Integer, idsDisciplinas As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
        Dim res As New Dictionary(Of Integer, String)()

        Using dt As DataTable = DB.Select(
                        SubsonicExtensions.Group(OfertaTurno.Pk_OfertaTurnoColumn, "Pk_OfertaTurno"),
                        SubsonicExtensions.Group(OfertaTurno.Fk_OfertaCurricularColumn, "Fk_OfertaCurricular"),
                        SubsonicExtensions.Group(OfertaTurno.NumeroColumn, "Numero")).
                    From(OfertaTurno.Schema).
                    InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                    InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                    Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).
                    And(MatrizCurricular.Columns.Fk_Disciplina).In(idsDisciplinas).
                    OrderAsc(OfertaTurno.Columns.Fk_OfertaCurricular).
                    OrderAsc(OfertaTurno.Columns.Numero).
                    ExecuteDataSet().Tables(0)

            Dim ultimoTurnoPorOferta As New Dictionary(Of Integer, Integer)

            For Each dr As DataRow In dt.Rows
                Dim pkOferta As Integer = CInt(dr("Fk_OfertaCurricular"))
                Dim pkOfertaTurno As Integer = CInt(dr("Pk_OfertaTurno"))

                ' The check is made against the previous OfertaTurno seen for this offer; the
                ' first OfertaTurno of an offer starts as False.
                Dim jaTinhaSidoDefinidoOutroTurnoParaAMesmaOferta As Boolean = ultimoTurnoPorOferta.ContainsKey(pkOferta)

                res.Item(pkOfertaTurno) = jaTinhaSidoDefinidoOutroTurnoParaAMesmaOferta & "#" & CInt(dr("Numero"))

                If jaTinhaSidoDefinidoOutroTurnoParaAMesmaOferta Then
                    Dim pkOfertaTurnoAnterior As Integer = ultimoTurnoPorOferta(pkOferta)
                    ' The earlier entry is upgraded to True while its Numero is kept. A third
                    ' OfertaTurno repeats this for the second one, so every OfertaTurno of a
                    ' multi-entry offer ends as True.
                    res.Item(pkOfertaTurnoAnterior) = True & "#" & res.Item(pkOfertaTurnoAnterior).Split("#")(1)
                End If

                ' Records this OfertaTurno as the latest for its offer, for the next row to
                ' update.
                ultimoTurnoPorOferta.Item(pkOferta) = pkOfertaTurno

            Next
        End Using

        Return res
    End Function

    ''' <summary>
    ''' Marks with True each OfertaCurricular of the class and disciplines that has an OfertaTurno
    ''' numbered above 1. Offers without one are absent rather than False.
    ''' </summary>
    Public Function HashOfertaCurricularComTurnos(idTurma As Integer, idsDisciplinas As IEnumerable(Of Integer)) As Dictionary(Of Integer, Boolean)
        Dim res As New Dictionary(Of Integer, Boolean)

        Dim dt As DataTable = DB.Select(OfertaTurno.Columns.Fk_OfertaCurricular).
                    From(OfertaTurno.Schema).
                    InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                    InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                    Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).
                    And(MatrizCurricular.Columns.Fk_Disciplina).In(idsDisciplinas).
                    And(OfertaTurno.Columns.Numero).IsGreaterThan(1).
                    ExecuteDataSet().Tables(0)

        For Each dr As DataRow In dt.Rows
            res(UtilService.CInteger(dr("Fk_OfertaCurricular"))) = True
        Next

        Return res
    End Function

    ''' <summary>
    ''' Groups OfertaTurno keys under their OfertaCurricular. Offers with no OfertaTurno get no key,
    ''' and an empty input returns an empty dictionary without querying.
    ''' </summary>
    Public Function HashIdsTurnosPorOfertaCurricular(idsOfertasCurriculares As IEnumerable(Of Integer)) As Dictionary(Of Integer, List(Of Integer))
        Dim res As New Dictionary(Of Integer, List(Of Integer))
        If Not idsOfertasCurriculares.HasItems() Then
            Return res
        End If

        Dim util As New UtilService

        ' Para não ter problemas com o comprimento máximo de queries (SQL), pesquisamos por subgrupos de Fk_Oferta
        For Each subGrupo In util.GetSplittedList(idsOfertasCurriculares.ToList, 2000)

            Dim dt As DataTable = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno, OfertaTurno.Columns.Fk_OfertaCurricular).
                From(OfertaTurno.Schema).
                Where(OfertaTurno.Columns.Fk_OfertaCurricular).In(subGrupo).
                ExecuteDataSet().Tables(0)

            For Each dr As DataRow In dt.Rows

                ' Both columns are read by their column names, because the select lists them
                ' without aliases.
                Dim pkOferta As Integer = DataRows.Try(dr, OfertaTurno.Columns.Fk_OfertaCurricular, 0)
                If Not res.ContainsKey(pkOferta) Then
                    res(pkOferta) = New List(Of Integer)
                End If
                ' AddIfNotExists keeps each OfertaTurno key once per offer.
                res(pkOferta).AddIfNotExists(DataRows.Try(dr, OfertaTurno.Columns.Pk_OfertaTurno, 0))
            Next
        Next

        Return res
    End Function

    ''' <summary>
    ''' Single MAX aggregate over all OfertaTurno records of the class's offers, read back from the
    ''' one-row result.
    ''' </summary>
    Public Function DaNumeroTurnoMaximoPorTurma(idTurma As Integer) As Integer
        Dim dt As DataTable = DB.Select(New SubSonic.Aggregate(OfertaTurno.NumeroColumn, "NumeroTurnos", SubSonic.AggregateFunction.Max)).
            From(OfertaCurricular.Schema).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
            Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).
            ExecuteDataSet().Tables(0)

        Return dt.Distinct(Of Integer)("NumeroTurnos").Max
    End Function

    ''' <summary>
    ''' A class counts as deletable when no teacher assigned through OfertaProfessor to its
    ''' OfertaTurno records has a ProfessorSumario for that class.
    ''' </summary>
    Public Function VerificaSePodeApagarTurma(pkTurma As Integer) As Boolean

        Dim dt As DataTable
        Dim lstFKProfessor As List(Of Integer) = DB.Select(New SubSonic.Aggregate(OfertaProfessor.Fk_ProfessorColumn, "FK_Professor", SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, SubSonic.AggregateFunction.GroupBy)).From(OfertaCurricular.Schema).
                     InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                     InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                     Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteDataSet().Tables(0).Distinct(Of Integer)("FK_Professor")

        ' With no assigned teachers there is nothing to check, and the In() filter below is never
        ' built with an empty list.
        If lstFKProfessor.Count = 0 Then
            Return True
        End If

        dt = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario).
               From(ProfessorSumario.Schema).
               Where(ProfessorSumario.Columns.Fk_Professor).In(lstFKProfessor).
               And(ProfessorSumario.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteDataSet.Tables(0)

        Return dt.Rows.Count = 0

    End Function


    ''' <summary>
    ''' Forwards to the five-argument overload with True as the last argument.
    ''' </summary>
    Public Function DaListaDisciplinasAluno(ByVal pkTurma As Integer, ByVal pkMatricula As Integer, ByVal soMatriculado As Boolean, ByVal mostrarTodasDiscPauta As Boolean) As List(Of DTODisciplinaAluno)
        Return DaListaDisciplinasAluno(pkTurma, pkMatricula, soMatriculado, mostrarTodasDiscPauta, True)
    End Function

    ''' <summary>
    ''' Fixes mostrarTodasDiscPauta to True and the last argument to False; these two values are the
    ''' only difference from the four-argument wrapper.
    ''' </summary>
    Public Function DaListaDisciplinasAlunoRegAvaliacoes(ByVal pkTurma As Integer, ByVal pkMatricula As Integer, ByVal soMatriculado As Boolean) As List(Of DTODisciplinaAluno)
        Return DaListaDisciplinasAluno(pkTurma, pkMatricula, soMatriculado, True, False)
    End Function

End Class
End Namespace
