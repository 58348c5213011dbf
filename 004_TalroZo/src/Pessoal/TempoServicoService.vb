Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
''' <summary>The staff's service time (PessoalTempoServico): schedules by funding source, time elapsed, school years and holidays.</summary>
Public Class TempoServicoService

    ''' <summary>
    ''' The person's service-time line in force on the month's first day (else the year's latest): its weekly
    ''' hours by funding source and its full-time hours.
    ''' </summary>
    Public Function DaHorarioSemanalCompleto(ByVal FKPessoal As Integer, ByVal Docente As Boolean, ByVal Ano As Integer, ByVal Mes As Integer) As DTOPessoalTempoServico
        Dim Dia As New Date(Ano, UtilVencimentosService.GetMesNormalDoMesAdicional(Mes), 1)
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                   "SELECT TOP 1 * FROM " & Tables.PessoalTempoServico & " WHERE (" & PessoalTempoServico.Columns.Fk_Pessoal & " = @FKPessoal) AND (" & PessoalTempoServico.Columns.DataInicio & " <= @Dia)" &
                                   " ORDER BY CASE WHEN " & PessoalTempoServico.Columns.DataFim & " IS NULL OR " & PessoalTempoServico.Columns.DataFim & " >= @Dia THEN 0 ELSE 1 END, " & PessoalTempoServico.Columns.DataInicio & " DESC",
                                   SQL.Parameter("FKPessoal", FKPessoal), SQL.Parameter("Dia", Dia))
        Dim D As New DTOPessoalTempoServico()
        If T.Rows.Count = 0 Then Return D
        Dim R As DataRow = T.Rows(0)
        D.PK_PessoalTempoServico = R.Try(PessoalTempoServico.Columns.Pk_PessoalTempoServico, 0)
        D.Ano = R.Try(PessoalTempoServico.Columns.Ano, 0)
        D.AnoDescricao = R.Try(PessoalTempoServico.Columns.AnoDescricao, "")
        D.FK_Vinculo = R.Try(PessoalTempoServico.Columns.Fk_Vinculo, 0)
        D.Horario_FF111 = R.Try(Of Double)(PessoalTempoServico.Columns.HorarioFonteFinanc111, 0)
        D.Horario_FF123 = R.Try(Of Double)(PessoalTempoServico.Columns.HorarioFonteFinanc123, 0)
        D.Horario_FF242 = R.Try(Of Double)(PessoalTempoServico.Columns.HorarioFonteFinanc242, 0)
        D.Horario_Completo = CInt(R.Try(Of Double)(PessoalTempoServico.Columns.HorarioCompleto, 0))
        Return D
    End Function

    ''' <summary>
    ''' The days of service from one date to another (the first day counted, the last not), in proportion to the
    ''' weekly hours of the full-time ones for part-time service.
    ''' </summary>
    Public Function DaTempoDecorrido(ByVal DataInicio As Date, ByVal DataFim As Date, ByVal HorarioCompleto As Double, ByVal HorarioSemanal As Double, ByVal Docente As Boolean, ByVal AnoRegisto As Integer) As Integer
        Dim Dias As Double = (DataFim.Date - DataInicio.Date).TotalDays
        If Dias <= 0 Then Return 0
        If HorarioCompleto > 0 AndAlso HorarioSemanal > 0 AndAlso HorarioSemanal < HorarioCompleto Then Dias = Dias * HorarioSemanal / HorarioCompleto
        Return CInt(Math.Floor(Dias))
    End Function

    ''' <summary>The school years (1 September to 31 August) a period spans: each one's first year, and the period's part of it.</summary>
    Public Function GetAnosLetivos_PorDataInicioFim(ByVal DataInicio As Date, ByVal DataFim As Date) As List(Of Tuple(Of Integer, Date, Date))
        Dim L As New List(Of Tuple(Of Integer, Date, Date))
        Dim Ano As Integer = If(DataInicio.Month >= 9, DataInicio.Year, DataInicio.Year - 1)
        While New Date(Ano, 9, 1) <= DataFim.Date
            Dim Inicio As Date = If(DataInicio.Date > New Date(Ano, 9, 1), DataInicio.Date, New Date(Ano, 9, 1))
            Dim Fim As Date = If(DataFim.Date < New Date(Ano + 1, 8, 31), DataFim.Date, New Date(Ano + 1, 8, 31))
            L.Add(Tuple.Create(Ano, Inicio, Fim))
            Ano += 1
        End While
        Return L
    End Function

    ''' <summary>
    ''' The holiday days a service-time line grants: 22 working days plus one for each ten years of service
    ''' (the public service's holidays, Law 35/2014, art. 126); a line ending before the year's end grants two
    ''' days per month of service, up to the 22.
    ''' </summary>
    Public Function GetTotalFeriasConcedidas(ByVal PKPessoalTempoServico As Integer, ByVal FKPessoal As Integer, ByVal Docente As Boolean, ByVal Ano As Integer, ByVal AnoDescricao As String,
                                             ByVal AntiguidadeDias As Integer, ByVal DataFim As Date) As Integer
        Dim Base As Integer = 22
        If DataFim.Year = Ano AndAlso DataFim < New Date(Ano, 12, 31) Then Base = Math.Min(22, DataFim.Month * 2)
        Return Base + AntiguidadeDias \ 3650
    End Function

End Class
End Namespace
