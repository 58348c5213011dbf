' Plain data-carrier classes for curriculum items, agenda events, assessment-type correspondences
' and student identification change requests, with no behaviour beyond constructors that copy
' arguments into properties. A change request holds one DadosIdentificacao for the student plus
' two lists of DadosIdentificacao log entries, and each DadosIdentificacao groups section objects
' such as IdentificacaoCivilAluno. Some classes offer only a full-argument constructor, so every
' value must be supplied up front, while others allow an empty instance to be filled property by
' property.
Namespace DALDTOs
    ''' <summary>
    ''' Small record of an identifier, description, number and code; the empty constructor gives
    ''' known defaults for all but Codigo.
    ''' </summary>
    Public Class ModuloSimples
        Public Property ID As Integer
        Public Property Descricao As String
        Public Property Numero As Integer
        Public Property Codigo As String

        ''' <summary>
        ''' Codigo is not assigned here, so it stays Nothing while Descricao is String.Empty and
        ''' both numbers are 0.
        ''' </summary>
        Public Sub New()
            ID = 0
            Descricao = String.Empty
            Numero = 0
        End Sub
        Public Sub New(ByVal id As Integer, ByVal descricao As String, ByVal numero As Integer, ByVal cod As String)
            ' Runs the empty constructor first, so the defaults are set and then every property,
            ' Codigo included, is overwritten with the arguments.
            Me.New
            Me.ID = id
            Me.Descricao = descricao
            Me.Numero = numero
            Me.Codigo = cod
        End Sub
    End Class

    ''' <summary>
    ''' Extends the base assessment type with the key of a correspondence row and the integer value
    ''' it maps to.
    ''' </summary>
    Public Class DTOTipoAvaliacaoCorrespondencia
        Inherits DTOTipoAvaliacao

#Region "Properties"
        Public Property PK_CorrespondenciaValorAvaliacao As Integer
        Public Property ValorCorrespondencia As Integer
