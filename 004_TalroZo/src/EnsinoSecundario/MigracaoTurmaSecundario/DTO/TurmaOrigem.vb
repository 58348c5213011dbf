' Holds one existing secondary class (year, letter, school, course, subjects and number of
' students moved on) together with the target chosen for its migration. The constructor fills only
' the descriptive data. The base course, base class, new designation and new school start as 0 or
' empty and are set later. TurmaParaMigrar and NovaTurma read those targets to decide the outcome.
Imports MilaLia.Core.Extensions

Namespace EnsinoSecundario.MigracaoTurmaSecundario.DTO

    Public Class TurmaOrigem

        Public Property PK_Turma As Integer

        Public Property FK_Ano As Integer

        Public Property FK_Escola As Integer

        Public Property Ano As String

        Public Property Turma As String

        Public Property ContagemAlunosTransitados As Integer

        Public Property DisciplinasTurma As List(Of DALDTOs.DTODisciplinasTurmaSecundario)

        Public Property AnoLectivo As Integer

        Public Property Escola As String

        Public Property PK_Curso As Integer

        Public Property Curso As String

        Public Function AnoTurma() As String
            ' Replace is case-sensitive here, so only lowercase "ano" is removed before trimming.
            ' For example, Ano "10ano" with Turma "B" gives "10 B".
            Return "{0} {1}".FormatWith(Trim(Replace(Ano, "ano", "")), Me.Turma)
        End Function

        ''' <summary>
        ''' A value of 0 or "" means no target has been chosen.
        ''' </summary>
        Public Property PK_CursoBaseParaNovaTurma As Integer = 0

        Public Property CursoBaseParaNovaTurma As String = ""

        Public Property PK_TurmaBaseParaNovaTurma As Integer = 0

        Public Property DesignacaoNovaTurma As String = ""

        Public Property FK_EscolaNovaTurma As Integer = 0

        Public Function TurmaParaMigrar() As Boolean
            ' If both base keys are still 0, the class is not migrated.
            Return PK_TurmaBaseParaNovaTurma > 0 OrElse PK_CursoBaseParaNovaTurma > 0
        End Function

        Public Function NovaTurma() As Boolean
            ' A base course forces a new class even when a base class is set. If both keys are 0,
            ' this returns True while TurmaParaMigrar returns False.
            Return PK_TurmaBaseParaNovaTurma = 0 OrElse PK_CursoBaseParaNovaTurma > 0
        End Function

        Public Sub New(ByVal pkTurma As Integer, ByVal fkAno As Integer, ByVal fkEscola As Integer, ByVal designacaoAno As String, ByVal designacaoTurma As String, ByVal contagemAlunosTransitados As Integer, ByVal disciplinasturma As List(Of DALDTOs.DTODisciplinasTurmaSecundario), ByVal anoLectivo As Integer, ByVal escola As String, ByVal pkCurso As Integer, ByVal curso As String)
            Me.PK_Turma = pkTurma
            Me.FK_Ano = fkAno
            Me.FK_Escola = fkEscola
            Me.Ano = designacaoAno
            Me.Turma = designacaoTurma
            Me.ContagemAlunosTransitados = contagemAlunosTransitados
            Me.DisciplinasTurma = disciplinasturma
            Me.AnoLectivo = anoLectivo
            Me.Escola = escola
            Me.PK_Curso = pkCurso
            Me.Curso = curso
        End Sub

    End Class

End Namespace
