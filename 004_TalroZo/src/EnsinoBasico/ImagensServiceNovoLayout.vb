' Stores and reads attachment files in the images database through DALIMAGENS entities and query
' builders. It saves, lists and batch-deletes attachments linked to a FichaApoio, checks whether a
' sumário has documents, and copies a footer logo into a chosen column of a logo table for
' financed classes. It also finds, saves and soft-deletes DocumentosEstatutoAluno records.
' GetAnexoEstatutoAluno returns an IdAnexo, and GetFicheiroAnexoEstatutoAluno and
' DeleteAnexoEstatutoAluno take that same value as their key.
Imports InovarDal
Imports MilaLia.Core.DataSolver
Imports MilaLia.Core.SQL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.GLOBAL_
Imports InovarDal.DALIMAGENS

Namespace EnsinoBasico
Public Class ImagensServiceNovoLayout

    ''' <summary>
    ''' Because the Obsolete attribute has error set to True, any code that calls this method fails
    ''' to compile, and the body only forwards its arguments to SumariosAnexosService.SaveAnexo.
    ''' </summary>
    <Obsolete("Usar EnsinoBasico.SumariosAnexosService.SaveAnexo", True)>
    Public Function GravaDocumentoSumario(ByVal IDDocumentoSumario As Integer, IDSumario As Integer, NomeFicheiro As String, Descricao As String, Documento() As Byte, Optional SumarioAulasConjuntas As String = "") As Integer
        Return SumariosAnexosService.SaveAnexo(IDDocumentoSumario, IDSumario, NomeFicheiro, Descricao, Documento, SumarioAulasConjuntas)
    End Function

    Public Function GravaDocumentoAnexoFichaApoio(ByVal dto As DALDTOs.DTOAnexosFichaApoio) As Integer
        ' The entity is loaded by the DTO's key and then Save writes it. The key is read back
        ' after Save so the caller receives the key of the row that was written.
        Dim doc As New DALIMAGENS.AnexosFichaApoio(dto.PK_AnexoFichaApoio)

        doc.Fk_FichaApoio = dto.FK_FichaApoio
        doc.NomeFicheiro = dto.NomeFicheiro
        doc.Data = dto.DataUpLoad
        doc.Ficheiro = dto.Documento

        doc.Save()
        Return doc.Pk_AnexosFichaApoio

    End Function

    Public Function GetListAnexosFichaApoio(ByVal IDFichaApoio As Integer) As List(Of DALDTOs.DTOAnexosFichaApoio)
        Dim lista As New List(Of DALDTOs.DTOAnexosFichaApoio)
        ' Every column is selected, including the file bytes, so each DTO carries the full file
        ' content.
        Dim mycol As DALIMAGENS.AnexosFichaApoioCollection = DB.Select() _
                                                                .From(DALIMAGENS.AnexosFichaApoio.Schema) _
                                                                .Where(DALIMAGENS.AnexosFichaApoio.Columns.Fk_FichaApoio).IsEqualTo(IDFichaApoio).ExecuteAsCollection(Of DALIMAGENS.AnexosFichaApoioCollection)()

        For Each f As DALIMAGENS.AnexosFichaApoio In mycol
            lista.Add(New DALDTOs.DTOAnexosFichaApoio(f.Pk_AnexosFichaApoio, f.Fk_FichaApoio, f.NomeFicheiro, f.Ficheiro, f.Data))
        Next

        Return lista
    End Function

    Public Sub RemoveAnexosFichaApoio(ByVal l As List(Of DALDTOs.DTOAnexosFichaApoio))
        ' Zero keys are skipped, so a list holding only unsaved entries causes no database call.
        If l.HasItems(Function(x) x.PK_AnexoFichaApoio <> 0) Then
            Dim svcUtils As New UtilService()

            ' Distinct removes repeated keys before batching, so no id is sent to the database
            ' twice.
            Dim lst As List(Of Integer) = (From f In l
                                           Where f.PK_AnexoFichaApoio <> 0
                                           Select f.PK_AnexoFichaApoio).Distinct.ToList()

            ' The ids are grouped by GetSplittedList with a size of 2000, and one DELETE ... IN
            ' statement runs per group, which keeps the length of each statement's value list
            ' bounded.
            For Each gpLst As List(Of Integer) In svcUtils.GetSplittedList(lst, 2000)
                DB.Delete.From(DALIMAGENS.AnexosFichaApoio.Schema).Where(DALIMAGENS.AnexosFichaApoio.Columns.Pk_AnexosFichaApoio).In(gpLst).Execute()
            Next

        End If
    End Sub


