' Holds plain data shapes for a user record and the people linked to it. objUtilizador brings
' together two objProgenitor instances (Pai, Mae), one objEncarregadoEducacao and a list of
' objTurma, alongside identity, address and exit-permission fields. Each constructor copies its
' arguments straight into properties with no checks, so Nothing strings and Nothing nested objects
' are accepted and stored as given. Apart from the guardian's modification timestamp, which stays
' private and is read through an assembly-only accessor, the classes carry no behaviour.
Namespace API.SIGEWeb
''' <summary>
''' The only constructor shown takes all seven values in declaration order, and every property stays
''' publicly settable, so callers can still change any of them after construction.
''' </summary>
Public Class objProgenitor
    Public Property Nome As String
    Public Property NContribuinte As String
    Public Property Telefone As String
    Public Property Telemovel As String
    Public Property Morada As String
    Public Property CodigoPostal As String
    Public Property CodigoPostalLocalidade As String

    Public Sub New(Nome As String, NContribuinte As String, Telefone As String, Telemovel As String, Morada As String, CodigoPostal As String, CodigoPostalLocalidade As String)
        Me.Nome = Nome
        Me.NContribuinte = NContribuinte
        Me.Telefone = Telefone
        Me.Telemovel = Telemovel
        Me.Morada = Morada
        Me.CodigoPostal = CodigoPostal
        Me.CodigoPostalLocalidade = CodigoPostalLocalidade
    End Sub
End Class
''' <summary>
''' Has the same address and contact fields as objProgenitor, plus Email and an optional
''' modification timestamp.
''' </summary>
Public Class objEncarregadoEducacao
    Public Property Nome As String
    Public Property NContribuinte As String
    Public Property Telefone As String
    Public Property Telemovel As String
    Public Property Email As String
    Public Property Morada As String
    Public Property CodigoPostal As String
    Public Property CodigoPostalLocalidade As String
    ''' <summary>
    ''' Set only by the constructor and never exposed as a public property, so once the object is
    ''' built its value can be read but not replaced; Nothing means no timestamp was supplied.
    ''' </summary>
    Private _modifiedOn As Nullable(Of DateTime)
    ''' <summary>
    ''' Friend scope limits reading the timestamp to code in the same assembly; the stored value is
    ''' returned unchanged, including Nothing.
    ''' </summary>
    Friend Function GetModifiedOn() As nullable(of Date)
        Return _modifiedOn
    End Function
    Public Sub New(Nome As String, NContribuinte As String, Telefone As String, Telemovel As String, Email As String, Morada As String, CodigoPostal As String, CodigoPostalLocalidade As String, modifiedOn as Nullable(Of Datetime))
        Me.Nome = Nome
        Me.NContribuinte = NContribuinte
        Me.Telefone = Telefone
        Me.Telemovel = Telemovel
        Me.Email = Email
        Me.Morada = Morada
        Me.CodigoPostal = CodigoPostal
        Me.CodigoPostalLocalidade = CodigoPostalLocalidade
        _modifiedOn = modifiedOn
    End Sub
