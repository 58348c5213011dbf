' Groups eight section objects into one object that a caller fills in a single constructor call
' and reads back through properties. Six sections sit in private fields behind explicit
' properties. The DTOPessoalMaterialEscola list and the DTOPessoalTempoServRecuperacao object are
' public auto-properties with underscore names. Only references are stored, so the contained
' objects stay shared with whoever built them. The nested DTOPessoalDoUtilizador is a separate
' small record holding a person key, Processo, Nome and status values.
Imports TalroZo.DALDTOs

Namespace DALDTOs
    Public Class DTOLeFuncionario
        Private _DTO_DadosFuncIdentificacao As DTODadosFuncIdentificacao
        Private _DTO_DadosFuncSitProfissional As DTODadosFuncSitProfissional
        Private _DTO_DadosFuncActivProfissional As DTODadosFuncActivProfissional
        Private _DTO_DadosFuncFiscaisBancarios As DTODadosFuncFiscaisBancarios
        Private _DTO_DadosFuncCessacaoFuncoes As DTODadosFuncCessacaoFuncoes
        ''' <summary>
        ''' The field and its property are named SubFamiliar but typed DTOPessoalSubsidioFamiliar,
        ''' as is the constructor parameter, so search for both names when tracing it.
        ''' </summary>
        Private _DTO_DadosFuncSubFamiliar As DTOPessoalSubsidioFamiliar
        ''' <summary>
        ''' The element type is written with its full TalroZo.DALDTOsPESSOAL namespace, which this
        ''' file does not import. The list reference is kept, not copied, and may be Nothing.
        ''' </summary>
        Property _DtoMaterialEscola As List(Of TalroZo.DALDTOsPESSOAL.DTOPessoalMaterialEscola)
        Property _DTOPessoalTempoServRecuperacao As DTOPessoalTempoServRecuperacao

        ''' <summary>
        ''' Each explicit property only passes its field through. Replacing one section leaves the
        ''' others untouched, and no property checks for Nothing.
        ''' </summary>
        Public Property DTO_DadosFuncIdentificacao() As DTODadosFuncIdentificacao
            Get
                Return _DTO_DadosFuncIdentificacao
            End Get
            Set(ByVal value As DTODadosFuncIdentificacao)
                _DTO_DadosFuncIdentificacao = value
            End Set
        End Property

        Public Property DTO_DadosFuncSitProfissional() As DTODadosFuncSitProfissional
            Get
                Return _DTO_DadosFuncSitProfissional
            End Get
            Set(ByVal value As DTODadosFuncSitProfissional)
                _DTO_DadosFuncSitProfissional = value
            End Set
        End Property

        Public Property DTO_DadosFuncActivProfissional() As DTODadosFuncActivProfissional
            Get
                Return _DTO_DadosFuncActivProfissional
            End Get
            Set(ByVal value As DTODadosFuncActivProfissional)
                _DTO_DadosFuncActivProfissional = value
            End Set
        End Property

        Public Property DTO_DadosFuncFiscaisBancarios() As DTODadosFuncFiscaisBancarios
            Get
                Return _DTO_DadosFuncFiscaisBancarios
            End Get
            Set(ByVal value As DTODadosFuncFiscaisBancarios)
                _DTO_DadosFuncFiscaisBancarios = value
            End Set
        End Property

        Public Property DTO_DadosFuncCessacaoFuncoes() As DTODadosFuncCessacaoFuncoes
            Get
                Return _DTO_DadosFuncCessacaoFuncoes
            End Get
            Set(ByVal value As DTODadosFuncCessacaoFuncoes)
                _DTO_DadosFuncCessacaoFuncoes = value
            End Set
        End Property

        Public Property DTO_DadosFuncSubFamiliar() As DTOPessoalSubsidioFamiliar
            Get
                Return _DTO_DadosFuncSubFamiliar
            End Get
            Set(ByVal value As DTOPessoalSubsidioFamiliar)
                _DTO_DadosFuncSubFamiliar = value
            End Set
        End Property

        ''' <summary>
        ''' Parameters follow the field order, and each is stored without a null check. A section
        ''' passed as Nothing stays Nothing, so readers must guard every section they use.
        ''' </summary>
        Public Sub New(DTODadosFuncIdentificacao As DTODadosFuncIdentificacao, DTODadosFuncSitProfissional As DTODadosFuncSitProfissional,
                       DTODadosFuncActivProfissional As DTODadosFuncActivProfissional, DTODadosFuncFiscaisBancarios As DTODadosFuncFiscaisBancarios,
                       DTODadosFuncCessacaoFuncoes As DTODadosFuncCessacaoFuncoes, DTODadosFuncSubFamiliar As DTOPessoalSubsidioFamiliar,
                       ByVal DtoMaterialEscola As List(Of TalroZo.DALDTOsPESSOAL.DTOPessoalMaterialEscola), ByVal DTOPessoalTempoServRecuperacao As DTOPessoalTempoServRecuperacao)
            _DTO_DadosFuncIdentificacao = DTODadosFuncIdentificacao
            _DTO_DadosFuncSitProfissional = DTODadosFuncSitProfissional
            _DTO_DadosFuncActivProfissional = DTODadosFuncActivProfissional
            _DTO_DadosFuncFiscaisBancarios = DTODadosFuncFiscaisBancarios
            _DTO_DadosFuncCessacaoFuncoes = DTODadosFuncCessacaoFuncoes
            _DTO_DadosFuncSubFamiliar = DTODadosFuncSubFamiliar
            _DtoMaterialEscola = DtoMaterialEscola
            _DTOPessoalTempoServRecuperacao = DTOPessoalTempoServRecuperacao
        End Sub

        ''' <summary>
        ''' Code outside refers to this nested type as DTOLeFuncionario.DTOPessoalDoUtilizador. It
        ''' holds no link to an enclosing instance and is built on its own.
        ''' </summary>
        Public Class DTOPessoalDoUtilizador
            Property _FKPessoal As Integer
            Property _Processo As Integer
            Property _Nome As String
            ''' <summary>
            ''' _DataInativo, a String, and _Ativo, a Boolean, are stored independently, and the
            ''' constructor does not keep them consistent. _Docente is a String, not a flag.
            ''' </summary>
            Property _DataInativo As String
            Property _Ativo As Boolean
            Property _Docente As String

            Public Sub New(ByVal FKPessoal As Integer, ByVal Processo As Integer, ByVal Nome As String, ByVal DataInativo As String, ByVal Ativo As Boolean, ByVal Docente As String)
                _FKPessoal = FKPessoal
                _Processo = Processo
                _Nome = Nome
                _DataInativo = DataInativo
                _Ativo = Ativo
                _Docente = Docente
            End Sub
        End Class
    End Class
End Namespace
