' Loads staff absence letters from the personnel database for a date range and indexes them by NIF
' and day, so that a lesson can be matched to the absence covering it. CargaFaltasPessoal runs two
' queries, one for the absence rows and one for the time slots linked to them. Construir turns
' each row into a FaltaResolvida that covers either the whole day or only its parsed slots. It
' skips rows flagged EmHoras and rows for the excluded NIF. DaAula then looks up the lesson's NIF
' and start date and returns the first stored absence that is whole-day or whose slots overlap the
' lesson.
Option Strict On
Option Explicit On

Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_

''' <summary>As faltas dos docentes (letras) a resolver em horário.</summary>
Public NotInheritable Class FaltasDocentes

    ''' <summary>
    ''' Keyed by the NIF as a Long and the calendar date. Each list holds whole-day absences before
    ''' hour-limited ones, so DaAula returns a whole-day absence first.
    ''' </summary>
    Private ReadOnly _porDocenteDia As Dictionary(Of Tuple(Of Long, Date), List(Of FaltaResolvida))

    Private Sub New(porDocenteDia As Dictionary(Of Tuple(Of Long, Date), List(Of FaltaResolvida)))
        _porDocenteDia = porDocenteDia
    End Sub

    ''' <summary>Faltas (letras) de todos os docentes com dados pessoais no intervalo.</summary>
    ''' <param name="nifEscola">NIF a excluir ou Nothing.</param>
    Public Shared Function NoIntervalo(inicio As Date, fim As Date, Optional nifEscola As String = Nothing) As FaltasDocentes
        ' Without the personnel subsystem the index is built from empty data, so every DaAula call
        ' returns Nothing.
        If Not SubSistema.TemPessoal() Then Return Construir(New DadosFaltasPessoal(), 0L)
        ' The query's upper bound is exclusive, so one day is added to the end. For example,
        ' inicio on the 3rd and fim on the 5th reads Data_Falta from the 3rd at 00:00 up to, but
        ' not including, the 6th at 00:00, which covers the whole of the 5th.
        Return Construir(CargaFaltasPessoal.Ler(inicio.Date, fim.Date.AddDays(1)), LerNif(nifEscola))
    End Function

    ''' <summary>Resolve a falta que cobria uma preleção (dia inteiro ou de acordo com as manchas). Nothing se não for falta.</summary>
    Public Function DaAula(aula As AulaDocente) As FaltaDocente
        Dim resolvidas As List(Of FaltaResolvida) = Nothing
        ' A blank or non-numeric lesson NIF becomes 0. Only the date of Inicio goes into the key,
        ' so a lesson is looked up on the day it starts.
        If Not _porDocenteDia.TryGetValue(Tuple.Create(LerNif(aula.Nif), aula.Inicio.Date), resolvidas) Then Return Nothing
        Dim intervaloAula = New Intervalo(aula.Inicio.TimeOfDay, aula.Termo.TimeOfDay)
        For Each resolvida In resolvidas
            ' A whole-day absence matches any lesson. An hour-limited absence matches only if one
            ' of its slots overlaps the lesson's time of day.
            If Not resolvida.TodoODia AndAlso Not resolvida.Horas.Any(Function(h) h.SobrepoeA(intervaloAula)) Then Continue For
            Return resolvida.Falta
        Next
        Return Nothing
    End Function


#Region " Marcar "

    Friend Shared Function Construir(d As DadosFaltasPessoal, Optional nifEscola As Long = 0) As FaltasDocentes
        ' A lookup returns an empty sequence for an id that has no valid slot, rather than
        ' throwing, so Resolver then receives an empty list.
        Dim horasPorFalta = PorFalta(d.Manchas)
        Dim porDocenteDia = New Dictionary(Of Tuple(Of Long, Date), List(Of FaltaResolvida))()
        For Each linha In d.Faltas
            ' Rows that the query flags EmHoras (positive Horas or MeioDia = 1) are never indexed.
            ' With the default nifEscola of 0, this check also drops rows whose NIF was read as 0.
            If linha.Nif = nifEscola OrElse linha.EmHoras Then Continue For
            Dim resolvida = Resolver(linha, horasPorFalta(linha.Id).ToList())
            ' Nothing here means a partial absence with no usable slot, and such an absence is
            ' dropped.
            If resolvida Is Nothing Then Continue For
            Dim chave = Tuple.Create(linha.Nif, linha.Dia.Date)
            Dim lista As List(Of FaltaResolvida) = Nothing
            If Not porDocenteDia.TryGetValue(chave, lista) Then
                lista = New List(Of FaltaResolvida)()
                porDocenteDia(chave) = lista
            End If
            lista.Add(resolvida)
        Next
        ' The keys are copied first because assigning to the dictionary while enumerating its live
        ' Keys collection would throw. OrderByDescending is stable, so True sorts first and the
        ' query's id order is kept within each group.
        For Each chave In porDocenteDia.Keys.ToList()
            'prevalece o dia inteiro ao intervalo de horas
            porDocenteDia(chave) = porDocenteDia(chave).OrderByDescending(Function(f) f.TodoODia).ToList()
        Next
        Return New FaltasDocentes(porDocenteDia)
    End Function

    Private Shared Function Resolver(l As LinhaFaltaPessoal, manchas As List(Of Intervalo)) As FaltaResolvida
        Dim falta = New FaltaDocente(l.Letra)
        ' A Tempo of zero or less means a whole-day absence, whatever slots exist. The query turns
        ' a NULL Tempo into 0.
        If l.Tempo <= 0 Then Return FaltaResolvida.DiaInteiro(falta)
        If manchas.Count > 0 Then Return FaltaResolvida.NasHoras(falta, manchas)
        Return Nothing
    End Function

    Private Shared Function LerNif(nif As String) As Long
        Dim valor As Long
        ' Nothing becomes an empty string before Trim, and any value that cannot be parsed yields
        ' 0.
        Return If(Long.TryParse((If(nif, "")).Trim(), valor), valor, 0L)
    End Function

    Private Shared Function PorFalta(horas As IEnumerable(Of HorasDaFalta)) As ILookup(Of Integer, Intervalo)
        ' Slots whose times cannot be read, or whose end is not after their start, are dropped
        ' here.
        Return horas.Select(Function(h) Tuple.Create(h.IdFalta, Intervalo.Ler(h.HoraInicio, h.HoraFim))) _
            .Where(Function(x) x.Item2.HasValue) _
            .ToLookup(Function(x) x.Item1, Function(x) x.Item2.Value)
    End Function

