' Reads and writes binary attachments through SubSonic: a student photo, documents attached to a
' sinistro, documents attached to a relação de necessidade, and a per-school report logo. Reads
' either run query-builder selects and copy the rows into DTOs, or load active-record objects and
' collections. Writes build an active-record object from a key, set its fields and call Save. The
' methods share no state, so they can be called in any order.
Imports InovarDal.DALIMAGENS
Imports SubSonic
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsSASE

Namespace SASE
Public Class ImagensService
    Function DaFotoAluno(ByVal IDAluno As Integer) As IDataReader
        ' The reader exposes the photo bytes as Content with an empty ContentType, so callers that
        ' read those two column names must work out the type themselves. The returned reader is
        ' open, and the caller has to close it.
        Return DB.Select(Imagem.Columns.ImagemX & " AS [Content], '' AS ContentType").From(Imagem.Schema).Where(Imagem.Columns.Fk_Aluno).IsEqualTo(IDAluno).ExecuteReader()
    End Function

    Public Sub ApagaDocumentoSinistro(ByVal IDDocumentoSinistro As Integer)
        DocumentosSaseSinistro.Delete(IDDocumentoSinistro)
    End Sub

    Public Function DaListaDocumentosSinistro(ByVal IDSinistro As Integer) As List(Of DTODocumentoSinistro)
        ' Rows are ordered by file name, so the list comes back sorted. A sinistro with no
        ' documents gives an empty list, not Nothing.
        Dim dsDocumentos As DataSet = DB.Select().From(DocumentosSaseSinistro.Schema).Where(DocumentosSaseSinistro.Columns.Fk_Sinistro).IsEqualTo(IDSinistro).OrderAsc(DocumentosSaseSinistro.Columns.NomeFicheiro).ExecuteDataSet
        Dim DocumentosSinistro As New List(Of DTODocumentoSinistro)
        For Each line As DataRow In dsDocumentos.Tables(0).Rows
            DocumentosSinistro.Add(New DTODocumentoSinistro(line("Pk_DocumentoSaseSinistro"), line("FK_Sinistro"), line("NomeFicheiro"), line("Descricao"), line("Documento")))
        Next
        Return DocumentosSinistro
    End Function

    Public Function GravaDocumentoSinistro(ByVal IDDocumentoSaseSinistro As Integer, ByVal IDSinistro As Integer, ByVal NomeFicheiro As String, ByVal Descricao As String, ByVal Documento() As Byte) As Integer
        ' Passing an existing key loads that record, so Save updates it. A key that matches no row
        ' leaves the object new, so Save inserts it. That is why the method returns the key read
        ' after Save rather than the argument.
        Dim dbDocumento As New DocumentosSaseSinistro(IDDocumentoSaseSinistro)
        dbDocumento.Fk_Sinistro = IDSinistro
        dbDocumento.NomeFicheiro = NomeFicheiro
        dbDocumento.Descricao = Descricao
        dbDocumento.Documento = Documento
        dbDocumento.Save()
        Return dbDocumento.Pk_DocumentoSaseSinistro
    End Function

    Public Function DaDadosDocumentoSinistro(ByVal IDDocumentoSaseSinistro As Integer) As DTODocumentoSinistro
        Dim dsDocumento As DataSet = DB.Select().From(DocumentosSaseSinistro.Schema).Where(DocumentosSaseSinistro.Columns.Pk_DocumentoSaseSinistro).IsEqualTo(IDDocumentoSaseSinistro).ExecuteDataSet
        Dim Documento As DTODocumentoSinistro = Nothing
        ' Filtering on the primary key gives at most one row. When no row matches, the loop never
        ' runs and Nothing is returned.
        For Each line As DataRow In dsDocumento.Tables(0).Rows
            Documento = New DTODocumentoSinistro(line("Pk_DocumentoSaseSinistro"), line("FK_Sinistro"), line("NomeFicheiro"), line("Descricao"), line("Documento"))
        Next
        Return Documento
    End Function

    Public Sub GravaDescricaoAnexoSinistro(ByVal IDDocumentoSaseSinistro As Integer, ByVal Descricao As String)
        ' Only Descricao is changed. The other columns keep the values loaded from the record, so
        ' the stored file is untouched.
        Dim dbDocumento As New DocumentosSaseSinistro(IDDocumentoSaseSinistro)
        dbDocumento.Descricao = Descricao
        dbDocumento.Save()
    End Sub

    Public Function VerifiaTemDocumentosSinistro(ByVal IDSinistro As Integer) As Boolean
        Dim dsDocumento As DataSet = DB.Select(DocumentosSaseSinistro.Columns.Pk_DocumentoSaseSinistro).From(DocumentosSaseSinistro.Schema).Where(DocumentosSaseSinistro.Columns.Fk_Sinistro).IsEqualTo(IDSinistro).ExecuteDataSet
        ' Only the key column is fetched, because the check needs to know whether a document
        ' exists, not its bytes. True means at least one document row points to this sinistro.
        If dsDocumento.Tables(0).Rows.Count = 0 Then
            Return False
        Else
            If dsDocumento.Tables(0).Rows(0)(0) Is DBNull.Value Then
                Return False
            Else
                Return True
            End If
        End If

    End Function

    Public Function DaDadosDocumentosRelacaoNecessidades(ByVal IDRelacaoNecessidade As Integer) As List(Of DTODocumentoRelacaoNecessidades)
        Dim coll As New List(Of DTODocumentoRelacaoNecessidades)
        Dim queryE As New DocumentosSaseRelacaoNecessidadeCollection()
        ' Load fills the collection with every document whose foreign key matches. No ordering is
        ' requested, so the order is whatever the database returns.
        Dim imagens As DocumentosSaseRelacaoNecessidadeCollection = queryE.Where(DocumentosSaseRelacaoNecessidade.Columns.Fk_RelacaoNecessidade, IDRelacaoNecessidade).Load()
        For Each _img As DocumentosSaseRelacaoNecessidade In imagens
            Dim d As New DTODocumentoRelacaoNecessidades(_img.Pk_DocumentoSaseRelacaoNecessidade, _img.Fk_RelacaoNecessidade, _img.NomeFicheiro, _img.Descricao, _img.Documento)
            coll.Add(d)
        Next
        Return coll
    End Function

    Public Function DaDadosDocumentoRelacaoNecessidades(ByVal IDDocumento As Integer) As DTODocumentoRelacaoNecessidades
        Dim coll As New List(Of DTODocumentoRelacaoNecessidades)
        ' The record is looked up by column and value. Unlike the sinistro lookup, a missing id
        ' does not return Nothing: the unloaded object's fields are still copied into a new DTO.
        Dim _img As DocumentosSaseRelacaoNecessidade = New DocumentosSaseRelacaoNecessidade(DocumentosSaseRelacaoNecessidade.Columns.Pk_DocumentoSaseRelacaoNecessidade, IDDocumento)
        Dim d As New DTODocumentoRelacaoNecessidades(_img.Pk_DocumentoSaseRelacaoNecessidade, _img.Fk_RelacaoNecessidade, _img.NomeFicheiro, _img.Descricao, _img.Documento)
        Return d
    End Function

    Public Sub ApagaDocumentoRelacaoNecessidades(ByVal IDDocumentoRelacaoNecessidade As Integer)
        DocumentosSaseRelacaoNecessidade.Delete(IDDocumentoRelacaoNecessidade)
    End Sub

    Public Sub ApagaDocumentosRelacaoNecessidades(ByVal IDRelacaoNecessidade As Integer)
        Dim coll As New List(Of DTODocumentoRelacaoNecessidades)
        Dim queryE As New DocumentosSaseRelacaoNecessidadeCollection()
        Dim imagens As DocumentosSaseRelacaoNecessidadeCollection = queryE.Where(DocumentosSaseRelacaoNecessidade.Columns.Fk_RelacaoNecessidade, IDRelacaoNecessidade).Load()
        ' Each document is deleted one by one through the single-delete method, which means one
        ' database call per row.
        For Each _img As DocumentosSaseRelacaoNecessidade In imagens
            ApagaDocumentoRelacaoNecessidades(_img.Pk_DocumentoSaseRelacaoNecessidade)
        Next
    End Sub

    Public Function GravaDocumentoRelacaoNecessidade(ByVal IDocumentoSaseRelacaoNecessidade As Integer, ByVal IDRelacaoNecessidade As Integer, ByVal NomeFicheiro As String, ByVal Descricao As String, ByVal Documento() As Byte) As Integer
        Dim dbDocumento As New DocumentosSaseRelacaoNecessidade(IDocumentoSaseRelacaoNecessidade)
        dbDocumento.Fk_RelacaoNecessidade = IDRelacaoNecessidade
        dbDocumento.NomeFicheiro = NomeFicheiro
        dbDocumento.Descricao = Descricao
        dbDocumento.Documento = Documento
        dbDocumento.Save()
        Return dbDocumento.Pk_DocumentoSaseRelacaoNecessidade
    End Function

    Public Function CarregaLogotipoCM(ByVal IdEscola As Integer) As Byte()
        ' The logo row is found by its school column rather than by its own key.
        Dim dbLogotipos As New LogotiposRelatoriosSase(LogotiposRelatoriosSase.Columns.Fk_Escola, IdEscola)
        Return dbLogotipos.LogoCamaraMunicipal
    End Function

    Public Function ApagaLogotipoCM(ByVal IdEscola As Integer) As Boolean
        Dim dbLogotipos As New LogotiposRelatoriosSase(LogotiposRelatoriosSase.Columns.Fk_Escola, IdEscola)
        ' IsNew is True when the school has no logo row, so nothing is saved and False tells the
        ' caller there was nothing to clear. Otherwise only the Câmara Municipal logo column is
        ' set to Nothing, and the row and its other columns stay in place.
        If Not dbLogotipos.IsNew Then
            dbLogotipos.LogoCamaraMunicipal = Nothing
            dbLogotipos.Save()
            Return True
        End If
        Return False
    End Function

End Class
End Namespace
