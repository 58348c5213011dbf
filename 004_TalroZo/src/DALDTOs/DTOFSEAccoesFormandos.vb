' Carries one student's figures for two periods, SetDez and JanJul, each split into Sala and FCT
' hours and days, plus overall totals. All figures are Double, so fractional hours or days are
' kept exactly as passed.
Namespace DALDTOs
Public Class DTOFSEAccoesFormandos


#Region "Propriedades"

    Public Property FK_Aluno As Integer
    Public Property Nome_Aluno As String
    Public Property Situacao_Aluno As String
    Public Property HorasSala_SetDez As Double
    Public Property HorasFCT_SetDez As Double
    Public Property DiasSala_SetDez As Double
    Public Property DiasFCT_SetDez As Double

    Public Property HorasSala_JanJul As Double
    Public Property HorasFCT_JanJul As Double
    Public Property DiasSala_JanJul As Double
    Public Property DiasFCT_JanJul As Double

    ''' <summary>
    ''' Totals are stored as passed rather than derived from the period properties, so the caller
    ''' decides whether they match the period sums.
    ''' </summary>
    Public Property Total_Horas As Double
    Public Property Total_Dias As Double

#End Region 'Propriedades

#Region "Construtor"

    ''' <summary>
    ''' Each period's Doubles run hours Sala, hours FCT, days Sala, days FCT, then the two totals
    ''' follow; a swapped argument still compiles, so callers must keep this order.
    ''' </summary>
    Public Sub New(ByVal FKAluno As Integer, ByVal NomeAluno As String, ByVal SituacaoAluno As String, ByVal HorasSalaSetDez As Double, HorasFCTSetDez As Double,
                   DiasSalaSetDez As Double, DiasFCTSetDez As Double, HorasSalaJanJul As Double, HorasFCTJanJul As Double, DiasSalaJanJul As Double, DiasFCTJanJul As Double, TotalHoras As Double, TotalDias As Double)
        Me.FK_Aluno = FKAluno
        Me.Nome_Aluno = NomeAluno
        Me.Situacao_Aluno = SituacaoAluno
        Me.HorasSala_SetDez = HorasSalaSetDez
        Me.HorasFCT_SetDez = HorasFCTSetDez
        Me.DiasSala_SetDez = DiasSalaSetDez
        Me.DiasFCT_SetDez = DiasFCTSetDez
        Me.HorasSala_JanJul = HorasSalaJanJul
        Me.HorasFCT_JanJul = HorasFCTJanJul
        Me.DiasSala_JanJul = DiasSalaJanJul
        Me.DiasFCT_JanJul = DiasFCTJanJul
        Me.Total_Horas = TotalHoras
        Me.Total_Dias = TotalDias
    End Sub

#End Region 'Construtor

End Class
End Namespace
