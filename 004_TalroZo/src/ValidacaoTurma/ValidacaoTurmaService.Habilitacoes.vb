' Keeps each student's secondary habilitação records consistent when the student has course
' enrolments in more than one course group. CriaHabilitacoesParaAlunoQueTrocaramDeCurso reads the
' class field listaHabilitacoes and checks the student's enrolments in years 14 to 16. It calls
' CriaHabilitacao once for each course group still missing a record, and then marks only the
' original record as Activo. CriaHabilitacao builds a new record from the target course's
' curricular matrix and the notes carried over, runs the equivalências, and deletes the moved
' notes from the old record. The other routines clear Conclusao on notes below 10 and pick the
' active record from the course of the student's last school-path entry.
#Region "Imports"

Imports System.Data.SqlClient
Imports InovarDal.DALIDENT
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports SubSonic

Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs.DTOMaster
Imports InovarDal.DALSYS
Imports i9.i9WebServiceReporting.ParametroRelatorio
Imports TalroZo.GLOBAL_.Tipos
Imports MilaLia
Imports TalroZo.DALDTOs.DTOValidador

Imports TalroZo.EnsinoBasico.Enumerados
Imports TalroZo.VariaveisGlobais
Imports TalroZo.GLOBAL_.Validacoes.RegrasValidacoes
Imports MilaLia.Core.Shared
Imports InovarDal
Imports TalroZo.Processos
Imports TalroZo.GestaoVagas.Tipos


Imports TalroZo.EnsinoBasico.MaxService
Imports System.ServiceModel
Imports TalroZo.ServiceContracts.IAuth
Imports TalroZo.ServiceContracts.ISecurity
Imports TalroZo.AuthService
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports TalroZo.Indicadores
Imports TalroZo.Faturacao
Imports TalroZo.GestaoVagas
Imports InovarDal.DALENSINOBASICO.Queries

Imports TalroZo.EnsinoBasico.Extensoes
Imports InovarDal.DALENSINOBASICO.Extensoes
Imports galnevex.endpoint.api.v1.APIResources
Imports galnevex.endpoint.api.v1.apiModels
Imports TalroZo.AbandonoEscolarService

#End Region

