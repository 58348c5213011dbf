' Stores one assessment-instrument settings object per school year through NewModelPersistence and
' defines a fixed set of assessment types. Save and Get build the same storage key from the year,
' so a value saved for a year is read back by Get with that year.
Imports System.Reflection
Imports Newtonsoft.Json

Public Class UtilizacaoInstrumentosDeAvaliacao

    Private Shared Function Key(anoLetivo As Integer) As String
        ' DeclaringType is the outer class, so year 5 gives the key
        ' "UtilizacaoInstrumentosDeAvaliacao#5", and each year has its own stored entry.
        Return MethodBase.GetCurrentMethod.DeclaringType.Name & "#" & anoLetivo
    End Function

    Public Class Utilizacao
        Public Property PodeAlterarPeriodosAnteriores As Boolean

    End Class

    Public Shared Sub Save(u As UtilizacaoInstrumentosDeAvaliacao.Utilizacao, anoLetivo As Integer)
        NewModelPersistence.SerializeModel(Of UtilizacaoInstrumentosDeAvaliacao.Utilizacao)(u, Key(anoLetivo))
    End Sub

    Public Shared Function [Get](anoLetivo As Integer) As UtilizacaoInstrumentosDeAvaliacao.Utilizacao
        Return NewModelPersistence.DeSerializeModel(Of UtilizacaoInstrumentosDeAvaliacao.Utilizacao)(Key(anoLetivo))
    End Function


End Class

Public Class TipoAvaliacaoInstrumentos

    ''' <summary>
    ''' Shared fields, so every caller sees the same instance of each type and can compare by ID.
    ''' </summary>
    Public Shared Classificacao As New TipoAvaliacaoInstrumentos With {.ID = 2, .Descricao = "Classificação"}
    Public Shared Percentagem As New TipoAvaliacaoInstrumentos With {.ID = 3, .Descricao = "%"}
    Public Shared Pontos As New TipoAvaliacaoInstrumentos With {.ID = 4, .Descricao = "Pontos"}
    Public Shared Mencao As New TipoAvaliacaoInstrumentos With {.ID = 5, .Descricao = "Qualitativa (só menção)"}
    Public Shared Qualitativa As New TipoAvaliacaoInstrumentos With {.ID = 6, .Descricao = "Qualitativa"}

    Public Property ID As Integer
    Public Property Descricao As String

End Class
