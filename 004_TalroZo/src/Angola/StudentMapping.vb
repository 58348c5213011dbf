' Defines plain data holders for student evaluation: one AlunoAvaliar per student carries
' identity, enrollment, class and year data plus a list of DisciplinaAvaliar, each holding one
' subject's marks and absence counts for three terms and the year end. Neither class has logic;
' callers fill and read the properties.
Imports InovarDal.Modelos
Imports MilaLia.Core
Imports InovarDal.Implementacoes
Imports i9.Services


Namespace Angola

    Public Class AlunoAvaliar
        Property AlunoId As Integer
        Property Processo As Integer
        Property NumOrdem As Integer
        Property Nome As String
        Property MatriculaId As Integer
        Property SituacaoId As Integer
        Property SituacaoTexto As String
        Property DataSituacao As DateTime
        Property TurmaId As Integer
        Property AnoLetivo As Integer
        Property NivelId As Integer
        Property ProfessorId As Integer
        Property CEIOuNEE As Boolean
        ''' <summary>
        ''' Created empty with each instance, so callers can add subjects without first assigning a
        ''' list.
        ''' </summary>
        Property Disciplinas As New List(Of DisciplinaAvaliar)
    End Class
    Public Class DisciplinaAvaliar
#Region "definição disciplina de avaliação"
        Property DisciplinaId As Integer
        Property GrupoId As Integer
        Property Disciplina As String
        Property Componente As String

#End Region

#Region "1º periodo"
        ''' <summary>
        ''' Each term repeats the same fields, with a numeric suffix for the term; marks are kept as
        ''' text, so blank or non-numeric values pass through unchanged, while absence counts are
        ''' integers.
        ''' </summary>
        Property AvaliacaoId1 As Integer
        Property MAC1 As String
        Property CPP1 As String
        Property CT1 As String
        Property PP1 As String
        Property PT1 As String
        Property MT1 As String
        Property FJ1 As Integer
        Property FI1 As Integer
#End Region
#Region "2º periodo"
        Property AvaliacaoId2 As Integer
        Property MAC2 As String
        Property CPP2 As String
        Property CT2 As String
        Property PP2 As String
        Property PT2 As String
        Property MT2 As String
        Property FJ2 As Integer
        Property FI2 As Integer
#End Region
#Region "3º periodo"
        Property AvaliacaoId3 As Integer

        Property MAC3 As String
        Property CPP3 As String
        Property CT3 As String
        ''' <summary>
        ''' Term three adds four marks (CAP3, CPE3, CR3, CF3) that terms one and two lack.
        ''' </summary>
        Property CAP3 As String
        Property CPE3 As String
        Property CR3 As String
        Property CF3 As String
        Property PP3 As String
        Property PT3 As String
        Property MT3 As String
#End Region
#Region "Final de ano"

        Property MFD As String
        Property EXA As String
        Property EXAR As String
        Property MF As String
        Property CT As String
        Property FJ3 As Integer

#End Region


        Property FI3 As Integer
    End Class
End Namespace
