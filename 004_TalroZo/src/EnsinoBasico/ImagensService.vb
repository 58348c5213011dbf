' Reads and writes images and attached files on the images connection: school report logos,
' official letter header and footer images, student photos, and attachments of lesson summaries
' and teacher notifications. Student photo uploads are decoded, rotated, resized against a limit
' of 200 and re-encoded as JPEG before the student's single photo row is inserted or updated, and
' each save or delete writes an identification log entry for the student. Lookups over long id or
' key lists split them into batches of 2000 before each IN query. Logo lookups start from a DTO
' holding default positions and flags and overwrite only the fields the school's row has values
' for. Student photos can also be packed into an in-memory zip with one entry per student, named
' by process number.
Imports ICSharpCode.SharpZipLib.Zip
Imports InovarDal
Imports InovarDal.DALIMAGENS
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Web
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Images
Imports MilaLia.Core.Extensions.StringExt
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs
Imports System.Drawing.Imaging
Imports System.IO
Imports SubSonic

Namespace EnsinoBasico
Public Class ImagensService

    ''' <summary>
    ''' Loads the school's report-logo row by its Fk_Escola column and returns the school logo
    ''' column as it is, with no DBNull test of its own, unlike DaLogotipoEscolaAsByteArray.
    ''' </summary>
    Public Shared Function GetLogoEscola(IdEscola As Integer) As Byte()
        Dim linfo As New GalmelioDal.DALIMAGENS.LogotiposRelatoriosEnsinoBasico(GalmelioDal.DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Columns.Fk_Escola, IdEscola)
        Return linfo.LogotipoEscola
    End Function


