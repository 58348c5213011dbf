' Describes one school within a grouping: its own key, the school and head-school ids, code, name,
' teaching-level ids and an active flag. Both constructors fill every property.
Namespace DALDTOs
Public Class DTOEscolasAgrup

#Region "Propriedades"

    Public Property PK_EscolaAgrupamento As Integer
    Public Property FK_Escola As Integer
    Public Property FK_EscolaSede As Integer
    Public Property CodigoEscola As String
    Public Property NomeEscola As String
    Public Property Lista_NiveisEnsino As List(Of Integer)
    Public Property Ativa As Boolean

#End Region

#Region "Construtor"

    ''' <summary>
    ''' Construtor
    ''' </summary>
    Sub New(PKEscolaAgrupamento As Integer, FKEscola As Integer, FKEscolaSede As Integer, Codigo As String, Escola As String, ListaNiveisEnsino As List(Of Integer), ativa As Boolean)
        Me.PK_EscolaAgrupamento = PKEscolaAgrupamento
        Me.FK_Escola = FKEscola
        Me.FK_EscolaSede = FKEscolaSede
        CodigoEscola = Codigo
        NomeEscola = Escola
        ' The list reference is stored as given, so later changes the caller makes to that list
        ' show through Lista_NiveisEnsino.
        Lista_NiveisEnsino = ListaNiveisEnsino
        Me.Ativa = ativa
    End Sub

    ''' <summary>
    ''' This overload omits the flag and passes True to the full constructor, so schools built this
    ''' way start active.
    ''' </summary>
    Sub New(PKEscolaAgrupamento As Integer, FKEscola As Integer, FKEscolaSede As Integer, Codigo As String, Escola As String, ListaNiveisEnsino As List(Of Integer))
        Me.New(PKEscolaAgrupamento, FKEscola, FKEscolaSede, Codigo, Escola, ListaNiveisEnsino, True)
    End Sub

#End Region

End Class
End Namespace
