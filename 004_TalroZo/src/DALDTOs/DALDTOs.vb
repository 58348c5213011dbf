' Plain data-transfer classes that carry a pupil's and family's details between layers: address
' with postcode splitting, contacts and exit permissions, identification shared by guardian and
' family records, files, birthplace and pupils awaiting transfer. Only Morada computes anything,
' deriving the two postcode parts on demand from CodigoPostal. InformacoesEncEdu and
' InformacoesFamilia both extend IdentificacaoBase. Every other member is a settable property,
' optionally filled through a constructor.
Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.GlobalClasses

Namespace DALDTOs


    ''' <summary>
    ''' Address whose postcode is stored whole in CodigoPostal; GetCP4 and GetCP3 split it each time
    ''' they are called, so the parts always follow the current value.
    ''' </summary>
    Public Class Morada
        Public Property Residencia As String
        Public Property CodigoPostal As String
        Public Property Codigo As String
        Public Property Localidade As String
        Public Property IDFregesia As Integer
        Public Property IDConcelho As Integer
        Public Property IDDistrito As Integer

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Codigo is not assigned here and keeps its default until set separately; the local
        ''' parameter fills Localidade.
        ''' </summary>
        Public Sub New(residencia As String, codigoPostal As String, idFregesia As Integer, local As String, idConc As Integer, idDist As Integer)
            IDConcelho = idConc
            IDDistrito = idDist
            Me.Residencia = residencia
            Me.CodigoPostal = codigoPostal
            Me.IDFregesia = idFregesia
            Localidade = local
        End Sub

        ''' <summary>
        ''' Returns the text before the first hyphen, so "1000-001" gives "1000"; a postcode with no
        ''' hyphen is returned whole.
        ''' </summary>
        Public Function GetCP4() As String
            Dim cps = Split(CodigoPostal, "-")
            If Not cps.Count < 1 Then
                Return cps(0)
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Returns only the second hyphen-separated part, so "1000-001" gives "001", "1000-001-9"
        ''' also gives "001", and a postcode without a hyphen gives "".
        ''' </summary>
        Public Function GetCP3() As String
            Dim cps = Split(CodigoPostal, "-")
            If cps.Count > 1 Then
                Return cps(1)
            End If
            Return ""
        End Function
    End Class

    ''' <summary>
    ''' Contact details, equipment flags, transport use and the set of exit authorisations for a
    ''' pupil.
    ''' </summary>
    Public Class OutrasInformacoes
        Public Property Telefone As String
        Public Property Telemovel As String
        Public Property EMail As String
        Public Property temInternet As Boolean
        Public Property temComputador As Boolean
        Public Property UsaTransporteEscolar As Boolean
        Public Property AutorizaSairLivre As Boolean
        Public Property AutorizaSairAlmoco As Boolean
        Public Property AutorizaSairTempo As Boolean
        Public Property AutorizaSairAcompanhado As Boolean
        Public Property AutorizaSairFuros As Boolean
        Public Property AutorizaSairIntervalos As Boolean
        Public Property SaidasAHoraDeAlmoco As BriteRix.GLOBAL_.DadosMatriculaExtra
        ''' <summary>
        ''' Starts as an empty list, but the full constructor replaces it with the caller's list, so
        ''' the object and the caller then share that same list instance.
        ''' </summary>
        Public Property AcompanhantesSaida As New List(Of DTOAcompanhanteSaida)
        Public Property observacoes As String

        Public Sub New()
        End Sub

        Public Sub New(telefone As String, telemovel As String, eMail As String, temPC As Boolean,
                       temNet As Boolean, obs As String,
                       usaTransporte As Boolean, SairLivre As Boolean, SairAlmoco As Boolean, SairTempo As Boolean,
                       SairAcompanhado As Boolean, SairFuros As Boolean, SairIntervalos As Boolean,
                       saidasHAlmoco As BriteRix.GLOBAL_.DadosMatriculaExtra, acompanhantesSaida As List(Of DTOAcompanhanteSaida))
            observacoes = obs
            temInternet = temNet
            temComputador = temPC
            Me.Telefone = telefone
            Me.Telemovel = telemovel
            Me.EMail = eMail
            UsaTransporteEscolar = usaTransporte
            AutorizaSairLivre = SairLivre
            AutorizaSairAlmoco = SairAlmoco
            AutorizaSairTempo = SairTempo
            AutorizaSairAcompanhado = SairAcompanhado
            AutorizaSairFuros = SairFuros
            AutorizaSairIntervalos = SairIntervalos
            SaidasAHoraDeAlmoco = saidasHAlmoco
            Me.AcompanhantesSaida = acompanhantesSaida
        End Sub
    End Class

    ''' <summary>
    ''' Identification fields common to the guardian and family records that inherit from it.
    ''' </summary>
    Public Class IdentificacaoBase
        Public Sub New()
        End Sub
        Public Property Nome As String
        Public Property Telefone As String
        Public Property Telemovel As String
        Public Property IDFormacaoAcademica As Integer
        Public Property NIF As Integer
        Public Property DataNasc As DateTime?
        Public Property IdTipoDocIdent As Integer
        Public Property NumDocIdent As String
        Public Property Sexo As String
        Public Property Niss As String
        Public Property Sns As String
    End Class

    ''' <summary>
    ''' Guardian record; here Morada and CP are plain strings rather than a Morada object.
    ''' </summary>
    Public Class InformacoesEncEdu
        Inherits IdentificacaoBase

        Public Property IDTipo As Integer
        ''' <summary>
        ''' Shadows hides the base Nome, so code holding this object as IdentificacaoBase reads and
        ''' writes a separate base value; a name set through one type is not seen through the other.
        ''' </summary>
        Public Shadows Property Nome As String
        Public Property Morada As String
        Public Property CP As String
        Public Property Localidade As String
        Public Property EMail As String
        ''' <summary>
        ''' Starts empty so items can be added at once, whereas Consentimento stays Nothing until
        ''' assigned.
        ''' </summary>
        Public Property Consentimentos As New List(Of AtualizarInformacaoRenovacaoService.ConsentimentoCheck)
        Public Property Consentimento As List(Of String)
        Public Property Enquadramento As String
    End Class

    Public Class InformacoesFamilia
        Inherits IdentificacaoBase

        Public Property EMail As String
        Public Property IDProfissao As Integer
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Overload without a name; it chains to the full constructor with "" as Nome.
        ''' </summary>
        Public Sub New(telefone As String, telemovel As String, eMail As String, idProfissao As Integer,
                       idFormAcademica As Integer, nif As Integer, sexo As String, dataNasc As Date?,
                       idTipoDoc As Integer, numDoc As String, niss As String, sns As String)
            Me.New("", telefone, telemovel, eMail, idProfissao, idFormAcademica, nif, sexo, dataNasc, idTipoDoc, numDoc,
                   niss, sns)
        End Sub
        ''' <summary>
        ''' Nome is set last, after every other field, and is "" when reached through the shorter
        ''' overload.
        ''' </summary>
        Public Sub New(nome As String, telefone As String, telemovel As String, eMail As String, idProfissao As Integer,
                       idFormAcademica As Integer, nif As Integer, sexo As String, dataNasc As Date?, idTipoDoc As Integer,
                       numDoc As String, niss As String, sns As String)
            Me.NIF = nif
            IDFormacaoAcademica = idFormAcademica
            Me.Telefone = telefone
            Me.EMail = eMail
            Me.IDProfissao = idProfissao
            Me.Telemovel = telemovel

            Me.Sexo = sexo
            Me.DataNasc = dataNasc
            IdTipoDocIdent = idTipoDoc
            NumDocIdent = numDoc
            Me.Niss = niss
            Me.Sns = sns

            Me.Nome = nome

        End Sub
    End Class

    ''' <summary>
    ''' File holds the raw bytes, with Nome and Legenda describing them.
    ''' </summary>
    Public Class Ficheiro
        Public Sub New()
        End Sub
        Public Property ID As String
        Public Property Nome As String
        Public Property Legenda As String
        Public Property File As Byte()
    End Class

    ''' <summary>
    ''' Birthplace held only as the three place identifiers.
    ''' </summary>
    Public Class Naturalidade
        Public Property IDFregesia As Integer
        Public Property IDConcelho As Integer
        Public Property IDDistrito As Integer
    End Class


    ''' <summary>
    ''' Having no parameterless constructor, this class can only be built with all six values
    ''' supplied.
    ''' </summary>
    Public Class DTOAlunoParaTransferir
        Public Property Processo As Integer
        Public Property Nome As String
        Public Property Escola As String
        Public Property Data As DateTime
        Public Property CodMisi As Integer
        Public Property EscolaGalmelio As Boolean

        Public Sub New(Processo As Integer, Nome As String, Escola As String, Data As DateTime, CodMisi As Integer, EscolaGalmelio As Boolean)
            Me.CodMisi = CodMisi
            Me.Processo = Processo
            Me.Nome = Nome
            Me.Escola = Escola
            Me.Data = Data
            Me.EscolaGalmelio = EscolaGalmelio
        End Sub
    End Class


End Namespace
