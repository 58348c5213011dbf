Namespace EnsinoBasico.MigracaoTurma.DTO
    ''' <summary>
    ''' A class of the new school year that migrated students can go to: its year (key and short
    ''' name) and, once given (AtribuirTurma), the class itself, its school and course.
    ''' </summary>
    Public Class TurmaBase
        Public Property FK_Ano As Integer
        Public Property Ano As String
        Public Property PK_Turma As Integer
        Public Property Turma As String = ""
        Public Property FK_Escola As Integer
        Public Property Escola As String = ""
        Public Property PK_Curso As Integer

        Public Sub New(fkAno As Integer, designacaoAno As String)
            FK_Ano = fkAno
            Ano = designacaoAno
        End Sub

        Public Sub AtribuirTurma(pkTurma As Integer, designacaoTurma As String, fkEscola As Integer, escola As String, pkCurso As Integer)
            PK_Turma = pkTurma
            Turma = designacaoTurma
            FK_Escola = fkEscola
            Me.Escola = escola
            PK_Curso = pkCurso
        End Sub
    End Class

    ''' <summary>
    ''' A class of the closing school year whose students are still to be migrated: the class, its
    ''' year, school and course, and how many of its students pass on.
    ''' </summary>
    Public Class TurmaOrigem
        Public Property PK_Turma As Integer
        Public Property FK_Ano As Integer
        Public Property FK_Escola As Integer
        Public Property Ano As String
        Public Property Turma As String
        Public Property ContagemAlunosTransitados As Integer
        Public Property AnoLectivo As Integer
        Public Property Escola As String
        Public Property PK_Curso As Integer
        Public Property Curso As String

        Public Sub New(pkTurma As Integer, fkAno As Integer, fkEscola As Integer, designacaoAno As String, designacaoTurma As String, contagemAlunosTransitados As Integer,
                       anoLectivo As Integer, escola As String, pkCurso As Integer, curso As String)
            PK_Turma = pkTurma
            FK_Ano = fkAno
            FK_Escola = fkEscola
            Ano = designacaoAno
            Turma = designacaoTurma
            Me.ContagemAlunosTransitados = contagemAlunosTransitados
            Me.AnoLectivo = anoLectivo
            Me.Escola = escola
            PK_Curso = pkCurso
            Me.Curso = curso
        End Sub
    End Class
End Namespace
