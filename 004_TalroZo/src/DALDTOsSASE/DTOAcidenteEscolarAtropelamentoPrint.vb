' Holds one flat record of sixty-two values, sixty-one of them text and one a Boolean, and does
' nothing beyond storing them. The only constructor takes every value by position, in the same
' order the properties are declared, and copies each parameter into the property of the same name.
' Because a constructor with parameters is declared, Visual Basic generates no parameterless one,
' so a caller must supply all sixty-two arguments at once. Each property stays writable afterwards
' through its auto-implemented setter. No value is checked, trimmed or converted, so Nothing or
' empty strings pass straight through.
Namespace DALDTOsSASE
Public Class DTOAcidenteEscolarAtropelamentoPrint

    public Property AcompFamiliar() As String

    public Property AcompMaior() As String

    ''' <summary>
    ''' Acores is the only non-String member. The constructor always assigns it, so it holds exactly
    ''' the Boolean the caller passed rather than relying on its False default.
    ''' </summary>
    public Property Acores() As Boolean

    public Property Agrupamento() As String

    public Property Ano() As String

    public Property AnoLectivo() As String

    public Property Apolice() As String

    public Property Bracos() As String

    public Property Cabeca() As String

    public Property CAE() As String

    public Property Causas() As String

    public Property ComponhiaSeguro() As String

    public Property Curso() As String

    public Property DanosAcidente() As String

    ''' <summary>
    ''' DataAcidente and HoraAcidente are kept as text, not Date. Whatever format the caller
    ''' produced is stored unchanged, and nothing here parses it or checks that it is a valid date
    ''' or time.
    ''' </summary>
    public Property DataAcidente() As String

    public Property DistAlunoEscola() As String

    public Property DRE() As String

    public Property EnderecoEscola() As String

    public Property EnderecoProprietario() As String

    public Property Entidade() As String

    public Property EntidadeOcorrencia() As String

    public Property EstadoCivilAtropelante() As String

    public Property Fax() As String

    public Property Homem() As String

    public Property HoraAcidente() As String

    public Property HorAlunoAs() As String

    public Property HorAlunoDas() As String

    public Property Hospital() As String

    public Property Idade() As String

    public Property LicencaConducao() As String

    public Property LocalAcidente() As String

    public Property LocalidadeEscola() As String

    public Property Maos() As String

    public Property Matricula() As String

    public Property Morada() As String

    public Property Mulher() As String

    public Property Multiplas() As String

    public Property Nome() As String

    public Property NomeAtropelante() As String

    public Property NomeEscola() As String

    public Property NumAcidente() As String

    public Property NumProcesso() As String

    public Property Olhos() As String

    public Property Pernas() As String

    public Property Pes() As String

    public Property Pescoco() As String

    public Property Proprietario() As String

    public Property Sozinho() As String

    public Property Telefone() As String

    ''' <summary>
    ''' The three TelfTestemunha properties, the three Testemunha properties and the three
    ''' EndTestemunha properties are independent strings. Nothing ties index 1 of one set to index 1
    ''' of another except the caller passing them consistently.
    ''' </summary>
    public Property TelfTestemunha1() As String

    public Property TelfTestemunha2() As String

    public Property TelfTestemunha3() As String

    public Property Testemunha1() As String

    public Property Testemunha2() As String

    public Property Testemunha3() As String

    public Property TipoLesao() As String

    public Property TipoVeiculo() As String

    public Property Tronco() As String

    public Property Turma() As String

    public Property EndTestemunha1() As String

    public Property EndTestemunha2() As String

    public Property EndTestemunha3() As String
    
    ''' <summary>
    ''' Sixty-one of the parameters are String, so swapping two of them compiles without complaint.
    ''' For example, passing Testemunha1's value in TelfTestemunha1's slot silently stores each
    ''' value in the other's property. Named arguments such as Nome:=value avoid this. Only the
    ''' third argument, Acores, is type-checked apart from the rest.
    ''' </summary>
    Public Sub New(AcompFamiliar As String, AcompMaior As String, Acores As Boolean, Agrupamento As String, Ano As String, AnoLectivo As String, Apolice As String, Bracos As String, Cabeca As String, CAE As String, Causas As String, ComponhiaSeguro As String, Curso As String, DanosAcidente As String, DataAcidente As String, DistAlunoEscola As String, DRE As String, EnderecoEscola As String, EnderecoProprietario As String, Entidade As String, EntidadeOcorrencia As String, EstadoCivilAtropelante As String, Fax As String, Homem As String, HoraAcidente As String, HorAlunoAs As String, HorAlunoDas As String, Hospital As String, Idade As String, LicencaConducao As String, LocalAcidente As String, LocalidadeEscola As String, Maos As String, Matricula As String, Morada As String, Mulher As String, Multiplas As String, Nome As String, NomeAtropelante As String, NomeEscola As String, NumAcidente As String, NumProcesso As String, Olhos As String, Pernas As String, Pes As String, Pescoco As String, Proprietario As String, Sozinho As String, Telefone As String, TelfTestemunha1 As String, TelfTestemunha2 As String, TelfTestemunha3 As String, Testemunha1 As String, Testemunha2 As String, Testemunha3 As String, TipoLesao As String, TipoVeiculo As String, Tronco As String, Turma As String, EndTestemunha1 As String, EndTestemunha2 As String, EndTestemunha3 As String)
         ' Me. is required on every line because each parameter shadows the property of the same
         ' name. Without it, the statement would assign the parameter to itself and leave the
         ' property at Nothing.
         Me.AcompFamiliar = AcompFamiliar
         Me.AcompMaior = AcompMaior
         ' The Boolean is copied as is. A String argument here, such as "True", would be converted
         ' by Visual Basic before reaching this line, and only if the project's Option Strict
         ' setting allows it.
         Me.Acores = Acores
         Me.Agrupamento = Agrupamento
         Me.Ano = Ano
         Me.AnoLectivo = AnoLectivo
         Me.Apolice = Apolice
         Me.Bracos = Bracos
         Me.Cabeca = Cabeca
         Me.CAE = CAE
         Me.Causas = Causas
         Me.ComponhiaSeguro = ComponhiaSeguro
         Me.Curso = Curso
         Me.DanosAcidente = DanosAcidente
         Me.DataAcidente = DataAcidente
         Me.DistAlunoEscola = DistAlunoEscola
         Me.DRE = DRE
         Me.EnderecoEscola = EnderecoEscola
         Me.EnderecoProprietario = EnderecoProprietario
         Me.Entidade = Entidade
         Me.EntidadeOcorrencia = EntidadeOcorrencia
         Me.EstadoCivilAtropelante = EstadoCivilAtropelante
         Me.Fax = Fax
         Me.Homem = Homem
         Me.HoraAcidente = HoraAcidente
         Me.HorAlunoAs = HorAlunoAs
         Me.HorAlunoDas = HorAlunoDas
         Me.Hospital = Hospital
         Me.Idade = Idade
         Me.LicencaConducao = LicencaConducao
         Me.LocalAcidente = LocalAcidente
         Me.LocalidadeEscola = LocalidadeEscola
         Me.Maos = Maos
         Me.Matricula = Matricula
         Me.Morada = Morada
         Me.Mulher = Mulher
         Me.Multiplas = Multiplas
         Me.Nome = Nome
         Me.NomeAtropelante = NomeAtropelante
         Me.NomeEscola = NomeEscola
         Me.NumAcidente = NumAcidente
         Me.NumProcesso = NumProcesso
         Me.Olhos = Olhos
         Me.Pernas = Pernas
         Me.Pes = Pes
         Me.Pescoco = Pescoco
         Me.Proprietario = Proprietario
         Me.Sozinho = Sozinho
         Me.Telefone = Telefone
         Me.TelfTestemunha1 = TelfTestemunha1
         Me.TelfTestemunha2 = TelfTestemunha2
         Me.TelfTestemunha3 = TelfTestemunha3
         Me.Testemunha1 = Testemunha1
         Me.Testemunha2 = Testemunha2
         Me.Testemunha3 = Testemunha3
         Me.TipoLesao = TipoLesao
         Me.TipoVeiculo = TipoVeiculo
         Me.Tronco = Tronco
         Me.Turma = Turma
         ' EndTestemunha1 to EndTestemunha3 sit after Turma in both the property list and the
         ' parameter list, away from the other witness members. A positional caller must therefore
         ' put them as the last three arguments.
         Me.EndTestemunha1 = EndTestemunha1
         Me.EndTestemunha2 = EndTestemunha2
         Me.EndTestemunha3 = EndTestemunha3
    End Sub
End Class
End Namespace
