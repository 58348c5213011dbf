' Holds one meal-ticket row for a refectory day as a plain data carrier. It has nineteen private
' fields, each exposed through a read/write property that only returns or stores its field, and
' one constructor that fills all of them at once. No property validates, derives or cross-checks
' anything, so a caller reads back exactly what was stored. The only constructor takes arguments,
' so Visual Basic generates no parameterless one. Every instance must be built through that
' constructor, and code that needs an empty constructor cannot create this type.
Namespace DALDTOsSASE
Public Class DTORefeitorioSenhasSige
    Private _PK_RefeitorioSenhaSige As Integer
    Private _FK_RefeitorioDia As Integer
    ''' <summary>
    ''' The String-typed keys (this one, FK_UtilizadorExterno, FK_EscalaoExterno and Ano_Externo)
    ''' sit beside Integer-typed ones (FK_Aluno, FK_Escalao, FK_Ano). The class never converts
    ''' between them, so whoever builds the object must fill each side separately.
    ''' </summary>
    Private _FK_RegistoExterno As String
    Private _Tipo_Utilizador As String
    Private _FK_UtilizadorExterno As String
    Private _Nome_UtilizadorExterno As String
    Private _FK_Aluno As Integer
    Private _Numero_Processo As Integer
    Private _Ano_Externo As String
    Private _FK_Ano As Integer
    Private _FK_NivelEnsino As Integer
    Private _FK_Candidatura As Integer
    Private _FK_EscalaoExterno As String
    Private _Nome_EscalaoExterno As String
    Private _FK_Escalao As Integer
    ''' <summary>
    ''' Refeicao_Servida is a standalone flag; nothing here ties it to the price or fine fields.
    ''' </summary>
    Private _Refeicao_Servida As Boolean
    ''' <summary>
    ''' Preco_Senha and Valor_Multa are Double, so 0.1 + 0.2 sums to 0.30000000000000004 rather than
    ''' exactly 0.3. Round before comparing or displaying totals.
    ''' </summary>
    Private _Preco_Senha As Double
    ''' <summary>
    ''' Senha_ComMulta and Valor_Multa are independent. The class accepts Senha_ComMulta = False
    ''' with Valor_Multa = 2.5, or True with 0. Any rule linking them must be kept by the caller.
    ''' </summary>
    Private _Senha_ComMulta As Boolean
    Private _Valor_Multa As Double
    Public Property PK_RefeitorioSenhaSige() As Integer
        Get
            Return _PK_RefeitorioSenhaSige
        End Get
        Set(ByVal value As Integer)
            _PK_RefeitorioSenhaSige = value
        End Set
    End Property
    Public Property FK_RefeitorioDia() As Integer
        Get
            Return _FK_RefeitorioDia
        End Get
        Set(ByVal value As Integer)
            _FK_RefeitorioDia = value
        End Set
    End Property
    Public Property FK_RegistoExterno() As String
        Get
            Return _FK_RegistoExterno
        End Get
        Set(ByVal value As String)
            _FK_RegistoExterno = value
        End Set
    End Property
    Public Property Tipo_Utilizador() As String
        Get
            Return _Tipo_Utilizador
        End Get
        Set(ByVal value As String)
            _Tipo_Utilizador = value
        End Set
    End Property
    Public Property FK_UtilizadorExterno() As String
        Get
            Return _FK_UtilizadorExterno
        End Get
        Set(ByVal value As String)
            _FK_UtilizadorExterno = value
        End Set
    End Property
    Public Property Nome_UtilizadorExterno() As String
        Get
            Return _Nome_UtilizadorExterno
        End Get
        Set(ByVal value As String)
            _Nome_UtilizadorExterno = value
        End Set
    End Property
    Public Property FK_Aluno() As Integer
        Get
            Return _FK_Aluno
        End Get
        Set(ByVal value As Integer)
            _FK_Aluno = value
        End Set
    End Property
    Public Property Numero_Processo() As Integer
        Get
            Return _Numero_Processo
        End Get
        Set(ByVal value As Integer)
            _Numero_Processo = value
        End Set
    End Property
    Public Property Ano_Externo() As String
        Get
            Return _Ano_Externo
        End Get
        Set(ByVal value As String)
            _Ano_Externo = value
        End Set
    End Property
    Public Property FK_Ano() As Integer
        Get
            Return _FK_Ano
        End Get
        Set(ByVal value As Integer)
            _FK_Ano = value
        End Set
    End Property
    Public Property FK_NivelEnsino() As Integer
        Get
            Return _FK_NivelEnsino
        End Get
        Set(ByVal value As Integer)
            _FK_NivelEnsino = value
        End Set
    End Property
    Public Property FK_Candidatura() As Integer
        Get
            Return _FK_Candidatura
        End Get
        Set(ByVal value As Integer)
            _FK_Candidatura = value
        End Set
    End Property
    Public Property FK_EscalaoExterno() As String
        Get
            Return _FK_EscalaoExterno
        End Get
        Set(ByVal value As String)
            _FK_EscalaoExterno = value
        End Set
    End Property
    Public Property Nome_EscalaoExterno() As String
        Get
            Return _Nome_EscalaoExterno
        End Get
        Set(ByVal value As String)
            _Nome_EscalaoExterno = value
        End Set
    End Property
    Public Property FK_Escalao() As Integer
        Get
            Return _FK_Escalao
        End Get
        Set(ByVal value As Integer)
            _FK_Escalao = value
        End Set
    End Property
    Public Property Refeicao_Servida() As Boolean
        Get
            Return _Refeicao_Servida
        End Get
        Set(ByVal value As Boolean)
            _Refeicao_Servida = value
        End Set
    End Property
    Public Property Preco_Senha() As Double
        Get
            Return _Preco_Senha
        End Get
        Set(ByVal value As Double)
            _Preco_Senha = value
        End Set
    End Property
    Public Property Senha_ComMulta() As Boolean
        Get
            Return _Senha_ComMulta
        End Get
        Set(ByVal value As Boolean)
            _Senha_ComMulta = value
        End Set
    End Property
    Public Property Valor_Multa() As Double
        Get
            Return _Valor_Multa
        End Get
        Set(ByVal value As Double)
            _Valor_Multa = value
        End Set
    End Property
    ''' <summary>
    ''' Parameters follow field order, and many neighbours share a type: FKAno, FKNivelEnsino and
    ''' FKCandidatura are all Integer, and FKEscalaoExterno and NomeEscalaoExterno are both String.
    ''' A positional call with two such arguments swapped still compiles, which named arguments such
    ''' as FKAno:=… guard against. String arguments may be Nothing and are stored without checks.
    ''' </summary>
    Public Sub New(ByVal PKRefeitorioSenhaSige As Integer, ByVal FKRefeitorioDia As Integer, ByVal FKRegistoExterno As String, ByVal TipoUtilizador As String, ByVal FKUtilizadorExterno As String,
                   ByVal NomeUtilizadorExterno As String, ByVal FKAluno As Integer, ByVal NumeroProcesso As Integer, ByVal AnoExterno As String,
                   ByVal FKAno As Integer, ByVal FKNivelEnsino As Integer, ByVal FKCandidatura As Integer, ByVal FKEscalaoExterno As String,
                   ByVal NomeEscalaoExterno As String, ByVal FKEscalao As Integer, ByVal RefeicaoServida As Boolean, ByVal PrecoSenha As Double,
                   ByVal SenhaComMulta As Boolean, ByVal ValorMulta As Double)
        _PK_RefeitorioSenhaSige = PKRefeitorioSenhaSige
        _FK_RefeitorioDia = FKRefeitorioDia
        _FK_RegistoExterno = FKRegistoExterno
        _Tipo_Utilizador = TipoUtilizador
        _FK_UtilizadorExterno = FKUtilizadorExterno
        _Nome_UtilizadorExterno = NomeUtilizadorExterno
        _FK_Aluno = FKAluno
        _Numero_Processo = NumeroProcesso
        _Ano_Externo = AnoExterno
        _FK_Ano = FKAno
        _FK_NivelEnsino = FKNivelEnsino
        _FK_Candidatura = FKCandidatura
        _FK_EscalaoExterno = FKEscalaoExterno
        _Nome_EscalaoExterno = NomeEscalaoExterno
        _FK_Escalao = FKEscalao
        _Refeicao_Servida = RefeicaoServida
        _Preco_Senha = PrecoSenha
        _Senha_ComMulta = SenhaComMulta
        _Valor_Multa = ValorMulta
    End Sub
End Class
End Namespace