End Class
Partial Public Class objUtilizador
    Public Property ExternalID As String
    Public Property TipoUtilizador As TipodeUtilizador
    Public Property Nome As String
    Public Property NomeCompleto As String
    Public Property Processo As Long
    Public Property Sexo As TipodeSexo
    ''' <summary>
    ''' DataNascimento, BIDataEmissao and BIDataValidade are non-nullable DateTime, so an unknown
    ''' date cannot be stored as absent; passing Nothing yields DateTime's default value instead.
    ''' </summary>
    Public Property DataNascimento As DateTime
    Public Property NContribuinte As String
    Public Property Morada As String
    Public Property Localidade As String
    Public Property CodigoPostal As String
    Public Property CodigoPostalExtensao As String
    Public Property CodigoPostalLocalidade As String
    ''' <summary>
    ''' Filled from the constructor's idTipoDocIdent parameter, the third-from-last argument, not
    ''' from a parameter sharing its name; unlike the DateTime fields it can keep Nothing as no
    ''' value.
    ''' </summary>
    Public Property TipoBI As Nullable(Of Integer)
    Public Property BI As String
    Public Property BIDataEmissao As DateTime
    Public Property BIDataValidade As DateTime
    Public Property BIArquivo As String
    Public Property Nacionalidade As String
    Public Property Naturalidade As String
    Public Property Telemovel As String
    Public Property Email As String
    ''' <summary>
    ''' The constructor stores the caller's list reference rather than a copy, so later changes to
    ''' that list show through this property; Pai, Mae and EncarregadoEducacao are shared the same
    ''' way.
    ''' </summary>
    Public Property Turmas As List(Of objTurma)
    Public Property Pai As objProgenitor
    Public Property Mae As objProgenitor
    Public Property EncarregadoEducacao As objEncarregadoEducacao
    ''' <summary>
    ''' A plain Integer, so unlike TipoBI it cannot represent a missing value; passing Nothing
    ''' stores 0.
    ''' </summary>
    Public Property IDEscalaoAse As Integer
    Public Property EscalaoAse As String
    Public Property SaidaLivre As Boolean
    Public Property SaidaFuros As Boolean
    Public Property SaidaUltimoTempo As Boolean
    Public Property SaidaIntervalos As Boolean
    Public Property SaidaAcompanhado As Boolean
    ''' <summary>
    ''' One flag per weekday suffix, Seg through Dom, each assigned from the matching constructor
    ''' argument in the same order.
    ''' </summary>
    Public Property AutorizaSaidaAlmocoSeg As Boolean
    Public Property AutorizaSaidaAlmocoTer As Boolean
    Public Property AutorizaSaidaAlmocoQua As Boolean
    Public Property AutorizaSaidaAlmocoQui As Boolean
    Public Property AutorizaSaidaAlmocoSex As Boolean
    Public Property AutorizaSaidaAlmocoSab As Boolean
    Public Property AutorizaSaidaAlmocoDom As Boolean
    ''' <summary>
    ''' The only property the constructor never assigns, so a newly built instance holds Nothing
    ''' here until it is set afterwards.
    ''' </summary>
    Public Property SituacaoAluno As UtilizadoresAlunos.objSituacaoTurma
    ''' <summary>
    ''' The constructor always assigns this and MyBrivozaID, so a Nothing argument leaves them
    ''' Nothing despite the "" defaults.
    ''' </summary>
    Public Property WindowsUserName As String = ""
    Public Property MyBrivozaID as String = ""
    ''' <summary>
    ''' Arguments are positional and follow property order, except that TipoBI's value arrives near
    ''' the end as idTipoDocIdent; with so many adjacent Boolean and String parameters, two swapped
    ''' arguments still compile, and named arguments make the mapping explicit at each call.
    ''' </summary>
    Public Sub New(ExternalID As String, TipoUtilizador As TipodeUtilizador, Nome As String, NomeCompleto As String, Processo As Long, Sexo As TipodeSexo, DataNascimento As DateTime, NContribuinte As String, Morada As String, Localidade As String, CodigoPostal As String, CodigoPostalExtensao As String, CodigoPostalLocalidade As String, BI As String, BIDataEmissao As DateTime, BIDataValidade As DateTime, BIArquivo As String, Nacionalidade As String, Naturalidade As String, Telemovel As String, Email As String, Turmas As List(Of objTurma), Pai As objProgenitor, Mae As objProgenitor, EncarregadoEducacao As objEncarregadoEducacao, IDEscalaoASE As Integer, EscalaoAse As String, SaidaLivre As Boolean, SaidaFuros As Boolean, SaidaUltimoTempo As Boolean, SaidaIntervalos As Boolean, SaidaAcompanhado As Boolean, AutorizaSaidaAlmocoSeg As Boolean, AutorizaSaidaAlmocoTer As Boolean, AutorizaSaidaAlmocoQua As Boolean, AutorizaSaidaAlmocoQui As Boolean, AutorizaSaidaAlmocoSex As Boolean, AutorizaSaidaAlmocoSab As Boolean, AutorizaSaidaAlmocoDom As Boolean, idTipoDocIdent as Nullable(Of Integer), windowsUserName As String, mybrivozaID as string)
        Me.ExternalID = ExternalID
        Me.TipoUtilizador = TipoUtilizador
        Me.Nome = Nome
        Me.NomeCompleto = NomeCompleto
        Me.Processo = Processo
        Me.Sexo = Sexo
        Me.DataNascimento = DataNascimento
        Me.NContribuinte = NContribuinte
        Me.Morada = Morada
        Me.Localidade = Localidade
        Me.CodigoPostal = CodigoPostal
        Me.CodigoPostalExtensao = CodigoPostalExtensao
        Me.CodigoPostalLocalidade = CodigoPostalLocalidade
        Me.BI = BI
        Me.BIDataEmissao = BIDataEmissao
        Me.BIDataValidade = BIDataValidade
        Me.BIArquivo = BIArquivo
        Me.Nacionalidade = Nacionalidade
        Me.Naturalidade = Naturalidade
        Me.Telemovel = Telemovel
        Me.Email = Email
        Me.Turmas = Turmas
        Me.Pai = Pai
        Me.Mae = Mae
        Me.IDEscalaoAse = IDEscalaoASE
        Me.EscalaoAse = EscalaoAse
        Me.EncarregadoEducacao = EncarregadoEducacao
        Me.SaidaLivre = SaidaLivre
        Me.SaidaFuros = SaidaFuros
        Me.SaidaUltimoTempo = SaidaUltimoTempo
        Me.SaidaIntervalos = SaidaIntervalos
        Me.SaidaAcompanhado = SaidaAcompanhado
        Me.AutorizaSaidaAlmocoSeg = AutorizaSaidaAlmocoSeg
        Me.AutorizaSaidaAlmocoTer = AutorizaSaidaAlmocoTer
        Me.AutorizaSaidaAlmocoQua = AutorizaSaidaAlmocoQua
        Me.AutorizaSaidaAlmocoQui = AutorizaSaidaAlmocoQui
        Me.AutorizaSaidaAlmocoSex = AutorizaSaidaAlmocoSex
        Me.AutorizaSaidaAlmocoSab = AutorizaSaidaAlmocoSab
        Me.AutorizaSaidaAlmocoDom = AutorizaSaidaAlmocoDom
        Me.TipoBI = idTipoDocIdent
        Me.WindowsUserName = windowsUserName
        Me.MyBrivozaID = mybrivozaID
    End Sub
End Class
End Namespace
