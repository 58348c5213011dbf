' Plain data holders with no logic of their own: each student record carries a list of per-subject
' records, and callers fill and read the properties directly.
Namespace Angola
    ''' <summary>
    ''' Properties ending in 1, 2 and 3 form three parallel sets, each with its own AvaliacaoId;
    ''' only the third set adds MFD, EXA, EXAR, MF and CT.
    ''' </summary>
    Public Class DisciplinaAvaliar2021
        Public Property DisciplinaId As Integer
        Public Property GrupoId As Integer
        Public Property Disciplina As String
        Public Property Componente As String
        Public Property AvaliacaoId1 As Integer
        ''' <summary>
        ''' The mark properties are String, so empty or non-numeric text can be stored, while FJ and
        ''' FI are Integer and default to 0.
        ''' </summary>
        Public Property MAC1 As String
        Public Property PP1 As String
        Public Property PT1 As String
        Public Property MT1 As String
        Public Property FJ1 As Integer
        Public Property FI1 As Integer
        Public Property AvaliacaoId2 As Integer
        Public Property MAC2 As String
        Public Property PP2 As String
        Public Property PT2 As String
        Public Property MT2 As String
        Public Property FJ2 As Integer
        Public Property FI2 As Integer
        Public Property AvaliacaoId3 As Integer
        Public Property MAC3 As String
        Public Property PP3 As String
        Public Property PT3 As String
        Public Property MT3 As String
        Public Property MFD As String
        Public Property EXA As String
        Public Property EXAR As String
        Public Property MF As String
        Public Property CT As String
        Public Property FJ3 As Integer
        Public Property FI3 As Integer
    End Class

    Public Class AlunoAvaliar2021
        Public Property AlunoId As Integer
        Public Property Processo As Integer
        Public Property NumOrdem As Integer
        Public Property Nome As String
        Public Property MatriculaId As Integer
        Public Property SituacaoId As Integer
        Public Property SituacaoTexto As String
        ''' <summary>
        ''' As a DateTime value type, this is DateTime.MinValue until a caller assigns it.
        ''' </summary>
        Public Property DataSituacao As DateTime
        Public Property TurmaId As Integer
        Public Property AnoLetivo As Integer
        Public Property NivelId As Integer
        Public Property ProfessorId As Integer
        Public Property CEIOuNEE As Boolean
        ''' <summary>
        ''' The list is created empty with each instance, so it is not Nothing unless a caller
        ''' replaces it.
        ''' </summary>
        Public Property Disciplinas As New List(Of DisciplinaAvaliar2021)
    End Class
End Namespace
