Namespace DALDTOs
    ''' <summary>
    ''' A vocational support-lesson summary (SumarioApoioIndividual) with its period, times and the
    ''' absences marked in it.
    ''' </summary>
    Public Class DTOSumarioApoioIndividual

        Public Property Pk_SumarioApoio As Integer
        ''' <summary>
        ''' The date is held both as DataSumario and as DataSumarioTexto. The constructor receives
        ''' them separately, and nothing here checks that they agree.
        ''' </summary>
        Public Property DataSumario As Date
        Public Property DataSumarioTexto As String
        Public Property Fk_TempoLectivo As Integer
        Public Property NumeroSumario As Integer
        Public Property DescricaoSumario As String
        Public Property DataGravacao As Date
        Public Property Grupo As String
        Public Property Fk_Professor As Integer
        Public Property Fk_Disciplina As Integer
        ''' <summary>
        ''' Neither constructor creates this list. After New() it is Nothing, and the full
        ''' constructor stores the reference it is given, so the caller's list and this property are
        ''' the same object. Code that adds absences must create the list first or check for
        ''' Nothing.
        ''' </summary>
        Public Property ListaFaltas As List(Of DTOSumarioFaltaApoio)
        Public Property SemNumeracao As Boolean
        Public Property NumeracaoCanceladaPelaGestao As Boolean
        ''' <summary>
        ''' HoraInicio and HoraTermo are plain strings, so nothing checks their format or that the
        ''' start comes before the end.
        ''' </summary>
        Public Property HoraInicio As String
        Public Property HoraTermo As String

        ''' <summary>
        ''' The empty constructor leaves every property at its default: 0, False, Nothing, and
        ''' Date.MinValue for DataSumario and DataGravacao.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal Pk_SumarioApoio As Integer, ByVal DataSumario As Date, ByVal DataSumarioTexto As String, ByVal Fk_TempoLectivo As Integer, ByVal NumeroSumario As Integer,
                       ByVal DescricaoSumario As String, ByVal DataGravacao As Date, ByVal Grupo As String, ByVal Fk_Professor As Integer, ByVal Fk_Disciplina As Integer,
                       ByVal ListaFaltas As List(Of DTOSumarioFaltaApoio), ByVal SemNumeracao As Boolean, ByVal NumeracaoCanceladaPelaGestao As Boolean, ByVal HoraInicio As String, ByVal HoraTermo As String)
            Me.Pk_SumarioApoio = Pk_SumarioApoio
            Me.DataSumario = DataSumario
            Me.DataSumarioTexto = DataSumarioTexto
            Me.Fk_TempoLectivo = Fk_TempoLectivo
            Me.NumeroSumario = NumeroSumario
            Me.DescricaoSumario = DescricaoSumario
            Me.DataGravacao = DataGravacao
            Me.Grupo = Grupo
            Me.Fk_Professor = Fk_Professor
            Me.Fk_Disciplina = Fk_Disciplina
            Me.ListaFaltas = ListaFaltas
            Me.SemNumeracao = SemNumeracao
            Me.NumeracaoCanceladaPelaGestao = NumeracaoCanceladaPelaGestao
            Me.HoraInicio = HoraInicio
            Me.HoraTermo = HoraTermo
        End Sub

    End Class
End Namespace
