Namespace DALDTOs
    ''' <summary>
    ''' One line of an interim qualitative assessment. Four flags give the answer type, each paired
    ''' with a reason FK of the same name.
    ''' </summary>
    Public Class DTOAvaliacaoQualitativaIntercalar

        ''' <summary>
        ''' PK  da equipa pedagogica sintese anual
        ''' </summary>
        ''' <remarks></remarks>
        Public Property _PKEquipaPedagogicaSinteseAvaliacao() As Integer

        ''' <summary>
        ''' FK da avaliacao qualitativa qualitativa
        ''' </summary>
        ''' <remarks></remarks>
        Public Property _FKAvaliacaoQualitativa() As Integer

        ''' <summary>
        ''' Numero associado a linha da avaliacao qualitativa ex. 1.2.3 ...
        ''' </summary>
        ''' <remarks></remarks>
        Public Property _Descricao() As String

        ''' <summary>
        ''' Tipo de avaliacao com campo motivo 
        ''' </summary>
        ''' <remarks></remarks>
        Public Property _NaoRevela() As Boolean

        ''' <summary>
        ''' Tipo de avaliacao com campo motivo
        ''' </summary>
        ''' <remarks></remarks>
        Public Property _RevelaPorVezes() As Boolean

        ''' <summary>
        ''' Tipo de avaliacao sem campo motivo
        ''' </summary>
        ''' <remarks></remarks>
        Public Property _Revela() As Boolean

        ''' <summary>
        ''' Tipo de avaliacao sem campo motivo
        ''' </summary>
        ''' <remarks></remarks>
        Public Property _NaoObservado() As Boolean

        ''' <summary>
        ''' Motivo tipo de resposta NaoRevela
        ''' </summary>
        ''' <remarks></remarks>
        Public Property _FKNaoRevela() As Integer

        ''' <summary>
        ''' Motivo tipo de resposta RevelaPorVezes
        ''' </summary>
        ''' <remarks></remarks>
        Public Property _FKRevelaPorVezes() As Integer

        ''' <summary>
        ''' Motivo tipo de resposta Revela
        ''' </summary>
        ''' <remarks></remarks>
        Public Property _FKRevela() As Integer

        ''' <summary>
        ''' Motivo tipo de resposta NaoObservado
        ''' </summary>
        ''' <remarks></remarks>
        Public Property _FKNaoObservado() As Integer

        ''' <summary>
        ''' Arguments are taken by position and many share a type. Flags and FKs both follow the
        ''' order NaoRevela, RevelaPorVezes, Revela, NaoObservado, so swapping two compiles silently
        ''' and mislabels the answer.
        ''' </summary>
        Public Sub New(ByVal PKEquipaPedagogicaSinteseAvaliacao As Integer, ByVal FKAvaliacaoQualitativa As Integer, ByVal Parametro As String, ByVal TipoNaoRevela As Boolean, ByVal TipoRevelaPorVezes As Boolean,
                       ByVal TipoRevela As Boolean, ByVal TipoNaoObservado As Boolean, ByVal FKNaoRevela As Integer, ByVal FKRevelaPorVezes As Integer, ByVal FKRevela As Integer, ByVal FKNaoObservado As Integer)

            _PKEquipaPedagogicaSinteseAvaliacao = PKEquipaPedagogicaSinteseAvaliacao
            _FKAvaliacaoQualitativa = FKAvaliacaoQualitativa
            ' Parametro is stored as _Descricao, the line number such as 1.2.3.
            _Descricao = Parametro
            ' The flags are not checked against each other, so none, one or several may be true.
            _NaoRevela = TipoNaoRevela
            _RevelaPorVezes = TipoRevelaPorVezes
            _Revela = TipoRevela
            _NaoObservado = TipoNaoObservado
            ' Each FK is stored whether or not its flag is set; a false flag does not clear its
            ' reason.
            _FKNaoRevela = FKNaoRevela
            _FKRevelaPorVezes = FKRevelaPorVezes
            _FKRevela = FKRevela
            _FKNaoObservado = FKNaoObservado


        End Sub
    End Class
End Namespace