#End Region


End Class

''' <summary>Uma preleção numa data, com as horas em que o docente está.</summary>
Public NotInheritable Class AulaDocente
    Public Property Nif As String
    Public Property Inicio As Date
    Public Property Termo As Date
End Class

''' <summary>Identificação da falta de um docente.</summary>
Public NotInheritable Class FaltaDocente
    Public ReadOnly Property Letra As String
    Friend Sub New(letra As String)
        _Letra = letra
    End Sub
End Class

Friend Structure Intervalo
    ''' <summary>
    ''' These formats are tried after any h or H is replaced by a colon, so "9h30" becomes "9:30"
    ''' and "09:30:00" also parses. The backslash escapes the colon in a custom TimeSpan format.
    ''' </summary>
    Private Shared ReadOnly FormatosHora As String() = {"h\:mm", "hh\:mm", "h\:mm\:ss", "hh\:mm\:ss"}

    Public ReadOnly Inicio As TimeSpan
    Public ReadOnly Fim As TimeSpan

    Public Sub New(inicio As TimeSpan, fim As TimeSpan)
        Me.Inicio = inicio
        Me.Fim = fim
    End Sub

    ''' <summary>
    ''' Both comparisons are strict, so touching intervals do not overlap. For example, a slot of
    ''' 09:00 to 10:30 and a lesson of 10:30 to 11:30 give 10:30 &lt; 10:30, which is false, so
    ''' there is no match.
    ''' </summary>
    Public Function SobrepoeA(outro As Intervalo) As Boolean
        Return Inicio < outro.Fim AndAlso outro.Inicio < Fim
    End Function

    Public Shared Function Ler(inicio As String, fim As String) As Intervalo?
        Dim hInicio, hFim As TimeSpan
        ' Returns Nothing for empty or unparsable text and for a range whose end is not after its
        ' start, such as "10h00" to "09h00".
        If Not LerHora(inicio, hInicio) OrElse Not LerHora(fim, hFim) OrElse hFim <= hInicio Then Return Nothing
        Return New Intervalo(hInicio, hFim)
    End Function

    Private Shared Function LerHora(texto As String, ByRef hora As TimeSpan) As Boolean
        If String.IsNullOrWhiteSpace(texto) Then Return False
        Return TimeSpan.TryParseExact(texto.Trim().Replace("h", ":").Replace("H", ":"), FormatosHora, CultureInfo.InvariantCulture, hora)
    End Function

End Structure

''' <summary>Falta resolvida: ao dia inteiro ou às horas correspondentes.</summary>
Friend NotInheritable Class FaltaResolvida

    Public ReadOnly Property Falta As FaltaDocente
    Public ReadOnly Property TodoODia As Boolean
    Public ReadOnly Property Horas As List(Of Intervalo)

    Private Sub New(falta As FaltaDocente, todoODia As Boolean, horas As List(Of Intervalo))
        _Falta = falta
        _TodoODia = todoODia
        _Horas = horas
    End Sub

    Public Shared Function DiaInteiro(falta As FaltaDocente) As FaltaResolvida
        ' Uses an empty list so that Horas is not Nothing for whole-day entries.
        Return New FaltaResolvida(falta, True, New List(Of Intervalo)())
    End Function

    Public Shared Function NasHoras(falta As FaltaDocente, horas As List(Of Intervalo)) As FaltaResolvida
        Return New FaltaResolvida(falta, False, horas)
    End Function

End Class

