' Saves, checks and deletes school-year periods. When a period is saved as editable, every other
' editable period is switched off first, leaving the saved one as the editable period.
Imports InovarDal.DALENSINOBASICO
Imports System.Linq
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
Public Class EpocasLectivalApoios

    Public Function GravaDadosEpocaLectiva(epoca As DtoEpocas, anoLectivo As Integer, user As String, ip As String) As System.Tuple(Of Boolean, Integer)
        Return GravaDadosEpocaLectiva(epoca.PK_Epoca, epoca.Descricao, epoca.Data, anoLectivo, epoca.Estado, user, ip)
    End Function

    Public Function GravaDadosEpocaLectiva(pk As Integer, designacao As String, [data] As DateTime, anoLectivo As Integer, estado As Boolean, user As String, ip As String) As System.Tuple(Of Boolean, Integer)
        ' Builds the modified-by value from user and IP, limited to the column's maximum length.
        Dim userBD = UtilService.BuildBySubSonic(user, ip, EpocasLectiva.ModifiedByColumn.MaxLength)


        Dim myEpoca = New EpocasLectiva(pk)

        ' Read before Save, because saving changes IsNew and the caller needs to know whether a
        ' row was created.
        Dim isNew = myEpoca.IsNew

        myEpoca.AnoLetivo = anoLectivo
        myEpoca.Designacao = designacao
        myEpoca.Editavel = estado
        myEpoca.DataEpoca = [data]

        'altera o estado das restantes

        If estado Then
            ' Finds every other editable period except the one being saved.
            Dim outrasEpocas = DB.Select().From(EpocasLectiva.Schema).Where(EpocasLectiva.Columns.Editavel).IsEqualTo(True).And(EpocasLectiva.Columns.Pk_EpocaLectiva).IsNotEqualTo(myEpoca.Pk_EpocaLectiva).ExecuteAsCollection(Of EpocasLectivaCollection)()

            For Each outraEpoca In outrasEpocas
                outraEpoca.Editavel = False
            Next

            outrasEpocas.BatchSave(userBD)

        End If
        myEpoca.Save(userBD)


        ' The key is read after Save, so a newly created row's key is returned.
        Return System.Tuple.Create(isNew, myEpoca.Pk_EpocaLectiva)
    End Function

    Public Function VerificaSeEpocaTemRelatorios(idEpoca As Integer) As Boolean

        ' Counts the support reports linked to this period.
        Dim total = DB.Select(SubsonicExtensions.Count(RelatoriosApoio.Pk_RelatorioColumn, "")).From(RelatoriosApoio.Schema).Where(RelatoriosApoio.Columns.Fk_EpocaLectiva).IsEqualTo(idEpoca).ExecuteScalar(Of Integer)()

        Return total > 0
    End Function

    Public Sub ApagaEpocaLectiva(idEpoca As Integer)
        ' Zero is treated as no period, so nothing is deleted.
        If idEpoca = 0 Then
            Return
        End If

        EpocasLectiva.Delete(idEpoca)
    End Sub

End Class
End Namespace
