' Carries one staff member's career progression record. It holds the current index, base and
' hourly pay and step date beside the new index, base pay and step date, plus several amounts tied
' to fixed periods and two flags. Every value comes in through the single constructor, and each
' property stays publicly writable afterwards.
Namespace DALDTOsPESSOAL
Public Class DTOPessoalProgressaoCarreira

    Public Property _PKRegisto As Integer
    Public Property _FKPessoal As Integer
    Public Property _NumProcesso As Integer
    Public Property _Nome As String
    Public Property _Docente As Boolean
    Public Property _IndiceAtual As Integer
    Public Property _VencimentoBaseAtual As Double
    Public Property _VencimentoHorarioAtual As Double
    ''' <summary>
    ''' Step dates are held as strings, so any parsing or comparison falls to the code that reads
    ''' them.
    ''' </summary>
    Public Property _DataEscalaoAtual As String
    Public Property _NovoIndice As Integer
    Public Property _NovoVencimentoBase As Double
    Public Property _NovaDataEscalao As String
    ''' <summary>
    ''' These amounts carry month-and-year labels in their names, but each is a plain Double with no
    ''' link to the date fields.
    ''' </summary>
    Public Property _ValorJaneiro2018 As Double
    Public Property _ValorSetembro2018 As Double
    Public Property _ValorMaio2019 As Double
    Public Property _ValorAlteracaoParaVencimento As Double

    ''' <summary>
    ''' The constructor keeps this value and _ValorAlteracaoParaVencimento separate and derives
    ''' neither from the other.
    ''' </summary>
    Public Property _ValorAlteracaoParaVencimentoHorario As Double
    Public Property _ValorDezembro2019 As Double
    Public Property _AtivoParaVencimento As Boolean
    Public Property _EstatutoCarreiraDocente As Boolean

    ''' <summary>
    ''' Parameters follow the property order one for one, so all twenty must be passed in that
    ''' order. Many neighbouring parameters share the Double or Boolean type, so a swapped argument
    ''' still compiles. Nothing is validated or derived.
    ''' </summary>
    Public Sub New(PKRegisto As Integer, FKPessoal As Integer,
                   NumProcesso As Integer, Nome As String,
                   Docente As Boolean, IndiceAtual As Integer,
                   VencimentoBaseAtual As Double, VencimentoHorarioAtual As Double, DataEscalaoAtual As String, NovoIndice As Integer,
                   NovoVencimentoBase As Double,
                   NovaDataEscalao As String, ValorJaneiro2018 As Double,
                   ValorSetembro2018 As Double, ValorMaio2019 As Double, ValorAlteracaoParaVencimento As Double, ValorAlteracaoParaVencimentoHorario As Double, ValorDezembro2019 As Double,
                   AtivoParaVencimento As Boolean, EstatutoCarreiraDocente As Boolean)


        _PKRegisto = PKRegisto
        _FKPessoal = FKPessoal
        _NumProcesso = NumProcesso
        _Nome = Nome
        _Docente = Docente
        _IndiceAtual = IndiceAtual
        _VencimentoBaseAtual = VencimentoBaseAtual
        _VencimentoHorarioAtual = VencimentoHorarioAtual
        _DataEscalaoAtual = DataEscalaoAtual
        _NovoIndice = NovoIndice
        _NovoVencimentoBase = NovoVencimentoBase
        _NovaDataEscalao = NovaDataEscalao
        _ValorJaneiro2018 = ValorJaneiro2018
        _ValorSetembro2018 = ValorSetembro2018
        _ValorMaio2019 = ValorMaio2019
        _ValorAlteracaoParaVencimento = ValorAlteracaoParaVencimento
        _ValorAlteracaoParaVencimentoHorario = ValorAlteracaoParaVencimentoHorario
        _ValorDezembro2019 = ValorDezembro2019
        _AtivoParaVencimento = AtivoParaVencimento
        _EstatutoCarreiraDocente = EstatutoCarreiraDocente


    End Sub

End Class
End Namespace
