Imports i9.Services
Imports MilaLia.Core.Extensions.Data

Namespace Consulta.Administracao
''' <summary>
''' The consultation module's administration: the school years it offers for each teaching type.
''' </summary>
Public Class API

    ''' <summary>
    ''' The school years of the teaching type's own year table, ascending: the vocational years
    ''' marked DisponivelParaConsulta, every year of the adult-course and of the regular table
    ''' (they hold no such mark).
    ''' </summary>
    Public Function LoadAnosLectivos(tipo As Enumeracoes.TiposEnsino) As List(Of Preferences.AnosLetvos)
        Dim dt As DataTable
        Select Case tipo
            Case Enumeracoes.TiposEnsino.Profissional
                dt = BriteRix.DAL.DB.Select(BriteRix.DAL.AnoLectivo.Columns.Ano).From(BriteRix.DAL.AnoLectivo.Schema) _
                        .Where(BriteRix.DAL.AnoLectivo.Columns.DisponivelParaConsulta).IsEqualTo(True) _
                        .OrderAsc(BriteRix.DAL.AnoLectivo.Columns.Ano).ExecuteDataSet.Tables(0)
            Case Enumeracoes.TiposEnsino.Recorrente
                dt = InovarRecorrenteDAL.DAL.DB.Select(InovarRecorrenteDAL.DAL.AnoLectivo.Columns.Ano).From(InovarRecorrenteDAL.DAL.AnoLectivo.Schema) _
                        .OrderAsc(InovarRecorrenteDAL.DAL.AnoLectivo.Columns.Ano).ExecuteDataSet.Tables(0)
            Case Else
                dt = InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.AnoLectivo.Columns.Ano).From(InovarDal.DALIDENT.AnoLectivo.Schema) _
                        .OrderAsc(InovarDal.DALIDENT.AnoLectivo.Columns.Ano).ExecuteDataSet.Tables(0)
        End Select
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) New Preferences.AnosLetvos With {.Ano = r.Try("Ano", 0)}).ToList()
    End Function

End Class

''' <summary>
''' The consultation module's settings.
''' </summary>
Public Class Preferences

    ''' <summary>
    ''' A school year the consultation module offers.
    ''' </summary>
    Public Class AnosLetvos
        Public Property Ano As Integer
    End Class

End Class
End Namespace
