' Two-way lookup, for the year whose Ano matches, between a lesson time number, stored as a string
' key, and its PK_AnoLectivoTempoLectivo.
Imports System.Collections.Generic
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL
Imports SubSonic

Namespace Profissional.Map
Public Class TempoLectivo

    Private Const qOferta As String = "select distinct Tempo, PK_AnoLectivoTempoLectivo from D_AnoLectivo join D_AnoLectivoTempoLectivo on  PK_AnoLectivo = FK_AnoLectivo where Ano = "

    Private tempos As Dictionary(Of String, Integer)
    Public Sub New(anoLectivo As Integer)
        tempos = New Dictionary(Of String, Integer)
        Dim dt As DataTable = Q(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, qOferta & anoLectivo)
        Dim pk As Integer
        For Each r As DataRow In dt.Rows
            Dim tempo As String = r.Try("Tempo")
            pk = r.Try("PK_AnoLectivoTempoLectivo", 0)
            ' A repeated Tempo keeps the last pk read, and a null pk becomes 0.
            tempos(tempo) = pk
        Next
    End Sub

    ''' <summary>
    ''' The Integer argument is converted to the string key. An absent time returns Nothing, which
    ''' is 0 for Integer.
    ''' </summary>
    Public Function GetPkFor(tempo As Integer) As Integer
        If tempos.ContainsKey(tempo) = False Then Return Nothing
        Return tempos(tempo)
    End Function

    ''' <summary>
    ''' Scans the entries linearly and returns the first key whose pk matches, converted to Integer,
    ''' or 0 when none does.
    ''' </summary>
    Public Function GetTempoFor(pk As Integer) As Integer
        For Each kv In tempos
            If kv.Value = pk Then Return kv.Key
        Next
        Return Nothing
    End Function
End Class
End Namespace
