' Manages one re-enrolment record per student and school year. The instance Save writes a
' student's course choice into the record for that student and year. Get rebuilds the editable
' rows for a year from several sources: the stored records, the student identity table, the
' current-year and next-year basic enrolments, and, optionally, next-year professional enrolments.
' GetListaTurmasParaRenovacao lists the destination classes a row can point to, with professional
' ids prefixed "P". The shared Save then creates the enrolments and writes the chosen destination
' back into each record, and SaveEEInfo updates only the EE contact columns.
Imports System.Data.SqlClient
Imports TalroZo.Consulta
Imports TalroZo.EnsinoBasico
Imports TalroZo.DALDTOs
Imports InovarDal.DALIDENT
Imports EnsinoBasicoDAL = InovarDal.DALENSINOBASICO
Imports ProfissionalDAL = BriteRix.DAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data

Public Class RenovacaoMatriculaProVoc

#Region "Declarations"

    ''' <summary>
    ''' Looks up the key of any existing record for this year and student, then builds the model
    ''' from that key so the course choice is written to that student's record for the year.
    ''' </summary>
    Public Sub Save(anoLetivo As Integer, idAluno As Integer, curso As String)

        Dim id As Integer = DB.Select(RenovacaoMatriculaVocPro.Columns.Pk_RenovacaoMatriculaVocPro).From(RenovacaoMatriculaVocPro.Schema).Where(RenovacaoMatriculaVocPro.Columns.AnoLetivo).IsEqualTo(anoLetivo).And(RenovacaoMatriculaVocPro.Columns.Fk_Aluno).IsEqualTo(idAluno).ExecuteDataSet.Tables(0).FirstCell(Of Integer)(0)

        Dim modelToSave As New RenovacaoMatriculaVocPro(id)

        modelToSave.Fk_Aluno = idAluno
        modelToSave.AnoLetivo = anoLetivo
        modelToSave.Curso = curso

        modelToSave.Save()

    End Sub

    ''' <summary>
    ''' Returns one Renovacao per stored record of the given year. Class data is fetched in bulk
    ''' into dictionaries keyed by student id instead of being queried per record. When
    ''' temProfissional is False the professional lookup is skipped, so no row can be marked with a
    ''' professional destination.
    ''' </summary>
    Public Shared Function [Get](anoLetivo As Integer, temProfissional As Boolean) As List(Of Renovacao)

        Dim res As RenovacaoMatriculaVocProCollection = New RenovacaoMatriculaVocProCollection().Where(RenovacaoMatriculaVocPro.Columns.AnoLetivo, anoLetivo).Load()

        ' Returning early keeps the later IN filters from running with an empty id list.
        If res.Count = 0 Then Return New List(Of Renovacao)

        ' Distinct keeps each student id once in the IN lists even when several records share it.
        Dim listaIdAlunos As List(Of Integer) = res.Select(Function(x) x.Fk_Aluno).Distinct.ToList

        Dim colIdentAluno = New IdentAlunoCollection().Where(IdentAluno.Columns.Pk_IdentAluno, Comparison.In, listaIdAlunos).Load().GetList

        ' Both calls use the same tuple layout: (enrolment id, class id, year id, designation,
        ' status text). The second call looks one school year ahead to find where the student is
        ' already placed.
        Dim dicTurmaMatriculaAnoAtual As Dictionary(Of Integer, Tuple(Of Integer, Integer, Integer, String, String)) = GetListaTurmasEMatriculasAlunos(listaIdAlunos, anoLetivo)
        Dim dicTurmaMatriculaAnoSeguinte As Dictionary(Of Integer, Tuple(Of Integer, Integer, Integer, String, String)) = GetListaTurmasEMatriculasAlunos(listaIdAlunos, anoLetivo + 1)

        Dim dicTurmaMatriculaProAnoSeguinte As New Dictionary(Of Integer, Tuple(Of String, String))
        ' Left empty when temProfissional is False, so every later Try on it returns the empty
        ' default.
        If temProfissional Then dicTurmaMatriculaProAnoSeguinte = GetListaTurmasEMatriculasProfissional(listaIdAlunos, anoLetivo + 1)

        Dim lista As New List(Of Renovacao)

        For Each r As RenovacaoMatriculaVocPro In res

            Dim aluno As IdentAluno = colIdentAluno.Find(Function(x) x.Pk_IdentAluno = r.Fk_Aluno)
            ' These defaults survive unchanged for a student with no current-year enrolment, so
            ' such a row shows no class and no destination, and transita stays True.
            Dim idTurma As String = ""
            Dim turma As String = ""
            Dim transita As Boolean = True
            Dim nomeTurmaDestino As String = ""
            Dim idTurmaDestino As String = ""
            Dim idAnoTurmaDestino As Integer = 0
            Dim temTurmasDestinoPro As Boolean = False


            ' The default tuple has enrolment id 0, which the next test treats as no enrolment in
            ' this year.
            Dim tr As Tuple(Of Integer, Integer, Integer, String, String) = dicTurmaMatriculaAnoAtual.Try(r.Fk_Aluno, New Tuple(Of Integer, Integer, Integer, String, String)(0, 0, 0, "", ""))
            If tr.Item1 <> 0 Then

                Dim idTurmaDB As Integer = tr.Item2
                Dim idAnoTurmaDB As Integer = tr.Item3
                Dim designacaoTurmaDB As String = tr.Item4
                Dim idMatriculaDB As Integer = tr.Item1
                Dim estadoDB As String = tr.Item5

                ' The "B" prefix marks a basic-education class in the row; professional ids use
                ' "P" elsewhere in this class.
                idTurma = "B" & idTurmaDB
                turma = New NomeAnoEscolar(idAnoTurmaDB).NomeAbreviadoParaTurma & " " & designacaoTurmaDB

                'transita
                If Lists.IsIn(idAnoTurmaDB, 14, 15, 16) Then

                    ' For year ids 14, 15 and 16, the outcome is taken from the evaluation linked
                    ' to this enrolment and class, not from the status text.
                    Dim avaliacao As EnsinoBasicoDAL.AvaliacaoMatriculaTurma = EnsinoBasicoDAL.DB.Select() _
                                    .From(EnsinoBasicoDAL.Tables.AvaliacaoMatriculaTurma) _
                                    .Where(EnsinoBasicoDAL.AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(idMatriculaDB) _
                                    .And(EnsinoBasicoDAL.AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(idTurmaDB).ExecuteAsCollection(Of EnsinoBasicoDAL.AvaliacaoMatriculaTurmaCollection)().FirstOrDefault

                    ' No evaluation row counts as not passing.
                    If avaliacao Is Nothing Then
                        transita = False
                    Else
                        ' Only evaluation ids 1 and 3 count as passing; every other id gives
                        ' False.
                        transita = Lists.IsIn(avaliacao.Fk_AvaliacaoMatricula, 1, 3)
                    End If
                Else
                    ' The status text is upper-cased first, so "Transita" and "TRANSITA" both
                    ' match.
                    transita = Lists.IsIn(estadoDB.ToUpper(), "TRANSITA", "CONCLUIU", "APROVADO")
                End If

                ' An existing basic enrolment in the following year fills the destination. Its
                ' class id is stored here without the "B" prefix.
                Dim tre As Tuple(Of Integer, Integer, Integer, String, String) = dicTurmaMatriculaAnoSeguinte.Try(r.Fk_Aluno, New Tuple(Of Integer, Integer, Integer, String, String)(0, 0, 0, "", ""))
                If tre.Item1 <> 0 Then

                    Dim idTurmaDbAnoSeguinte As Integer = tre.Item2
                    Dim idAnoTurmaDbAnoSeguinte As Integer = tre.Item3

                    ' The integer class id is converted implicitly to the string property, for
                    ' example 52 becomes "52".
                    idTurmaDestino = idTurmaDbAnoSeguinte
                    idAnoTurmaDestino = idAnoTurmaDbAnoSeguinte
                    nomeTurmaDestino = New NomeAnoEscolar(tre.Item3).NomeAbreviadoParaTurma & " " & tre.Item4

                End If

                ' ver se tem matricula de pro no ano seguinte

                If temProfissional Then

                    ' A professional enrolment found for next year replaces any basic destination
                    ' set just above, because it is checked afterwards.
                    Dim trp = dicTurmaMatriculaProAnoSeguinte.Try(r.Fk_Aluno, New Tuple(Of String, String)("", ""))
                    ' Real entries always begin with "P", so an empty first item can only be the
                    ' default.
                    If trp.Item1 <> "" Then

                        idTurmaDestino = trp.Item1
                        ' 14 matches the only year id the professional lookup accepts.
                        idAnoTurmaDestino = 14
                        temTurmasDestinoPro = True
                        nomeTurmaDestino = trp.Item2

                    End If

                End If

            End If

            ' The record key is carried in id so that the shared Save and SaveEEInfo can reload
            ' the same record later.
            lista.Add(New Renovacao() _
                  With {.id = r.Pk_RenovacaoMatriculaVocPro, _
                        .idAluno = r.Fk_Aluno, _
                        .nome = aluno.Nome, _
                        .processo = aluno.NumeroProcesso, _
                        .numIdentificacao = aluno.OutroDocIdent, _
                        .idTurma = idTurma, _
                        .turma = turma, _
                        .transita = transita, _
                        .curso = r.Curso, _
                        .nomeTurmaDestino = nomeTurmaDestino, _
                        .idTurmaDestino = idTurmaDestino, _
                        .idAnoTurmaDestino = idAnoTurmaDestino, _
                        .turmasDestinoPro = temTurmasDestinoPro, _
                        .idTipoEE = r.TipoEE, _
                        .cpEE = r.CodPostalEE, _
                        .localidadeEE = r.LocalidadeEE, _
                        .moradaEE = r.MoradaEE, _
                        .telefoneEE = r.TelefoneEE, _
                        .nomeEE = r.NomeEE, _
                        .EMR = r.EMRStatus, _
                         .Confisao = r.EMRDescricao _
            })
        Next

        Return lista

    End Function
    ''' <summary>
    ''' Maps each student to one enrolment in the given school year. The rows are ordered by
    ''' enrolment date with the newest first, so the first row kept for a student is the latest
    ''' enrolment. For example, if student 7 has an older row in class 40 and a newer row in class
    ''' 52, the dictionary holds the class 52 row.
    ''' </summary>
    Private Shared Function GetListaTurmasEMatriculasAlunos(lIdAlunos As List(Of Integer), anoLetivo As Integer) As Dictionary(Of Integer, Tuple(Of Integer, Integer, Integer, String, String))

        Dim dt As DataTable = EnsinoBasicoDAL.DB.Select(EnsinoBasicoDAL.Matricula.Columns.Pk_Matricula, EnsinoBasicoDAL.Matricula.Columns.Fk_Aluno, EnsinoBasicoDAL.Turma.Columns.Pk_Turma, EnsinoBasicoDAL.Turma.Columns.Fk_Ano, EnsinoBasicoDAL.Turma.Columns.Designacao, EnsinoBasicoDAL.Matricula.Columns.TransitaExtenso).From(EnsinoBasicoDAL.Turma.Schema).InnerJoin(EnsinoBasicoDAL.Matricula.Fk_TurmaColumn, EnsinoBasicoDAL.Turma.Pk_TurmaColumn).Where(EnsinoBasicoDAL.Matricula.Columns.Fk_Aluno).In(lIdAlunos).And(EnsinoBasicoDAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).OrderDesc(EnsinoBasicoDAL.Matricula.Columns.DataMatricula).ExecuteDataSet.Tables(0)

        Dim dic As New Dictionary(Of Integer, Tuple(Of Integer, Integer, Integer, String, String))

        For Each r As DataRow In dt.Rows

            ' A missing student id reads as 0, so such rows would all share key 0.
            Dim idAluno As Integer = r.Try(EnsinoBasicoDAL.Matricula.Columns.Fk_Aluno, 0)

            ' Later rows for a student who is already in the dictionary are older enrolments and
            ' are ignored.
            If Not dic.ContainsKey(idAluno) Then

                Dim idMatriculaDB As Integer = r.Try(EnsinoBasicoDAL.Matricula.Columns.Pk_Matricula, 0)
                Dim idTurmaDb As Integer = r.Try(EnsinoBasicoDAL.Turma.Columns.Pk_Turma, 0)
                Dim idAnoTurmaDb As Integer = r.Try(EnsinoBasicoDAL.Turma.Columns.Fk_Ano, 0)
                Dim designacaoDb As String = r.Try(EnsinoBasicoDAL.Turma.Columns.Designacao)
                Dim estadoDbDescricao As String = r.Try(EnsinoBasicoDAL.Matricula.Columns.TransitaExtenso)

                ' The item order here must match the Item1 to Item5 reads in Get.
                dic(idAluno) = New Tuple(Of Integer, Integer, Integer, String, String)(idMatriculaDB, idTurmaDb, idAnoTurmaDb, designacaoDb, estadoDbDescricao)

            End If

        Next

        Return dic

    End Function
    ''' <summary>
    ''' Joins class, curricular offer, turn offer, enrolment line and enrolment, limited to year id
    ''' 14. As in the basic lookup, the newest enrolment per student wins. A student with several
    ''' lines in one class can produce repeated rows, but only the first one is kept.
    ''' </summary>
    Private Shared Function GetListaTurmasEMatriculasProfissional(lIdAlunos As List(Of Integer), anoLetivo As Integer) As Dictionary(Of Integer, Tuple(Of String, String))

        Dim dt As DataTable = ProfissionalDAL.DB.Select(ProfissionalDAL.Matricula.Columns.Fk_Aluno, ProfissionalDAL.Turma.Columns.Pk_Turma, ProfissionalDAL.Turma.Columns.Designacao).From(ProfissionalDAL.Turma.Schema).InnerJoin(ProfissionalDAL.OfertaCurricular.Fk_TurmaColumn, ProfissionalDAL.Turma.Pk_TurmaColumn).InnerJoin(ProfissionalDAL.OfertaTurno.Fk_OfertaCurricularColumn, ProfissionalDAL.OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(ProfissionalDAL.LinhaMatricula.Fk_OfertaTurnoColumn, ProfissionalDAL.OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(ProfissionalDAL.Matricula.Pk_MatriculaColumn, ProfissionalDAL.LinhaMatricula.Fk_MatriculaColumn).Where(ProfissionalDAL.Matricula.Columns.Fk_Aluno).In(lIdAlunos).And(ProfissionalDAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).And(ProfissionalDAL.Turma.Columns.Fk_Ano).IsEqualTo(14).OrderDesc(ProfissionalDAL.Matricula.Columns.DataMatricula).ExecuteDataSet.Tables(0)

        Dim dic As New Dictionary(Of Integer, Tuple(Of String, String))

        For Each r As DataRow In dt.Rows

            Dim idAluno As Integer = r.Try(ProfissionalDAL.Matricula.Columns.Fk_Aluno, 0)

            If Not dic.ContainsKey(idAluno) Then

                Dim idTurmaDb As Integer = r.Try(ProfissionalDAL.Turma.Columns.Pk_Turma, 0)
                Dim designacaoDb As String = r.Try(ProfissionalDAL.Turma.Columns.Designacao)

                ' The returned pair is ready for display. For example, class 52 with designation
                ' "A" gives ("P52", "1(10) A").
                dic(idAluno) = New Tuple(Of String, String)("P" & idTurmaDb, "1(10) " & designacaoDb)

            End If

        Next

        Return dic

    End Function
    ''' <summary>
    ''' Builds the destination list shown for renewals. It starts with basic classes of the year
    ''' whose course has level 33, 34 or 35, and optionally adds the professional year-14 classes.
    ''' Professional classes carry a "P" prefix so their ids cannot clash with the plain numeric
    ''' basic ids.
    ''' </summary>
    Public Shared Function GetListaTurmasParaRenovacao(temProf As Boolean, anoLetivo As Integer) As List(Of Turma)

        ' "DISTINCT " is prepended to the first column name so that a class reached through
        ' several curricular offers appears only once.
        Dim dtEnsinoB As DataTable = EnsinoBasicoDAL.DB.Select("DISTINCT " & EnsinoBasicoDAL.Turma.Columns.Pk_Turma, EnsinoBasicoDAL.Turma.Columns.Fk_Ano, EnsinoBasicoDAL.Turma.Columns.Designacao) _
             .From(EnsinoBasicoDAL.Curso.Schema) _
             .InnerJoin(EnsinoBasicoDAL.MatrizCurricular.Fk_CursoColumn, EnsinoBasicoDAL.Curso.Pk_CursoColumn) _
             .InnerJoin(EnsinoBasicoDAL.OfertaCurricular.Fk_MatrizCurricularColumn, EnsinoBasicoDAL.MatrizCurricular.Pk_MatrizCurricularColumn) _
             .InnerJoin(EnsinoBasicoDAL.Turma.Pk_TurmaColumn, EnsinoBasicoDAL.OfertaCurricular.Fk_TurmaColumn) _
             .Where(EnsinoBasicoDAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
             .And(EnsinoBasicoDAL.Curso.Columns.Fk_NivelEnsino).In(33, 34, 35) _
             .ExecuteDataSet.Tables(0)

        Dim lTurps As New List(Of Turma)

        For Each row As DataRow In dtEnsinoB.Rows

            Dim idTurma As Integer = row.Try(EnsinoBasicoDAL.Turma.Columns.Pk_Turma, 0)
            Dim idAnoTurma As Integer = row.Try(EnsinoBasicoDAL.Turma.Columns.Fk_Ano, 0)
            Dim designacaoTurma As String = row.Try(EnsinoBasicoDAL.Turma.Columns.Designacao)

            ' The display name uses the same year-abbreviation and designation format as the
            ' current class in Get.
            lTurps.Add(New Turma() With {
                       .idTurma = idTurma,
                       .idAno = idAnoTurma,
                       .ePro = False,
                       .designacao = New NomeAnoEscolar(idAnoTurma).NomeAbreviadoParaTurma & " " & designacaoTurma
                        })

        Next

        If temProf Then

            ' The join goes through the distribution of the curricular matrix to reach the
            ' classes, and is limited to year id 14 as in the professional enrolment lookup.
            Dim dtProfissional As DataTable = ProfissionalDAL.DB.Select("DISTINCT " & ProfissionalDAL.Turma.Columns.Pk_Turma, ProfissionalDAL.Turma.Columns.Fk_Ano, ProfissionalDAL.Turma.Columns.Designacao) _
              .From(ProfissionalDAL.Curso.Schema) _
              .InnerJoin(ProfissionalDAL.MatrizCurricular.Fk_CursoColumn, ProfissionalDAL.Curso.Pk_CursoColumn) _
              .InnerJoin(ProfissionalDAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn, ProfissionalDAL.MatrizCurricular.Pk_MatrizCurricularColumn) _
              .InnerJoin(ProfissionalDAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn, ProfissionalDAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn) _
              .InnerJoin(ProfissionalDAL.Turma.Pk_TurmaColumn, ProfissionalDAL.OfertaCurricular.Fk_TurmaColumn) _
              .Where(ProfissionalDAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
              .And(ProfissionalDAL.Turma.Columns.Fk_Ano).IsEqualTo(14) _
              .ExecuteDataSet.Tables(0)

            For Each row As DataRow In dtProfissional.Rows

                Dim idTurma As Integer = row.Try(EnsinoBasicoDAL.Turma.Columns.Pk_Turma, 0)
                Dim designacaoTurma As String = row.Try(EnsinoBasicoDAL.Turma.Columns.Designacao)
                ' This is the same display prefix that GetListaTurmasEMatriculasProfissional puts
                ' on destination names.
                Dim nomeAnoPro As String = "1(10)"

                ' The "P" prefix and idAno 14 match the values Get assigns to a row with a
                ' professional destination.
                lTurps.Add(New Turma() With {
                           .idTurma = "P" & idTurma,
                           .idAno = 14,
                           .ePro = True,
                           .designacao = nomeAnoPro & " " & designacaoTurma
                  })

            Next

        End If

        Return lTurps

    End Function

    ''' <summary>
    ''' Splits the rows by turmasDestinoPro. Basic destinations are saved as one batch of enrolments
    ''' per class through MatriculasNovoLayoutService. Professional destinations are saved one
    ''' student at a time through the professional service. In both branches each record is then
    ''' updated with its destination class and the branch flag.
    ''' </summary>
    Public Shared Sub Save(lista As List(Of Renovacao), anoLetivo As Integer, User As String, IP As String)

        Dim ms As New MatriculasNovoLayoutService

        ' Each row goes to exactly one branch, depending on its flag.
        Dim listaRenovacoesNE As List(Of Renovacao) = lista.FindAll(Function(x) x.turmasDestinoPro = False)

        ' Distinct yields each destination class once, so that each class gets a single batch call
        ' with all of its students.
        For Each idTurmas As String In listaRenovacoesNE.Select(Function(X) X.idTurmaDestino).Distinct

            Dim lAlunosTurma As New List(Of DTOAlunosTurma)

            For Each novaMat As Renovacao In listaRenovacoesNE.Where(Function(x) x.idTurmaDestino = idTurmas)

                ' Only the student id, the process number, the destination year id (passed in two
                ' positions) and anoLetivo come from the row; the other arguments are fixed
                ' values.
                Dim d = _
                    New DTOAlunosTurma( _
                        novaMat.idAluno,
                         0,
                         "",
                         "",
                         New Date(1900, 1, 1),
                         novaMat.processo,
                         0,
                         1,
                         "",
                         "",
                         False,
                         novaMat.idAnoTurmaDestino,
                         "",
                         novaMat.idAnoTurmaDestino,
                         "",
                         "",
                         False,
                         Now.Date,
                         0,
                         0,
                         "",
                         False,
                         False,
                         False,
                         False,
                         anoLetivo,
                         New Date(1900, 1, 1),
                        True
                    )

                lAlunosTurma.Add(d)

                ' Records are updated inside the loop, while the class batch is written only after
                ' the loop at the GravaListaMatriculaAlunos call.
                Dim update As New RenovacaoMatriculaVocPro(novaMat.id)

                ' Here the id is stored as it stands, since basic destination ids carry no prefix.
                update.Fk_TurmaDestino = idTurmas
                update.Profissional = False

                update.Save()

            Next

            ms.GravaListaMatriculaAlunos(idTurmas, lAlunosTurma, "", "")

        Next

        Dim listaRenovacoesPro As List(Of Renovacao) = lista.FindAll(Function(x) x.turmasDestinoPro = True)

        ' A new service instance is created for each destination class.
        For Each idTurmas As String In listaRenovacoesPro.Select(Function(X) X.idTurmaDestino).Distinct

            Dim ProfissionalSVC As New ProfissionalDAL.MatriculaService
            ' Removes the prefix to recover the numeric class id, for example "P52" becomes "52".
            Dim idTurmaSave As String = idTurmas.Replace("P", "")

            For Each novaMat As Renovacao In listaRenovacoesPro.Where(Function(x) x.idTurmaDestino = idTurmas)


                ' The EE fields entered on the row go with the enrolment, and the log argument is
                ' built from User and IP for the professional enrolment-creation log type.
                ProfissionalSVC.SaveMatriculaAluno_FromExternal( _
                        novaMat.idAluno,
                         novaMat.processo,
                        idTurmaSave,
                        novaMat.idTipoEE,
                        novaMat.nomeEE,
                        novaMat.moradaEE,
                        0,
                        novaMat.telefoneEE,
                        "",
                        "",
                        "",
                        0,
                        0,
                        0,
                        0,
                        0,
                        0,
                        0,
                        0,
                        0,
                        UtilService.BuildBySubSonic(User, IP, TipoLog.ProfissionalCriarMatricula),
                        "",
                        "",
                        "",
                        0,
                        IP
                    )

                Dim update As New RenovacaoMatriculaVocPro(novaMat.id)

                update.Fk_TurmaDestino = idTurmaSave
                ' Both branches store an unprefixed class id, so this flag is what tells which
                ' source the stored destination belongs to.
                update.Profissional = True

                update.Save()

            Next

        Next

    End Sub

    ''' <summary>
    ''' Reloads the record by r.id and overwrites only the six EE columns. Every other column keeps
    ''' the value it had when loaded.
    ''' </summary>
    Public Shared Sub SaveEEInfo(r As Renovacao)

        Dim rec As New RenovacaoMatriculaVocPro(r.id)

        rec.TipoEE = r.idTipoEE
        rec.TelefoneEE = r.telefoneEE
        rec.NomeEE = r.nomeEE
        rec.MoradaEE = r.moradaEE
        rec.CodPostalEE = r.cpEE
        rec.LocalidadeEE = r.localidadeEE

        rec.Save()

    End Sub

#End Region

#Region "Classes"

    ''' <summary>
    ''' idTurma is a string because professional class ids carry the "P" prefix.
    ''' </summary>
    Public Class Turma
        Property idTurma As String
        Property idAno As Integer
        Property designacao As String
        Property ePro As Boolean
    End Class


    ''' <summary>
    ''' Row built by Get and read back by the shared Save and SaveEEInfo. turmasDestinoPro chooses
    ''' the save branch, and id must be the record key. Get never sets observacoes.
    ''' </summary>
    Public Class Renovacao
        Property id As Integer
        Property idAluno As Integer
        Property processo As Integer
        Property numIdentificacao As String

        Property nome As String
        Property idTurma As String
        Property turma As String
        Property curso As String

        Property transita As Boolean
        Property nomeTurmaDestino As String
        Property idTurmaDestino As String
        Property idAnoTurmaDestino As Integer

        Property turmasDestinoPro As Boolean

        Property observacoes As String

        Property idTipoEE As Integer
        Property nomeEE As String
        Property telefoneEE As String
        Property localidadeEE As String
        Property cpEE As String
        Property moradaEE As String

        Property EMR As EMRStatus
        Property Confisao As String
    End Class

#End Region


End Class
