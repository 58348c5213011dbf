' Carries one objective row belonging to a Dominio: its key, designation and the Dominio's foreign
' key. Together with DTODominioDaDistribuicao and DTODescritorDoObjectivo it forms a chain where
' each child row holds its parent's key, from Dominio to objective to descriptor.
Namespace DALDTOs

''' <summary>
''' Classe DTO para carregar os dados de um objectivo relativo a um dominio de uma distribuição 
'''     curricular
''' </summary>
''' <remarks></remarks>
Public Class DTOObjectivoDoDominio

    Dim _PK_Objectivo As Integer
    Dim _Designacao As String
    ''' <summary>
    ''' Holds the PK_Dominio of the parent Dominio row.
    ''' </summary>
    Dim _FK_Dominio As Integer

    Public Property PK_Objectivo() As Integer
        Get
            Return _PK_Objectivo
        End Get
        Set(value As Integer)
            _PK_Objectivo = value
        End Set
    End Property

    Public Property Designacao() As String
        Get
            Return _Designacao
        End Get
        Set(value As String)
            _Designacao = value
        End Set
    End Property

    Public Property FK_Dominio() As Integer
        Get
            Return _FK_Dominio
        End Get
        Set(value As Integer)
            _FK_Dominio = value
        End Set
    End Property

    Public Sub New(pkObjectivo As Integer, designacao As String, fkDominio As Integer)
        _PK_Objectivo = pkObjectivo
        _Designacao = designacao
        _FK_Dominio = fkDominio
    End Sub

End Class
End Namespace