#Region "DocDocumentosSumario"

    Public Function VerificaTemDocumentosSumario(ByVal IDSumario As Integer, SumarioAulasConjuntas As String) As Boolean
        Dim docSumario As New DALIMAGENS.DocumentosSumario

        ' When SumarioAulasConjuntas is empty the lookup uses Fk_Sumario; otherwise it uses only
        ' the joint-lessons value and ignores IDSumario.
        If SumarioAulasConjuntas = "" Then
            docSumario = New DALIMAGENS.DocumentosSumario(DALIMAGENS.DocumentosSumario.Columns.Fk_Sumario, IDSumario)
        Else
            docSumario = New DALIMAGENS.DocumentosSumario(DALIMAGENS.DocumentosSumario.Columns.SumarioAulasConjuntas, SumarioAulasConjuntas)
        End If



        ' IsNew stays true when no row matched, so True means at least one document was found.
        Return Not docSumario.IsNew

    End Function
#End Region
    ''' <summary>
    ''' Verifica se a turma é financiada, se existiam configurações de visualização de logotipos do Portugal 2020
    ''' </summary>
    Public Shared Function CheckLogotiposTurmaFinanciadaPOPH(DTLogos As DataTable, IDTurma As Integer, IDEscola As Integer) As DataTable
        ' The copy keeps the caller's table untouched, and every early return hands back the
        ' original table.
        Dim DTLogosFinanciada As DataTable = DTLogos.Copy()

        Dim svc As New TurmaServiceNovoLayout
        ' Checks are applied in order: class not financed, no setting stored for the school,
        ' setting off, or empty table. Each of these returns the input unchanged.
        If Not svc.CheckTurmaFinanciadaPOPH(IDTurma) Then
            Return DTLogos
        End If

        Dim LogotiposRelatoriosEnsinoBasico As New DALIMAGENS.LogotiposRelatoriosEnsinoBasico(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Columns.Fk_Escola, IDEscola)


        If Not LogotiposRelatoriosEnsinoBasico.LogotipoFundoSocialEuropeuNaImpressaoHasValue Then
            Return DTLogos
        End If

        If Not LogotiposRelatoriosEnsinoBasico.LogotipoFundoSocialEuropeuNaImpressao Then
            Return DTLogos
        End If

        If DTLogosFinanciada.Rows.Count = 0 Then
            Return DTLogos
        End If

        ' The first row's Rodape value is copied into Esquerda, Centro or Direita. For example, a
        ' position of "C" puts the footer logo in Centro. Any other position leaves the copy as it
        ' was, but the copy is still returned.
        Select Case LogotiposRelatoriosEnsinoBasico.LogotipoFundoSocialEuropeuPosicao
            Case "E"
                DTLogosFinanciada.Rows(0)("Esquerda") = DTLogosFinanciada.Rows(0)("Rodape")
            Case "C"
                DTLogosFinanciada.Rows(0)("Centro") = DTLogosFinanciada.Rows(0)("Rodape")
            Case "D"
                DTLogosFinanciada.Rows(0)("Direita") = DTLogosFinanciada.Rows(0)("Rodape")
        End Select

        ' AcceptChanges marks the edited row as unchanged, so the returned table carries no
        ' pending edits.
        DTLogosFinanciada.AcceptChanges()

        Return DTLogosFinanciada
    End Function

#Region "DocumentosEstatutoAluno"
    Public Function GetAnexoEstatutoAluno(ByVal Aplicacao As AppItem, ByVal FKMedidaRecuperacao As Integer, FKProvaRecuperacao As Integer) As DALDTOs.Anexo
        Dim retval As New DALDTOs.Anexo
        retval.Nome = ""
        ' When both keys are zero, no query runs and the result has an empty Nome.
        If FKMedidaRecuperacao = 0 AndAlso FKProvaRecuperacao = 0 Then Return retval
        Dim sql As String
        ' The query is always limited to the given application and to rows whose DeletedOn is
        ' null. Each nonzero key adds one more AND condition, while all three parameters are
        ' passed every time.
        sql = "SELECT " & DALIMAGENS.DocumentosEstatutoAluno.Pk_DocumentosEstatutoAlunoColumn.QualifiedName & ", " & DALIMAGENS.DocumentosEstatutoAluno.NomeFicheiroColumn.QualifiedName & ", " & DALIMAGENS.DocumentosEstatutoAluno.DescricaoColumn.QualifiedName & " "
        sql += "FROM " & DALIMAGENS.Tables.DocumentosEstatutoAluno & " "
        sql += "WHERE (" & DALIMAGENS.DocumentosEstatutoAluno.AplicacaoOrigemColumn.QualifiedName & " = @Aplicacao) "
        If FKMedidaRecuperacao <> 0 Then
            sql += "AND (" & DALIMAGENS.DocumentosEstatutoAluno.Fk_EstatutoAlunoMedidaCorretivaColumn.QualifiedName & " = @FKMedidaRecuperacao) "
        End If
        If FKProvaRecuperacao <> 0 Then
            sql += "AND (" & DALIMAGENS.DocumentosEstatutoAluno.Fk_EstatutoAlunoProvaRecuperacaoColumn.QualifiedName & " = @FKProvaRecuperacao) "
        End If
        sql += "AND (" & DALIMAGENS.DocumentosEstatutoAluno.DeletedOnColumn.QualifiedName & " IS NULL) "

        Dim tbl As DataTable = Q(BdItem.Imagens, sql, Parameter("Aplicacao", CInt(Aplicacao)), Parameter("FKMedidaRecuperacao", FKMedidaRecuperacao), Parameter("FKProvaRecuperacao", FKProvaRecuperacao))
        If tbl.Rows.Count > 0 Then
            ' Only the first returned row is read, and DataRows.Try supplies 0 or "" when a column
            ' is missing.
            retval.IdAnexo = DataRows.Try(tbl.Rows(0), "Pk_DocumentosEstatutoAluno", 0)
            retval.Nome = DataRows.Try(tbl.Rows(0), "NomeFicheiro", "")
            retval.Descricao = DataRows.Try(tbl.Rows(0), "Descricao", "")
        End If

        Return retval
    End Function
    Public Function GetFicheiroAnexoEstatutoAluno(ByVal PKAnexo As Integer) As Byte()
        Dim anexo As New DALIMAGENS.DocumentosEstatutoAluno(PKAnexo)
        ' Returns Nothing when no row has that key.
        If anexo.IsNew Then Return Nothing
        Return anexo.Documento
    End Function
    Public Sub SaveAnexoEstatutoAluno(ByVal Aplicacao As AppItem, ByVal FKMedidaRecuperacao As Integer, FKProvaRecuperacao As Integer, ByVal PKFicheiro As Integer, ByVal NomeFicheiro As String, ByVal Descricao As String, ByVal Ficheiro As Byte(), UtilizadorLOG As String)
        ' The row with PKFicheiro is loaded and every field is overwritten, including both foreign
        ' keys, even when one of them is zero.
        Dim doc As New DALIMAGENS.DocumentosEstatutoAluno(PKFicheiro)
        doc.AplicacaoOrigem = Aplicacao
        doc.Fk_EstatutoAlunoMedidaCorretiva = FKMedidaRecuperacao
        doc.Fk_EstatutoAlunoProvaRecuperacao = FKProvaRecuperacao
        doc.NomeFicheiro = NomeFicheiro
        doc.Descricao = Descricao
        doc.Documento = Ficheiro
        ' Save receives UtilizadorLOG, so the user is passed along with the write.
        doc.Save(UtilizadorLOG)
    End Sub
    Public Sub DeleteAnexoEstatutoAluno(ByVal PKFicheiro As Integer, UtilizadorLOG As String)
        Dim doc As New DALIMAGENS.DocumentosEstatutoAluno(PKFicheiro)
        ' An unknown key ends the method silently.
        If doc.IsNew Then Exit Sub
        ' This is a soft delete: the file bytes are cleared and DeletedOn and DeletedBy are set,
        ' so GetAnexoEstatutoAluno's DeletedOn IS NULL filter no longer returns the row.
        doc.Documento = Nothing
        doc.DeletedOn = Date.Now
        doc.DeletedBy = UtilizadorLOG

        doc.Save(UtilizadorLOG)
    End Sub
#End Region
End Class
End Namespace
