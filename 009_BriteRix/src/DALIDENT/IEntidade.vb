Namespace DALIDENT
    ''' <summary>
    ''' A student's identification as read from I_IdentAluno: LoadAluno fills it, the properties
    ''' read it back. Entidade is the class that implements it.
    ''' </summary>
    Public Interface IEntidade
        Sub LoadAluno(ByVal PK_Aluno As Integer)
        ReadOnly Property Existe() As Boolean
        ReadOnly Property PK_Alunos() As Int32
        ReadOnly Property Processo() As Int32
        ReadOnly Property Nome() As String
        ReadOnly Property DataNascimento() As String
        ReadOnly Property Idade() As Integer
        ReadOnly Property Pai() As String
        ReadOnly Property Mae() As String
        ReadOnly Property N_Benef() As String
        ReadOnly Property Cedula() As String
        ReadOnly Property Passaporte() As String
        ReadOnly Property NIB() As String
        ReadOnly Property BI() As Int32
        ReadOnly Property NFiscal() As Integer
        ReadOnly Property NFiscalPai() As Integer
        ReadOnly Property NFiscalMae() As Integer
    End Interface
End Namespace
