Imports MilaLia.Core.Shared

Namespace GLOBAL_.ConteudosProgramaticos
    Partial Public Class PlanificacaoConteudosService
        ''' <summary>
        ''' A summary is written against the planned contents when the class's course and year hold
        ''' any for that subject, option group, subject type and module in the school year (the
        ''' contents TrackingProfessorService follows, read through the class's course).
        ''' </summary>
        Public Shared Function VerificaSeDeveUsarPlanificacao(idTurma As Integer, idDisciplina As Integer, idGrupo As Integer, idTipo As Integer, idModulo As Integer, anoLetivo As Integer, aplicacao As AppItem) As Boolean
            If idTurma = 0 OrElse idDisciplina = 0 Then Return False
            Dim curso As DALDTOs.DTOCursoTurma = New EnsinoBasico.CurriculosService().DaCursoDaTurma(idTurma)
            If curso Is Nothing Then Return False
            Dim turma As New InovarDal.DALENSINOBASICO.Turma(idTurma)
            Return DaPlanificacaoDisciplina(curso.PK_Curso, turma.Fk_Ano, idDisciplina, idGrupo, idTipo, idModulo, anoLetivo, aplicacao).Any()
        End Function
    End Class
End Namespace
