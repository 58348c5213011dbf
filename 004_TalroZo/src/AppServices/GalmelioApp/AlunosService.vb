' Returns the students a teacher has in a class by sending the request to one branch for each
' application: Regular, Profissional or Recorrente. Each branch first checks that its subsystem is
' available and returns an empty list if it is not. Unknown applications also get an empty list,
' so callers get a list, possibly empty, from every path. The regular branch needs the class's
' school year to know whether semesters apply. The other two branches pass fixed values 1 and
' False to their service.
Imports InovarDal.DAL_EB
Imports TalroZo.EnsinoBasico
Imports BriteRix
Imports InovarDal.DALIDENT

Namespace AppServices.GalmelioApp
Public Class AlunosService

#Region "Aluno"
  ''' <summary>
  ''' The preenchePercentagemFaltas flag is passed through unchanged to whichever branch is chosen.
  ''' </summary>
  Public Shared Function GetAlunosTurmaProfessor(aplicacao As MilaLia.Core.Shared.AppItem, idTurma As Int32, idProfessor As Int32, preenchePercentagemFaltas As Boolean) As List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)
    If aplicacao = MilaLia.Core.Shared.AppItem.Regular Then
      Return GetAlunosTurmaProfessorRegular(idTurma, idProfessor, preenchePercentagemFaltas)
    ElseIf aplicacao = MilaLia.Core.Shared.AppItem.Profissional Then
      Return GetAlunosTurmaProfessorProfissional(idTurma, idProfessor, preenchePercentagemFaltas)
    ElseIf aplicacao = MilaLia.Core.Shared.AppItem.Recorrente Then
      Return GetAlunosTurmaProfessorRecorrente(idTurma, idProfessor, preenchePercentagemFaltas)
    Else
      Return New List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)
    End If
  End Function

  Private Shared Function GetAlunosTurmaProfessorRegular(idTurma As Int32, idProfessor As Int32, preenchePercentagemFaltas As Boolean) As List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)
    If Not SubSistema.TemRegular Then
      Return New List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)
    End If
    Dim turmaService As New TalroZo.EnsinoBasico.TurmaService
    ' The class's own school year is used, not the active one, so the semester setting matches the
    ' year the class belongs to.
    Dim ano As AnoLectivo = turmaService.Get_AnoLectivo(idTurma)
    Dim configAppManager As New ConfigGalmelioAlunosManager(MilaLia.Core.Shared.AppItem.Regular)
    Dim usaSemestres As Boolean = configAppManager.EscolaUsaSemestres(ano.Ano)
    Dim pService As New TalroZo.EnsinoBasico.ProfessorService
    ' False is fixed for the fourth argument, and usaSemestres comes from the year lookup above.
    Return pService.DaListaAlunosProfessor(idProfessor, idTurma, preenchePercentagemFaltas, False, usaSemestres)
  End Function

  Private Shared Function GetAlunosTurmaProfessorProfissional(idTurma As Int32, idProfessor As Int32, preenchePercentagemFaltas As Boolean) As List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)
    If Not SubSistema.TemProfissional(False) Then
      Return New List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)
    End If

    Return TalroZo.API.Alunos.ProfissionalAlunosService.GetAlunosTurmaProfessor(1, False, idProfessor, idTurma, preenchePercentagemFaltas)
  End Function

  ''' <summary>
  ''' The availability check is TemProfissional(False), the same check as the professional branch,
  ''' before the call goes to the recurrent API.
  ''' </summary>
  Private Shared Function GetAlunosTurmaProfessorRecorrente(idTurma As Int32, idProfessor As Int32, preenchePercentagemFaltas As Boolean) As List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)
    If Not SubSistema.TemProfissional(False) Then
      Return New List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)
    End If

    Return RecorrenteAPIService.GetAlunosTurmaProfessor(1, False, idProfessor, idTurma, preenchePercentagemFaltas)
  End Function

#End Region

End Class
End Namespace
