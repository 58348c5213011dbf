' Reads DocumentosSumariosModulo records and turns them into DTODocumentosSumario objects for
' callers. One method returns every document linked to a summary key, and the other looks up a
' single document by its own key. Both run a SubSonic select on GalmelioDal.DALIMAGENS.DB and pass
' nullable columns through UtilService.TryGetValue with a default. Neither method writes data.
Imports InovarDal.DALIMAGENS
Imports InovarDal
Imports SubSonic

Namespace InovarProfij
Public Class FicheirosService


    Public Function DaListaDocumentosSumarioModulo(ByVal pkSumario As Integer) As List(Of BriteRix.DALDTOs.DTODocumentosSumario)

        ' Sorting by NomeFicheiro in the query fixes the order of the returned list, and an
        ' unknown pkSumario gives an empty list rather than Nothing.
        Dim listaModulos = GalmelioDal.DALIMAGENS.DB.Select().From(DocumentosSumariosModulo.Schema) _
                                .Where(DocumentosSumariosModulo.Columns.Fk_Sumario) _
                                .IsEqualTo(pkSumario) _
                                .OrderAsc(DocumentosSumariosModulo.Columns.NomeFicheiro) _
                                .ExecuteAsCollection(Of DocumentosSumariosModuloCollection)()


        Dim lista As New List(Of BriteRix.DALDTOs.DTODocumentosSumario)
        Dim util As New TalroZo.GLOBAL_.UtilService()
        For Each item In listaModulos

            Dim documentoByte As Byte() = util.TryGetValue(Of Byte())(item.Documento, New Byte() {})

            ' SumarioAulasConjuntas is loaded with each record but is not passed into the DTO.
            lista.Add(New BriteRix.DALDTOs.DTODocumentosSumario(item.Pk_DocumentoSumarioModulo, item.Fk_Sumario, item.NomeFicheiro, item.Descricao, documentoByte))

        Next

        Return lista
    End Function

    Public Function DaDadosDocumentoSumarioModulo(ByVal IDDocumentoSumario As Integer) As BriteRix.DALDTOs.DTODocumentosSumario
        Dim ds = GalmelioDal.DALIMAGENS.DB.Select().From(DocumentosSumariosModulo.Schema) _
                       .Where(DocumentosSumariosModulo.Columns.Pk_DocumentoSumarioModulo).IsEqualTo(IDDocumentoSumario) _
                       .ExecuteDataSet()

        ' The loop reassigns dto on each row, so Nothing is returned when no row matches and the
        ' last row wins if several do.
        Dim dto As BriteRix.DALDTOs.DTODocumentosSumario = Nothing
        Dim util As New TalroZo.GLOBAL_.UtilService()
        For Each dr As DataRow In ds.Tables(0).Rows
            ' As in the list, a DBNull Descricao becomes Nothing and a DBNull Documento an empty
            ' array.
            dto = New BriteRix.DALDTOs.DTODocumentosSumario(CInt(dr(DocumentosSumariosModulo.Columns.Pk_DocumentoSumarioModulo)), CInt(dr("FK_Sumario")), CStr(dr("NomeFicheiro")), util.TryGetValue(Of String)(dr("Descricao"), Nothing), util.TryGetValue(Of Byte())(dr("Documento"), New Byte() {}))
        Next

        Return dto
    End Function
End Class
End Namespace
