' Plain data carriers for two areas: imported extra teaching hours, and staff performance
' evaluations with their lesson observations, step mobilisations and file attachments. Apart from
' one computed description, every member either holds a value or is set by a constructor that
' copies each argument into the matching property. An evaluation links to its mobilisation list
' and an attachment by reference, and each mobilisation carries its own attachment. Lesson
' observations use a separate attachment class with the same shape.
Imports TalroZo.DALDTOs

Namespace DALDTOs

    ''' <summary>
    ''' Has no constructor, so callers fill it through its settable properties. The Nullable
    ''' properties (date, class, subject, activity, group and the Long hour identifier) can be
    ''' absent, while the Integer and Boolean ones default to 0 and False.
    ''' </summary>
    Public Class DTOHoraExtraImportada
        Public Property Id As Integer
        Public Property IdProfessor As Integer
        Public Property Nif As String
        Public Property Data As Nullable(Of DateTime)
        Public Property Hora As TimeSpan
        Public Property Letiva As Boolean
        Public Property Noturna As Boolean
        Public Property PrimeiraHoraSemana As Boolean
        Public Property Importado As Boolean
        Public Property AtribuidaHorario As Boolean
        Public Property Paga As Boolean
        Public Property AnoProcessamento As Integer
        Public Property MesProcessamento As Integer
        Public Property Estado As Integer
        Public Property ValorCabimentar As Double
        Public Property IdTurma As Nullable(Of Integer)
        Public Property IdDisciplina As Nullable(Of Integer)
        Public Property Categoria As String
        Public Property NumeroTurno As Integer
        Public Property FkTipoDisciplina As Integer
        Public Property GrupoApoio As String
        Public Property IdAtividadeNaoLectiva As Nullable(Of Integer)
        Public Property IdProfessorAtividadeNaoLectiva As Nullable(Of Integer)
        Public Property IdHoraAgse As Nullable(Of Long)
        Public Property AppItem As Integer
        Public Property IdGrupoOpcaoDisciplinar As Nullable(Of Integer)
        Public Property NomeAprovador As String
        Public Property NifAprovador As String
        ''' <summary>
        ''' Rebuilt on every read from three flags, so it always matches their current values. For
        ''' example, Letiva True, Noturna False and PrimeiraHoraSemana False give "Letiva Diurna 2ª
        ''' hora". Any False for PrimeiraHoraSemana shows "2ª hora".
        ''' </summary>
        Public ReadOnly Property Descricao As String
            Get
                Dim textoLetiva As String = If(Me.Letiva, "Letiva", "Não Letiva")
                Dim textoNoturna As String = If(Me.Noturna, "Noturna", "Diurna")
                Dim textoHora As String = If(Me.PrimeiraHoraSemana, "1ª hora", "2ª hora")
                Return $"{textoLetiva} {textoNoturna} {textoHora}"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The underscore-prefixed names are public auto-properties, not private fields. The only
    ''' constructor takes every value, so instances must be built with all ten arguments.
    ''' </summary>
    Public Class DTOPessoalAvalDesempenho
        Public Property _PKPessoalAvalDesempenho As Integer
        Public Property _AnoLetivo As Integer
        Public Property _DataAvaliacao As DateTime
        Public Property _CodAvaliacao As String
        Public Property _DescricaoAvaliacao As String
        Public Property _AvaliacaoQuantitativa As Double
        Public Property _EscalaoAtual As Integer
        ''' <summary>
        ''' The constructor keeps the caller's list instance, so later changes to that list show up
        ''' here. Nothing stops it from being Nothing.
        ''' </summary>
        Public Property _MobilizaEscalao As List(Of DTOPessoalAvalDesempEscalaoMobiliza)
        Public Property _Anexo As DTOPessoalAvalDesempAnexo
        ''' <summary>
        ''' Kept as text, unlike the DateTime dates beside it. Nothing here parses or checks its
        ''' format.
        ''' </summary>
        Public Property _DataPlanoFormacao As String

        Sub New(PKPessoalAvalDesempenho As Integer, AnoLetivo As Integer, DataAvaliacao As DateTime, CodAvaliacao As String, DescricaoAvaliacao As String, AvaliacaoQuantitativa As Double, EscalaoAtual As Integer,
                MobilizaEscalao As List(Of DTOPessoalAvalDesempEscalaoMobiliza), Anexo As DTOPessoalAvalDesempAnexo, DataPlanoFormacao As String)
            _PKPessoalAvalDesempenho = PKPessoalAvalDesempenho
            _AnoLetivo = AnoLetivo
            _DataAvaliacao = DataAvaliacao
            _CodAvaliacao = CodAvaliacao
            _DescricaoAvaliacao = DescricaoAvaliacao
            _AvaliacaoQuantitativa = AvaliacaoQuantitativa
            _EscalaoAtual = EscalaoAtual
            _MobilizaEscalao = MobilizaEscalao
            _Anexo = Anexo
            _DataPlanoFormacao = DataPlanoFormacao
        End Sub

    End Class

    ''' <summary>
    ''' Built the same way as the evaluation, with one constructor that takes every value. The
    ''' attachment uses the observation-specific attachment type.
    ''' </summary>
    Public Class DTOPessoalAvalDesempAulasObs
        Public Property _PKPessoalAulaOBS As Integer
        Public Property _DataObservacao As DateTime
        Public Property _EscalaoObservacao As Integer
        Public Property _DispensadoObservacao As Boolean
        Public Property _MobilizaEscalaoObservacao As Integer
        Public Property _OutrasObservacoes As String
        Public Property _AnexoAulas As DTOPessoalAvalDesempAulasObsAnexo
        ''' <summary>
        ''' Stored as a String with no parsing. It is independent of _DispensadoObservacao, and
        ''' nothing here keeps the two consistent.
        ''' </summary>
        Public Property _DataDispensado As String

        ''' <summary>
        ''' The parameter named PKPessoalAvalAulaOBS fills the property _PKPessoalAulaOBS, so the
        ''' names do not match one for one.
        ''' </summary>
        Sub New(PKPessoalAvalAulaOBS As Integer, DataObservacao As DateTime, EscalaoObservacao As Integer, DispensadoObservacao As Boolean, MobilizaEscalaoObservacao As Integer, OutrasObservacoes As String, AnexoAulas As DTOPessoalAvalDesempAulasObsAnexo, DataDispensado As String)
            Me._PKPessoalAulaOBS = PKPessoalAvalAulaOBS
            Me._DataObservacao = DataObservacao
            Me._EscalaoObservacao = EscalaoObservacao
            Me._DispensadoObservacao = DispensadoObservacao
            Me._MobilizaEscalaoObservacao = MobilizaEscalaoObservacao
            Me._OutrasObservacoes = OutrasObservacoes
            Me._AnexoAulas = AnexoAulas
            Me._DataDispensado = DataDispensado
        End Sub
    End Class
    ''' <summary>
    ''' Has the same members as DTOPessoalAvalDesempAulasObsAnexo but is a distinct type, so an
    ''' instance of one cannot be assigned where the other is expected.
    ''' </summary>
    Public Class DTOPessoalAvalDesempAnexo
        Public Property _PKAnexo As Integer
        Public Property _NomeFicheiro As String
        Public Property _Anexo As Byte()


        ''' <summary>
        ''' Anexo() As Byte declares the same Byte array type as the property. The array reference
        ''' is stored, not copied.
        ''' </summary>
        Sub New(PKAnexo As Integer, NomeFicheiro As String, Anexo() As Byte)
            Me._PKAnexo = PKAnexo
            Me._NomeFicheiro = NomeFicheiro
            Me._Anexo = Anexo
        End Sub
    End Class
    ''' <summary>
    ''' Attachment type used only by lesson observations. It mirrors DTOPessoalAvalDesempAnexo but
    ''' is kept as a separate class.
    ''' </summary>
    Public Class DTOPessoalAvalDesempAulasObsAnexo
        Public Property _PKAnexo As Integer
        Public Property _NomeFicheiro As String
        Public Property _Anexo As Byte()


        Sub New(PKAnexo As Integer, NomeFicheiro As String, Anexo() As Byte)
            Me._PKAnexo = PKAnexo
            Me._NomeFicheiro = NomeFicheiro
            Me._Anexo = Anexo
        End Sub
    End Class

    Public Class DTOPessoalAvalDesempEscalaoMobiliza
        Public Property _PKPessoalAvalDesemEscMobi As Integer
        Public Property _EscalaoMobiliza As Integer
        Public Property _DataEscalaoMobiliza As DateTime
        Public Property _Anexo As DTOPessoalAvalDesempAnexo
        ''' <summary>
        ''' Named without the underscore its siblings use. Because Visual Basic names ignore case,
        ''' the constructor parameter observacoes hides this property, so the constructor must write
        ''' Me.Observacoes to assign it.
        ''' </summary>
        Public Property Observacoes As String

        Sub New(PKPessoalAvalDesemEscMobi As Integer, EscalaoMobiliza As Integer, DataEscalaoMobiliza As DateTime, Anexo As DTOPessoalAvalDesempAnexo, observacoes As String)
            Me._PKPessoalAvalDesemEscMobi = PKPessoalAvalDesemEscMobi
            Me._EscalaoMobiliza = EscalaoMobiliza
            Me._DataEscalaoMobiliza = DataEscalaoMobiliza
            Me._Anexo = Anexo
            Me.Observacoes = observacoes
        End Sub
    End Class

End Namespace
