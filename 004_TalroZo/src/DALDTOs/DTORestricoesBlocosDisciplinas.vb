' Holds one row linking a block restriction to a subject, with the subject's designation and an
' active flag, kept in private fields behind plain get/set properties.
Namespace DALDTOs
Public Class DTORestricoesBlocosDisciplinas
    Private _PK_RestricoesBlocosDisciplinas As Integer
    Private _FK_Disciplina As Integer
    Private _DesignacaoDisciplina As String
    Private _Ativo As Boolean

    Public Property PK_RestricoesBlocosDisciplinas() As Integer
        Get
            Return _PK_RestricoesBlocosDisciplinas
        End Get
        Set(value As Integer)
            _PK_RestricoesBlocosDisciplinas = value
        End Set
    End Property

    Public Property FK_Disciplina() As Integer
        Get
            Return _FK_Disciplina
        End Get
        Set(value As Integer)
            _FK_Disciplina = value
        End Set
    End Property

    Public Property DesignacaoDisciplina() As String
        Get
            Return _DesignacaoDisciplina
        End Get
        Set(value As String)
            _DesignacaoDisciplina = value
        End Set
    End Property

    Public Property Ativo() As Boolean
        Get
            Return _Ativo
        End Get
        Set(value As Boolean)
            _Ativo = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the backing fields directly instead of going through the setters, so any check later
    ''' added to a setter is not applied to values given here. The parameter name is singular while
    ''' the property is plural; both refer to the same id.
    ''' </summary>
    Public Sub New(pK_RestricoesBlocosDisciplina As Integer, fk_Disciplina As Integer, designacaoDisciplina As String, ativo As Boolean)
        Me._PK_RestricoesBlocosDisciplinas = pK_RestricoesBlocosDisciplina
        Me._FK_Disciplina = fk_Disciplina
        Me._DesignacaoDisciplina = designacaoDisciplina
        Me._Ativo = ativo
    End Sub
End Class
End Namespace
