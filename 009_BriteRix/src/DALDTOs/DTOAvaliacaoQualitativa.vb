Namespace DALDTOs
    ''' <summary>
    ''' One quality of the class summary (synthesis) and which of the four marks it got.
    ''' </summary>
    Public Class DTOAvaliacaoQualitativa

        Public Property PK_EquipaPedagogicaSintesesAvaliacao As Integer
        Public Property FK_AvaliacaoQualitativa As Integer
        Public Property Descricao As String
        ''' <summary>
        ''' The four flags say which mark the quality got. The class does not require exactly one of
        ''' them to be True, so any combination passed in is kept.
        ''' </summary>
        Public Property NaoRevela As Boolean
        Public Property RevelaPorVezes As Boolean
        Public Property Revela As Boolean
        Public Property NaoObservado As Boolean
        ''' <summary>
        ''' Each FK_ field matches the flag with the same suffix, such as FK_NaoRevela with
        ''' NaoRevela. Both are stored as passed, and nothing links them, so a key can be set while
        ''' its flag is False.
        ''' </summary>
        Public Property FK_NaoRevela As Integer
        Public Property FK_RevelaPorVezes As Integer
        Public Property FK_Revela As Integer
        Public Property FK_NaoObservado As Integer

        ''' <summary>
        ''' Assigns all eleven arguments in declaration order with no validation. Descricao may be
        ''' Nothing and the keys may be zero.
        ''' </summary>
        Public Sub New(ByVal PK_EquipaPedagogicaSintesesAvaliacao As Integer, ByVal FK_AvaliacaoQualitativa As Integer, ByVal Descricao As String, ByVal NaoRevela As Boolean, ByVal RevelaPorVezes As Boolean, ByVal Revela As Boolean, ByVal NaoObservado As Boolean, ByVal FK_NaoRevela As Integer, ByVal FK_RevelaPorVezes As Integer, ByVal FK_Revela As Integer, ByVal FK_NaoObservado As Integer)
            Me.PK_EquipaPedagogicaSintesesAvaliacao = PK_EquipaPedagogicaSintesesAvaliacao
            Me.FK_AvaliacaoQualitativa = FK_AvaliacaoQualitativa
            Me.Descricao = Descricao
            Me.NaoRevela = NaoRevela
            Me.RevelaPorVezes = RevelaPorVezes
            Me.Revela = Revela
            Me.NaoObservado = NaoObservado
            Me.FK_NaoRevela = FK_NaoRevela
            Me.FK_RevelaPorVezes = FK_RevelaPorVezes
            Me.FK_Revela = FK_Revela
            Me.FK_NaoObservado = FK_NaoObservado
        End Sub

    End Class
End Namespace
