' Carries one enrolled student of a class, with the student's guardian, as the flat record used
' when preparing SMS messages. All eleven values come in through the constructor and sit in
' private backing fields, each behind a plain read/write property. The properties neither check
' nor convert anything, so a value read back is the value last set. The student's and the
' guardian's contact data are kept side by side, so a caller can choose which mobile number to use
' for each row.
Namespace DALDTOs
Public Class DTOAlunoTurmaParaSMS

    Private _NumOrdem As Integer
    Private _FK_Aluno As Integer
    Private _NomeAluno As String
    Private _Processo As Integer
    Private _Idade_Aluno As Integer
    Private _IDMatricula As Integer

    ''' <summary>
    ''' Mobile numbers are kept as String, so leading zeros, spaces or a plus sign stay exactly as
    ''' given, and Nothing stays Nothing.
    ''' </summary>
    Private _Telemovel_Aluno As String
    ''' <summary>
    ''' Integer key of the guardian, stored alongside that guardian's name and mobile number below.
    ''' </summary>
    Private _FK_EncarregadoEducacao As Integer
    Private _Nome_EE As String
    Private _Telemovel_EE As String

    ''' <summary>
    ''' Integer key of the class this row belongs to, passed last to the constructor.
    ''' </summary>
    Private _PK_Turma As Integer

    Public Property NumOrdem As Integer
        Get
            Return _NumOrdem
        End Get
        Set(value As Integer)
            _NumOrdem = value
        End Set
    End Property

    Public Property FK_Aluno As Integer
        Get
            Return _FK_Aluno
        End Get
        Set(value As Integer)
            _FK_Aluno = value
        End Set
    End Property

    Public Property NomeAluno As String
        Get
            Return _NomeAluno
        End Get
        Set(value As String)
            _NomeAluno = value
        End Set
    End Property

    Public Property Processo As Integer
        Get
            Return _Processo
        End Get
        Set(value As Integer)
            _Processo = value
        End Set
    End Property

    Public Property Idade_Aluno As Integer
        Get
            Return _Idade_Aluno
        End Get
        Set(value As Integer)
            _Idade_Aluno = value
        End Set
    End Property

    Public Property IDMatricula As Integer
        Get
            Return _IDMatricula
        End Get
        Set(value As Integer)
            _IDMatricula = value
        End Set
    End Property

    Public Property Telemovel_Aluno As String
        Get
            Return _Telemovel_Aluno
        End Get
        Set(value As String)
            _Telemovel_Aluno = value
        End Set
    End Property

    Public Property FK_EncarregadoEducacao As Integer
        Get
            Return _FK_EncarregadoEducacao
        End Get
        Set(value As Integer)
            _FK_EncarregadoEducacao = value
        End Set
    End Property

    Public Property Nome_EE As String
        Get
            Return _Nome_EE
        End Get
        Set(value As String)
            _Nome_EE = value
        End Set
    End Property

    Public Property Telemovel_EE As String
        Get
            Return _Telemovel_EE
        End Get
        Set(value As String)
            _Telemovel_EE = value
        End Set
    End Property

    Public Property PK_Turma As Integer
        Get
            Return _PK_Turma
        End Get
        Set(value As Integer)
            _PK_Turma = value
        End Set
    End Property

    ''' <summary>
    ''' Parameter names differ from the properties they fill: OrdemNaTurma goes to NumOrdem,
    ''' PKMatricula to IDMatricula and pkturma to PK_Turma. Positional callers must keep this exact
    ''' order, since several neighbouring Integer and String parameters could be swapped without a
    ''' compile error.
    ''' </summary>
    Public Sub New(OrdemNaTurma As Integer, FKAluno As Integer, Aluno As String, NumeroProcesso As Integer, IdadeAluno As Integer, PKMatricula As Integer, TelemovelAluno As String, FKEncarregadoEducacao As Integer, NomeEE As String, TelemovelEE As String, pkturma As Integer)
        ' Values are written straight to the backing fields, so the property setters are bypassed,
        ' though they add no logic anyway.
        _NumOrdem = OrdemNaTurma
        _FK_Aluno = FKAluno
        _NomeAluno = Aluno
        _Processo = NumeroProcesso
        _Idade_Aluno = IdadeAluno
        _IDMatricula = PKMatricula
        _Telemovel_Aluno = TelemovelAluno
        _FK_EncarregadoEducacao = FKEncarregadoEducacao
        _Nome_EE = NomeEE
        _Telemovel_EE = TelemovelEE
        _PK_Turma = pkturma
    End Sub

End Class
End Namespace
