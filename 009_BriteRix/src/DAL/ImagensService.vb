' Stores and reads binary content (student photos, notification attachments, summary documents,
' report logos and minutes files) through the DALIMAGENS data layer. Writes load an active-record
' object from a key, or from a column and value pair, then set fields and call Save. Reads use the
' query builder and return either an open IDataReader or a DataSet mapped into DTOs. Each reader
' method aliases its blob column as [Content] with an empty ContentType, so callers can read any
' of them the same way. Callers must close these readers. The logo methods turn stored bytes into
' images or into resized bytes, and the minutes methods use the AtaDT flag to pick between two
' tables that have the same shape but different key columns.
Imports BriteRix.DALIMAGENS
Imports BriteRix.DALDTOs
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports System.Drawing
Imports System.Drawing.Imaging

Namespace DAL
Public Class ImagensService

    ''' <summary>
    ''' Shared converter that DaLogotiposRelatorios uses to turn stored logo bytes into Image
    ''' objects.
    ''' </summary>
    Dim ServicoUtil As New UtilService

#Region "Fotografias Alunos"

    ''' <summary>
    ''' Loads the record for IDImagem, assigns the student and photo bytes, then saves. Pk_Imagem is
    ''' read after Save, so the caller gets the key of the row that was actually written. Passing
    ''' the result of GetPKFotoAluno makes this overwrite the student's existing photo row.
    ''' </summary>
    Public Function GravaFotoAluno(ByVal IDImagem As Integer, ByVal IDAluno As Integer, ByVal Foto() As Byte) As Integer
        Dim DB As New DALIMAGENS.Imagem(IDImagem)
        DB.Fk_Aluno = IDAluno
        DB.ImagemX = Foto
        DB.Save()
        Return DB.Pk_Imagem
    End Function

    Public Function DaFotoAluno(ByVal IDAluno As Integer) As IDataReader
        Dim DR As IDataReader

        ' Returns every row whose Fk_Aluno matches, not only the first. If the student has no
        ' photo, the reader is empty and the method does not return Nothing. The reader stays open
        ' for the caller.
        DR = DALIMAGENS.DB.Select(DALIMAGENS.Imagem.Columns.ImagemX & " AS [Content], '' AS ContentType").From(DALIMAGENS.Imagem.Schema).Where(DALIMAGENS.Imagem.Columns.Fk_Aluno).IsEqualTo(IDAluno).ExecuteReader
        Return DR
    End Function

    Public Function GetPKFotoAluno(ByVal IDAluno As Integer) As Integer
        ' Loads the record through a column and value lookup on Fk_Aluno rather than through the
        ' primary key. Its Pk_Imagem is then the key that GravaFotoAluno expects for updating that
        ' same photo.
        Dim Foto As New DALIMAGENS.Imagem(DALIMAGENS.Imagem.Columns.Fk_Aluno, IDAluno)
        Return Foto.Pk_Imagem
    End Function

#End Region


#Region "Documreos notificacoes"

    Public Sub GravaDocumentosNotificacoes(ByVal fkNotificacao As Integer, ByVal nomeFicheiro As String, ByVal doc As Byte())
        ' Built from key 0 rather than a caller-supplied key, so this method cannot target an
        ' existing attachment. Nothing is returned to the caller.
        Dim sp As New DALIMAGENS.AnexosNotificacoesProfessore(0)
        sp.Fk_NotificacaoProfessor = fkNotificacao
        sp.NomeAnexo = nomeFicheiro
        sp.FicheiroAnexo = doc
        sp.Save()
    End Sub

    Public Function DaListaDocumentosNotificacoes(ByVal fkNotificacao As Integer) As DALIMAGENS.AnexosNotificacoesProfessoreCollection
        Dim ColDocs As New DALIMAGENS.AnexosNotificacoesProfessoreCollection
        ' Filters the collection on the notification key before Load runs, so only that
        ' notification's attachments are fetched.
        Return ColDocs.Where(DALIMAGENS.AnexosNotificacoesProfessore.Columns.Fk_NotificacaoProfessor, fkNotificacao).Load()
    End Function

#End Region

#Region "Documentos de Sumarios"

    Public Function DaListaDocumentosSumario(ByVal IDSumario As Integer) As List(Of DTODocumentosSumario)
        Dim ds As DataSet
        Dim Sumarios As List(Of DTODocumentosSumario)
        Dim Sumario As DataRow

        ' Selects every column, including Documento, so each DTO in the list carries the full file
        ' bytes. Rows come back sorted by file name in ascending order.
        ds = DALIMAGENS.DB.Select.From(DALIMAGENS.DocumentosSumariosProfissional.Schema).Where(DALIMAGENS.DocumentosSumariosProfissional.Columns.Fk_Sumario).IsEqualTo(IDSumario).OrderAsc(DALIMAGENS.DocumentosSumariosProfissional.Columns.NomeFicheiro).ExecuteDataSet

        Sumarios = New List(Of DTODocumentosSumario)

        ' Maps each row by column name. When no documents match, the result is an empty list
        ' rather than Nothing.
        For Each Sumario In ds.Tables(0).Rows
            Sumarios.Add(New DTODocumentosSumario(Sumario("Pk_DocumentoSumarioProfissional"), Sumario("FK_Sumario"), Sumario("NomeFicheiro"), Sumario("Descricao"), Sumario("Documento")))
        Next

        Return Sumarios
    End Function

    Public Function DaDadosDocumentoSumario(ByVal IDDocumentoSumario As Integer) As DTODocumentosSumario
        Dim ds As DataSet
        Dim Sumario As DataRow
        Dim RetornoSumario As DTODocumentosSumario

        ds = DALIMAGENS.DB.Select.From(DALIMAGENS.DocumentosSumariosProfissional.Schema).Where(DALIMAGENS.DocumentosSumariosProfissional.Columns.Pk_DocumentoSumarioProfissional).IsEqualTo(IDDocumentoSumario).ExecuteDataSet

        RetornoSumario = Nothing

        ' The lookup is by primary key, so at most one row is expected. If the key is not found,
        ' the loop does not run and Nothing is returned.
        For Each Sumario In ds.Tables(0).Rows
            RetornoSumario = New DTODocumentosSumario(Sumario("Pk_DocumentoSumarioProfissional"), Sumario("FK_Sumario"), Sumario("NomeFicheiro"), Sumario("Descricao"), Sumario("Documento"))
        Next

        Return RetornoSumario
    End Function

    Public Function GravaDocumentoSumario(ByVal IDDocumentoSumario As Integer, ByVal IDSumario As Integer, ByVal NomeFicheiro As String, ByVal Descricao As String, ByVal Documento() As Byte, Optional ByVal UserIP As String = "") As Integer
        Dim DocumentoSumario As New DALIMAGENS.DocumentosSumariosProfissional(IDDocumentoSumario)
        DocumentoSumario.Fk_Sumario = IDSumario
        DocumentoSumario.NomeFicheiro = NomeFicheiro
        DocumentoSumario.Descricao = Descricao
        DocumentoSumario.Documento = Documento
        ' UserIP goes to Save. It defaults to an empty string when the caller omits it.
        DocumentoSumario.Save(UserIP)
        Return DocumentoSumario.Pk_DocumentoSumarioProfissional
    End Function

    Public Function DaDocumentoSumarioByte(ByVal IDDocumentoSumario As Integer) As Byte()
        Dim ds As DataSet

        ' Selects only the Documento column, so the file bytes are fetched without the other
        ' fields.
        ds = DALIMAGENS.DB.Select(DALIMAGENS.DocumentosSumariosProfissional.Columns.Documento).From(DALIMAGENS.DocumentosSumariosProfissional.Schema).Where(DALIMAGENS.DocumentosSumariosProfissional.Columns.Pk_DocumentoSumarioProfissional).IsEqualTo(IDDocumentoSumario).ExecuteDataSet

        ' No row for the key returns Nothing. Otherwise the first column of the first row, the
        ' document bytes, is returned.
        If ds.Tables(0).Rows.Count() = 0 Then
            Return Nothing
        Else
            Return ds.Tables(0).Rows(0).Item(0)
        End If
    End Function

    Public Sub ApagaDocumentoSumario(ByVal IDDocumentoSumario As Integer)
        ' Deletes by primary key through the shared Delete on the record type, without loading the
        ' record first.
        DocumentosSumariosProfissional.Delete(IDDocumentoSumario)
    End Sub

    Public Sub GravaDescricaoSumario(ByVal IDDocumentoSumario As Integer, ByVal Descricao As String, Optional ByVal UserIP As String = "")
        Dim DBFicheiro As New DocumentosSumariosProfissional(IDDocumentoSumario)
        ' An unknown key produces a new, unsaved record. Exiting here keeps the method from
        ' inserting a row that holds only a description.
        If DBFicheiro.IsNew Then Exit Sub
        DBFicheiro.Descricao = Descricao
        DBFicheiro.Save(UserIP)
    End Sub

    Public Function VerifiaTemDocumentosSumario(ByVal IDSumario As Integer) As Boolean
        Dim ds As DataSet

        ' Fetches only primary keys for the summary, which is enough for a yes or no answer.
        ds = DALIMAGENS.DB.Select(DALIMAGENS.DocumentosSumariosProfissional.Columns.Pk_DocumentoSumarioProfissional).From(DALIMAGENS.DocumentosSumariosProfissional.Schema).Where(DALIMAGENS.DocumentosSumariosProfissional.Columns.Fk_Sumario).IsEqualTo(IDSumario).ExecuteDataSet

        If ds.Tables(0).Rows.Count() = 0 Then
            Return False
        Else
            ' Only the first row is inspected. Any document present gives True, and an empty
            ' result or a null key gives False.
            If ds.Tables(0).Rows(0).Item(0) Is DBNull.Value Then
                Return False
            Else
                Return True
            End If
        End If
    End Function

#End Region


#Region "Fotografias Logotipos Relatórios"

    Public Function DaLogotiposRelatorios(ByVal IDEscola As Integer) As DTOLogotiposRelatorios
        ' Starts from a DTO whose four images are Nothing and whose last constructor argument is
        ' True. Each field below is overwritten only when the record holds data, so absent logos
        ' keep these starting values.
        Dim DadosLogotipo As New DTOLogotiposRelatorios(Nothing, Nothing, Nothing, Nothing, True)
        ' Loads the logo record by school rather than by its own key.
        Dim RegistoLogotipo As New LogotiposRelatoriosProfissional(LogotiposRelatoriosProfissional.Columns.Fk_Escola, IDEscola)

        ' Each logo column is converted only when it is not DBNull, so a school with some logos
        ' missing still gets the others.
        If Not RegistoLogotipo.LogotipoEscola Is DBNull.Value Then
            DadosLogotipo.Logotipo_Escola = ServicoUtil.ConvertByteArrayToImage(RegistoLogotipo.LogotipoEscola)
        End If

        If Not RegistoLogotipo.LogotipoMinisterio Is DBNull.Value Then
            DadosLogotipo.Logotipo_ME = ServicoUtil.ConvertByteArrayToImage(RegistoLogotipo.LogotipoMinisterio)
        End If

        If Not RegistoLogotipo.LogotipoMinisterioTrabalho Is DBNull.Value Then
            DadosLogotipo.Logotipo_MT = ServicoUtil.ConvertByteArrayToImage(RegistoLogotipo.LogotipoMinisterioTrabalho)
        End If

        If Not RegistoLogotipo.LogotipoFundoSocialEuropeu Is DBNull.Value Then
            DadosLogotipo.Logotipo_FSE = ServicoUtil.ConvertByteArrayToImage(RegistoLogotipo.LogotipoFundoSocialEuropeu)
        End If

        ' The placement flag is copied only when the record has a value. Otherwise the DTO keeps
        ' its starting value.
        If RegistoLogotipo.LogotipoEscolaDireitaHasValue Then
            DadosLogotipo.LogotipoEscola_Direita = RegistoLogotipo.LogotipoEscolaDireita
        End If

        Return DadosLogotipo
    End Function

    ''' <summary>
    ''' Same flow as DaLogotiposRelatorios, but it returns byte arrays, each passed through
    ''' ResizeFotoLogotipo with a maximum width of 500.
    ''' </summary>
    Public Function DaLogotiposRelatoriosByte(ByVal IDEscola As Integer) As DTOLogotiposRelatoriosByte
        Dim Util As New UtilService
        Dim DadosLogotipo As New DTOLogotiposRelatoriosByte(Nothing, Nothing, Nothing, Nothing, True)
        Dim RegistoLogotipo As New LogotiposRelatoriosProfissional(LogotiposRelatoriosProfissional.Columns.Fk_Escola, IDEscola)

        If Not RegistoLogotipo.LogotipoEscola Is DBNull.Value Then
            DadosLogotipo.Logotipo_Escola = ResizeFotoLogotipo(RegistoLogotipo.LogotipoEscola, 500)
        End If

        If Not RegistoLogotipo.LogotipoMinisterio Is DBNull.Value Then
            DadosLogotipo.Logotipo_ME = ResizeFotoLogotipo(RegistoLogotipo.LogotipoMinisterio, 500)
        End If

        If Not RegistoLogotipo.LogotipoMinisterioTrabalho Is DBNull.Value Then
            DadosLogotipo.Logotipo_MT = ResizeFotoLogotipo(RegistoLogotipo.LogotipoMinisterioTrabalho, 500)
        End If

        If Not RegistoLogotipo.LogotipoFundoSocialEuropeu Is DBNull.Value Then
            DadosLogotipo.Logotipo_FSE = ResizeFotoLogotipo(RegistoLogotipo.LogotipoFundoSocialEuropeu, 500)
        End If

        If RegistoLogotipo.LogotipoEscolaDireitaHasValue Then
            DadosLogotipo.LogotipoEscola_Direita = RegistoLogotipo.LogotipoEscolaDireita
        End If

        Return DadosLogotipo
    End Function

    ''' <summary>
    ''' A Nothing input returns Nothing. An image no wider than MaxWidth is returned as the original
    ''' bytes, unchanged. A wider one is re-encoded as JPEG. For example, with MaxWidth 500 a
    ''' 400-pixel logo is returned as is, while a 1200-pixel logo goes through ResizeAs with width
    ''' 500 and height argument 0. Any exception, such as bytes that are not an image, returns the
    ''' original bytes, so callers always get something back.
    ''' </summary>
    Private Function ResizeFotoLogotipo(Foto() As Byte, MaxWidth As Integer) As Byte()
        Try
            If Foto Is Nothing Then Return Nothing
            Using s = New IO.MemoryStream(Foto)
                Using img = Image.FromStream(s)
                    If img.Width <= MaxWidth Then
                        Return Foto
                    End If
                    ' ResizeAs works on the same stream the image was read from, and it runs
                    ' inside both Using blocks before that stream is disposed.
                    Return s.ResizeAs(ImageFormat.Jpeg, MaxWidth, 0)
                End Using
            End Using
        Catch ex As Exception
            Return Foto
        End Try
    End Function


    Public Function DaFotoLogotipoEscola(ByVal IDEscola As Integer) As IDataReader
        Dim DR As IDataReader

        ' Returns the school logo column aliased as [Content] for the school's record. The reader
        ' is left open for the caller.
        DR = DALIMAGENS.DB.Select(LogotiposRelatoriosProfissional.Columns.LogotipoEscola & " AS [Content], '' AS ContentType").From(LogotiposRelatoriosProfissional.Schema).Where(LogotiposRelatoriosProfissional.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteReader
        Return DR
    End Function

    Public Function DaFotoLogotipoMinisterioEducacao(ByVal IDEscola As Integer) As IDataReader
        Dim DR As IDataReader

        ' Same reader pattern, reading the LogotipoMinisterio column.
        DR = DALIMAGENS.DB.Select(LogotiposRelatoriosProfissional.Columns.LogotipoMinisterio & " AS [Content], '' AS ContentType").From(LogotiposRelatoriosProfissional.Schema).Where(LogotiposRelatoriosProfissional.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteReader
        Return DR
    End Function

    Public Function DaFotoLogotipoMinisterioTrabalho(ByVal IDEscola As Integer) As IDataReader
        Dim DR As IDataReader

        ' Same reader pattern, reading the LogotipoMinisterioTrabalho column.
        DR = DALIMAGENS.DB.Select(LogotiposRelatoriosProfissional.Columns.LogotipoMinisterioTrabalho & " AS [Content], '' AS ContentType").From(LogotiposRelatoriosProfissional.Schema).Where(LogotiposRelatoriosProfissional.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteReader
        Return DR
    End Function

    Public Function DaFotoLogotipoFundoSocialEuropeu(ByVal IDEscola As Integer) As IDataReader
        Dim DR As IDataReader

        ' Same reader pattern, reading the LogotipoFundoSocialEuropeu column.
        DR = DALIMAGENS.DB.Select(LogotiposRelatoriosProfissional.Columns.LogotipoFundoSocialEuropeu & " AS [Content], '' AS ContentType").From(LogotiposRelatoriosProfissional.Schema).Where(LogotiposRelatoriosProfissional.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteReader
        Return DR
    End Function

#End Region

#Region "Documentos Atas"

    Public Sub ApagaDocumentoAta(ByVal IDDocumentoAta As Integer, ByVal AtaDT As Boolean)
        ' True deletes from the DT minutes-file table, and False deletes from the DC one. The same
        ' key value refers to different rows in each table.
        If AtaDT Then
            FicheiroAtasDTProfissional.Delete(IDDocumentoAta)
        Else
            FicheiroAtasDCProfissional.Delete(IDDocumentoAta)
        End If
    End Sub

    ''' <summary>
    ''' Both branches store the same values, with Descricao going into the Assunto column. They
    ''' differ only in the foreign key column that links to the minutes and in the primary key
    ''' returned after Save.
    ''' </summary>
    Public Function GravaDocumentoAta(ByVal AtaDT As Boolean, ByVal IDDocumentoAta As Integer, ByVal IDAta As Integer, ByVal NomeFicheiro As String, ByVal Descricao As String, ByVal Documento() As Byte) As Integer
        If AtaDT Then
            Dim DocumentoAta As New DALIMAGENS.FicheiroAtasDTProfissional(IDDocumentoAta)
            DocumentoAta.Fk_EquipaPedagogicaActas = IDAta
            DocumentoAta.NomeFicheiro = NomeFicheiro
            DocumentoAta.Assunto = Descricao
            DocumentoAta.FicheiroAnexo = Documento
            DocumentoAta.Save()
            Return DocumentoAta.Pk_FicheiroAtasDTProfissional
        Else
            Dim DocumentoAta As New DALIMAGENS.FicheiroAtasDCProfissional(IDDocumentoAta)
            DocumentoAta.Fk_ActaDireccaoCurso = IDAta
            DocumentoAta.NomeFicheiro = NomeFicheiro
            DocumentoAta.Assunto = Descricao
            DocumentoAta.FicheiroAnexo = Documento
            DocumentoAta.Save()
            Return DocumentoAta.Pk_FicheiroAtasDCProfissional
        End If
    End Function

    ''' <summary>
    ''' Reuses the summary DTO for minutes files, so callers handle both kinds alike. If the key is
    ''' not found, Nothing is returned.
    ''' </summary>
    Public Function DaDadosDocumentoAta(ByVal IDDocumentoAta As Integer, ByVal AtaDT As Boolean) As DTODocumentosSumario
        Dim ds As New DataSet
        Dim Ficheiro As DataRow
        Dim RetornoAta As DTODocumentosSumario

        RetornoAta = Nothing

        If AtaDT Then
            ds = DALIMAGENS.DB.Select.From(DALIMAGENS.FicheiroAtasDTProfissional.Schema).Where(DALIMAGENS.FicheiroAtasDTProfissional.Columns.Pk_FicheiroAtasDTProfissional).IsEqualTo(IDDocumentoAta).ExecuteDataSet
            For Each Ficheiro In ds.Tables(0).Rows
                ' Try substitutes 0 or an empty string for those fields. FicheiroAnexo is read
                ' directly without a default.
                RetornoAta = New DTODocumentosSumario(Ficheiro.Try("Pk_FicheiroAtasDTProfissional", 0), Ficheiro.Try("Fk_EquipaPedagogicaActas", 0), Ficheiro.Try("NomeFicheiro", ""), Ficheiro.Try("Assunto", ""), Ficheiro("FicheiroAnexo"))
            Next
        Else
            ds = DALIMAGENS.DB.Select.From(DALIMAGENS.FicheiroAtasDCProfissional.Schema).Where(DALIMAGENS.FicheiroAtasDCProfissional.Columns.Pk_FicheiroAtasDCProfissional).IsEqualTo(IDDocumentoAta).ExecuteDataSet
            For Each Ficheiro In ds.Tables(0).Rows
                RetornoAta = New DTODocumentosSumario(Ficheiro.Try("Pk_FicheiroAtasDCProfissional", 0), Ficheiro.Try("Fk_ActaDireccaoCurso", 0), Ficheiro.Try("NomeFicheiro", ""), Ficheiro.Try("Assunto", ""), Ficheiro("FicheiroAnexo"))
            Next
        End If

        Return RetornoAta
    End Function

    ''' <summary>
    ''' Returns the files of one set of minutes sorted by file name. When there are none, the result
    ''' is an empty list.
    ''' </summary>
    Public Function DaListaDocumentosAtas(ByVal IDAta As Integer, ByVal AtaDT As Boolean) As List(Of DTODocumentosSumario)
        Dim ds As New DataSet
        Dim Ficheiro As DataRow
        Dim ListaDocumentos As New List(Of DTODocumentosSumario)

        If AtaDT Then
            ' The foreign key column differs per table: Fk_EquipaPedagogicaActas for DT and
            ' Fk_ActaDireccaoCurso for DC.
            ds = DALIMAGENS.DB.Select.From(DALIMAGENS.FicheiroAtasDTProfissional.Schema).Where(DALIMAGENS.FicheiroAtasDTProfissional.Columns.Fk_EquipaPedagogicaActas).IsEqualTo(IDAta).OrderAsc(DALIMAGENS.FicheiroAtasDTProfissional.Columns.NomeFicheiro).ExecuteDataSet

            For Each Ficheiro In ds.Tables(0).Rows
                ListaDocumentos.Add(New DTODocumentosSumario(Ficheiro.Try("Pk_FicheiroAtasDTProfissional", 0), Ficheiro.Try("Fk_EquipaPedagogicaActas", 0), Ficheiro.Try("NomeFicheiro", ""), Ficheiro.Try("Assunto", ""), Ficheiro("FicheiroAnexo")))
            Next
        Else
            ds = DALIMAGENS.DB.Select.From(DALIMAGENS.FicheiroAtasDCProfissional.Schema).Where(DALIMAGENS.FicheiroAtasDCProfissional.Columns.Fk_ActaDireccaoCurso).IsEqualTo(IDAta).OrderAsc(DALIMAGENS.FicheiroAtasDCProfissional.Columns.NomeFicheiro).ExecuteDataSet

            For Each Ficheiro In ds.Tables(0).Rows
                ListaDocumentos.Add(New DTODocumentosSumario(Ficheiro.Try("Pk_FicheiroAtasDCProfissional", 0), Ficheiro.Try("Fk_ActaDireccaoCurso", 0), Ficheiro.Try("NomeFicheiro", ""), Ficheiro.Try("Assunto", ""), Ficheiro("FicheiroAnexo")))
            Next
        End If

        Return ListaDocumentos
    End Function

    Public Sub GravaDescricaoDocumentoAta(ByVal AtaDT As Boolean, ByVal IDDocumentoAta As Integer, ByVal Descricao As String, ByVal UtilizadorLOG As String)
        If AtaDT Then
            Dim DBFicheiro As New FicheiroAtasDTProfissional(IDDocumentoAta)

            ' An unknown key gives a new, unsaved record. Exiting here prevents inserting a row
            ' that holds only a subject.
            If DBFicheiro.IsNew Then Exit Sub

            DBFicheiro.Assunto = Descricao
            ' UtilizadorLOG is passed to Save in the same way UserIP is for the summary documents.
            DBFicheiro.Save(UtilizadorLOG)
        Else
            Dim DBFicheiro As New FicheiroAtasDCProfissional(IDDocumentoAta)

            If DBFicheiro.IsNew Then Exit Sub

            DBFicheiro.Assunto = Descricao
            DBFicheiro.Save(UtilizadorLOG)
        End If
    End Sub

#End Region

End Class
End Namespace
