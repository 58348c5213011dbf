' Stores summary attachments as DocumentosSumario rows that point through Fk_Ficheiro to files
' held by FileManagerService, while older rows still carry the bytes in Documento. Saving and
' deleting keep each row and its stored file in step. Reading a row without a file link copies its
' bytes into the file store, clears Documento and links the new file. A background routine does
' the same for a batch of unmigrated rows.
Imports InovarDal.DALIMAGENS
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports SubSonic

Namespace EnsinoBasico
Public Class SumariosAnexosService

  Public Shared Sub DeleteAnexosBySumarios(idsSumarios As List(Of Integer))
    ' Returns at once for a null list or one with no positive ID. Otherwise the files are deleted
    ' before the rows, because the rows are where the file IDs are read from.
    If idsSumarios Is Nothing OrElse Not idsSumarios.Any(Function(x) x > 0) Then
      Exit Sub
    End If
    Dim idsFiles As List(Of Integer) = DB.Select($"Distinct {DocumentosSumario.Columns.Fk_Ficheiro}").From(DocumentosSumario.Schema).Where(DocumentosSumario.Columns.Fk_Sumario).In(idsSumarios).ExecuteDataSet().Tables(0).ColumnAsList()
    If Not idsFiles.Any Then
      Exit Sub
    End If
    FileManagerService.DeleteFiles(idsFiles)
    DB.Delete().From(DocumentosSumario.Schema).Where(DocumentosSumario.Columns.Fk_Sumario).In(idsSumarios).Execute()
  End Sub
  Public Shared Sub UpdateDescricaoAnexo(idAnexo As Integer, descricao As String)
    DB.Update(Of DocumentosSumario)() _
     .Set(DocumentosSumario.Columns.Descricao).EqualTo(descricao) _
     .Where(DocumentosSumario.Columns.Pk_DocumentoSumario).IsEqualTo(idAnexo) _
     .Execute()
  End Sub
  Public Shared Sub DeleteAnexo(idAnexo As Integer)
    Dim idFile As Integer
    idFile = GetIdFicheiro(idAnexo)
    If idFile > 0 Then
      FileManagerService.DeleteFile(idFile)
    End If
    ActiveRecord(Of DocumentosSumario).Delete(idAnexo)
  End Sub

  Public Shared Function SaveAnexo(IDDocumentoSumario As Integer, IDSumario As Integer, NomeFicheiro As String, Descricao As String, Documento() As Byte, SumarioAulasConjuntas As String) As Integer
    Dim idFile As Integer
    ' The old file ID is read before the row is overwritten. That file is removed only after Save
    ' and only when it differs from the new one, so it is dropped once the row refers to the new
    ' file.
    Dim idFileAnterior As Integer = GetIdFicheiro(IDDocumentoSumario)
    idFile = FileManagerService.SaveFile(NomeFicheiro, Documento)

    Dim dsumDC As New DocumentosSumario(IDDocumentoSumario)
    With dsumDC
      .Fk_Sumario = IDSumario
      .NomeFicheiro = NomeFicheiro
      .Descricao = Descricao
      .SumarioAulasConjuntas = SumarioAulasConjuntas
      .Fk_Ficheiro = idFile
      ' The bytes now live in the file store, so the legacy column is cleared.
      .Documento = Nothing
      .Save()
      If idFileAnterior > 0 AndAlso idFileAnterior <> idFile Then
        FileManagerService.DeleteFile(idFileAnterior)
      End If
      Return .Pk_DocumentoSumario
    End With
  End Function

  Public Shared Function GetAnexo(idAnexo As Integer) As Byte()
    Dim idFile As Integer
    idFile = GetIdFicheiro(idAnexo)
    If idFile > 0 Then
      Return FileManagerService.GetFile(idFile)
    End If

    ' A row without a file link is served from its legacy Documento bytes and migrated on the way.
    Return GetAnexoFromOldTableAndMigrateToNew(idAnexo)
  End Function
  Private Shared Function GetIdFicheiro(idAnexo As Integer) As Integer
    Return DB.Select(DocumentosSumario.Columns.Fk_Ficheiro).From(DocumentosSumario.Schema).Where(DocumentosSumario.Columns.Pk_DocumentoSumario).IsEqualTo(idAnexo).ExecuteScalar(Of Integer)
  End Function

  Private Shared Function GetAnexoFromOldTableAndMigrateToNew(idAnexo As Integer) As Byte()
    Dim dcAnexo As New DocumentosSumario(idAnexo)
    ' IsNew means no row was loaded for this ID, so there is nothing to return.
    If dcAnexo.IsNew Then Return Nothing

    Dim ficheiro As Byte() = dcAnexo.Documento
    Dim idFile As Integer
    idFile = FileManagerService.SaveFile(dcAnexo.NomeFicheiro, dcAnexo.Documento)

    dcAnexo.Fk_Ficheiro = idFile
    dcAnexo.Documento = Nothing
    dcAnexo.Save()

    Return ficheiro
  End Function

  Public Shared Function GetAnexos(idSumario As Int32, keyAulasConj As String) As List(Of Anexo)
    Dim qry = DB.Select($"{DocumentosSumario.Columns.Pk_DocumentoSumario} IdAnexo", $"{DocumentosSumario.Columns.NomeFicheiro} Nome", $"{DocumentosSumario.Columns.Descricao}").
      From(DocumentosSumario.Schema)

    ' A non-blank joint-lesson key takes precedence, and idSumario is then ignored.
    If Not String.IsNullOrWhiteSpace(keyAulasConj) Then
      'Aulas conjuntas
      qry.Where(DocumentosSumario.Columns.SumarioAulasConjuntas).IsEqualTo(keyAulasConj)
    Else
      qry.Where(DocumentosSumario.Columns.Fk_Sumario).IsEqualTo(idSumario)
    End If

    Return qry.
      OrderAsc(DocumentosSumario.Columns.NomeFicheiro).
      ExecuteTypedList(Of Anexo)()
  End Function

  Public Shared Sub MigrateToNewStructureAsync()
    Dim t As Task
    ' Starts the migration on a task and returns without waiting for it.
    t = New Task(Sub() MigrateToNewStructure())
    t.Start()
  End Sub
  Private Shared Sub MigrateToNewStructure()
    ' Each run migrates at most 500 rows still lacking Fk_Ficheiro, oldest CreatedOn first. Rows
    ' left over need another call or a later GetAnexo.
    Dim loteSize = 500
    Dim idsAnexos = DB.Select($"Top {loteSize} {DocumentosSumario.Columns.Pk_DocumentoSumario}").From(DocumentosSumario.Schema).Where(DocumentosSumario.Columns.Fk_Ficheiro).IsNull.OrderAsc(DocumentosSumario.Columns.CreatedOn).ExecuteDataSet().Tables(0).ColumnAsList()

    For Each anexo In idsAnexos
      GetAnexoFromOldTableAndMigrateToNew(anexo)
    Next
  End Sub

End Class
End Namespace
