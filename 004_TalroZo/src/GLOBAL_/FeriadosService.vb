Namespace GLOBAL_
    ''' <summary>
    ''' The holidays kept for each school year (D_FeriadosAnoLetivo), from 1 September to 31 August.
    ''' </summary>
    Public Class FeriadosService

        ''' <summary>
        ''' The stored holidays of the school year, by day.
        ''' </summary>
        Public Shared Function DaFeriadosAnoLetivoGuardadosAsDictionary(anoLetivo As Integer) As Dictionary(Of DateTime, String)
            Dim res As New Dictionary(Of DateTime, String)
            Dim feriados = New InovarDal.DALIDENT.FeriadosAnoLetivoCollection().Where(InovarDal.DALIDENT.FeriadosAnoLetivo.Columns.AnoLetivo, anoLetivo).Load()
            For Each f In feriados
                If f.DiaHasValue Then res(f.Dia.Date) = "Feriado"
            Next
            Return res
        End Function

        ''' <summary>
        ''' Stores the national holidays of the school year that are not stored yet.
        ''' </summary>
        Public Shared Sub PreencheBaseDadosComFeriadosAnoLetivo(anoLetivo As Integer)
            Dim guardados = DaFeriadosAnoLetivoGuardadosAsDictionary(anoLetivo)
            For Each dia In FeriadosNacionais(anoLetivo)
                If guardados.ContainsKey(dia) Then Continue For
                Dim f As New InovarDal.DALIDENT.FeriadosAnoLetivo With {.AnoLetivo = anoLetivo, .Dia = dia}
                f.Save()
            Next
        End Sub

        ''' <summary>
        ''' The national holidays between 1 September of anoLetivo and 31 August of the next year.
        ''' </summary>
        Public Shared Function FeriadosNacionais(anoLetivo As Integer) As List(Of Date)
            Dim calendario = BriteRix.DAL.UtilService.Datas
            Dim res As New List(Of Date)
            Dim dia As New Date(anoLetivo, 9, 1)
            Do While dia <= New Date(anoLetivo + 1, 8, 31)
                If calendario.DiaFeriado(dia) Then res.Add(dia)
                dia = dia.AddDays(1)
            Loop
            Return res
        End Function

    End Class
End Namespace
