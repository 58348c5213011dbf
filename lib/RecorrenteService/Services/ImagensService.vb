Imports InovarDal.DALIMAGENS
Imports BriteRix.DALDTOs
Imports MilaLia.Core.Extensions.Data

Namespace Services
    ''' <summary>
    ''' The documents attached to the recurrent track's summaries (DocumentosSumariosRecorrente of the
    ''' images database).
    ''' </summary>
    Public Class ImagensService

        ''' <summary>
        ''' The summary's documents, by file name.
        ''' </summary>
        Public Function DaListaDocumentosSumario(ByVal IDSumario As Integer) As List(Of DTODocumentosSumario)
            ' Every column is read for each document, including the file bytes, in file name
            ' order.
            Dim ds As DataSet = DB.Select.From(DocumentosSumariosRecorrente.Schema) _
                .Where(DocumentosSumariosRecorrente.Fk_SumarioColumn).IsEqualTo(IDSumario) _
                .OrderAsc(DocumentosSumariosRecorrente.NomeFicheiroColumn.QualifiedName).ExecuteDataSet()

            Dim Sumarios As New List(Of DTODocumentosSumario)
            ' Each row is a document of the summary, even though the loop variable is called
            ' Sumario.
            For Each Sumario As DataRow In ds.Tables(0).Rows
                Sumarios.Add(DaDocumento(Sumario))
            Next

            Return Sumarios
        End Function

        ''' <summary>
        ''' The document with that key, or Nothing when there is none.
        ''' </summary>
        Public Function DaDadosDocumentoSumario(ByVal IDDocumentoSumario As Integer) As DTODocumentosSumario
            Dim ds As DataSet = DB.Select.From(DocumentosSumariosRecorrente.Schema) _
                .Where(DocumentosSumariosRecorrente.Pk_DocumentoSumarioRecorrenteColumn).IsEqualTo(IDDocumentoSumario).ExecuteDataSet()

            ' Returns Nothing rather than an empty object, so callers must check for it.
            If ds.Tables(0).Rows.Count = 0 Then Return Nothing
            Return DaDocumento(ds.Tables(0).Rows(0))
        End Function

        ''' <summary>
        ''' Saves the document (a new one when the key is 0 or unknown) and returns its key.
        ''' </summary>
        Public Function GravaDocumentoSumario(ByVal IDDocumentoSumario As Integer, ByVal IDSumario As Integer, ByVal NomeFicheiro As String, ByVal Descricao As String, ByVal Documento() As Byte) As Integer
            ' With a known key, the existing row is loaded and Save updates it; otherwise the
            ' object stays new and Save inserts a row. Every field is overwritten, so the caller
            ' must pass the file bytes even when changing only the description.
            Dim DocumentoSumario As New DocumentosSumariosRecorrente(IDDocumentoSumario)
            DocumentoSumario.Fk_Sumario = IDSumario
            DocumentoSumario.NomeFicheiro = NomeFicheiro
            DocumentoSumario.Descricao = Descricao
            DocumentoSumario.Documento = Documento
            DocumentoSumario.Save()
            ' For an insert, this is the key the database assigned during Save.
            Return DocumentoSumario.Pk_DocumentoSumarioRecorrente
        End Function

        Public Sub ApagaDocumentoSumario(ByVal IDDocumentoSumario As Integer)
            ' Deletes by key without first checking that the document exists.
            DocumentosSumariosRecorrente.Delete(IDDocumentoSumario)
        End Sub

        ''' <summary>
        ''' Missing values become 0, "" or Nothing for the bytes. Arguments go in the order key,
        ''' summary, file name, description, bytes.
        ''' </summary>
        Private Shared Function DaDocumento(ByVal Sumario As DataRow) As DTODocumentosSumario
            Return New DTODocumentosSumario(Sumario.Try(DocumentosSumariosRecorrente.Columns.Pk_DocumentoSumarioRecorrente, 0), Sumario.Try(DocumentosSumariosRecorrente.Columns.Fk_Sumario, 0),
                                            Sumario.Try(DocumentosSumariosRecorrente.Columns.NomeFicheiro, ""), Sumario.Try(DocumentosSumariosRecorrente.Columns.Descricao, ""),
                                            Sumario.Try(Of Byte())(DocumentosSumariosRecorrente.Columns.Documento, Nothing))
        End Function

    End Class
End Namespace
