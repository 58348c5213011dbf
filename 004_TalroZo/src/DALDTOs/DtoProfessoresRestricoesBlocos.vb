' Holds one teacher restriction on a block: the restriction id, block id, teacher application id,
' regular flag and teacher id. Clone gives an independent copy.
Namespace DALDTOs
Public Class DTOProfessoresRestricoesBlocos
    Private _PK_RestricaoBloco As Integer
    Private _FK_Bloco As Integer
    Private _FK_ProfessorAplicacao As Integer
    Private _Regular As Boolean
    Private _FK_Professor As Integer

    Public Property Regular() As Boolean
        Get
            Return _Regular
        End Get
        Set(value As Boolean)
            _Regular = value
        End Set
    End Property

    Public Property FK_Professor() As Integer
        Get
            Return _FK_Professor
        End Get
        Set(value As Integer)
            _FK_Professor = value
        End Set
    End Property

    Public Property PK_RestricaoBloco() As Integer
        Get
            Return _PK_RestricaoBloco
        End Get
        Set(value As Integer)
            _PK_RestricaoBloco = value
        End Set
    End Property

    Public Property FK_Bloco() As Integer
        Get
            Return _FK_Bloco
        End Get
        Set(value As Integer)
            _FK_Bloco = value
        End Set
    End Property

    Public Property FK_ProfessorAplicacao() As Integer
        Get
            Return _FK_ProfessorAplicacao
        End Get
        Set(value As Integer)
            _FK_ProfessorAplicacao = value
        End Set
    End Property

    ''' <summary>
    ''' Four of the five parameters are Integers, so a positional call that swaps pkRestricaoBloco,
    ''' fkBloco, fkProfessorAplicacao or fkProfessor compiles and stores the wrong ids. Keep the
    ''' order restriction, block, application, regular flag, teacher.
    ''' </summary>
    Public Sub New(pkRestricaoBloco As Integer, fkBloco As Integer, fkProfessorAplicacao As Integer, regular As Boolean, fkProfessor As Integer)
        Me._PK_RestricaoBloco = pkRestricaoBloco
        Me._FK_Bloco = fkBloco
        Me._FK_ProfessorAplicacao = fkProfessorAplicacao
        Me._Regular = regular
        Me._FK_Professor = fkProfessor
    End Sub

    ''' <summary>
    ''' Every field is an Integer or a Boolean, so the copy shares no state with the original.
    ''' Changing FK_Bloco on the copy leaves the original unchanged, which is why this copy can be
    ''' assigned to a cloned teacher row without linking the two.
    ''' </summary>
    Public Function Clone() As DTOProfessoresRestricoesBlocos
        Return New DTOProfessoresRestricoesBlocos(Me._PK_RestricaoBloco, Me._FK_Bloco, Me._FK_ProfessorAplicacao, Me._Regular, Me._FK_Professor)
    End Function
End Class
End Namespace