#Region "Docs sumários"


    ''' <summary>
    ''' Dada uma lista de sumários verifica quais dos ids ou das aulas conjuntas possuem documentos e obtem uma lista com os respectivos keys do site com os ids
    ''' </summary>
    ''' <param name="idsSumario"></param>
    ''' <param name="keyAulasConj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DaListaSumariosComAnexos(idsSumario As List(Of Integer), keyAulasConj As List(Of String)) As List(Of String)

        Dim listSumarios As New List(Of String)

        ' A non-empty list of joint-lesson keys takes priority, and idsSumario is then ignored
        ' entirely, so one call never mixes both kinds of lookup.
        If keyAulasConj IsNot Nothing AndAlso keyAulasConj.Any Then
            listSumarios = DaListaSumariosComAnexos_AulasConjuntas(keyAulasConj)
        Else
            Dim ids = DaListaSumariosComAnexos_IdsSumarios(idsSumario)
            ' Ids become strings so both branches return the same type; the caller must know which
            ' branch ran to tell keys from summary ids.
            listSumarios = ids.Select(Function(x) x.ToString()).ToList()
        End If

        Return listSumarios
    End Function

    ''' <summary>
    ''' Returns those joint-lesson keys from keyAulasConj that have at least one attached document,
    ''' not the documents themselves.
    ''' </summary>
    Public Shared Function DaListaSumariosComAnexos_AulasConjuntas(keyAulasConj As List(Of String)) As List(Of String)

        Dim listSumarios As New List(Of String)

        Dim util As New GLOBAL_.UtilService
        ' The key list goes to GetSplittedList with 2000, and each resulting sublist is queried
        ' separately, so no single IN clause carries the whole list.
        For Each _list In util.GetSplittedList(keyAulasConj, 2000)
            ' The query yields one row per document, so the Distinct step keeps a key with several
            ' documents from appearing more than once in this batch's result.
            Dim ListDoc = DB.Select(DocumentosSumario.Columns.SumarioAulasConjuntas).From(DocumentosSumario.Schema).Where(DocumentosSumario.Columns.SumarioAulasConjuntas).In(_list).ExecuteDataSet.Tables(0).Distinct(Of String)()
            If ListDoc.Any Then
                listSumarios.AddRange(ListDoc)
            End If
        Next

        Return listSumarios
    End Function

    ''' <summary>
    ''' Same batched lookup as the joint-lesson variant, but on Fk_Sumario; the result lists the
    ''' summary ids that have documents.
    ''' </summary>
    Public Shared Function DaListaSumariosComAnexos_IdsSumarios(idsSumario As List(Of Integer)) As List(Of Integer)

        Dim listSumarios As New List(Of Integer)

        Dim util As New GLOBAL_.UtilService
        For Each _list In util.GetSplittedList(idsSumario, 2000)
            Dim ListDoc = DB.Select(DocumentosSumario.Columns.Fk_Sumario).From(DocumentosSumario.Schema).Where(DocumentosSumario.Columns.Fk_Sumario).In(_list).ExecuteDataSet.Tables(0).Distinct
            If ListDoc.Any Then
                listSumarios.AddRange(ListDoc)
            End If
        Next

        Return listSumarios
    End Function

    ''' <summary>
    ''' The Obsolete attribute has its error flag set, so any call to this method fails to compile;
    ''' the message names SumariosAnexosService.GetAnexosSumario.
    ''' </summary>
    <Obsolete("Usar EnsinoBasico.SumariosAnexosService.GetAnexosSumario", True)>
    Public Function DaListaDocumentosSumario(pkSumario As Integer, keyAulasConj As String) As List(Of BriteRix.DALDTOs.DTODocumentosSumario)

        Dim Lista As New DALIMAGENS.DocumentosSumarioCollection
        ' A joint-lesson key, when present, selects the documents by that key and pkSumario is not
        ' used; both queries sort by file name.
        If Not keyAulasConj.NullOrEmpty Then
            Lista = DB.Select.From(DocumentosSumario.Schema).Where(DocumentosSumario.Columns.SumarioAulasConjuntas).IsEqualTo(keyAulasConj).OrderAsc(DocumentosSumario.Columns.NomeFicheiro).ExecuteAsCollection(Of DocumentosSumarioCollection)()
        Else
            Lista = DB.Select.From(DocumentosSumario.Schema).Where(DocumentosSumario.Columns.Fk_Sumario).IsEqualTo(pkSumario).OrderAsc(DocumentosSumario.Columns.NomeFicheiro).ExecuteAsCollection(Of DocumentosSumarioCollection)()
        End If

        Dim Result As New List(Of BriteRix.DALDTOs.DTODocumentosSumario)

        Dim util As New GLOBAL_.UtilService

        For Each DocumentoSumario As DALIMAGENS.DocumentosSumario In Lista

            ' TryGetValue is given an empty byte array as the fallback for the document column.
            Dim _Documento As Byte() = util.TryGetValue(DocumentoSumario.Documento, New Byte() {})

            Result.Add(New BriteRix.DALDTOs.DTODocumentosSumario(DocumentoSumario.Pk_DocumentoSumario, DocumentoSumario.Fk_Sumario, DocumentoSumario.NomeFicheiro, DocumentoSumario.Descricao, _Documento))

        Next

        Return Result

    End Function

    <Obsolete("Usar EnsinoBasico.SumariosAnexosService.GetAnexosSumario", True)>
    Public Function DaDadosDocumentoSumario(IDDocumentoSumario As Integer) As BriteRix.DALDTOs.DTODocumentosSumario

        ' Every matching row overwrites Result in the loop below, so the last one wins, and
        ' Nothing is returned when no row matches.
        Dim Tabela As DataSet = DB.Select.From(DocumentosSumario.Schema).Where(DocumentosSumario.Columns.Pk_DocumentoSumario).IsEqualTo(IDDocumentoSumario).ExecuteDataSet()

        Dim Result As DTODocumentosSumario = Nothing

        For Each linha As DataRow In Tabela.Tables(0).Rows
            ' The casts need non-null values: a DBNull in FK_Sumario, NomeFicheiro, Descricao or
            ' Documento throws InvalidCastException.
            Result = New DTODocumentosSumario(CInt(linha("PK_DocumentoSumario")), CInt(linha("FK_Sumario")), CStr(linha("NomeFicheiro")), CStr(linha("Descricao")), DirectCast(linha("Documento"), Byte()))
        Next

        Return Result

    End Function


    <Obsolete("Usar EnsinoBasico.SumariosAnexosService.SaveAnexo", True)>
    Public Function GravaDocumentoSumario(IDDocumentoSumario As Integer, IDSumario As Integer, NomeFicheiro As String, Descricao As String, Documento As Byte()) As Integer
        ' Forwards to SaveAnexo, passing an empty string for its last argument.
        Return SumariosAnexosService.SaveAnexo(IDDocumentoSumario, IDSumario, NomeFicheiro, Descricao, Documento, "")
    End Function

#End Region

#Region "Fotos Alunos"

    ''' <summary>
    ''' Entry point for raw uploaded bytes: decodes them into an Image and delegates to the Image
    ''' overload, which resizes, saves and logs.
    ''' </summary>
    Public Function GravaFotoAlunoResizedAndRotated(idAluno As Integer,
                                                    foto As Byte(),
                                                    idUser As Integer,
                                                    user As String,
                                                    ip As String) As Integer
        Using stream As New MemoryStream(foto)
            ' Decoding reads from the stream's current position, so it is set to the start.
            stream.Position = 0
            ' The Image is disposed when this block ends, so the nested call must finish all work
            ' on it here, which is why it returns from inside the Using.
            Using img As Image = Image.FromStream(stream)
                Dim servico As New ImagensService
                Return servico.GravaFotoAlunoResizedAndRotated(idAluno, img, idUser, user, ip)
            End Using
        End Using
    End Function

    Public Function GravaFotoAlunoResizedAndRotated(idAluno As Integer,
                                                    foto As Image,
                                                    idUser As Integer,
                                                    user As String,
                                                    ip As String) As Integer

        ' The limit is the smaller of 200 and the photo's width: a photo 150 wide uses 150, one
        ' 640 wide uses 200.
        Dim maxresize = 200

        If foto.Width < maxresize Then
            maxresize = foto.Width
        End If

        ' Rotation is applied to foto before ResizeAs reads it, so the stored bytes carry the
        ' corrected orientation.
        foto.TrySetCorrectImageRotation()

        ' The stored bytes are always JPEG, whatever format was uploaded.
        Dim bytes As Byte() = foto.ResizeAs(ImageFormat.Jpeg, maxresize, 0)

        Return GravaFotoAluno(idAluno, bytes, idUser, user, ip, True)

    End Function

    ''' <summary>
    ''' Inserts or updates the student's photo row, found through GetPKFotoAluno, and returns that
    ''' row's key. A Nothing or empty photo is still written; it only adds (vazia) to the log text.
    ''' </summary>
    Public Function GravaFotoAluno(IDAluno As Integer, Foto As Byte(), idUser As Integer, user As String, ip As String, gravaLog As Boolean) As Integer

        ' A key of 0 is treated as no photo row yet, which selects the insert branch below.
        Dim idImagem = Me.GetPKFotoAluno(IDAluno)

        ' The log text is built before saving; a first save of an empty array, for instance, logs
        ' Fotografia followed by adicionada (vazia).
        Dim ADCDif As String = If(idImagem = 0, " adicionada", " atualizada")

        If Foto Is Nothing OrElse Foto.Length = 0 Then
            ADCDif += " (vazia)"
        End If

        If idImagem = 0 Then
            Dim imA As New DALIMAGENS.Imagem
            imA.Fk_Aluno = IDAluno
            imA.ImagemX = Foto
            ' Saved through the active record with the audit value built from user and ip.
            imA.Save(UtilService.BuildBySubSonic(user, ip, 50))
            ' The key is read back after Save, which assigns it to the new row.
            idImagem = imA.Pk_Imagem
        Else

            ' The update writes only the image column of the existing row. Table and column names
            ' come from the generated schema constants, while the photo and the row id are sent as
            ' the @foto and @id parameters.
            Dim SQL = String.Format("UPDATE {0} 
                           SET {1} = @foto 
                           WHERE {2} = @id;",
                               DALIMAGENS.Tables.Imagem,
                               DALIMAGENS.Imagem.Columns.ImagemX,
                               DALIMAGENS.Imagem.Columns.Pk_Imagem)

            X(MilaLia.Core.Shared.BdItem.ImagensDataConnection,
              SQL,
              Parameter(Of Byte())("foto", Foto),
              Parameter(Of Integer)("id", idImagem))

        End If

        ' Runs after both the insert and the update, writing one identification log entry for the
        ' student with the text built above.
        LogIdentificacao.Log(IDAluno, idUser, ip, {String.Format("Fotografia {0}", ADCDif)}.ToList())

        Return idImagem
    End Function

    ''' <summary>
    ''' Shorter overload that passes True for gravaLog.
    ''' </summary>
    Public Function GravaFotoAluno(IDAluno As Integer, Foto As Byte(), idUser As Integer, user As String, ip As String) As Integer

        Return GravaFotoAluno(IDAluno, Foto, idUser, user, ip, True)

    End Function

    Public Sub ApagaFotoAluno(idAluno As Integer, idUser As Integer, user As String, ip As String)
        ' Looks up the student's photo row key first; a student without a row reaches the guard
        ' below with 0.
        ApagaFotoAlunoByIdImagem(idAluno, GetPKFotoAluno(idAluno), idUser, user, ip)
    End Sub

    Public Sub ApagaFotoAlunoByIdImagem(idAluno As Integer, idImagem As Integer, idUser As Integer, user As String, ip As String)

        ' 0 is the same "no row" value GravaFotoAluno tests, so nothing is deleted or logged.
        If idImagem = 0 Then Return

        ' Deletes by the row's primary key, then logs the removal against the student.
        ActiveRecord(Of Imagem).Delete(idImagem)

        LogIdentificacao.Log(idAluno, idUser, ip, {"Fotografia eliminada"}.ToList())

    End Sub

    ''' <summary>
    ''' Returns an open reader with the photo as Content and an empty ContentType, the same shape as
    ''' the logo readers further down; the caller must close it.
    ''' </summary>
    Public Function DaFotoAluno(IDAluno As Integer) As IDataReader
        Return DB.Select(DALIMAGENS.Imagem.Columns.ImagemX + " AS [Content], '' AS ContentType").From(DALIMAGENS.Imagem.Schema).Where(DALIMAGENS.Imagem.Columns.Fk_Aluno).IsEqualTo(IDAluno).ExecuteReader()
    End Function

    ''' <summary>
    ''' Both a missing row and a null image column give an empty string rather than Nothing.
    ''' </summary>
    Public Function GetFotoAlunoAsBase64(IDAluno As Integer) As String

        Dim bytes = GetFotoAluno(IDAluno)

        If bytes Is Nothing Then Return String.Empty
        Return Convert.ToBase64String(bytes)

    End Function


    Public Function GetFotoAluno(IDAluno As Integer) As Byte()
        ' Only the first row is read, so any further rows for the same student are ignored.
        Dim Result As DataSet = DB.Select(DALIMAGENS.Imagem.Columns.ImagemX).From(DALIMAGENS.Imagem.Schema).Where(DALIMAGENS.Imagem.Columns.Fk_Aluno).IsEqualTo(IDAluno).ExecuteDataSet()
        ' Nothing covers both cases, no row for the student and a row whose image column is null.
        If Result.Tables(0).Rows.Count = 0 OrElse Result.Tables(0).Rows(0).Item(0) Is DBNull.Value Then
            Return Nothing
        Else
            Dim ImagemX() As Byte = DirectCast(Result.Tables(0).Rows(0).Item(0), Byte())
            Return ImagemX
        End If
    End Function

    Public Function GetPKFotoAluno(IDAluno As Integer) As Integer

        ' GravaFotoAluno and ApagaFotoAluno both treat a returned 0 as meaning the student has no
        ' photo row.
        Return DB.Select(DALIMAGENS.Imagem.Columns.Pk_Imagem).From(DALIMAGENS.Imagem.Schema).Where(DALIMAGENS.Imagem.Columns.Fk_Aluno).IsEqualTo(IDAluno).ExecuteScalar(Of Integer)()

    End Function

    ''' <summary>
    ''' Keeps only the ids whose photo row has a non-null image, checked in batches of 2000; unlike
    ''' GetPKFotoAluno, a row with a null image does not count.
    ''' </summary>
    Public Shared Function IdsAlunosComFotos(idsAlunos As List(Of Integer)) As List(Of Integer)
        Dim util As New GLOBAL_.UtilService
        Dim result As New List(Of Integer)

        For Each _list In util.GetSplittedList(idsAlunos, 2000)
            Dim listTT = DB.Select(Imagem.Columns.Fk_Aluno).From(Imagem.Schema) _
                         .Where(Imagem.Columns.Fk_Aluno).In(_list) _
                         .And(Imagem.Columns.ImagemX).IsNotNull.ExecuteDataSet.Tables(0).Distinct

            Dim tt As List(Of Integer) = listTT.ToList()
            If tt.Any Then result.AddRange(tt)
        Next

        Return result
    End Function

    ''' <summary>
    ''' Only rows with a non-null image are searched; the result is True only for a key above 0, so
    ''' no match or a null image gives False.
    ''' </summary>
    Public Function TemFotoAluno(IDAluno As Integer) As Boolean
        Dim pk = DB.Select(DALIMAGENS.Imagem.Columns.Pk_Imagem).From(DALIMAGENS.Imagem.Schema) _
                 .Where(DALIMAGENS.Imagem.Columns.Fk_Aluno).IsEqualTo(IDAluno) _
                 .And(Imagem.Columns.ImagemX).IsNotNull.ExecuteScalar(Of Integer?)()
        Return pk.HasValue AndAlso pk.Value > 0
    End Function


#End Region

    <Obsolete("Usar EnsinoBasico.SumariosAnexosService.GetAnexo", True)>
    Public Function DaDocumentoSumarioByte(IDDocumentoSumario As Integer) As Byte()

        ' Any call fails to compile; the attribute points to SumariosAnexosService.GetAnexo.
        Return SumariosAnexosService.GetAnexo(IDDocumentoSumario)

    End Function

    <Obsolete("Usar EnsinoBasico.SumariosAnexosService.DeleteAnexo", True)>
    Public Sub ApagaDocumentoSumario(IDDocumentoSumario As Integer)
        ' Any call fails to compile; the attribute points to SumariosAnexosService.DeleteAnexo.
        SumariosAnexosService.DeleteAnexo(IDDocumentoSumario)
    End Sub

    <Obsolete("Usar EnsinoBasico.SumariosAnexosService.UpdateDescricaoAnexo", True)>
    Public Sub GravaDescricaoSumario(IDDocumentoSumario As Integer, Descricao As String)
        ' Any call fails to compile; the attribute points to
        ' SumariosAnexosService.UpdateDescricaoAnexo.
        SumariosAnexosService.UpdateDescricaoAnexo(IDDocumentoSumario, Descricao)
    End Sub

    ''' <summary>
    ''' True when at least one document row exists for the summary and the key in the first row is
    ''' not DBNull.
    ''' </summary>
    Public Function VerifiaTemDocumentosSumario(IDSumario As Integer) As Boolean
        Dim Tabela = DB.Select(DALIMAGENS.DocumentosSumario.Columns.Pk_DocumentoSumario) _
                        .From(DALIMAGENS.DocumentosSumario.Schema) _
                        .Where(DALIMAGENS.DocumentosSumario.Columns.Fk_Sumario).IsEqualTo(IDSumario).ExecuteDataSet

        If Tabela.Tables(0).Rows.Count = 0 Then Return False
        If Tabela.Tables(0).Rows(0).Item(0) Is DBNull.Value Then Return False
        Return True
    End Function

    'Descrição: Dar Logotipos Relatórios
    Public Function DaLogotiposRelatorios(pkEscola As Integer) As DTOLogotiposRelatorios
        ' Starts from constructor defaults ("C", "D", "D" and three True values), so any field the
        ' school's row leaves empty keeps them.
        Dim logoRel As New DTOLogotiposRelatorios(Nothing, Nothing, "C", Nothing, "D", "D", True, True, True)

        Dim util As New GLOBAL_.UtilService
        ' Loads the school's row by Fk_Escola; each image column below is converted to an Image
        ' only when it is not DBNull.
        Dim logoRelDb As New DALIMAGENS.LogotiposRelatoriosEnsinoBasico(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Columns.Fk_Escola, pkEscola)

        'Logo Escola
        If Not logoRelDb.LogotipoEscola Is DBNull.Value Then logoRel.Logotipo_Escola = util.ConvertByteArrayToImage(logoRelDb.LogotipoEscola)
        'Logo ME
        If Not logoRelDb.LogotipoMinisterio Is DBNull.Value Then logoRel.Logotipo_ME = util.ConvertByteArrayToImage(logoRelDb.LogotipoMinisterio)
        'Logo FSE
        If Not logoRelDb.LogotipoFundoSocialEuropeu Is DBNull.Value Then logoRel.Logotipo_FundoSocialEuropeu = util.ConvertByteArrayToImage(logoRelDb.LogotipoFundoSocialEuropeu)

        'Posições dos logotipos
        logoRel.LogotipoEscola_Posicao = util.TryGetValue(logoRelDb.LogotipoEscolaPosicao, "C")
        ' Positions fall back through TryGetValue, like the school logo line above: D here for the
        ' social fund logo and for the ministry logo.
        logoRel.Logotipo_FundoSocialEuropeu_Posicao = util.TryGetValue(logoRelDb.LogotipoFundoSocialEuropeuPosicao, "D")
        logoRel.Logotipo_ME_Posicao = util.TryGetValue(logoRelDb.LogotipoMinisterioPosicao, "D")

        'Ativo/Inativo
        If logoRelDb.LogotipoEscolaNaImpressaoHasValue Then logoRel.LogotipoEscolaNaImpressao = logoRelDb.LogotipoEscolaNaImpressao
        ' Print flags are copied only when the column has a value; otherwise the DTO keeps its
        ' constructor default.
        If logoRelDb.LogotipoMinisterioNaImpressaoHasValue Then logoRel.LogotipoMinisterioNaImpressao = logoRelDb.LogotipoMinisterioNaImpressao
        If logoRelDb.LogotipoFundoSocialEuropeuNaImpressaoHasValue Then logoRel.LogotipoFundoSocialEuropeuNaImpressao = logoRelDb.LogotipoFundoSocialEuropeuNaImpressao

        'Cabeçalho e rodapé ofício
        If Not logoRelDb.CabecalhoOficio Is DBNull.Value Then logoRel.CabecalhoOficio = util.ConvertByteArrayToImage(logoRelDb.CabecalhoOficio)
        ' The letter header and footer images follow the same rule: they are converted only when
        ' not DBNull.
        If Not logoRelDb.RodapeOficio Is DBNull.Value Then logoRel.RodapeOficio = util.ConvertByteArrayToImage(logoRelDb.RodapeOficio)

        ' Header and footer print flags are likewise copied only when they have a value.
        If logoRelDb.CabecalhoOficioNaImpressaoHasValue Then logoRel.CabecalhoOficioNaImpressao = logoRelDb.CabecalhoOficioNaImpressao
        If logoRelDb.RodapeOficioNaImpressaoHasValue Then logoRel.RodapeOficioNaImpressao = logoRelDb.RodapeOficioNaImpressao

        Return logoRel
    End Function


    Public Function DaLogotipoFundoSocialRelatoriosByte(IDEscola As Integer) As Byte()
        ' Reads only the social fund logo column of the school's row, as a byte array.
        Dim Result As Byte() = DB.Select(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Columns.LogotipoFundoSocialEuropeu) _
                                            .From(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Schema) _
                                            .Where(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                            .ExecuteScalar(Of Byte())()
        Return Result
    End Function

    ''' <summary>
    ''' Same mapping as DaLogotiposRelatorios, but the images stay as raw bytes and the letter
    ''' header and footer fields are not filled.
    ''' </summary>
    Public Function DaLogotiposRelatoriosByte(IDEscola As Integer) As DTOLogotiposRelatoriosByte

        Dim logoRel As New DTOLogotiposRelatoriosByte(Nothing, Nothing, "C", Nothing, "D", "D", True, True, True)
        Dim util As New GLOBAL_.UtilService
        Dim logoRelDb As New DALIMAGENS.LogotiposRelatoriosEnsinoBasico(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Columns.Fk_Escola, IDEscola)

        'Logo Escola
        If Not logoRelDb.LogotipoEscola Is DBNull.Value Then logoRel.Logotipo_Escola = logoRelDb.LogotipoEscola
        'Logo ME
        If Not logoRelDb.LogotipoMinisterio Is DBNull.Value Then logoRel.Logotipo_ME = logoRelDb.LogotipoMinisterio
        'Logo FSE
        If Not logoRelDb.LogotipoFundoSocialEuropeu Is DBNull.Value Then logoRel.Logotipo_FundoSocialEuropeu = logoRelDb.LogotipoFundoSocialEuropeu

        'Posições dos logotipos
        logoRel.LogotipoEscola_Posicao = util.TryGetValue(logoRelDb.LogotipoEscolaPosicao, "C")
        logoRel.Logotipo_FundoSocialEuropeu_Posicao = util.TryGetValue(logoRelDb.LogotipoFundoSocialEuropeuPosicao, "D")
        logoRel.Logotipo_ME_Posicao = util.TryGetValue(logoRelDb.LogotipoMinisterioPosicao, "D")

        'Ativo/Inativo
        If logoRelDb.LogotipoEscolaNaImpressaoHasValue Then logoRel.LogotipoEscolaNaImpressao = logoRelDb.LogotipoEscolaNaImpressao
        If logoRelDb.LogotipoMinisterioNaImpressaoHasValue Then logoRel.LogotipoMinisterioNaImpressao = logoRelDb.LogotipoMinisterioNaImpressao
        If logoRelDb.LogotipoFundoSocialEuropeuNaImpressaoHasValue Then logoRel.LogotipoFundoSocialEuropeuNaImpressao = logoRelDb.LogotipoFundoSocialEuropeuNaImpressao

        Return logoRel
    End Function

    ''' <summary>
    ''' Reads the professional logo table instead. Only the three images are copied, so positions
    ''' and print flags always keep the constructor defaults.
    ''' </summary>
    Public Function DaLogotiposRelatoriosProfissionalByte(IDEscola As Integer) As BriteRix.DALDTOs.DTOLogotiposRelatoriosByte

        Dim logoRel As New DTOLogotiposRelatoriosByte(Nothing, Nothing, "C", Nothing, "D", "D", True, True, True)
        Dim util As New GLOBAL_.UtilService
        Dim logoRelDb As New BriteRix.DALIMAGENS.LogotiposRelatoriosProfissional(BriteRix.DALIMAGENS.LogotiposRelatoriosProfissional.Columns.Fk_Escola, IDEscola)

        'Logo Escola
        If Not logoRelDb.LogotipoEscola Is DBNull.Value Then logoRel.Logotipo_Escola = logoRelDb.LogotipoEscola
        'Logo ME
        If Not logoRelDb.LogotipoMinisterio Is DBNull.Value Then logoRel.Logotipo_ME = logoRelDb.LogotipoMinisterio
        'Logo FSE
        If Not logoRelDb.LogotipoFundoSocialEuropeu Is DBNull.Value Then logoRel.Logotipo_FundoSocialEuropeu = logoRelDb.LogotipoFundoSocialEuropeu

        Return logoRel
    End Function


    ''' <summary>
    ''' Shared, so no instance is needed; returns Nothing for a missing row or a null logo column.
    ''' </summary>
    Public Shared Function DaLogotipoEscolaAsByteArray(IDEscola As Integer) As Byte()

        Dim dt = DB.Select(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Columns.LogotipoEscola) _
                    .From(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Schema) _
                    .Where(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                    .ExecuteDataSet.Tables(0)

        ' The column is read by its literal name LogotipoEscola, which must match the column
        ' chosen in the select above.
        If dt.Rows.Count = 0 OrElse dt.Rows(0).Item("LogotipoEscola") Is DBNull.Value Then Return Nothing
        Return DirectCast(dt.Rows(0).Item("LogotipoEscola"), Byte())

    End Function

    ''' <summary>
    ''' Each reader method from here exposes one image column of the school's logo row as Content
    ''' with an empty ContentType, so callers stream any of them the same way; the reader stays open
    ''' for the caller to close.
    ''' </summary>
    Public Function DaFotoLogotipoEscola(IDEscola As Integer) As IDataReader
        Return DB.Select(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Columns.LogotipoEscola + " AS [Content], '' AS ContentType").From(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Schema).Where(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteReader()
    End Function

    Public Function DaFotoLogotipoMinisterio(IDEscola As Integer) As IDataReader
        Return DB.Select(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Columns.LogotipoMinisterio + " AS [Content], '' AS ContentType").From(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Schema).Where(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteReader()
    End Function

    Public Function DaFotoLogotipoFundoSocialEuropeu(IDEscola As Integer) As IDataReader
        Return DB.Select(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Columns.LogotipoFundoSocialEuropeu + " AS [Content], '' AS ContentType").From(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Schema).Where(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteReader()
    End Function

    Public Function DaReaderCabecalhoOficio(IDEscola As Integer) As IDataReader
        Return DB.Select(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Columns.CabecalhoOficio + " AS [Content], '' AS ContentType").From(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Schema).Where(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteReader()
    End Function

    Public Function DaReaderRodapeOficio(IDEscola As Integer) As IDataReader
        Return DB.Select(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Columns.RodapeOficio + " AS [Content], '' AS ContentType").From(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Schema).Where(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteReader()
    End Function

    ''' <summary>
    ''' Returns the stored header image. With ConformeConfiguracao True it also needs the header
    ''' print flag set: for a stored image and a flag with no value, True gives Nothing and False
    ''' gives the image.
    ''' </summary>
    Public Function DaImagemCabecalhoOficioByte(IDEscola As Integer, Optional ConformeConfiguracao As Boolean = False) As Byte()

        Dim util As New GLOBAL_.UtilService
        Dim logoRelDb As New DALIMAGENS.LogotiposRelatoriosEnsinoBasico(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Columns.Fk_Escola, IDEscola)

        Dim logoBy As Byte() = Nothing
        ' A print flag with no value counts as False here.
        Dim printLogo As Boolean = (logoRelDb.CabecalhoOficioNaImpressaoHasValue AndAlso logoRelDb.CabecalhoOficioNaImpressao)

        If Not logoRelDb.CabecalhoOficio Is DBNull.Value Then logoBy = logoRelDb.CabecalhoOficio

        If ConformeConfiguracao AndAlso Not printLogo Then logoBy = Nothing

        Return logoBy

    End Function

    ''' <summary>
    ''' Footer counterpart of DaImagemCabecalhoOficioByte, with the same ConformeConfiguracao rule.
    ''' </summary>
    Public Function DaImagemRodapeOficioByte(IDEscola As Integer, Optional ConformeConfiguracao As Boolean = False) As Byte()

        Dim util As New GLOBAL_.UtilService
        Dim logoRelDb As New DALIMAGENS.LogotiposRelatoriosEnsinoBasico(DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Columns.Fk_Escola, IDEscola)

        Dim logoBy As Byte() = Nothing
        Dim printLogo As Boolean = (logoRelDb.RodapeOficioNaImpressaoHasValue AndAlso logoRelDb.RodapeOficioNaImpressao)

        If Not logoRelDb.RodapeOficio Is DBNull.Value Then logoBy = logoRelDb.RodapeOficio

        If ConformeConfiguracao AndAlso Not printLogo Then logoBy = Nothing

        Return logoBy
    End Function

#Region "Documentos Notificacao Professores"
    ''' <summary>
    ''' Saves an attachment already linked to the given notification.
    ''' </summary>
    Public Sub GravaDocumentosNotificacoes(fkNotificacao As Integer, nomeFicheiro As String, doc As Byte())
        Dim lin As New AnexosNotificacoesProfessore
        lin.Fk_NotificacaoProfessor = fkNotificacao
        lin.NomeAnexo = nomeFicheiro
        lin.FicheiroAnexo = doc

        lin.Save()
    End Sub

    ''' <summary>
    ''' Overload without the notification key: Fk_NotificacaoProfessor is left unset, and the key
    ''' assigned by Save is returned.
    ''' </summary>
    Public Function GravaDocumentosNotificacoes(nomeFicheiro As String, doc As Byte()) As Integer
        Dim lin As New AnexosNotificacoesProfessore
        lin.NomeAnexo = nomeFicheiro
        lin.FicheiroAnexo = doc

        lin.Save()

        Return lin.Pk_AnexosNotificacoesProfessores
    End Function
#End Region


    ''' <summary>
    ''' Maps each student id to its photo bytes; students without a row are absent from the
    ''' dictionary. The whole id list goes into a single IN query.
    ''' </summary>
    Public Function DaFotosAlunos(ids As IEnumerable(Of Integer)) As Dictionary(Of Integer, Byte())
        Dim imagens = DB.Select.From(Imagem.Schema).Where(Imagem.Columns.Fk_Aluno).In(ids).ExecuteAsCollection(Of ImagemCollection)()
        Dim result As New Dictionary(Of Integer, Byte())

        For Each img As Imagem In imagens
            ' Indexer assignment rather than Add, so a repeated Fk_Aluno overwrites the earlier
            ' entry instead of throwing, and the last row read wins.
            result(img.Fk_Aluno) = img.ImagemX
        Next
        Return result
    End Function

    Public Function GetFotosAlunosAsZipByAnoLetivo(anoLetivo As Integer) As Byte()
        ' Zips the photos of the students GetPKAlunos returns for that school year.
        Dim ids = GLOBAL_.AlunoService.GetPKAlunos(anoLetivo)
        Return GetFotosAlunosAsZip(ids)
    End Function

    Public Function GetFotosAlunosAsZipTodas() As Byte()
        ' Takes each student with a non-null image once, via Distinct, from the whole table.
        Dim ids = DataTables.ColumnAsList(DB.Select($"Distinct {Imagem.Columns.Fk_Aluno}").From(Imagem.Schema).Where(Imagem.Columns.ImagemX).IsNotNull.ExecuteDataSet.Tables(0))
        Return GetFotosAlunosAsZip(ids)
    End Function

    ''' <summary>
    ''' Builds an in-memory zip with one entry per student photo, named by process number. Returns
    ''' Nothing for an empty id list, for no matching rows, or when no entry was written.
    ''' </summary>
    Public Function GetFotosAlunosAsZip(idsAlunos As List(Of Integer)) As Byte()
        If idsAlunos Is Nothing OrElse Not idsAlunos.Any Then Return Nothing
        ' The ids are joined into the text of the IN list used by both queries below.
        Dim ids = idsAlunos.ToCsv

        ' Counting first lets an empty result return before the zip, connection and reader are
        ' opened.
        Dim tot = Q(MilaLia.Core.Shared.BdItem.ImagensDataConnection, $"SELECT count(Fk_Aluno) tot FROM [Imagem] WHERE Fk_Aluno in ({ids}) ", EmptyParam).FirstCell(Of Integer)(0)
        If tot = 0 Then Return Nothing

        Dim sql As String = $"SELECT Fk_Aluno,Imagem FROM [Imagem] WHERE Fk_Aluno in ({ids}) "

        ' Maps student id to process number; a student missing from this map is skipped below and
        ' gets no entry.
        Dim dicProcessos = (New GLOBAL_.AlunoService).GetProcessosAlunos(idsAlunos)
        Dim idsZiped As New List(Of Integer)

        Using ms = New MemoryStream()
            Using zipStream = New ZipOutputStream(ms)
                Using conn = ImagensDataConnection.DBFactory.OpenDbConnection()
                    Using sqlCommand As SqlClient.SqlCommand = DirectCast(conn.CreateCommand(), SqlClient.SqlCommand)
                        sqlCommand.CommandText = sql
                        ' With SequentialAccess, the columns of each row must be read in order:
                        ' Fk_Aluno at index 0 before the image at index 1.
                        Using dr As SqlClient.SqlDataReader = sqlCommand.ExecuteReader(CommandBehavior.SequentialAccess)
                            ' The loop actually ends when Read returns False; HasRows only guards
                            ' the first pass.
                            While dr.HasRows
                                If Not dr.Read Then Exit While

                                Dim idAluno = dr.GetInt32(0)
                                If Not dicProcessos.ContainsKey(idAluno) Then
                                    Continue While
                                End If

                                Dim sqlFoto = dr.GetSqlBinary(1)
                                ' A null image value is skipped and produces no entry.
                                If sqlFoto.IsNull Then Continue While
                                Dim foto = sqlFoto.Value

                                If foto Is Nothing Then Continue While

                                ' Only the first photo per student is written; idsZiped also
                                ' records whether any entry was added at all.
                                If idsZiped.Contains(idAluno) Then
                                    Continue While
                                End If

                                idsZiped.Add(idAluno)


                                Dim idProcesso = dicProcessos(idAluno)

                                ' The entry name is the process number plus .jpg, so process 1234
                                ' gives 1234.jpg; the bytes are written as stored, whatever their
                                ' real format.
                                Dim ze = New ZipEntry(idProcesso.ToString() & ".jpg")
                                zipStream.PutNextEntry(ze)
                                zipStream.Write(foto, 0, foto.Length)
                                zipStream.CloseEntry()
                            End While
                        End Using
                    End Using

                End Using
                ' Finish writes the archive's closing directory, so it must run before the buffer
                ' is read, or the bytes would not form a complete zip.
                zipStream.Finish()
                ' The bytes are taken after closing, since ToArray still works on a closed
                ' MemoryStream.
                zipStream.Close()
                ms.Close()
                ' If every row was skipped, Nothing is returned instead of the empty archive.
                If Not idsZiped.Any Then Return Nothing
                Return ms.ToArray()
            End Using
        End Using


    End Function


End Class
End Namespace
