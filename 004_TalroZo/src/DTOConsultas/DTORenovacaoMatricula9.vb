' Holds one enrolment renewal row on top of AbstractRenovacao, with guardian, identity document,
' course, subject and school-change fields plus sibling details. The single constructor fills
' almost every field in one call, so instances are built whole. Each property stays settable
' afterwards.
Namespace DTOConsultas
Public Class DTORenovacaoMatricula9
    Inherits AbstractRenovacao

    ''' <summary>
    ''' Takes 40 positional arguments. mudarEscola5 comes after DataAlteracao rather than beside
    ''' MudarEscola1-4, so callers passing by position must follow this exact order. Obs,
    ''' FK_Matricula, AnoLectivo, AnoTurma and DataAlteracao are not declared in this class, so
    ''' these assignments reach members that come through AbstractRenovacao.
    ''' </summary>
    Public Sub New(PK_Renovacao As Integer, FK_Matricula As Integer, AnoLectivo As Integer, AnoTurma As Integer, Transita As Boolean, FK_EncarregadoEducacao As Integer, TipoEE As Integer, NomeEE As String, Morada As String, IDCodigoPostal As Integer, Telefone As String, Telemovel As String, IdTipoDoc As Integer, NumDoc As String, DataNascimento As DateTime, Sexo As String, EMR As Consulta.EMRStatus, EMRDesc As String, FK_Curso As Integer, LE As String, Disc1 As String, Disc2 As String, Disc3 As String, MudarEscola As Boolean, MudarEscola1 As String, MudarEscola2 As String, MudarEscola3 As String, MudarEscola4 As String, DataCriacao As DateTime, DataAlteracao As DateTime, mudarEscola5 As String, temIrmaosNaEscola As Boolean, escolaIrmao As String, nomeIrmao As String, anoEscolaridadeIrmao As String, idadeIrmao As String, mudarEscola_Moral As Boolean, mudarEscola_MoralNome As String, mudarEscola_CursoPretendido As String, obs As String)
        ' Me. is needed on each assignment because VB names are case-insensitive. Parameters such
        ' as Transita shadow the properties of the same name, so a bare Transita = Transita would
        ' only reassign the parameter.
        Me.Obs = obs
        Me.PK_Renovacao = PK_Renovacao
        Me.FK_Matricula = FK_Matricula
        Me.AnoLectivo = AnoLectivo
        Me.AnoTurma = AnoTurma
        Me.Transita = Transita
        Me.FK_EncarregadoEducacao = FK_EncarregadoEducacao
        Me.TipoEE = TipoEE
        Me.NomeEE = NomeEE
        Me.Morada = Morada
        Me.IDCodigoPostal = IDCodigoPostal
        Me.Telefone = Telefone
        Me.Telemovel = Telemovel
        Me.EMR = EMR
        Me.EMRDesc = EMRDesc
        Me.FK_Curso = FK_Curso
        Me.LE = LE
        Me.Disc1 = Disc1
        Me.Disc2 = Disc2
        Me.Disc3 = Disc3
        Me.MudarEscola = MudarEscola
        Me.MudarEscola1 = MudarEscola1
        Me.MudarEscola2 = MudarEscola2
        Me.MudarEscola3 = MudarEscola3
        Me.MudarEscola4 = MudarEscola4
        Me.MudarEscola5 = mudarEscola5
        Me.DataCriacao = DataCriacao
        Me.DataAlteracao = DataAlteracao
        Me.TemIrmaosNaEscola = temIrmaosNaEscola
        Me.EscolaIrmao = escolaIrmao
        Me.NomeIrmao = nomeIrmao
        Me.AnoEscolaridadeIrmao = anoEscolaridadeIrmao
        Me.IdadeIrmao = idadeIrmao
        Me.MudarEscola_Moral = mudarEscola_Moral
        Me.MudarEscola_MoralNome = mudarEscola_MoralNome
        Me.MudarEscola_CursoPretendido = mudarEscola_CursoPretendido
        Me.IdTipoDoc = IdTipoDoc
        Me.NumDoc = NumDoc
        Me.DataNascimento = DataNascimento
        Me.Sexo = Sexo
    End Sub

    Public Property PK_Renovacao As Integer
    Public Property Transita As Boolean
    Public Property FK_EncarregadoEducacao As Integer
    Public Property TipoEE As Integer
    Public Property NomeEE As String
    Public Property Morada As String
    Public Property IDCodigoPostal As Integer
    Public Property Telefone As String
    Public Property Telemovel As String
    Public Property IdTipoDoc As Integer
    Public Property NumDoc As String
    ''' <summary>
    ''' Date is the VB alias of DateTime, so this matches the DateTime parameter it receives.
    ''' </summary>
    Public Property DataNascimento As Date
    Public Property Sexo As String
    Public Property EMR As Consulta.EMRStatus
    Public Property EMRDesc As String
    Public Property FK_Curso As Integer
    Public Property LE As String
    Public Property Disc1 As String
    Public Property Disc2 As String
    Public Property Disc3 As String
    ''' <summary>
    ''' MudarEscola is the flag, while MudarEscola1 to MudarEscola5 hold separate text values stored
    ''' independently of it, with nothing here linking them.
    ''' </summary>
    Public Property MudarEscola As Boolean
    Public Property MudarEscola1 As String
    Public Property MudarEscola2 As String
    Public Property MudarEscola3 As String
    Public Property MudarEscola4 As String
    Public Property MudarEscola5 As String
    Public Property TemIrmaosNaEscola As Boolean
    Public Property EscolaIrmao As String
    Public Property NomeIrmao As String
    Public Property AnoEscolaridadeIrmao As String
    Public Property IdadeIrmao As String
    Public Property MudarEscola_Moral As Boolean
    Public Property MudarEscola_MoralNome As String
    Public Property MudarEscola_CursoPretendido As String
    Public Property DataCriacao As DateTime
    ''' <summary>
    ''' NumeroDeSerie is not among the constructor arguments, so it stays 0 until a caller assigns
    ''' it.
    ''' </summary>
    Public Property NumeroDeSerie As Integer
End Class
End Namespace
