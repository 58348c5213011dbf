' Gathers read-only information about enrolments, disciplines, classes, teachers and courses,
' mostly for the vocational area. Every method is independent: each one either loads a single
' data-access record by key or runs one query, then shapes the result into text, a dictionary, a
' flag or a tuple. No state is kept between calls, so they can be called in any order. The only
' step that chains results is the teacher lookup, which runs one query for the pairs and a second
' for the names.
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports SubSonic
Imports InovarDal
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports BriteRix
Namespace Profissional

    Public Class CurriculoService

        ''' <summary>
        ''' Builds a label for each flag that is set on the enrolment and joins them with CRLF. For
        ''' example, a student with the NEE flag who is also class delegate gets "Com necessidades
        ''' educativas específicas" and "Delegado" on two lines. If no flag applies, the result is
        ''' an empty string.
        ''' </summary>
        Public Shared Function DaInformacaoExtraMatricula(idMatricula As Integer) As String

            Dim matricula As New DAL.Matricula(idMatricula)
            Dim retorno As New List(Of String)

            If matricula.AlunoComNEE Then
                retorno.Add("Com necessidades educativas específicas")
            End If

            ' Only the value 1 adds this label; any other code is ignored.
            If matricula.CodigoMISI_Nee = 1 Then
                retorno.Add("Redutor de turma")
            End If

            If matricula.AlunoCEI Then
                retorno.Add("Com CEI")
            End If

            If matricula.DelegadoTurma Then
                retorno.Add("Delegado")
            End If

            If matricula.SubDelegadoTurma Then
                retorno.Add("Subdelegado")
            End If

            Return String.Join("" & vbCrLf & "", retorno)

        End Function

        ''' <summary>
        ''' Loads the module distribution record and returns its curricular module foreign key.
        ''' </summary>
        Public Function GetPKModulo(FKDistribuicaoModulo As Integer) As Integer
            Dim oDistribuicaoModulo As New DAL.DistribuicaoModulo(FKDistribuicaoModulo)

            Return oDistribuicaoModulo.Fk_ModuloCurricular
        End Function

        Public Shared Function GetNomeDisciplina(idDisciplina As Integer) As String

            Dim sqlQuery = DAL.DB.Select(DAL.Disciplina.Columns.NomeExtenso) _
                            .From(DAL.Disciplina.Schema) _
                            .Where(DAL.Disciplina.Columns.Pk_Disciplina) _
                            .IsEqualTo(idDisciplina)

            ' Returns the first column of the first row, which is the full discipline name for
            ' that key.
            Return sqlQuery.ExecuteScalar(Of String)()

        End Function

        Public Shared Function GetNomeTurma_ApenasNome(FKTurma As Integer) As String
            Dim sqlQuery = DAL.DB.Select(DAL.Turma.Columns.Designacao) _
                .From(DAL.Turma.Schema) _
                .Where(DAL.Turma.Columns.Pk_Turma) _
                .IsEqualTo(FKTurma)

            Return sqlQuery.ExecuteScalar(Of String)()
        End Function

        ''' <summary>
        ''' The result maps each curricular offer to the names of its teachers with active shift
        ''' assignments. Offers with no such teacher don't appear as keys.
        ''' </summary>
        Public Shared Function GetListaDeDocentes(lIdOfertasCurricular As List(Of Integer)) As Dictionary(Of Integer, List(Of String))
            ' DISTINCT keeps each offer–teacher pair once, even when the teacher holds several
            ' shifts of the same offer.
            Dim dt = DAL.DB.Select("Distinct " & DAL.OfertaTurno.Columns.Fk_OfertaCurricular, DAL.ProfessorTurno.Columns.Fk_Professor) _
                              .From(DAL.Tables.OfertaTurno) _
                              .InnerJoin(DAL.ProfessorTurno.Fk_OfertaTurnoColumn, DAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                              .Where(DAL.OfertaTurno.Columns.Fk_OfertaCurricular) _
                              .In(lIdOfertasCurricular) _
                              .And(DAL.ProfessorTurno.Columns.Activo) _
                              .IsNotEqualTo(0).ExecuteDataSet().Tables(0)

            Dim lIDSprofessor = dt.Distinct(DAL.ProfessorTurno.Columns.Fk_Professor)

            ' Loads all the needed teachers in one query instead of one query per row.
            Dim lProfessor = New BriteRix.DALIDENT.ProfessorCollection() _
                .Where(BriteRix.DALIDENT.Professor.Columns.Pk_Professor, Comparison.In, lIDSprofessor) _
                .Load()

            Dim dProfessor = lProfessor.ToDictionary(Function(x) x.Pk_Professor, Function(x) x.Nome)

            Dim dOfertaDocentes As New Dictionary(Of Integer, List(Of String))

            For Each Row As DataRow In dt.Rows
                Dim idOfertaturno = Row.Try(DAL.OfertaTurno.Columns.Fk_OfertaCurricular, 0)
                If dOfertaDocentes.ContainsKey(idOfertaturno) Then
                    ' A teacher id that isn't found in the loaded collection is given the fallback
                    ' "" as its name.
                    dOfertaDocentes(idOfertaturno).Add(dProfessor.Try(Row.Try(DAL.ProfessorTurno.Columns.Fk_Professor, 0), ""))
                Else
                    dOfertaDocentes(idOfertaturno) = {dProfessor.Try(Row.Try(DAL.ProfessorTurno.Columns.Fk_Professor, 0), "")}.ToList
                End If
            Next

            Return dOfertaDocentes
        End Function

        ''' <summary>
        ''' Returns True if the teacher has at least one assignment with Activo equal to 1 in a
        ''' class of that school year. The joins go from the shift to the offer to the class to
        ''' reach AnoLectivo.
        ''' </summary>
        Public Shared Function CheckDocenteDeProfissional(FKProfessor As Integer, AnoLetivo As Integer) As Boolean
            Dim dt = DAL.DB.Select("Distinct " & DAL.OfertaTurno.Columns.Fk_OfertaCurricular) _
                    .From(DAL.Tables.OfertaTurno) _
                    .InnerJoin(DAL.ProfessorTurno.Fk_OfertaTurnoColumn, DAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                    .InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn) _
                    .InnerJoin(DAL.Turma.Pk_TurmaColumn, DAL.OfertaCurricular.Fk_TurmaColumn) _
                    .Where(DAL.Turma.Columns.AnoLectivo) _
                    .IsEqualTo(AnoLetivo) _
                    .And(DAL.ProfessorTurno.Columns.Fk_Professor) _
                    .IsEqualTo(FKProfessor) _
                    .And(DAL.ProfessorTurno.Columns.Activo) _
                    .IsEqualTo(1).ExecuteDataSet().Tables(0)

            Return dt.Rows.Count > 0
        End Function

        Public Function CheckExisteCursoMaisRecente(FKCurso As Integer) As Tuple(Of Boolean, String)

            Dim oCurso As New DAL.Curso(FKCurso)

            ' The compare is text mode, so the match ignores case. A result of 0 means the name
            ' has no " (A PARTIR" suffix.
            Dim pos = InStr(oCurso.Nome, UCase(" (A PARTIR"), CompareMethod.Text)

            If pos = 0 Then
                Return Tuple.Create(False, "")

            End If
            ' For "Curso ABC (a partir ...)", pos is 10, so the search text becomes "Curso ABC".
            Dim textoProcurar As String = Left(oCurso.Nome, pos - 1)


            Dim textoSql = "SELECT " & DAL.Curso.NomeColumn.QualifiedName & " "
            textoSql &= "FROM C_Curso "
            ' Cuts each stored name before " (A PARTIR" in the same way, and compares it in upper
            ' case. If the suffix is missing, CHARINDEX gives 0 and LEFT yields an empty string.
            textoSql &= "WHERE (UPPER(LEFT(" & DAL.Curso.NomeColumn.QualifiedName & ", CASE WHEN (CHARINDEX(' (A PARTIR', UPPER(" & DAL.Curso.NomeColumn.QualifiedName & ") ) > 1) " &
                    "THEN CHARINDEX(' (A PARTIR', UPPER(" & DAL.Curso.NomeColumn.QualifiedName & ")) "
            ' Only courses with a higher internal code than the current one count as more recent.
            textoSql &= "- 1 ELSE CHARINDEX(' (A PARTIR',  UPPER(" & DAL.Curso.NomeColumn.QualifiedName & ")) END)) = UPPER(@TextoProcurar)) AND (" & DAL.Curso.CodigoInternoCursoColumn.QualifiedName & " > " & oCurso.CodigoInternoCurso & ") "
            textoSql &= "ORDER BY " & DAL.Curso.CodigoInternoCursoColumn.QualifiedName & " DESC"

            Dim db As DataTable = SQL.Q(BdItem.Inovar, textoSql,
                                        SQL.Parameter("TextoProcurar", textoProcurar))

            If db.Rows.Count = 0 Then
                Return Tuple.Create(False, "")
            End If

            ' The descending order puts the course with the highest internal code first, so that
            ' is the name returned.
            Dim cursoNome = db.Rows(0).Try("Nome", "")

            Return Tuple.Create(True, cursoNome)


        End Function

    End Class

End Namespace
