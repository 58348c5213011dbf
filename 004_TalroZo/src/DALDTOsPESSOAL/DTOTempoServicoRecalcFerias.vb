' Puts one person's service-time entry beside two parallel sets of four figures, the Atual set and
' the Recalc set, along with the person, link and year it belongs to. The single constructor takes
' all twenty-four values in declaration order and only stores them. It does not compare the two
' sets or decide _Recalculou itself. Because there is no parameterless constructor, every argument
' must be supplied.
Namespace DALDTOsPESSOAL
Public Class DTOTempoServicoRecalcFerias
    Public Property _PKPessoalTempoServico As Integer
    Public Property _FKPessoal As Integer
    Public Property _NumProcesso As Integer
    Public Property _Nome As String
    ''' <summary>
    ''' _Docente is a Boolean here, whereas DTOPessoalReact keeps _Docente as a String.
    ''' </summary>
    Public Property _Docente As Boolean
    Public Property _FKVinculo As Integer
    Public Property _NomeVinculo As String
    Public Property _Ano As Integer
    Public Property _AnoDescricao As String
    Public Property _DataInicio As DateTime
    Public Property _HorarioCompleto As Double
    Public Property _HorarioNaEscolaFFs As Double

    Public Property _FeriasConcedidasAtual As Integer
    Public Property _FeriasAcumuladasAtual As Integer
    Public Property _FeriasGozadasAtual As Integer
    ''' <summary>
    ''' In each set, only the Faltas figure is a Double; the other three are whole numbers.
    ''' </summary>
    Public Property _FeriasFaltasAtual As Double

    Public Property _FeriasConcedidasRecalc As Integer
    Public Property _FeriasAcumuladasRecalc As Integer
    Public Property _FeriasGozadasRecalc As Integer
    Public Property _FeriasFaltasRecalc As Double

    ''' <summary>
    ''' Holds DTOPessoalTempoServFaltas items from the DALDTOs namespace, not from DALDTOsPESSOAL.
    ''' </summary>
    Public Property _ListaFaltasRecalc As List(Of DALDTOs.DTOPessoalTempoServFaltas)

    Public Property _Recalculou As Boolean
    Public Property _JaCorreuAuxilio As Boolean

    Public Property _DataTermoRegistada As DateTime

    Public Sub New(PKPessoalTempoServico As Integer, FKPessoal As Integer, NumProcesso As Integer, Nome As String, Docente As Boolean, FKVinculo As Integer, NomeVinculo As String, Ano As Integer, AnoDescricao As String, DataInicio As DateTime, HorarioCompleto As Double,
                   HorarioNaEscolaFFs As Double, FeriasConcedidasAtual As Integer, FeriasAcumuladasAtual As Integer, FeriasGozadasAtual As Integer, FeriasFaltasAtual As Double,
                   FeriasConcedidasRecalc As Integer, FeriasAcumuladasRecalc As Integer, FeriasGozadasRecalc As Integer, FeriasFaltasRecalc As Double, ListaFaltasRecalc As List(Of DALDTOs.DTOPessoalTempoServFaltas),
                   Recalculou As Boolean, JaCorreuAuxilio As Boolean, DataTermoRegistada As DateTime)

        _PKPessoalTempoServico = PKPessoalTempoServico
        _FKPessoal = FKPessoal
        _NumProcesso = NumProcesso
        _Nome = Nome
        _Docente = Docente
        _FKVinculo = FKVinculo
        _NomeVinculo = NomeVinculo
        _Ano = Ano
        _AnoDescricao = AnoDescricao
        _DataInicio = DataInicio
        _HorarioCompleto = HorarioCompleto
        _HorarioNaEscolaFFs = HorarioNaEscolaFFs

        _FeriasConcedidasAtual = FeriasConcedidasAtual
        _FeriasAcumuladasAtual = FeriasAcumuladasAtual
        _FeriasGozadasAtual = FeriasGozadasAtual
        _FeriasFaltasAtual = FeriasFaltasAtual

        _FeriasConcedidasRecalc = FeriasConcedidasRecalc
        _FeriasAcumuladasRecalc = FeriasAcumuladasRecalc
        _FeriasGozadasRecalc = FeriasGozadasRecalc
        _FeriasFaltasRecalc = FeriasFaltasRecalc

        ' The caller's List reference is stored, not copied, so later changes to that list show up
        ' here, and a Nothing passed in stays Nothing.
        _ListaFaltasRecalc = ListaFaltasRecalc

        _Recalculou = Recalculou
        _JaCorreuAuxilio = JaCorreuAuxilio
        _DataTermoRegistada = DataTermoRegistada
    End Sub
End Class
End Namespace
