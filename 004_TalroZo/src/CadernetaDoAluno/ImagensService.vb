' Reads, writes and deletes the documents attached to daily summaries through the DALIMAGENS data
' layer, mapping rows to DTODocumentosSumario objects. The single read goes through a DataSet and
' the list read through a typed collection, and both give a missing Documento an empty array.
' Saves build an active record from a key and persist it with Save. The existence check picks its
' lookup column by how many professor summaries share a joint-classes value.
Imports InovarDal

Namespace CadernetaDoAluno
Public Class ImagensService

    Public Shared Sub ApagaDocumentoSumarioDiario(ByVal IDDocumentoSumarioDiario As Integer)
        GalmelioDal.DALIMAGENS.DocumentosSumariosDiario.Delete(IDDocumentoSumarioDiario)
    End Sub

    ''' <summary>
    ''' Returns Nothing when no row has this key. As in the list, a DBNull Descricao becomes Nothing
    ''' and a DBNull Documento an empty array.
    ''' </summary>
    Public Shared Function DaDadosDocumentoSumarioDiario(ByVal IDDocumentoSumarioDiario As Integer) As BriteRix.DALDTOs.DTODocumentosSumario
        Dim Ds As DataSet

        Ds = DALIMAGENS.DB.Select() _
        .From(DALIMAGENS.DocumentosSumariosDiario.Schema) _
        .Where(DALIMAGENS.DocumentosSumariosDiario.Columns.Pk_DocumentoSumarioDiario).IsEqualTo(IDDocumentoSumarioDiario) _
        .ExecuteDataSet()

        Dim nImagem As BriteRix.DALDTOs.DTODocumentosSumario = Nothing
        Dim ListaUtils As New GLOBAL_.UtilService
        ' The filter is on the primary key, so at most one row comes back; the DTO is rebuilt for
        ' each row, so the last row read is the one returned.
        For Each R As DataRow In Ds.Tables(0).Rows
            nImagem = New BriteRix.DALDTOs.DTODocumentosSumario(CInt(R("PK_DocumentoSumarioDiario")),
                                                       CInt(R("FK_SumarioDiario")),
                                                       CStr(R("NomeFicheiro")),
                                                       ListaUtils.TryGetValue(Of String)(R("Descricao"), Nothing),
                                                       ListaUtils.TryGetValue(Of Byte())(R("Documento"), New Byte() {}))
        Next

        Return nImagem

    End Function

    Public Shared Function DaListaDocumentosSumarioDiario(ByVal pkSumarioDiario As Integer) As List(Of BriteRix.DALDTOs.DTODocumentosSumario)

        ' Documents of one daily summary, sorted by NomeFicheiro so the list comes back in
        ' file-name order.
        Dim d = DALIMAGENS.DB.Select() _
        .From(DALIMAGENS.DocumentosSumariosDiario.Schema) _
        .Where(DALIMAGENS.DocumentosSumariosDiario.Columns.Fk_SumarioDiario).IsEqualTo(pkSumarioDiario) _
        .OrderAsc(DALIMAGENS.DocumentosSumariosDiario.Columns.NomeFicheiro) _
        .ExecuteAsCollection(Of DALIMAGENS.DocumentosSumariosDiarioCollection)()

        Dim lista As New List(Of BriteRix.DALDTOs.DTODocumentosSumario)()

        Dim ListaUtils As New GLOBAL_.UtilService

        For Each R As DALIMAGENS.DocumentosSumariosDiario In d
            Dim DDs As Byte() = ListaUtils.TryGetValue(Of Byte())(R.Documento, New Byte() {})
            ' Descricao is passed straight from the record, while Documento first gets the
            ' empty-array fallback.
            lista.Add(New BriteRix.DALDTOs.DTODocumentosSumario(R.Pk_DocumentoSumarioDiario, R.Fk_SumarioDiario, R.NomeFicheiro, R.Descricao, DDs))
        Next

        Return lista

    End Function

    Public Shared Function GravaDocumentoSumarioDiario(ByVal IDDocumentoSumarioDiario As Integer,
                                                        ByVal IDSumarioDiario As Integer,
                                                        ByVal NomeFicheiro As String,
                                                        ByVal Descricao As String,
                                                        ByVal Documento As Byte(),
                                                        ByVal SumarioAulasConjuntas As String) As Integer

        ' When no row has the key (for example 0), the record stays new and Save inserts it;
        ' otherwise Save updates the loaded row. The key read after Save is the generated one for
        ' inserts.
        Dim Documentos As New DALIMAGENS.DocumentosSumariosDiario(IDDocumentoSumarioDiario)
        Documentos.Fk_SumarioDiario = IDSumarioDiario
        Documentos.NomeFicheiro = NomeFicheiro
        Documentos.Descricao = Descricao
        Documentos.Documento = Documento
        Documentos.SumarioAulasConjuntas = SumarioAulasConjuntas
        Documentos.Save()

        Return Documentos.Pk_DocumentoSumarioDiario

    End Function

    Public Shared Sub GravaDescricaoSumario(IDDocumentoSumarioDiario As Integer, Descricao As String)
        ' Only Descricao changes; the other columns keep the values loaded by key and are written
        ' back as they were.
        Dim Documento As New DALIMAGENS.DocumentosSumariosDiario(IDDocumentoSumarioDiario)
        Documento.Descricao = Descricao
        Documento.Save()

    End Sub

    Public Shared Function VerificaTemDocumentosSumarioDiario(ByVal IDSumario As Integer, SumarioAulasConjuntas As String) As Boolean

        Dim documentosSD As New DALIMAGENS.DocumentosSumariosDiario
        Dim contaSD As Integer = DALENSINOBASICO.DB.Select("COUNT(*)").From(DALENSINOBASICO.ProfessorSumarioDiario.Schema).Where(DALENSINOBASICO.ProfessorSumarioDiario.Columns.SumarioAulasConjuntas).IsEqualTo(SumarioAulasConjuntas).ExecuteScalar(Of Integer)()

        ' With at most one summary sharing the value, documents are looked up by the summary's own
        ' id. With two or more they are looked up by the shared value, so a document saved under
        ' any of those summaries counts; a count of 3 uses SumarioAulasConjuntas.
        If contaSD <= 1 Then
            documentosSD = New DALIMAGENS.DocumentosSumariosDiario(DALIMAGENS.DocumentosSumariosDiario.Columns.Fk_SumarioDiario, IDSumario)
        Else
            documentosSD = New DALIMAGENS.DocumentosSumariosDiario(DALIMAGENS.DocumentosSumariosDiario.Columns.SumarioAulasConjuntas, SumarioAulasConjuntas)
        End If

        ' A record that loaded a matching row is not new, so IsNew = False means at least one
        ' document was found.
        Return documentosSD.IsNew = False

    End Function

End Class
End Namespace
