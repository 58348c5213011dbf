' Reads and writes the class documents table through the generated data-access layer, and every
' read is filtered by both class and origin application. GetDocumentos lists a class's documents
' in ascending date order without their contents. A caller then passes a key from that list to
' GetDocumentoFicheiro to fetch one file's bytes. SaveDocumento loads a record by key, overwrites
' its fields, saves it and returns its key. DeleteDocumento removes a record by key alone.
Imports InovarDal.DALIMAGENS
Imports MilaLia.Core.Extensions.Enums
Namespace GLOBAL_

    Public Class DocumentosTurmaService


        ''' <summary>
        ''' Obtem uma lista dos documentos associados a turma
        ''' </summary>
        Public Function GetDocumentos(ByVal idTurma As Integer, ByVal aplicacaoOrigem As MilaLia.Core.Shared.AppItem) As List(Of DALDTOs.DTODocumentoTurma)

            ' The list is named dt, and rows are appended in the query's ascending date order.
            Dim dt As New List(Of DALDTOs.DTODocumentoTurma)

            Dim ds As DataSet = GalmelioDal.DALIMAGENS.DB.Select(
            DocumentosTurma.Columns.Pk_DocumentosTurma, _
            DocumentosTurma.Columns.DataDocumento, _
            DocumentosTurma.Columns.Entidade, _
            DocumentosTurma.Columns.Assunto, _
            DocumentosTurma.Columns.NomeFicheiro, _
            DocumentosTurma.Columns.Publicar, _
            DocumentosTurma.Columns.PublicarAte) _
            .From(DocumentosTurma.Schema) _
            .Where(DocumentosTurma.Columns.Fk_Turma).IsEqualTo(idTurma) _
            .And(DocumentosTurma.Columns.AplicacaoOrigem).IsEqualTo(aplicacaoOrigem) _
            .OrderAsc(DocumentosTurma.Columns.DataDocumento).ExecuteDataSet

            For Each row As DataRow In ds.Tables(0).Rows
                Dim data As Date = MilaLia.Core.Extensions.Data.DataRows.Try(row, "DataDocumento", Date.MinValue)
                Dim publicarAte As Date? = Nothing
                ' The default year of 1900 works as a sentinel: only years after 1900 are kept, so
                ' a value stored in 1900 itself also becomes Nothing.
                Dim pa As Date = MilaLia.Core.Extensions.Data.DataRows.Try(row, "PublicarAte", New Date(1900, 1, 1))
                If pa.Year > 1900 Then publicarAte = pa

                dt.Add(New DALDTOs.DTODocumentoTurma(MilaLia.Core.Extensions.Data.DataRows.Try(row, "PK_DocumentosTurma", 0),
                  idTurma, aplicacaoOrigem, data,
                  MilaLia.Core.Extensions.Data.DataRows.Try(row, "Entidade"),
                  MilaLia.Core.Extensions.Data.DataRows.Try(row, "Assunto"),
                  MilaLia.Core.Extensions.Data.DataRows.Try(row, "NomeFicheiro"),
                  New Byte() {},
                  MilaLia.Core.Extensions.Data.DataRows.Try(row, "Publicar", False),
                  publicarAte))
            Next

            Return dt

        End Function

        ''' <summary>
        ''' Obtem blob do documento selecionado
        ''' </summary>

        Public Function GetDocumentoFicheiro(ByVal id As Integer, ByVal idTurma As Integer, app As MilaLia.Core.Shared.AppItem) As Byte()
            ' All three filters must match, so a key that belongs to another class or application
            ' selects no row.
            Dim selectQuery As SubSonic.SqlQuery = GalmelioDal.DALIMAGENS.DB.Select(DocumentosTurma.Columns.Documento) _
            .From(DocumentosTurma.Schema) _
            .Where(DocumentosTurma.Columns.Pk_DocumentosTurma).IsEqualTo(id) _
            .And(DocumentosTurma.Columns.Fk_Turma).IsEqualTo(idTurma) _
            .And(DocumentosTurma.Columns.AplicacaoOrigem).IsEqualTo(app)

            Return selectQuery.ExecuteScalar(Of Byte())()
        End Function

        ''' <summary>
        ''' apaga um documento
        ''' </summary>
        Public Sub DeleteDocumento(ByVal IDDocumento As Integer)
            ' Deletes by key only, without the class and application checks that the read methods
            ' apply.
            DocumentosTurma.Delete(IDDocumento)

        End Sub

        Public Function SaveDocumento(ByVal IDDocumento As Integer, _
        ByVal idTurma As Integer, _
        ByVal aplicacao As MilaLia.Core.Shared.AppItem, _
        ByVal Data As Date, _
        ByVal Entidade As String, _
        ByVal Assunto As String, _
        ByVal NomeFicheiro As String, _
        ByVal Documento As Byte(), _
        ByVal publicar As Boolean, _
        ByVal publicarAte As Date?) As Integer

            ' The record is loaded by IDDocumento and then every field below is reassigned, so the
            ' saved row reflects only these arguments, except for Documento.
            Dim dtDoc As DocumentosTurma = New DocumentosTurma(IDDocumento)
            dtDoc.Pk_DocumentosTurma = IDDocumento
            dtDoc.Fk_Turma = idTurma
            dtDoc.AplicacaoOrigem = aplicacao
            dtDoc.DataDocumento = Data
            dtDoc.Entidade = Entidade
            dtDoc.Assunto = Assunto
            dtDoc.NomeFicheiro = NomeFicheiro
            dtDoc.Publicar = publicar
            If publicarAte.HasValue Then
                dtDoc.PublicarAte = publicarAte.Value
            End If
            ' This flag is set whether or not a date was given, marking if PublicarAte applies;
            ' when it is Nothing, the loaded date is left unchanged.
            dtDoc.PublicarAteHasValue = publicarAte.HasValue
            ' A Nothing Documento keeps the bytes already on the loaded record, so the other
            ' fields can be edited without resending the file.
            If Not Documento Is Nothing Then
                dtDoc.Documento = Documento
            End If
            dtDoc.Save()

            ' The key is read after Save, so the caller gets the value the record holds once it is
            ' saved.
            Return dtDoc.Pk_DocumentosTurma
        End Function
    End Class
End Namespace
