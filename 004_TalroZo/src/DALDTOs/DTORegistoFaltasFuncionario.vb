Namespace DALDTOs
''' <summary>
''' One absence of a staff member as its record lists it: the kind, day, lesson time or hours, the
''' justification and authorisation, the doctor's convention, the communication it came in, and the
''' person.
''' </summary>
Public Class DTORegistoFaltasFuncionario

    ''' <summary>
    ''' PK_FaltaFuncionario identifies this record and FK_Falta its kind; Letra and Descr are copied
    ''' with it as given, not looked up here.
    ''' </summary>
    Public Property PK_FaltaFuncionario As Integer
    Public Property FK_Falta As Integer
    Public Property Letra As String
    Public Property Descr As String
    ''' <summary>
    ''' DataFalta, DiaFalta, MesFalta and the other dates are plain strings; nothing here parses
    ''' them or keeps them consistent with one another.
    ''' </summary>
    Public Property DataFalta As String
    ''' <summary>
    ''' Tempo, Horas and MeioDia are separate values; none is derived from another in this class.
    ''' </summary>
    Public Property Tempo As Integer
    ''' <summary>
    ''' Justificada, Deferido and the other Boolean flags are independent; no combination of them is
    ''' enforced here.
    ''' </summary>
    Public Property Justificada As Boolean
    Public Property JustificacaoWeb As Boolean
    Public Property FaltaSegDia As Boolean
    Public Property Deferido As Boolean
    Public Property Docente As String
    Public Property InformServicos As String
    Public Property DataInformServico As String
    Public Property Selecionado As Boolean
    Public Property MeioDia As Boolean
    Public Property Horas As Integer
    ''' <summary>
    ''' IDConvencao is the convention's key, while TipoConvencao, Convencao and NConvencao are text
    ''' copied as given.
    ''' </summary>
    Public Property IDConvencao As Integer
    Public Property TipoConvencao As String
    Public Property Convencao As String
    Public Property NConvencao As String
    Public Property CedulaMedico As String
    Public Property Motivo As String
    ''' <summary>
    ''' Stays 0 when the parameterless constructor is used and it is never set.
    ''' </summary>
    Public Property FK_ComunicacaoFalta As Integer
    Public Property DataRegisto As String
    Public Property DiaFalta As String
    Public Property DataAutorizacao As String
    Public Property Autorizacao As String
    Public Property Observacoes As String
    Public Property Rectificar As Boolean
    Public Property MesFalta As String
    Public Property FaltaComponenteLetiva As Boolean
    ''' <summary>
    ''' NumProc is a String here, unlike the Integer NumProc of DTOProcuraPessoal, so matching the
    ''' two needs a conversion.
    ''' </summary>
    Public Property NumProc As String
    Public Property Nome As String
    Public Property _Apagada As Boolean
    Public Property PK_Pessoal As Integer
    ''' <summary>
    ''' _TipoFaltaPedido is not among the constructor's arguments, so it stays Nothing unless
    ''' assigned after construction.
    ''' </summary>
    Public Property _TipoFaltaPedido As String

    ''' <summary>
    ''' Leaves each property at 0, False or Nothing so the record can be filled one property at a
    ''' time.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Takes 35 positional arguments in the order of the properties, covering all of them except
    ''' _TipoFaltaPedido; runs of Booleans and Strings make a swapped pair compile silently, and
    ''' Apagada fills _Apagada.
    ''' </summary>
    Public Sub New(ByVal PKFaltaFuncionario As Integer, ByVal FKFalta As Integer, ByVal Letra As String, ByVal Descr As String, ByVal DataFalta As String, ByVal Tempo As Integer, ByVal Justificada As Boolean, ByVal JustificacaoWeb As Boolean, ByVal FaltaSegDia As Boolean, ByVal Deferido As Boolean, ByVal Docente As String, ByVal InformServicos As String, ByVal DataInformServico As String, ByVal Selecionado As Boolean, ByVal MeioDia As Boolean, ByVal Horas As Integer, ByVal IDConvencao As Integer, ByVal TipoConvencao As String, ByVal Convencao As String, ByVal NConvencao As String, ByVal CedulaMedico As String, ByVal Motivo As String, ByVal FKComunicacaoFalta As Integer, ByVal DataRegisto As String, ByVal DiaFalta As String, ByVal DataAutorizacao As String, ByVal Autorizacao As String, ByVal Observacoes As String, ByVal Rectificar As Boolean, ByVal MesFalta As String, ByVal FaltaComponenteLetiva As Boolean, ByVal NumProc As String, ByVal Nome As String, ByVal Apagada As Boolean, ByVal PKPessoal As Integer)
        Me.PK_FaltaFuncionario = PKFaltaFuncionario
        Me.FK_Falta = FKFalta
        Me.Letra = Letra
        Me.Descr = Descr
        Me.DataFalta = DataFalta
        Me.Tempo = Tempo
        Me.Justificada = Justificada
        Me.JustificacaoWeb = JustificacaoWeb
        Me.FaltaSegDia = FaltaSegDia
        Me.Deferido = Deferido
        Me.Docente = Docente
        Me.InformServicos = InformServicos
        Me.DataInformServico = DataInformServico
        Me.Selecionado = Selecionado
        Me.MeioDia = MeioDia
        Me.Horas = Horas
        Me.IDConvencao = IDConvencao
        Me.TipoConvencao = TipoConvencao
        Me.Convencao = Convencao
        Me.NConvencao = NConvencao
        Me.CedulaMedico = CedulaMedico
        Me.Motivo = Motivo
        Me.FK_ComunicacaoFalta = FKComunicacaoFalta
        Me.DataRegisto = DataRegisto
        Me.DiaFalta = DiaFalta
        Me.DataAutorizacao = DataAutorizacao
        Me.Autorizacao = Autorizacao
        Me.Observacoes = Observacoes
        Me.Rectificar = Rectificar
        Me.MesFalta = MesFalta
        Me.FaltaComponenteLetiva = FaltaComponenteLetiva
        Me.NumProc = NumProc
        Me.Nome = Nome
        Me._Apagada = Apagada
        Me.PK_Pessoal = PKPessoal
    End Sub

End Class

End Namespace
