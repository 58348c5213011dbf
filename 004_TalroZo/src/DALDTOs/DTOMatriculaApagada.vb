' Holds the enrolment values kept for a Matricula record as 37 public read-write properties. They
' can be filled argument by argument, or copied straight from a
' GalmelioDal.DALENSINOBASICO.Matricula object. Both constructors set the same 37 properties and
' nothing else, so a property added here must be wired into both to be populated. No value is
' checked or converted on the way in: strings, doubles, dates and foreign-key integers are stored
' exactly as received. Because every setter is public, callers can still change any value after
' construction.
Imports InovarDal.DALENSINOBASICO

Namespace DALDTOs

    ''' <summary>
    ''' Stores values only and keeps no reference to a source Matricula, so later edits to that
    ''' object are not reflected here once the copying constructor has run.
    ''' </summary>
    Public Class DTOMatriculaApagada

        ''' <summary>
        ''' Foreign-key properties are plain Integer, so an absent link cannot be Nothing; passing
        ''' Nothing for an Integer in Visual Basic stores 0.
        ''' </summary>
        Public Property FK_EncarregadoEducacao As Integer
        Public Property Observacoes As String
        Public Property AutorizaSairLivre As Boolean
        Public Property AutorizaSairAlmoco As Boolean
        Public Property AutorizaSairTempo As Boolean
        Public Property TrabalhadorEstudante As Boolean
        Public Property EscalaoAse As String
        Public Property UsaTransporte As Boolean
        Public Property Zona As Integer
        Public Property TemComputador As Boolean
        Public Property TemInternet As Boolean
        ''' <summary>
        ''' HorasApoio, HorasActividade, HorasSPO and CapitacaoAgregadoFamiliar are Double, so
        ''' fractional values such as 1.5 are kept exactly as passed, with no rounding.
        ''' </summary>
        Public Property HorasApoio As Double
        Public Property AbandonouApoio As Boolean
        Public Property ActividadeOrientacao As Boolean
        Public Property HorasActividade As Double
        Public Property AlunoComNEE As Boolean
        Public Property HorasSPO As Double
        Public Property NaoSujeitoAvaliacao As Boolean
        Public Property FK_MotivoNaoSujeitoAvaliacao As Integer
        Public Property Despacho50_2005 As Integer
        Public Property EscalaoAbonoFamilia As Integer
        Public Property EscalaoEIniciativas As String
        Public Property CurriculoAlternativo As Boolean
        Public Property AlunoPIEF As Boolean
        Public Property IDMatriculaMISI As String
        Public Property FK_TipoContratoME As Integer
        Public Property EncaminhadoOrganismoEstatal As Boolean
        Public Property EncaminhadoEncEdc As Boolean
        ''' <summary>
        ''' The four Date properties are non-nullable Date, so an unset date holds Date's default
        ''' value rather than Nothing, and readers cannot tell "not given" apart from that value.
        ''' </summary>
        Public Property EncaminhadoInicio As Date
        Public Property EncaminhadoValidade As Date
        Public Property CapitacaoAgregadoFamiliar As Double
        Public Property DataInicioContrato As Date
        Public Property AdmitidoExameCasosEspeciais As Boolean
        Public Property FK_AlineaAverbamento As Integer
        Public Property CEI As Boolean
        Public Property DataConclusaoPIEF As Date
        Public Property ExportaAlunoMISI As Boolean

        ''' <summary>
        ''' Takes one argument per property, in the same order as the declarations above.
        ''' Neighbouring parameters often share a type, as in the long runs of Booleans, so swapping
        ''' two arguments still compiles and stores each value under the wrong property.
        ''' </summary>
        Public Sub New(ByVal FK_EncarregadoEducacao As Integer,
                                ByVal Observacoes As String,
                                ByVal AutorizaSairLivre As Boolean,
                                ByVal AutorizaSairAlmoco As Boolean,
                                ByVal AutorizaSairTempo As Boolean,
                                ByVal TrabalhadorEstudante As Boolean,
                                ByVal EscalaoAse As String,
                                ByVal UsaTransporte As Boolean,
                                ByVal Zona As Integer,
                                ByVal TemComputador As Boolean,
                                ByVal TemInternet As Boolean,
                                ByVal HorasApoio As Double,
                                ByVal AbandonouApoio As Boolean,
                                ByVal ActividadeOrientacao As Boolean,
                                ByVal HorasActividade As Double,
                                ByVal AlunoComNEE As Boolean,
                                ByVal HorasSPO As Double,
                                ByVal NaoSujeitoAvaliacao As Boolean,
                                ByVal FK_MotivoNaoSujeitoAvaliacao As Integer,
                                ByVal Despacho50_2005 As Integer,
                                ByVal EscalaoAbonoFamilia As Integer,
                                ByVal EscalaoEIniciativas As String,
                                ByVal CurriculoAlternativo As Boolean,
                                ByVal AlunoPIEF As Boolean,
                                ByVal IDMatriculaMISI As String,
                                ByVal FK_TipoContratoME As Integer,
                                ByVal EncaminhadoOrganismoEstatal As Boolean,
                                ByVal EncaminhadoEncEdc As Boolean,
                                ByVal EncaminhadoInicio As Date,
                                ByVal EncaminhadoValidade As Date,
                                ByVal CapitacaoAgregadoFamiliar As Double,
                                ByVal DataInicioContrato As Date,
                                ByVal AdmitidoExameCasosEspeciais As Boolean,
                                ByVal FK_AlineaAverbamento As Integer,
                                ByVal CEI As Boolean,
                                ByVal DataConclusaoPIEF As Date,
                                ByVal ExportaAlunoMISI As Boolean)


            ' Each parameter has the same name as its property, and Visual Basic names are
            ' case-insensitive. The Me. qualifier is therefore what makes the left side the
            ' property; without it, every line would assign a parameter to itself and leave the
            ' property at its default.
            Me.FK_EncarregadoEducacao = FK_EncarregadoEducacao
            Me.Observacoes = Observacoes
            Me.AutorizaSairLivre = AutorizaSairLivre
            Me.AutorizaSairAlmoco = AutorizaSairAlmoco
            Me.AutorizaSairTempo = AutorizaSairTempo
            Me.TrabalhadorEstudante = TrabalhadorEstudante
            Me.EscalaoAse = EscalaoAse
            Me.UsaTransporte = UsaTransporte
            Me.Zona = Zona
            Me.TemComputador = TemComputador
            Me.TemInternet = TemInternet
            Me.HorasApoio = HorasApoio
            Me.AbandonouApoio = AbandonouApoio
            Me.ActividadeOrientacao = ActividadeOrientacao
            Me.HorasActividade = HorasActividade
            Me.AlunoComNEE = AlunoComNEE
            Me.HorasSPO = HorasSPO
            Me.NaoSujeitoAvaliacao = NaoSujeitoAvaliacao
            Me.FK_MotivoNaoSujeitoAvaliacao = FK_MotivoNaoSujeitoAvaliacao
            Me.Despacho50_2005 = Despacho50_2005
            Me.EscalaoAbonoFamilia = EscalaoAbonoFamilia
            Me.EscalaoEIniciativas = EscalaoEIniciativas
            Me.CurriculoAlternativo = CurriculoAlternativo
            Me.AlunoPIEF = AlunoPIEF
            Me.IDMatriculaMISI = IDMatriculaMISI
            Me.FK_TipoContratoME = FK_TipoContratoME
            Me.EncaminhadoOrganismoEstatal = EncaminhadoOrganismoEstatal
            Me.EncaminhadoEncEdc = EncaminhadoEncEdc
            Me.EncaminhadoInicio = EncaminhadoInicio
            Me.EncaminhadoValidade = EncaminhadoValidade
            Me.CapitacaoAgregadoFamiliar = CapitacaoAgregadoFamiliar
            Me.DataInicioContrato = DataInicioContrato
            Me.AdmitidoExameCasosEspeciais = AdmitidoExameCasosEspeciais
            Me.FK_AlineaAverbamento = FK_AlineaAverbamento
            Me.CEI = CEI
            Me.DataConclusaoPIEF = DataConclusaoPIEF
            Me.ExportaAlunoMISI = ExportaAlunoMISI
        End Sub

        ''' <summary>
        ''' Copies each of the 37 values from an existing Matricula, which is named by its full
        ''' GalmelioDal namespace, so it does not resolve through the InovarDal import above. A
        ''' Nothing argument throws NullReferenceException at the first read, before any property is
        ''' set.
        ''' </summary>
        Public Sub New(m As GalmelioDal.DALENSINOBASICO.Matricula)
            ' Source members use Fk_ and Cei where this class uses FK_ and CEI. Each pair is
            ' matched explicitly line by line, so a new or renamed member on either side needs a
            ' matching line here.
            Me.FK_EncarregadoEducacao = m.Fk_EncarregadoEducacao
            Me.Observacoes = m.Observacoes
            Me.AutorizaSairLivre = m.AutorizaSairLivre
            Me.AutorizaSairAlmoco = m.AutorizaSairAlmoco
            Me.AutorizaSairTempo = m.AutorizaSairTempo
            Me.TrabalhadorEstudante = m.TrabalhadorEstudante
            Me.EscalaoAse = m.EscalaoAse
            Me.UsaTransporte = m.UsaTransporte
            Me.Zona = m.Zona
            Me.TemComputador = m.TemComputador
            Me.TemInternet = m.TemInternet
            Me.HorasApoio = m.HorasApoio
            Me.AbandonouApoio = m.AbandonouApoio
            Me.ActividadeOrientacao = m.ActividadeOrientacao
            Me.HorasActividade = m.HorasActividade
            Me.AlunoComNEE = m.AlunoComNEE
            Me.HorasSPO = m.HorasSPO
            Me.NaoSujeitoAvaliacao = m.NaoSujeitoAvaliacao
            Me.FK_MotivoNaoSujeitoAvaliacao = m.Fk_MotivoNaoSujeitoAvaliacao
            Me.Despacho50_2005 = m.Despacho50_2005
            Me.EscalaoAbonoFamilia = m.EscalaoAbonoFamilia
            Me.EscalaoEIniciativas = m.EscalaoEIniciativas
            Me.CurriculoAlternativo = m.CurriculoAlternativo
            Me.AlunoPIEF = m.AlunoPIEF
            Me.IDMatriculaMISI = m.IDMatriculaMISI
            Me.FK_TipoContratoME = m.Fk_TipoContratoME
            Me.EncaminhadoOrganismoEstatal = m.EncaminhadoOrganismoEstatal
            Me.EncaminhadoEncEdc = m.EncaminhadoEncEdc
            Me.EncaminhadoInicio = m.EncaminhadoInicio
            Me.EncaminhadoValidade = m.EncaminhadoValidade
            Me.CapitacaoAgregadoFamiliar = m.CapitacaoAgregadoFamiliar
            Me.DataInicioContrato = m.DataInicioContrato
            Me.AdmitidoExameCasosEspeciais = m.AdmitidoExameCasosEspeciais
            Me.FK_AlineaAverbamento = m.Fk_AlineaAverbamento
            Me.CEI = m.Cei
            Me.DataConclusaoPIEF = m.DataConclusaoPIEF
            Me.ExportaAlunoMISI = m.ExportaAlunoMISI

        End Sub


    End Class
End Namespace