Friend NotInheritable Class DadosFaltasPessoal
    Public ReadOnly Property Faltas As New List(Of LinhaFaltaPessoal)
    Public ReadOnly Property Manchas As New List(Of HorasDaFalta)
End Class

Friend NotInheritable Class LinhaFaltaPessoal
    Public Id As Integer
    Public Nif As Long
    Public Dia As Date
    Public Tempo As Integer
    Public EmHoras As Boolean
    Public Letra As String
End Class

Friend NotInheritable Class HorasDaFalta
    Public IdFalta As Integer
    Public HoraInicio As String
    Public HoraFim As String
End Class

Friend Module CargaFaltasPessoal

    ''' <summary>
    ''' Keeps only nine-digit CF values, cast to bigint. NULL Tempo and Letra become 0 and an empty
    ''' string. Rows come out in absence-id order.
    ''' </summary>
    Private Const SqlFaltas As String = "
SELECT ff.PK_FaltaFuncionario AS Id, CONVERT(bigint, p.CF) AS Nif, ff.Data_Falta AS Dia,
       ISNULL(ff.Tempo, 0) AS Tempo,
       CAST(CASE WHEN ISNULL(ff.Horas, 0) > 0 OR ISNULL(ff.MeioDia, 0) = 1 THEN 1 ELSE 0 END AS bit) AS EmHoras,
       ISNULL(f.Letra, '') AS Letra
FROM FaltasFuncionarios ff
JOIN Pessoal p ON p.PK_Pessoal = ff.ID_Funcionario
LEFT JOIN Faltas f ON f.PK_Falta = ff.ID_Falta
WHERE ff.Data_Falta >= @inicio AND ff.Data_Falta < @fimExclusivo AND p.CF BETWEEN 100000000 AND 999999999
ORDER BY ff.PK_FaltaFuncionario"

    ''' <summary>
    ''' The slot table may not exist. The dynamic SQL that references it runs only when it does;
    ''' otherwise the empty SELECT returns the same columns, so LerHoras still works. Only rows with
    ''' Tempo &gt; 0 and a linked communication are read, which are the partial absences that
    ''' Resolver uses.
    ''' </summary>
    Private Const SqlManchas As String = "
IF OBJECT_ID('dbo.ComunicacaoFaltaManchasHorario', 'U') IS NOT NULL
    EXEC sp_executesql N'SELECT ff.PK_FaltaFuncionario AS Id, m.HoraInicio, m.HoraFim
        FROM FaltasFuncionarios ff
        JOIN ComunicacaoFaltaManchasHorario m ON m.IdComunicacaoFalta = ff.FK_ComunicacaoFalta
        WHERE ff.Data_Falta >= @inicio AND ff.Data_Falta < @fimExclusivo AND ff.Tempo > 0 AND ff.FK_ComunicacaoFalta > 0
          AND m.DeletedOn IS NULL',
        N'@inicio datetime, @fimExclusivo datetime', @inicio, @fimExclusivo
ELSE
    SELECT CAST(0 AS int) AS Id, CAST('' AS varchar(10)) AS HoraInicio, CAST('' AS varchar(10)) AS HoraFim WHERE 1 = 0"

    Friend Function Ler(inicio As Date, fimExclusivo As Date) As DadosFaltasPessoal
        Dim d As New DadosFaltasPessoal()
        For Each row As DataRow In LerPessoal(SqlFaltas, inicio, fimExclusivo).Rows
            d.Faltas.Add(New LinhaFaltaPessoal() With {
                .Id = row.Try("Id", 0),
                .Nif = row.Try(Of Long)("Nif", 0L),
                .Dia = row.Try(Of Date)("Dia", Date.MinValue).Date,
                .Tempo = row.Try("Tempo", 0),
                .EmHoras = row.Try(Of Boolean)("EmHoras", False),
                .Letra = row.Try(Of String)("Letra", "")})
        Next
        ' Skips the slot query when no absence rows were found.
        If d.Faltas.Count = 0 Then Return d
        d.Manchas.AddRange(LerHoras(LerPessoal(SqlManchas, inicio, fimExclusivo)))
        Return d
    End Function

    Private Function LerPessoal(query As String, inicio As Date, fimExclusivo As Date) As DataTable
        ' Both queries bind the same two parameters, @inicio and @fimExclusivo.
        Return SQL.Q(BdItem.Pessoal, query,
                     SQL.Parameter("inicio", inicio),
                     SQL.Parameter("fimExclusivo", fimExclusivo))
    End Function

    Private Function LerHoras(dt As DataTable) As List(Of HorasDaFalta)
        ' The Id column here is the absence id, and PorFalta matches it against
        ' LinhaFaltaPessoal.Id.
        Return dt.Rows.Cast(Of DataRow)() _
            .Select(Function(r) New HorasDaFalta() With {.IdFalta = r.Try("Id", 0), .HoraInicio = r.Try(Of String)("HoraInicio", ""), .HoraFim = r.Try(Of String)("HoraFim", "")}) _
            .ToList()
    End Function

End Module

End Namespace
