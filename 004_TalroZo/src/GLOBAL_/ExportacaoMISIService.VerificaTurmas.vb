' For a given teacher and school year, these functions build a comma-separated text list of the
' classes the teacher is assigned to, with one function per teaching track and each querying that
' track's own data layer. Every query follows the same join chain from class through curricular
' offer and shift offer to the teacher assignment, then filters on teacher and year. Basic and
' professional results get a year label in front of each class designation, while recurrent
' results use the designation alone. A separate helper reads a student's school history and flags
' which side of a grade threshold the student was on in 2009.
Imports TalroZo.EnsinoBasico
Imports InovarDal.DALMISI
Imports InovarDal
Imports InovarDal.DALIDENT
Imports TalroZo.DALDTOs
Imports BriteRix
Imports System.Xml.Serialization
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.[Object]
Imports MilaLia.Core.Extensions.String
Imports MilaLia.Core.Extensions.Data
Imports Newtonsoft.Json


Namespace GLOBAL_
Partial Public Class ExportacaoMISIService
    ''' <summary>
    ''' Verifica de que turmas um Professor é docente no Ensino Basico e Secundário
    ''' </summary>
    Private Function VerificaTurmasAlunos(ByVal idProfessor As Integer, ByVal anoLectivo As Integer) As String
        Dim turmas As String = ""
        ' DISTINCT applies to the pair of designation and year, so the same designation can come
        ' back once for each year it appears in.
        Dim resultado = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Turma.Columns.Designacao, DALENSINOBASICO.Turma.Columns.Fk_Ano).From(DALENSINOBASICO.Turma.Schema).InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn).InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn).Where(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).IsEqualTo(idProfessor).And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet().Tables(0)
        ' The distinct year keys are collected first so that every year name can be loaded in one
        ' query on the next line instead of one query per row.
        Dim resultadoTurmasAno = DataTables.Distinct(resultado, DALENSINOBASICO.Turma.Columns.Fk_Ano)


        Dim Anos = (From A As NomeAnoEscolar In New NomeAnoEscolarCollection().Where(NomeAnoEscolar.Columns.Pk_NomeAnoEscolar, Comparison.In, resultadoTurmasAno.ToArray()).Load()).ToList()

        Dim AnoTurmaNome As NomeAnoEscolar

        For Each l As DataRow In resultado.Rows
            ' A missing year value falls back to 0 and is matched against the year names loaded
            ' above.
            AnoTurmaNome = Anos.Find(Function(f) f.Pk_NomeAnoEscolar = DataRows.Try(l, DALENSINOBASICO.Turma.Columns.Fk_Ano, 0))

            ' Entries are separated by ", ".
            If turmas <> "" Then turmas += ", "
            turmas += AnoTurmaNome.NomeAbreviadoParaTurma + " " + DataRows.Try(l, DALENSINOBASICO.Turma.Columns.Designacao, "")

        Next

        Return turmas
    End Function

    ''' <summary>
    ''' Verifica de que turmas um Professor é docente no Recorrente
    ''' </summary>
    Private Function VerificaTurmasRecorrente(ByVal idProfessor As Integer, ByVal anoLectivo As Integer) As String
        Dim turmas As String = ""
        ' Only the designation is selected here, so no year label is added in front of recurrent
        ' classes.
        Dim resultado = InovarRecorrenteDAL.DAL.DB.Select("DISTINCT " & InovarRecorrenteDAL.DAL.Turma.Columns.Designacao).From(InovarRecorrenteDAL.DAL.Turma.Schema).InnerJoin(InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn, InovarRecorrenteDAL.DAL.Turma.Pk_TurmaColumn).InnerJoin(InovarRecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn, InovarRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(InovarRecorrenteDAL.DAL.ProfessorTurno.Fk_OfertaTurnoColumn, InovarRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn).Where(InovarRecorrenteDAL.DAL.ProfessorTurno.Columns.Fk_Professor).IsEqualTo(idProfessor).And(InovarRecorrenteDAL.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet().Tables(0)
        ' The list is de-duplicated again before joining; an empty result gives an empty string.
        Dim resultadoTurmas = DataTables.Distinct(resultado, InovarRecorrenteDAL.DAL.Turma.Columns.Designacao)
        turmas = String.Join(", ", resultadoTurmas)
        Return turmas
    End Function

    ''' <summary>
    ''' Verifica de que turmas um Professor é docente no Profissional
    ''' </summary>
    Private Function VerificaTurmasProfissional(ByVal idProfessor As Integer, ByVal anoLectivo As Integer) As String
        Dim turmas As String = ""
        Dim desigTurma As String = ""
        Dim resultado As DataTable = BriteRix.DAL.DB.Select("DISTINCT " & BriteRix.DAL.Turma.Columns.Designacao, BriteRix.DAL.Turma.Columns.Fk_Ano).From(BriteRix.DAL.Turma.Schema).InnerJoin(BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn, BriteRix.DAL.Turma.Pk_TurmaColumn).InnerJoin(BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn, BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(BriteRix.DAL.ProfessorTurno.Fk_OfertaTurnoColumn, BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn).Where(BriteRix.DAL.ProfessorTurno.Columns.Fk_Professor).IsEqualTo(idProfessor).And(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet().Tables(0)
        For Each resultadoTurma As DataRow In resultado.Rows
            desigTurma = ""
            ' A missing year value becomes 0 and goes to Case Else. Only keys 14, 15 and 16 get a
            ' label, so any other key leaves the label empty.
            Select Case DataRows.Try(resultadoTurma, BriteRix.DAL.Turma.Columns.Fk_Ano, 0)
                Case 14
                    desigTurma = "10º"
                Case 15
                    desigTurma = "11º"
                Case 16
                    desigTurma = "12º"
                Case Else

            End Select

            ' Unlike the basic-track version, this one puts ", " after every entry, so a teacher
            ' with two classes gets something like "10º A, 11º B, ", with a trailing separator.
            turmas += desigTurma + " " + DataRows.Try(resultadoTurma, BriteRix.DAL.Turma.Columns.Designacao) + ", "
        Next
        Return turmas
    End Function

    Private Function VerificaTurmasEFA(ByVal idProfessor As Integer, ByVal anoLectivo As Integer) As String
        ' Returns an empty string for any input without running a query.
        Return ""
    End Function


    Private Function VerificarAnoDaMatriculaEm2009(pkAluno As Integer) As Matricula20092010
        Dim serviceAluno As New AlunoService
        Dim anos = serviceAluno.DaListaPercursoEscolarAluno(pkAluno)

        ' Takes the first history entry whose year is 2009; if there is none, both flags keep
        ' their default of False.
        Dim anoLectivo2009 = anos.FirstOrDefault(Function(x) x.AnoLectivo_Inteiro = 2009)
        Dim matriculaReturn = New Matricula20092010

        If anoLectivo2009 IsNot Nothing Then
            ' The two comparisons split at the same point: a value of 11 sets only the first flag,
            ' and 12 sets only the second.
            matriculaReturn.MatriculadoAntesDo8Ano = anoLectivo2009.FK_AnoEscolar < 12
            matriculaReturn.MatriculadoDepoisDo7Ano = anoLectivo2009.FK_AnoEscolar > 11
        End If
        Return matriculaReturn
    End Function

    ''' <summary>
    ''' A pair of flags returned by the 2009 check. When a 2009 entry exists, exactly one of them is
    ''' True.
    ''' </summary>
    Private Class Matricula20092010
        Public Property MatriculadoAntesDo8Ano As Boolean
        Public Property MatriculadoDepoisDo7Ano As Boolean
    End Class

End Class
End Namespace