#End Region

        Public Sub New(ByVal PK_TipoAvaliacao As Integer, ByVal Avaliacao As String _
        , ByVal DescricaoAvaliacao As String, ByVal NotaPositiva As Boolean _
        , ByVal Ordem As Integer, ByVal Activo As Boolean, ByVal PK_CorrespondenciaValorAvaliacao As Integer _
        , ByVal ValorCorrespondencia As Integer)

            ' The first six arguments go to the base constructor in the same order and only the
            ' last two are stored here; with no parameterless constructor, all eight values are
            ' required.
            MyBase.New(PK_TipoAvaliacao, Avaliacao, DescricaoAvaliacao, NotaPositiva, Ordem, Activo)

            Me.PK_CorrespondenciaValorAvaliacao = PK_CorrespondenciaValorAvaliacao
            Me.ValorCorrespondencia = ValorCorrespondencia

        End Sub

    End Class

    ''' <summary>
    ''' Flattens one discipline, curricular distribution, school year, domain, objective and
    ''' descriptor path into a single row, keeping each identifier beside its text.
    ''' </summary>
    Public Class DTODisciplinaDominiosObjectivosMetas

        ''' <summary>
        ''' Esta classe não está mapeada à BD
        ''' </summary>
        Public Sub New(idDisciplina As Integer, idDistribuicaoCurricular As Integer, idDAnoEscolar As Integer, idDominio As Integer, idObjectivo As Integer, idDescritor As Integer,
            disciplina As String, disciplinaReduzido As String, anoEscolar As String, dominio As String, objectivo As String, descritor As String)

            ' Each argument is copied to the property of the same name; there is no parameterless
            ' constructor, so all twelve values must be given.
            Me.IDDisciplina = idDisciplina
            Me.IDDistribuicaoCurricular = idDistribuicaoCurricular
            Me.IDDAnoEscolar = idDAnoEscolar
            Me.IDDominio = idDominio
            Me.IDObjectivo = idObjectivo
            Me.IDDescritor = idDescritor
            Me.Disciplina = disciplina
            Me.DisciplinaReduzido = disciplinaReduzido
            Me.AnoEscolar = anoEscolar
            Me.Dominio = dominio
            Me.Objectivo = objectivo
            Me.Descritor = descritor
        End Sub
        Public Property IDDisciplina As Integer
        Public Property IDDistribuicaoCurricular As Integer
        Public Property IDDAnoEscolar As Integer
        Public Property IDDominio As Integer
        Public Property IDObjectivo As Integer
        Public Property IDDescritor As Integer
        Public Property Disciplina As String
        Public Property DisciplinaReduzido As String
        Public Property AnoEscolar As String
        Public Property Dominio As String
        Public Property Objectivo As String
        Public Property Descritor As String
    End Class

    ''' <summary>
    ''' One agenda event, holding start and end each as a Date plus a separate time string, along
    ''' with discipline, teacher and description.
    ''' </summary>
    Public Class DTOEventoAgenda

        ''' <summary>
        ''' Esta classe não está mapeada à BD
        ''' </summary>
        Public Sub New(idevento As Integer, datainicio As Date, horainicio As String, datatermo As Date, horatermo As String,
            iddisciplina As Integer, disciplina As String, professor As String, descricao As String)
            ' Values are copied as given; nothing checks that the end follows the start or that
            ' the time strings have any format.
            Me.IdEvento = idevento
            Me.DataInicio = datainicio
            Me.HoraInicio = horainicio
            Me.DataTermo = datatermo
            Me.HoraTermo = horatermo
            Me.IdDisciplina = iddisciplina
            Me.Disciplina = disciplina
            Me.Professor = professor
            Me.Descricao = descricao
        End Sub
        Public Property IdEvento As Integer
        Public Property DataInicio As Date
        Public Property HoraInicio As String
        Public Property DataTermo As Date
        Public Property HoraTermo As String
        Public Property IdDisciplina As Integer
        Public Property Disciplina As String
        Public Property Professor As String
        Public Property Descricao As String
    End Class


    ''' <summary>
    ''' Change request view holding the student's data plus logs of requests and of validations;
    ''' Pendente is False and DadosAluno is Nothing until set.
    ''' </summary>
    Public Class PedidoAlteracaoIdentificacaoDepachado

        Public Sub New()
        End Sub

        Public Property Pendente As Boolean

        Public Property DadosAluno As DadosIdentificacao
        ''' <summary>
        ''' Both log lists are created with each instance, so entries can be added without a null
        ''' check unless the property is replaced.
        ''' </summary>
        Public Property LogsPedidos As List(Of DadosIdentificacao) = New List(Of DadosIdentificacao)
        Public Property LogsValidacoes As List(Of DadosIdentificacao) = New List(Of DadosIdentificacao)

    End Class

    ''' <summary>
    ''' Inherits every member and adds none; it only gives the request its own type.
    ''' </summary>
    Public Class PedidoAlteracaoIdentificacao
        Inherits PedidoAlteracaoIdentificacaoDepachado

        Public Sub New()
        End Sub

    End Class


    ''' <summary>
    ''' One submission of a student's identification data, split into sections (civil identity,
    ''' birthplace, address, other details, father, mother, guardian) plus the submitting user and
    ''' app.
    ''' </summary>
    Public Class DadosIdentificacao
        Public Property IDAluno As Integer
        Public Property NomeAluno As String
        Public Property AnoLetivo As Integer
        Public Property DataSubmissao As Date

        Public Property InfoIndentificacaoCivil As IdentificacaoCivilAluno
        Public Property InfoNaturalidade As Naturalidade
        Public Property InfoMorada As Morada
        Public Property InfoOutros As OutrasInformacoes
        Public Property InfoPai As InformacoesFamilia
        Public Property InfoMae As InformacoesFamilia
        Public Property InfoEE As InformacoesEncEdu

        Public Property GuidList As List(Of String)

        ''' <summary>
        ''' Defaults to AppItem.Mais for instances built with the empty constructor; the full
        ''' constructors replace it with their app argument.
        ''' </summary>
        Public Property App As MilaLia.Core.Shared.AppItem = MilaLia.Core.Shared.AppItem.Mais

        Public Property Utilizador As String

        Public Property ChangeLog As String
        ''' <summary>
        ''' Leaves every section, GuidList and ChangeLog as Nothing and the numbers at 0.
        ''' </summary>
        Public Sub New()
            'default init properties
        End Sub
        Public Sub New(ByVal idAluno As Integer,
                       ByVal anoLetivo As Integer,
                       ByVal DataSub As Date,
                       ByVal infoIndentificacaoCivil As IdentificacaoCivilAluno,
                       ByVal nat As Naturalidade,
                       ByVal infoMorada As Morada,
                       ByVal infoOutros As OutrasInformacoes,
                       ByVal infoPai As InformacoesFamilia,
                       ByVal infoMae As InformacoesFamilia,
                       ByVal infoEE As InformacoesEncEdu,
                       ByVal app As MilaLia.Core.Shared.AppItem,
                       ByVal user As String)
            ' Delegates to the full constructor with an empty name, so NomeAluno is an empty
            ' string rather than Nothing.
            Me.New(idAluno, "", anoLetivo, DataSub,
            infoIndentificacaoCivil, nat, infoMorada, infoOutros, infoPai, infoMae, infoEE, app, user)
        End Sub

        Public Sub New(ByVal idAluno As Integer,
                       ByVal nome As String,
                       ByVal anoLetivo As Integer,
                       ByVal DataSub As Date,
                       ByVal infoIndentificacaoCivil As IdentificacaoCivilAluno,
                       ByVal nat As Naturalidade,
                       ByVal infoMorada As Morada,
                       ByVal infoOutros As OutrasInformacoes,
                       ByVal infoPai As InformacoesFamilia,
                       ByVal infoMae As InformacoesFamilia,
                       ByVal infoEE As InformacoesEncEdu,
                       ByVal app As MilaLia.Core.Shared.AppItem,
                       ByVal user As String)

            ' GuidList and ChangeLog are not set by this constructor and remain Nothing.
            Me.IDAluno = idAluno
            Me.NomeAluno = nome
            Me.InfoIndentificacaoCivil = infoIndentificacaoCivil
            Me.InfoMorada = infoMorada
            Me.InfoOutros = infoOutros
            Me.InfoPai = infoPai
            Me.InfoMae = infoMae
            Me.AnoLetivo = anoLetivo
            Me.DataSubmissao = DataSub
            Me.InfoNaturalidade = nat
            Me.InfoEE = infoEE
            Me.App = app
            Me.Utilizador = user

        End Sub

    End Class

    ''' <summary>
    ''' Civil identification block: document type and number, optional expiry date, tax, social
    ''' security and health service numbers, and a health system code.
    ''' </summary>
    Public Class IdentificacaoCivilAluno
        Public Property TipoDeDocumento As Integer
        Public Property NumeroIdentificacaoCivil As String
        ''' <summary>
        ''' Nullable so a document without a known expiry date can be stored with no value.
        ''' </summary>
        Public Property DataValidadeIdentificacaoCivil As Nullable(Of Date)
        Public Property NIF As String
        Public Property NISS As String
        Public Property SNS As String
        Public Property SistemaSaude As Integer

        ''' <summary>
        ''' Leaves the strings Nothing, the two integers 0 and the expiry date without a value.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal tipoDeDocumento As Integer, ByVal numeroIdentificacaoCivil As String, ByVal dataValidadeIdentificacaoCivil As Nullable(Of Date), ByVal nif As String, ByVal niss As String,
                       ByVal sns As String,
                       ByVal sistemaSaude As Integer)
            ' Each argument is copied unchanged; none of the identification numbers is validated.
            Me.NISS = niss
            Me.TipoDeDocumento = tipoDeDocumento
            Me.NumeroIdentificacaoCivil = numeroIdentificacaoCivil
            Me.DataValidadeIdentificacaoCivil = dataValidadeIdentificacaoCivil
            Me.NIF = nif
            Me.SNS = sns
            Me.SistemaSaude = sistemaSaude
        End Sub

    End Class
End Namespace