Namespace ValidacaoTurma
    Partial Public Class ValidacaoTurmaService

        Private Sub CriaHabilitacoesParaAlunoQueTrocaramDeCurso()
            ' Takes distinct student ids from the shared listaHabilitacoes field, so one IN query
            ' below serves every student.
            Dim listaAlunos = listaHabilitacoes.Distinct(HabilitacoesSecundario.Columns.Fk_Aluno)

            ' Returns one row per student and course Codigo_Interno from enrolments with fk_ano
            ' 14, 15 or 16. The GROUP BY removes repeated turmas, so the counts below count
            ' distinct course codes.
            Dim sqlHabilitacoes = "select FK_Aluno, Codigo_Interno from M_Matricula m join M_Turma on m.FK_Turma = PK_Turma join M_OfertaCurricular o on PK_Turma = o.FK_Turma join C_MatrizCurricular on FK_MatrizCurricular = PK_MatrizCurricular join C_Curso on FK_Curso = PK_Curso where FK_Aluno in " & UtilService.BuildIN(listaAlunos, "") & " and fk_ano in (14, 15, 16) group by FK_Aluno, Codigo_Interno "

            ' Loaded once; each student's rows are then filtered in memory.
            Dim dtHabilitacoes = SQL.Q(BdItem.ENSINO_BASICO, sqlHabilitacoes, SQL.EmptyParam)
            For Each idAluno In listaAlunos
                ' DataTable.Select gives an empty array when the student has no matching
                ' enrolment, which leaves all four counts at zero.
                Dim rowsHabilitacoes = dtHabilitacoes.Select("FK_Aluno = " & idAluno)

                ' Each count covers one pair of course codes. For example, enrolments in 200 and
                ' 279 give cursosSecundarios = 1 and cursosProfissionais = 1, so the total is 2
                ' and the student is analysed.
                Dim cursosSecundarios = rowsHabilitacoes.Where(Function(x) CInt(x("Codigo_Interno")).IsIn(200, 278)).Count
                Dim cursosProfissionais = rowsHabilitacoes.Where(Function(x) CInt(x("Codigo_Interno")).IsIn(201, 279)).Count
                Dim cursosTecnicos = rowsHabilitacoes.Where(Function(x) CInt(x("Codigo_Interno")).IsIn(202, 280)).Count
                Dim cursosRecorrentes = rowsHabilitacoes.Where(Function(x) CInt(x("Codigo_Interno")).IsIn(203, 281)).Count

                ' A total of 0 falls through the check below, but no block can then create
                ' anything, because each block needs its count above zero.
                Dim numeroCursosTotal = cursosSecundarios + cursosProfissionais + cursosTecnicos + cursosRecorrentes

                ' Condição válida, aluno já tem habilitação secundário
                If numeroCursosTotal = 1 Then Continue For

                ' Se tiver mais de uma habilitação é porque já estão criadas e estão corretas, não analisar
                Dim lHab = listaHabilitacoes.FindAll(Function(x) x.Fk_Aluno = idAluno)
                ' Only students with exactly one existing record go on. A student with no record
                ' is skipped just below.
                If lHab.Count > 1 Then Continue For

                Dim hs = lHab.FirstOrDefault
                If hs Is Nothing Then Continue For
                ' The notes come fresh from the database for that single record, not from
                ' listaHabilitacoesDisc.
                Dim lHabDisc = New HabilitacoesSecundarioNotaCollection() _
                                    .Where(HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, hs.Pk_HabilitacoesSecundario) _
                                    .Load().GetList()

                ' These discipline ids pick the anchor note (d3) and the option notes (d4) for
                ' each target course. The Secundario and Recorrente blocks both use
                ' idDisciplinaSec as the anchor.
                Dim idDisciplinaSec = 202
                Dim disciplinasSec = {186, 189, 203}
                Dim disciplinasProf = {204, 205, 206}
                Dim idDisciplinaProf = 208
                Dim disciplinasTec = {13, 14, 15, 16, 205, 209, 210, 211}
                Dim idDisciplinaTec = 214
                Dim disciplinasRec = {189, 215, 216}

                ' Tipo 2 notes are shared by every block; the first one becomes d2 in
                ' CriaHabilitacao.
                Dim lHabDiscTipo2 = lHabDisc.FindAll(Function(x) x.Fk_TipoDisciplina = 2)

                ' Habilitação Secundario
                If cursosSecundarios > 0 And Not hs.CodigoInternoCurso.IsIn(200, 278) Then
                    Dim lHabDiscSec = lHabDisc.FindAll(Function(x) x.Fk_Disciplina = idDisciplinaSec)
                    Dim lHabDiscOpcao = lHabDisc.FindAll(Function(x) x.Fk_Disciplina.IsIn(disciplinasSec))
                    Dim lHabDiscTipo56 = lHabDisc.FindAll(Function(x) x.Fk_TipoDisciplina.IsIn(5, 6))

                    ' When the existing record is of course 281, the note for discipline 203 is
                    ' dropped from the options. Notes 186, 189 and 203 become two options and pass
                    ' the check below. Notes 189 and 203 become one option and create nothing.
                    If hs.CodigoInternoCurso = 281 And lHabDiscOpcao.Count >= 2 Then
                        Dim discRemover = lHabDiscOpcao.Find(Function(x) x.Fk_Disciplina = 203)
                        lHabDiscOpcao.Remove(discRemover)
                    End If

                    ' A record is created only with exactly one anchor note, exactly two option
                    ' notes and at least one tipo 2 note. Otherwise nothing is created or deleted.
                    If lHabDiscSec.Count = 1 And lHabDiscOpcao.Count = 2 And lHabDiscTipo2.Count > 0 Then
                        CriaHabilitacao(278, idAluno, lHabDiscTipo2(0), lHabDiscSec(0), lHabDiscOpcao, lHabDiscTipo56, hs.CodigoInternoCurso)
                    End If
                End If

                ' Habilitação Secundario-Profissional
                If cursosProfissionais > 0 And Not hs.CodigoInternoCurso.IsIn(201, 279) Then
                    Dim lHabDiscProf = lHabDisc.FindAll(Function(x) x.Fk_Disciplina = idDisciplinaProf)
                    Dim lHabDiscOpcao = lHabDisc.FindAll(Function(x) x.Fk_Disciplina.IsIn(disciplinasProf))
                    Dim lHabDiscTipo56 = lHabDisc.FindAll(Function(x) x.Fk_TipoDisciplina.IsIn(5, 6))

                    If lHabDiscProf.Count = 1 And lHabDiscOpcao.Count = 2 And lHabDiscTipo2.Count > 0 Then
                        CriaHabilitacao(279, idAluno, lHabDiscTipo2(0), lHabDiscProf(0), lHabDiscOpcao, lHabDiscTipo56, hs.CodigoInternoCurso)
                    End If

                End If

                ' Habilitação Secundário-Tecnológico
                If cursosTecnicos > 0 And Not hs.CodigoInternoCurso.IsIn(202, 280) Then
                    Dim lHabDiscTec = lHabDisc.FindAll(Function(x) x.Fk_Disciplina = idDisciplinaTec)
                    Dim lHabDiscOpcao = lHabDisc.FindAll(Function(x) x.Fk_Disciplina.IsIn(disciplinasTec))
                    Dim lHabDiscTipo56 = lHabDisc.FindAll(Function(x) x.Fk_TipoDisciplina.IsIn(5, 6))

                    If lHabDiscTec.Count = 1 And lHabDiscOpcao.Count = 2 And lHabDiscTipo2.Count > 0 Then
                        CriaHabilitacao(280, idAluno, lHabDiscTipo2(0), lHabDiscTec(0), lHabDiscOpcao, lHabDiscTipo56, hs.CodigoInternoCurso)
                    End If

                End If

                ' Habilitação Secundário-Recorrente
                If cursosRecorrentes > 0 And Not hs.CodigoInternoCurso.IsIn(203, 281) Then
                    Dim lHabDiscRec = lHabDisc.FindAll(Function(x) x.Fk_Disciplina = idDisciplinaSec)
                    Dim lHabDiscOpcao = lHabDisc.FindAll(Function(x) x.Fk_Disciplina.IsIn(disciplinasRec))
                    Dim lHabDiscTipo56 = lHabDisc.FindAll(Function(x) x.Fk_TipoDisciplina.IsIn(5, 6))

                    If lHabDiscRec.Count = 1 And lHabDiscOpcao.Count = 2 And lHabDiscTipo2.Count > 0 Then
                        CriaHabilitacao(281, idAluno, lHabDiscTipo2(0), lHabDiscRec(0), lHabDiscOpcao, lHabDiscTipo56, hs.CodigoInternoCurso)
                    End If

                End If

                ' Reloads every record of the student, including any created above. Activo stays
                ' true only on the original hs; the others are saved as inactive. This runs even
                ' when no block created a record.
                Dim colHabilitacoesSecundarioActivo = New HabilitacoesSecundarioCollection() _
                                                    .Where(HabilitacoesSecundario.Columns.Fk_Aluno, idAluno) _
                                                    .Load()
                For Each hab In colHabilitacoesSecundarioActivo
                    hab.Activo = hs.Pk_HabilitacoesSecundario = hab.Pk_HabilitacoesSecundario
                    hab.Save()
                Next
            Next

        End Sub

        Private Sub ApagaAnoConclusaoSeNaoTemNotaFinal()
            ' Selects notes whose NotaFinal converts to less than 10 but still carry a Conclusao
            ' value. Each one has Conclusao cleared and is saved.
            Dim lDiscSemConclusao = listaHabilitacoesDisc.FindAll(Function(x) su.CDouble(x.NotaFinal) < 10 And x.Conclusao <> "")
            For Each d In lDiscSemConclusao
                d.Conclusao = ""

                d.Save()
            Next
        End Sub

        ''' <summary>
        ''' d2 is the tipo 2 note, d3 the anchor note, d4 the option notes, d56 the tipo 5 and 6
        ''' notes, and codigoOrigem the course code of the existing record. d4 is the caller's list
        ''' and is changed here.
        ''' </summary>
        Private Sub CriaHabilitacao(codCurso As Integer, idAluno As Integer, d2 As HabilitacoesSecundarioNota, d3 As HabilitacoesSecundarioNota,
                                    d4 As List(Of HabilitacoesSecundarioNota), d56 As List(Of HabilitacoesSecundarioNota), codigoOrigem As Integer)
            Dim logServices = New TalroZo.EnsinoBasico.LogService("Validador", "")

            Dim idDisciplinaAManter = 202

            ' Uses the first official course (CursoOficial not 0) with the target Codigo_Interno.
            ' Its Pk becomes the curriculum of the new record and the matrix filter below.
            Dim curso = InovarDal.DALENSINOBASICO.DB.Select().From(InovarDal.DALENSINOBASICO.Curso.Schema).Where(InovarDal.DALENSINOBASICO.Curso.Columns.Codigo_Interno).IsEqualTo(codCurso).And(InovarDal.DALENSINOBASICO.Curso.Columns.CursoOficial).IsNotEqualTo(0).ExecuteAsCollection(Of InovarDal.DALENSINOBASICO.CursoCollection)().FirstOrDefault

            Dim h = New HabilitacoesSecundario()
            h.Fk_Aluno = idAluno
            h.Fk_Curriculo = curso.Pk_Curso
            h.CodigoInternoCurso = codCurso
            h.Fk_NivelEscolar = 5 ' Sec
            ' Saved first so that Pk_HabilitacoesSecundario exists before the new notes point to
            ' it.
            h.Save()


            Dim listaDiscCriadas As List(Of Integer)
            listaDiscCriadas = d4.Distinct(HabilitacoesSecundarioNota.Columns.Fk_Disciplina).ToList
            listaDiscCriadas.Add(d3.Fk_Disciplina)

            ' BuildSqlStatement gives only the SELECT, FROM and JOIN text; the WHERE clause is
            ' added by hand below.
            Dim sqlQuery = InovarDal.DALENSINOBASICO.DB.Select(MatrizCurricular.Columns.Fk_Disciplina,
                                MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                                CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina) _
                        .From(MatrizCurricular.Schema) _
                        .InnerJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                        .BuildSqlStatement

            ' Keeps the target course's matrix rows that match any of these: d2's discipline,
            ' group and type; d3's discipline, group and type; any d4 discipline and group with
            ' type 4; any d56 discipline and group with type 5 or 6; or any row of type 1. Type 1
            ' rows are therefore always copied into the new record.
            sqlQuery &= " WHERE " & MatrizCurricular.Columns.Fk_Curso & " = @cOficialPk_Curso AND (" _
                            & "(" & MatrizCurricular.Columns.Fk_Disciplina & " = @d2Fk_Disciplina AND " & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " = @d2Fk_GrupoOpcaoDisciplinar AND " & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " = @d2Fk_TipoDisciplina)" _
                            & " OR " _
                            & "(" & MatrizCurricular.Columns.Fk_Disciplina & " = @d3Fk_Disciplina AND " & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " = @d3Fk_GrupoOpcaoDisciplinar AND " & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " = @d3Fk_TipoDisciplina)" _
                            & " OR " _
                            & "(" & MatrizCurricular.Columns.Fk_Disciplina & " IN " & UtilService.BuildIN(d4.Distinct(HabilitacoesSecundarioNota.Columns.Fk_Disciplina), "") _
                                    & " AND " & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " IN " & UtilService.BuildIN(d4.Distinct(HabilitacoesSecundarioNota.Columns.Fk_GrupoOpcaoDisciplinar), "") _
                                    & " AND " & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " = 4)" _
                            & " OR " _
                            & "(" & MatrizCurricular.Columns.Fk_Disciplina & " IN " & UtilService.BuildIN(d56.Distinct(HabilitacoesSecundarioNota.Columns.Fk_Disciplina), "") _
                                    & " AND " & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " IN " & UtilService.BuildIN(d56.Distinct(HabilitacoesSecundarioNota.Columns.Fk_GrupoOpcaoDisciplinar), "") _
                                    & " AND " & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " IN (5, 6))" _
                            & " OR " _
                            & "(" & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " = 1)" _
                           & ")"

            ' Only the d2, d3 and course values are passed as parameters. The d4 and d56 lists are
            ' written into the text by BuildIN.
            Dim dtCurso = SQL.Q(BdItem.ENSINO_BASICO, sqlQuery, SQL.Parameter("cOficialPk_Curso", curso.Pk_Curso),
                            SQL.Parameter("d2Fk_Disciplina", d2.Fk_Disciplina),
                            SQL.Parameter("d2Fk_GrupoOpcaoDisciplinar", d2.Fk_GrupoOpcaoDisciplinar),
                            SQL.Parameter("d2Fk_TipoDisciplina", d2.Fk_TipoDisciplina),
                            SQL.Parameter("d3Fk_Disciplina", d3.Fk_Disciplina),
                            SQL.Parameter("d3Fk_GrupoOpcaoDisciplinar", d3.Fk_GrupoOpcaoDisciplinar),
                            SQL.Parameter("d3Fk_TipoDisciplina", d3.Fk_TipoDisciplina)
                           )


            ' Each returned matrix row becomes a note of the new record. Disciplines 379, 1019 and
            ' 1022 are skipped. Missing column values default to 0 through Try.
            For Each r As DataRow In dtCurso.Rows
                ' Não passa nas habilitações discIdent
                If Lists.IsIn(r.Try(MatrizCurricular.Columns.Fk_Disciplina, 0), 379, 1019, 1022) Then Continue For

                Dim d = New HabilitacoesSecundarioNota()
                d.Fk_HabilitacoesSecundario = h.Pk_HabilitacoesSecundario
                d.Fk_Disciplina = r.Try(MatrizCurricular.Columns.Fk_Disciplina, 0)
                d.Fk_GrupoOpcaoDisciplinar = r.Try(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                d.Fk_TipoDisciplina = r.Try(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)

                d.Save()

            Next

            ' Once all notes are saved, the equivalências for the student and the new course are
            ' computed and written with the arguments shown.
            Dim aService = New TalroZo.GLOBAL_.AlunoService()
            Dim dto = aService.DaHabilitacoesSecundarioEquivalencias(idAluno, curso.Pk_Curso)
            aService.GravaHabilitacoesAlunoSecundario(dto, "ValidacaoSecundario", "", True, False)

            ' Appending d3 means the anchor and option notes are deleted from the old record,
            ' while the d2 and d56 notes stay there.
            d4.Add(d3) ' Adicionar a ultima disciplina em causa para apagar

            For Each d In d4
                ' Manter a disciplina 202 quando a origem e o destino são secundário ou profissional
                If Lists.IsIn(codigoOrigem, 278, 279) And
                        Lists.IsIn(codCurso, 278, 279) And d.Fk_Disciplina = idDisciplinaAManter Then Continue For

                ' The note is reloaded by its Pk so the log records its stored state before the
                ' delete.
                Dim entryAntes As New HabilitacoesSecundarioNota(d.Pk_HabilitacoesSecundarioNotas)
                logServices.SetLog("9b411a77-81d1-45b3-b030-926c021a6ce9", entryAntes)

                HabilitacoesSecundarioNota.Delete(d.Pk_HabilitacoesSecundarioNotas)
            Next
        End Sub

        ''' <summary>
        ''' Returns the Pk of the official course that shares Codigo_Interno with the course of the
        ''' student's last school-path entry. Returns 0 when the path is empty or no official course
        ''' matches.
        ''' </summary>
        Private Function DaIDUltimoCursoPercurso(idAluno As Integer) As Integer
            Dim aService = New TalroZo.EnsinoBasico.AlunoService()
            Dim lPercurso = aService.DaListaPercursoEscolarAluno(idAluno)

            If lPercurso.Count = 0 Then Return 0

            ' Takes the last item as the latest entry, so the result depends on the order
            ' DaListaPercursoEscolarAluno returns.
            Dim idTurmaInscricao = lPercurso(lPercurso.Count - 1).FK_Turma
            Dim cService = New TalroZo.EnsinoBasico.CurriculosService()
            Dim cursoTurma = cService.DaCursoDaTurma(idTurmaInscricao)

            ' The course is loaded by Pk only to read its Codigo_Interno, which is then mapped to
            ' the official course.
            Dim cursoEquivalente = New Curso(cursoTurma.PK_Curso)
            Dim dbCurso = InovarDal.DALENSINOBASICO.DB.Select().From(Curso.Schema).Where(Curso.Columns.Codigo_Interno).IsEqualTo(cursoEquivalente.Codigo_Interno).And(Curso.Columns.CursoOficial).IsNotEqualTo(0).ExecuteAsCollection(Of CursoCollection)().FirstOrDefault

            If dbCurso Is Nothing Then Return 0

            Return dbCurso.Pk_Curso
        End Function

        ''' <summary>
        ''' For each student, Activo becomes true only on records whose Fk_Curriculo equals the Pk
        ''' from the last school-path entry. If that Pk is 0, every record of the student is set
        ''' inactive.
        ''' </summary>
        Private Sub TentaCorrigirActivoPeloPercurso(lAlunos As List(Of IdentAluno))
            For Each a In lAlunos

                Dim pkCursoUltimoPercurso = DaIDUltimoCursoPercurso(a.Pk_IdentAluno)

                Dim colHabilitacoesSecundarioActivo = New HabilitacoesSecundarioCollection() _
                                                .Where(HabilitacoesSecundario.Columns.Fk_Aluno, a.Pk_IdentAluno) _
                                                .Load()

                ' Students with zero or one record are left unchanged, even when that record's
                ' Activo does not match.
                If colHabilitacoesSecundarioActivo.Count <= 1 Then Continue For

                For Each hab In colHabilitacoesSecundarioActivo
                    hab.Activo = hab.Fk_Curriculo = pkCursoUltimoPercurso
                    hab.Save()
                Next
            Next
        End Sub

    End Class
End Namespace
