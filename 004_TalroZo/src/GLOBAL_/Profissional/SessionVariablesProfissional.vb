' Keeps, in the web session, whether a teacher is class director and course director of one class,
' and also offers uncached checks of those roles by school year and school.
' ImplementaVariaveisPorTurma must run first. Until it does, or when no HTTP session exists, both
' properties read False. The private helpers are the only code that touches the session, and these
' constants are the shared keys.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.Security
Imports BriteRix.DAL

Namespace GLOBAL_.Profissional

Public Class SessionVariablesProfissional


  ''' <summary>
  ''' Writer and readers meet only through these key strings, so renaming one leaves values already
  ''' saved under the old key unread.
  ''' </summary>
  Private Const E_DiretorTurmaStored As String = "SessionVariablesProfissional.E_DiretorTurma"
  Private Const E_DiretorCursoStored As String = "SessionVariablesProfissional.E_DiretorCursoDaTurma"

  ''' <summary>
  ''' Each call asks a new TurmaService for each flag and overwrites both, so they describe the last
  ''' class passed in.
  ''' </summary>
  Public Shared Sub ImplementaVariaveisPorTurma(ID_turma As Integer, ID_professor As Integer)
    
    GuardaFlag(E_DiretorTurmaStored, New BriteRix.DAL.TurmaService().VerificaDirectorTumaDaTurma(ID_turma, ID_professor))
    GuardaFlag(E_DiretorCursoStored, New BriteRix.DAL.TurmaService().VerificaDirectorCursoDaTurma(ID_turma, ID_professor))
    
  End Sub

  Public Shared ReadOnly Property E_DiretorTurma As Boolean
    Get
      Return LeFlag(E_DiretorTurmaStored)
    End Get
  End Property

  Public Shared ReadOnly Property E_DiretorCursoDaTurma As Boolean
    Get
      Return LeFlag(E_DiretorCursoStored)
    End Get
  End Property

  Private Shared Sub GuardaFlag(chave As String, valor As Boolean)
    Dim ctx As HttpContext = HttpContext.Current
    ' Outside a request, or without session state, the value is dropped without error.
    If ctx Is Nothing OrElse ctx.Session Is Nothing Then Return
    ctx.Session(chave) = valor
  End Sub

  Private Shared Function LeFlag(chave As String) As Boolean
    Dim ctx As HttpContext = HttpContext.Current
    ' A missing context or session reads as False, matching what GuardaFlag skips.
    If ctx Is Nothing OrElse ctx.Session Is Nothing Then Return False
    Dim valor As Object = ctx.Session(chave)
    ' A key never set reads as False instead of failing in CBool.
    Return valor IsNot Nothing AndAlso CBool(valor)
  End Function

  Public Shared Function VerificaProfessorDiretorCurso(anoletivo As Integer, ID_professor As Integer, ID_Escola As Integer) As Boolean
    
    ' A teacher ID of zero or below returns False without reaching ProfessorService.
    If ID_professor <= 0 Then Return False

    Return New ProfessorService().VerificaProfessorDirectorCurso(anoletivo, ID_professor, ID_Escola)
    
  End Function

  Public Shared Function VerificaProfessorDirectorTurma(anoletivo As Integer, ID_professor As Integer, ID_Escola As Integer) As Boolean
    
    ' Same guard as the course check, so non-positive IDs never query ProfessorService.
    If ID_professor <= 0 Then Return False

    Return New ProfessorService().VerificaProfessorDirectorTurma(anoletivo, ID_professor, ID_Escola)
    
  End Function

End Class
End Namespace
