' Gets a class director's records for one enrolment in the professional course. It loads the
' enrolment and stops with an empty list if the enrolment is not found. Otherwise it reads the
' student's email from the identity database and the guardian's email from the professional
' database. It then hands everything to the shared records service, tagged with the professional
' application.
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Shared
Imports AvaliacoesDAL = MilaLia.Avaliacoes.DAL
Imports ProfissionalDAL = BriteRix.DAL
Imports InovarDal.DALIDENT
Imports WhereClause = SubSonic.Where
Imports SubSonic
Imports InovarDal
Imports TalroZo.DALDTOs

Namespace GLOBAL_.Profissional
    Public Class ProfissionalRegistosDirectorTurmaService

        Public Shared Function DaListaRegistosDT(pkprofessor As Integer, pkturma As Integer, pkmatricula As Integer, datainicio As Date, datatermo As Date) As List(Of DTORegistoDirectorTurma)
            Dim ListaRegistos As New List(Of DTORegistoDirectorTurma)
            Dim matricula As New ProfissionalDAL.Matricula(pkmatricula)
            ' IsNew here means no enrolment row matched the id, so no emails are looked up.
            If matricula.IsNew Then Return ListaRegistos

            Dim emailAluno = DALIDENT.DB.Select(IdentAluno.Columns.Email).From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).IsEqualTo(matricula.Fk_Aluno).ExecuteScalar(Of String)()
            ' The guardian is found through the enrolment's EncarregadoEducacao value, not through
            ' the student.
            Dim emailEE = ProfissionalDAL.DB.Select(ProfissionalDAL.EncarregadoEducacao.Columns.Email).From(ProfissionalDAL.EncarregadoEducacao.Schema).Where(ProfissionalDAL.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).IsEqualTo(matricula.EncarregadoEducacao).ExecuteScalar(Of String)()

            Return RegistosDirectorTurmaService.DaListaRegistosDT(pkprofessor, pkturma, pkmatricula, matricula.Fk_Aluno, emailAluno, emailEE, datainicio, datatermo, AppItem.Profissional)

        End Function

    End Class
End Namespace
