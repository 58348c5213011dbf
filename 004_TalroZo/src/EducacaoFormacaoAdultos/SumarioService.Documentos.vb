Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data

Namespace EducacaoFormacaoAdultos
    Partial Public Class SumarioService

        ''' <summary>
        ''' The files attached to the EFA summaries: no DAL record holds them, so a table
        ''' EFA_DocumentoSumario of the images database (where DALIMAGENS keeps the other summaries'
        ''' documents, with their columns), created when missing (as ResticoesDisciplinasBlocosService
        ''' creates its table).
        ''' </summary>
        Private Const TabelaDocumentos As String = "EFA_DocumentoSumario"
        Private Shared TabelaDocumentosCriada As Boolean

        Private Shared Sub CriaTabelaDocumentos()
            If TabelaDocumentosCriada Then Return
            SQL.X(BdItem.Imagens,
                  "IF OBJECT_ID(N'dbo." & TabelaDocumentos & "', N'U') IS NULL " &
                  "CREATE TABLE dbo." & TabelaDocumentos & " (PK_DocumentoSumario INT IDENTITY(1,1) NOT NULL PRIMARY KEY, FK_Sumario INT NOT NULL, " &
                  "NomeFicheiro NVARCHAR(255) NULL, Descricao NVARCHAR(MAX) NULL, Documento VARBINARY(MAX) NULL, CreatedOn DATETIME NULL)",
                  SQL.EmptyParam)
            TabelaDocumentosCriada = True
        End Sub

        ''' <summary>The summary's files (without their content), by name.</summary>
        Public Function PreencheDocumentosSumario(idSumario As Integer) As List(Of DALDTOs.DTODocumentosAnexoSumario)
            CriaTabelaDocumentos()
            Return SQL.Q(BdItem.Imagens, "SELECT PK_DocumentoSumario, FK_Sumario, NomeFicheiro, Descricao FROM " & TabelaDocumentos & " WHERE FK_Sumario = @sumario ORDER BY NomeFicheiro",
                         SQL.Parameter("sumario", idSumario)).Rows.Cast(Of DataRow)() _
                      .Select(Function(r) New DALDTOs.DTODocumentosAnexoSumario(r.Try("PK_DocumentoSumario", 0), r.Try("FK_Sumario", 0), r.Try("NomeFicheiro", ""), r.Try("Descricao", ""))).ToList()
        End Function

        ''' <summary>One file with its content; Nothing when there is none.</summary>
        Public Function DaDadosDocumentoSumario(idDocumento As Integer) As DALDTOs.DTODocumentosAnexoSumario
            CriaTabelaDocumentos()
            Dim dt As DataTable = SQL.Q(BdItem.Imagens, "SELECT * FROM " & TabelaDocumentos & " WHERE PK_DocumentoSumario = @id", SQL.Parameter("id", idDocumento))
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r As DataRow = dt.Rows(0)
            Return New DALDTOs.DTODocumentosAnexoSumario(r.Try("PK_DocumentoSumario", 0), r.Try("FK_Sumario", 0), r.Try("NomeFicheiro", ""), r.Try("Descricao", ""),
                                                         If(TypeOf r("Documento") Is Byte(), CType(r("Documento"), Byte()), Nothing))
        End Function

        ''' <summary>
        ''' Stores a file of the summary (a new one when its id is 0, else that one with the new
        ''' name, description and content); gives its id, 0 when the id names none.
        ''' </summary>
        Public Function GuardaDocumentoSumario(idDocumento As Integer, idSumario As Integer, nomeFicheiro As String, descricao As String, conteudo As Byte()) As Integer
            CriaTabelaDocumentos()
            Dim ps As New List(Of System.Data.SqlClient.SqlParameter) From {
                SQL.Parameter("sumario", idSumario), SQL.Parameter("nome", If(CObj(nomeFicheiro), DBNull.Value)), SQL.Parameter("descricao", If(CObj(descricao), DBNull.Value)),
                New System.Data.SqlClient.SqlParameter("documento", SqlDbType.VarBinary, -1) With {.Value = If(CObj(conteudo), DBNull.Value)}, SQL.Parameter("id", idDocumento)}
            If idDocumento = 0 Then
                Return SQL.S(Of Integer)(BdItem.Imagens, "INSERT INTO " & TabelaDocumentos & " (FK_Sumario, NomeFicheiro, Descricao, Documento, CreatedOn) VALUES (@sumario, @nome, @descricao, @documento, GETDATE()); SELECT CAST(SCOPE_IDENTITY() AS INT)", ps.ToArray())
            End If
            Dim n As Integer = SQL.X(BdItem.Imagens, "UPDATE " & TabelaDocumentos & " SET FK_Sumario = @sumario, NomeFicheiro = @nome, Descricao = @descricao, Documento = ISNULL(@documento, Documento) WHERE PK_DocumentoSumario = @id", ps.ToArray())
            Return If(n = 0, 0, idDocumento)
        End Function

        Public Sub ApagaDocumentoSumario(idDocumento As Integer)
            CriaTabelaDocumentos()
            SQL.X(BdItem.Imagens, "DELETE FROM " & TabelaDocumentos & " WHERE PK_DocumentoSumario = @id", SQL.Parameter("id", idDocumento))
        End Sub

        ''' <summary>Of the summaries given, those with files attached.</summary>
        Public Shared Function DaListaSumariosComAnexos(idsSumarios As List(Of Integer)) As HashSet(Of Integer)
            Dim res As New HashSet(Of Integer)
            If idsSumarios Is Nothing OrElse Not idsSumarios.Any() Then Return res
            CriaTabelaDocumentos()
            For Each id In idsSumarios.Distinct()
                If SQL.S(Of Integer)(BdItem.Imagens, "SELECT COUNT(*) FROM " & TabelaDocumentos & " WHERE FK_Sumario = @id", SQL.Parameter("id", id)) > 0 Then res.Add(id)
            Next
            Return res
        End Function

    End Class
End Namespace
