' Fetches, in one query, the motive of each unnumbered summary among the given summary ids, and
' keeps them in memory. Build it once with the ids, then call GetMotivo for each summary.
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_.MonitorizacaoSumarios
''' <summary>
''' Hashtable que contém a informação, por sumário, se o mesmo é um sumário não numerado e qual o motivo associado
''' </summary>
''' <remarks></remarks>
Public Class LookupMotivoNaoNumerado
    ''' <summary>
    ''' Maps summary id to motive id. Rows with a zero id for either one are skipped, and a later
    ''' row for the same summary overwrites an earlier one.
    ''' </summary>
    Private _hash As Dictionary(Of Integer, Integer)
    Sub New(idsSumarios As List(Of Integer))
        _hash = New Dictionary(Of Integer, Integer)
        ' With a null or empty list no query runs, so every lookup returns Nothing.
        If idsSumarios Is Nothing OrElse Not idsSumarios.Any Then
            Return
        End If
        Dim dt = DB.Select(SumarioMotivoNaoNumerado.Columns.Fk_Sumario, SumarioMotivoNaoNumerado.Columns.Fk_Motivo).From(SumarioMotivoNaoNumerado.Schema).Where(SumarioMotivoNaoNumerado.Columns.Fk_Sumario).In(idsSumarios).ExecuteDataSet.Tables(0)

        For Each r As DataRow In dt.Rows
            Dim idSumario = r.Try(SumarioMotivoNaoNumerado.Columns.Fk_Sumario, 0)
            Dim idMotivo = r.Try(SumarioMotivoNaoNumerado.Columns.Fk_Motivo, 0)
            If idSumario > 0 AndAlso idMotivo > 0 Then
                _hash(idSumario) = idMotivo
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns Nothing when the summary has no stored motive, so callers can tell that case apart
    ''' from a real motive id.
    ''' </summary>
    Public Function GetMotivo(idSumario As Integer) As Integer?
        Dim val As Integer
        If _hash.TryGetValue(idSumario, val) Then
            Return val
        Else
            Return Nothing
        End If
    End Function
End Class
End Namespace
