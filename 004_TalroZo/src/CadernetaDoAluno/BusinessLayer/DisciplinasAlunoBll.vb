' Links a student's enrolment for one school year to the curricular matrix entry of a discipline
' by creating or updating a creche offer record.
Imports System.Web
Imports SubSonic
Imports System.Data.SqlClient
Imports System.Web.HttpContext
Imports InovarDal.SubSonicHelper.ConnString
Imports InovarDal
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOs.DtoMatriculaPropina

Namespace CadernetaDoAluno.BusinessLayer
    Public Class DisciplinasAlunoBll

        ''' <summary>
        ''' Finds the enrolment from student and year, and the matrix entry from enrolment and
        ''' discipline. It stops when the student already has a creche offer that year and no offer
        ''' key was given, so no second offer is created. Otherwise it points the offer with key
        ''' idOfertaAlunoCreche at them, creating the offer when that key has no row.
        ''' </summary>
        Public Sub UpdateDisciplinaAluno(idOfertaAlunoCreche As Integer, idAluno As Integer, idDisciplina As Integer, anoLectivo As Integer)
            Dim s As New DisciplinasAlunoService

            Dim idMatricula As Integer = s.GetIDMatriculaByAnoLectivoIdAluno(idAluno, anoLectivo)
            Dim idMatrizCurricular = s.GetIDMatizCurricularByIDDisciplinaAluno(idMatricula, idDisciplina)
            If s.HasOfertaCreche(idAluno, anoLectivo) AndAlso idOfertaAlunoCreche = 0 Then Return

            Dim model As New InovarDal.DALENSINOBASICO.OfertaAlunoCreche(idOfertaAlunoCreche)
            model.Fk_MatrizCurricular = idMatrizCurricular
            model.Fk_Matricula = idMatricula
            If model.IsDirty Then model.Save()


        End Sub

    End Class
End Namespace
