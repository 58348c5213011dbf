Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_
    Partial Public Class SalasService

        ''' <summary>
        ''' Every room (H_Sala), ordered by short name.
        ''' </summary>
        Public Shared Function DaListaDeSalas() As List(Of DTOHorarioSala)
            Dim dt = InovarDal.DALIDENT.DB.Select().From(InovarDal.DALIDENT.Sala.Schema) _
                     .OrderAsc(InovarDal.DALIDENT.Sala.Columns.Abreviatura).ExecuteDataSet().Tables(0)
            Return dt.Rows.Cast(Of DataRow)().Select(Function(r) New DTOHorarioSala(r.Try(InovarDal.DALIDENT.Sala.Columns.Pk_Sala, 0),
                r.Try(InovarDal.DALIDENT.Sala.Columns.SalaX, ""), r.Try(InovarDal.DALIDENT.Sala.Columns.Abreviatura, ""))).ToList()
        End Function

        ''' <summary>
        ''' Saves each room: PK_Sala 0 (or unknown) inserts a new one, any other updates it.
        ''' </summary>
        Public Sub GravaSalas(lSalas As List(Of DTOHorarioSala), UserLog As String)
            For Each s In lSalas
                Dim sala As New InovarDal.DALIDENT.Sala(s.PK_Sala)
                sala.Abreviatura = s.Abreviatura
                sala.SalaX = s.Sala
                sala.Save(UserLog)
            Next
        End Sub

        ''' <summary>
        ''' Deletes the room; callers check first that no lesson uses it (HorariosService.VerificaPodeApagarSala).
        ''' </summary>
        Public Sub ApagaSala(pkSala As Integer, UserLog As String)
            InovarDal.DALIDENT.Sala.Delete(InovarDal.DALIDENT.Sala.Columns.Pk_Sala, pkSala, UserLog)
        End Sub

    End Class
End Namespace
