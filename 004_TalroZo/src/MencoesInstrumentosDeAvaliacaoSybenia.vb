Public Class MencoesInstrumentosDeAvaliacaoSybenia
    Private Shared Function Key(ByVal CodigoNivelDeEnsino As Integer) As String
        ' Key is the class name plus the level code, e.g.
        ' "MencoesInstrumentosDeAvaliacaoSybenia#3"; renaming this class changes every key, so
        ' lists saved earlier would no longer be found.
        Return System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & "#" & CodigoNivelDeEnsino
    End Function
    Public Shared Sub Save(ByVal l As List(Of AvaliacaoQualitativa), ByVal n As ModelosDeInstrumentosDeAvaliacao.NivelDeEnsino)
        NewModelPersistence.SerializeModel(l, Key(n.Codigo))
    End Sub
    ''' <summary>
    ''' Reads back what Save stored under the same level key.
    ''' </summary>
    Public Shared Function [Get](ByVal n As ModelosDeInstrumentosDeAvaliacao.NivelDeEnsino) As List(Of AvaliacaoQualitativa)
        Return NewModelPersistence.DeSerializeModel(Of List(Of AvaliacaoQualitativa))(Key(n.Codigo))
    End Function

    Public Class AvaliacaoQualitativa
        Public Property Descricao As String
        Public Property Valor As String
        Public Property Ordem As Integer
        Public Property Positiva As Boolean
        Public Property Inicio As String
        Public Property Fim As String
        Public Property Deleted As Boolean
    End Class

End Class
