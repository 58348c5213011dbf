' Manages images and file attachments for staff records: report logos, staff photos, general staff
' documents, training-action documents, and attachments for performance reviews, observed lessons,
' qualifications and criminal-record documents. Reads go through SubSonic queries, ActiveRecord
' objects or parameterised SQL run by Q against the Empresa database, and rows are mapped into
' DTOs with defaults for nulls. Every delete of a photo or attachment first loads the record, so
' its keys and file name can go into a log entry through TabelasGeraisService before the row is
' removed. Category -999 in DocumentosPessoal separates criminal-record documents from the general
' document list. The photo ZIP export streams image rows from a separate image connection.
Imports SubSonic
Imports InovarDal.DALIMAGENS
Imports System.IO
Imports System.Data.SqlClient
Imports TalroZo.GLOBAL_
Imports ICSharpCode.SharpZipLib.Zip
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL
Imports MilaLia.Core.[Shared]

Namespace Pessoal
    Public Class ImagensService
        ''' <summary>
        ''' Builds the report-logo DTO with the raw image bytes for the school logo and the ministry
        ''' logo. The constructor's defaults stay in place for any column that is DBNull.
        ''' </summary>
        Public Function DaLogotiposRelatoriosByte(ByVal IDEscola As Integer) As DTOLogotiposRelatoriosByte

            Dim _DTOLogotiposRelatoriosByte As New DTOLogotiposRelatoriosByte(Nothing, Nothing, "C", Nothing, "D", "D", True, True, True)
            ' Loads the logo record by matching the school key column against IDEscola.
            Dim _LogotiposRelatoriosPessoal As New LogotiposRelatoriosPessoal(LogotiposRelatoriosEnsinoBasico.Columns.Fk_Escola, IDEscola)

            If _LogotiposRelatoriosPessoal.LogotipoEscola IsNot DBNull.Value Then
                _DTOLogotiposRelatoriosByte.Logotipo_Escola = _LogotiposRelatoriosPessoal.LogotipoEscola
            End If

            If _LogotiposRelatoriosPessoal.LogotipoMinisterio IsNot DBNull.Value Then
                _DTOLogotiposRelatoriosByte.Logotipo_ME = _LogotiposRelatoriosPessoal.LogotipoMinisterio
            End If

            ' A true flag gives position "D" and a false flag gives "E". When the flag has no
            ' value, the position keeps the default the constructor set.
            If _LogotiposRelatoriosPessoal.LogotipoEscolaDireitaHasValue Then
                _DTOLogotiposRelatoriosByte.LogotipoEscola_Posicao = If(_LogotiposRelatoriosPessoal.LogotipoEscolaDireita, "D", "E")
            End If

            Return _DTOLogotiposRelatoriosByte
        End Function

        ''' <summary>
        ''' Same flow as DaLogotiposRelatoriosByte, but each stored byte array is turned into an
        ''' image through UtilService.ConvertByteArrayToImage. Report code that needs images rather
        ''' than bytes can use this result directly.
        ''' </summary>
        Public Function DaLogotiposRelatorios(ByVal pkEscola As Integer) As DTOLogotiposRelatorios

            'utiliza service para obter imagens dos logotipos
            Dim _DTOLogotiposRelatorios = New DTOLogotiposRelatorios(Nothing, Nothing, "C", Nothing, "D", "D", True, True, True)
            Dim _UtilService As New UtilService
            Dim _LogotiposRelatoriosPessoal As New LogotiposRelatoriosPessoal(LogotiposRelatoriosEnsinoBasico.Columns.Fk_Escola, pkEscola)

            If _LogotiposRelatoriosPessoal.LogotipoEscola IsNot DBNull.Value Then
                _DTOLogotiposRelatorios.Logotipo_Escola = _UtilService.ConvertByteArrayToImage(_LogotiposRelatoriosPessoal.LogotipoEscola)
            End If

            If _LogotiposRelatoriosPessoal.LogotipoMinisterio IsNot DBNull.Value Then
                _DTOLogotiposRelatorios.Logotipo_ME = _UtilService.ConvertByteArrayToImage(_LogotiposRelatoriosPessoal.LogotipoMinisterio)
            End If

            If _LogotiposRelatoriosPessoal.LogotipoEscolaDireitaHasValue Then
                _DTOLogotiposRelatorios.LogotipoEscola_Posicao = If(_LogotiposRelatoriosPessoal.LogotipoEscolaDireita, "D", "E")
            End If

            Return _DTOLogotiposRelatorios
        End Function

#Region "Mapa de Pessoal"
        ''' <summary>
        ''' Returns an open reader with a single row set shaped as Content (the logo bytes) and an
        ''' empty ContentType. The caller owns the reader and must close it.
        ''' </summary>
        Public Function DaFotoLogotipoEscola(ByVal IDEscola As Integer) As IDataReader

            Dim _DataReader As IDataReader = DB.Select(LogotiposRelatoriosPessoal.Columns.LogotipoEscola + " AS [Content], '' AS ContentType").
                From(LogotiposRelatoriosPessoal.Schema).
                Where(LogotiposRelatoriosPessoal.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteReader()

            Return _DataReader
        End Function

        ''' <summary>
        ''' Same shape as DaFotoLogotipoEscola, but Content holds the ministry logo column.
        ''' </summary>
        Public Function DaFotoLogotipoMinisterio(ByVal IDEscola As Integer) As IDataReader

            Dim _DataReader As IDataReader = DB.Select(LogotiposRelatoriosPessoal.Columns.LogotipoMinisterio + " AS [Content], '' AS ContentType").
                From(LogotiposRelatoriosPessoal.Schema).
                Where(LogotiposRelatoriosPessoal.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteReader()

            Return _DataReader
        End Function

#End Region

#Region "Documentos Pessoal"
        ''' <summary>
        ''' Devolve a listagem dos documentos de um determinado docente
        ''' </summary>
        Public Function GetDocumentosPessoal(ByVal FKPessoal As Integer) As List(Of DTODocumentoPessoal)
            ' Each row becomes one DTO. Rows arrive newest first because the query orders them by
            ' DataDocumento descending.
            Dim _Lista As New List(Of DTODocumentoPessoal)

            ' Category -999 marks criminal-record documents, which the Registo Criminal methods
            ' handle separately. Those documents are kept out of this list.
            Dim DT_NoList As List(Of Integer) = (New Integer() {-999}).ToList
            ' SQL NOT IN is never true for a NULL category, so the explicit OR IS NULL is needed
            ' to keep uncategorised documents. The parenthesised group ensures the staff filter
            ' applies to both branches.
            Dim _DSDocumentos As DataSet = DB.Select().
                                From(DocumentosPessoal.Schema).
                                Where(DocumentosPessoal.Columns.Fk_Pessoal).IsEqualTo(FKPessoal).
                                AndExpression(DocumentosPessoal.Columns.Fk_TipoCategoriaDocumento).NotIn(DT_NoList).
                                Or(DocumentosPessoal.Columns.Fk_TipoCategoriaDocumento).IsNull().
                                CloseExpression().
                                OrderDesc(DocumentosPessoal.Columns.DataDocumento).
                                ExecuteDataSet()

            Dim _UtilService As New UtilService
            ' Loads the category list once, before the loop, so each row's category name is
            ' resolved in memory instead of by a new query.
            Dim _DTList = (New TabelasGeraisService).GetTipoCategoriaDocumentos(False)

            For Each _Row As DataRow In _DSDocumentos.Tables(0).Rows
                ' A NULL document column becomes an empty byte array, so the DTO never receives
                ' DBNull for the file content.
                Dim _Documento As Byte() = _UtilService.TryGetValue(Of Byte())(_Row("Documento"), New Byte() {})
                Dim _DataDocumento As String = ""
                Dim _NumeroDocumento As String = ""
                Dim _Entidade As String = ""
                Dim _Descricao As String = ""
                Dim _NomeDocumento As String = ""

                _DataDocumento = _UtilService.TryGetValue(_Row("DataDocumento"), "")
                ' Stored dates are parsed and reformatted as zero-padded day/month/year text. An
                ' empty value stays empty and is not parsed.
                If _DataDocumento <> "" Then
                    _DataDocumento = UtilService.CDateMinha(_DataDocumento).To_ddmmyyyy_ZeroPadded
                End If

                _NumeroDocumento = _UtilService.TryGetValue(_Row("NumeroDocumento"), "")
                _Entidade = _UtilService.TryGetValue(_Row("Entidade"), "")
                _NomeDocumento = _UtilService.TryGetValue(_Row("NomeFicheiro"), "")
                _Descricao = _UtilService.TryGetValue(_Row("Descricao"), "")

                ' A NULL category gives 0. The category name then stays empty unless the loaded
                ' list contains a key of 0.
                Dim _TipoCategoriaDocumento As Integer = DataRows.Try(_Row, DocumentosPessoal.Columns.Fk_TipoCategoriaDocumento, 0)
                Dim _deCategoria As String = ""
                If _DTList.Exists(Function(x) x._PKTipoCategoriaDocumento = _TipoCategoriaDocumento) Then
                    _deCategoria = _DTList.FirstOrDefault(Function(x) x._PKTipoCategoriaDocumento = _TipoCategoriaDocumento)._CategoriaDocumento
                End If

                ' The RGPD flag defaults to False when the column is missing or NULL.
                _Lista.Add(New DTODocumentoPessoal(_Row("Pk_DocumentoPessoal"),
                                                   _Row("FK_Pessoal"),
                                                   _DataDocumento,
                                                   _NumeroDocumento,
                                                   _Entidade,
                                                   _Documento,
                                                   _NomeDocumento,
                                                   _Descricao,
                                                   _TipoCategoriaDocumento,
                                                   _deCategoria,
                                                   DataRows.Try(Of Boolean)(_Row, "SinalizacaoRGPD", False)))
            Next
            Return _Lista
        End Function

        ''' <summary>
        ''' Faz save de um documento de um determinado docente
        ''' </summary>
        Public Sub SaveDocumentoPessoal(ByVal dto As DTODocumentoPessoal, ByVal LogUtilizadorIP As String)
            ' A DTO with no staff key is ignored silently and nothing is written.
            If dto.FK_Pessoal = 0 Then Exit Sub

            ' Loads the existing row by its key. The same object is then overwritten and saved, so
            ' a key that matches no row ends up saving a new record.
            Dim _DocPessoal As New DocumentosPessoal(dto.PK_DocumentoPessoal)

            ' The RGPD change is audited only for an existing record whose flag already has a
            ' value. The audit must run before the assignments below, because it reads the old
            ' description and flag from _DocPessoal.
            If dto.PK_DocumentoPessoal > 0 AndAlso _DocPessoal.SinalizacaoRGPDHasValue Then
                If (Not _DocPessoal.SinalizacaoRGPD = dto._RGPD) Then
                    Dim _PessoalServiceNew As New PessoalServiceNew

                    ' The log entry pairs the old description and flag with the new ones, for
                    ' example "Contrato (False)" and "Contrato (True)".
                    _PessoalServiceNew.SaveAlteracaoIdentificacao(dto.FK_Pessoal, "DOCUMENTOS - RGPD", _DocPessoal.Descricao & " (" & _DocPessoal.SinalizacaoRGPD & ")", dto.Descricao_Ficheiro & " (" & dto._RGPD & ")", LogUtilizadorIP)
                End If
            End If

            _DocPessoal.Fk_Pessoal = dto.FK_Pessoal
            ' The DTO carries the date as text, which CDateMinha parses back into a date.
            _DocPessoal.DataDocumento = UtilService.CDateMinha(dto.Data_Documento)
            ' The document number is always cleared on save, whatever the DTO holds.
            _DocPessoal.NumeroDocumento = ""
            _DocPessoal.Entidade = dto.Entidade_Doc
            _DocPessoal.NomeFicheiro = dto.Nome_Ficheiro
            _DocPessoal.Descricao = dto.Descricao_Ficheiro
            _DocPessoal.Documento = dto.Documento_Anexo
            _DocPessoal.Fk_TipoCategoriaDocumento = dto._FKTipoCategoriaDocumento
            _DocPessoal.SinalizacaoRGPD = dto._RGPD
            _DocPessoal.Save(LogUtilizadorIP)
        End Sub

        Public Sub DeleteDocumentoPessoal(ByVal IDDocPessoal As Integer)
            ' Deletes by primary key with no log entry, unlike the attachment deletes further
            ' down.
            DocumentosPessoal.Delete(IDDocPessoal)
        End Sub

        ''' <summary>
        ''' Returns Nothing when no row has this key. The mapping matches GetDocumentosPessoal, but
        ''' this lookup does not exclude category -999.
        ''' </summary>
        Public Function GetDadosDocumentoPessoal(ByVal IDDocPessoal As Integer) As DTODocumentoPessoal
            Dim _UtilService As New UtilService

            Dim _DSDocPessoal As DataSet = DB.Select().
                                From(DocumentosPessoal.Schema).
                                Where(DocumentosPessoal.Columns.Pk_DocumentoPessoal).IsEqualTo(IDDocPessoal).
                                ExecuteDataSet()
            Dim _DTODocPess As DTODocumentoPessoal = Nothing
            Dim _DTList = (New TabelasGeraisService).GetTipoCategoriaDocumentos(False)

            For Each _Row As DataRow In _DSDocPessoal.Tables(0).Rows
                Dim _Documento As Byte() = _UtilService.TryGetValue(Of Byte())(_Row("Documento"), New Byte() {})
                Dim _DataDocumento As String = ""
                Dim _NumeroDocumento As String = ""
                Dim _Entidade As String = ""
                Dim _Descricao As String = ""
                Dim _NomeDocumento As String = ""

                _DataDocumento = _UtilService.TryGetValue(_Row("DataDocumento"), "")
                If _DataDocumento <> "" Then
                    _DataDocumento = UtilService.CDateMinha(_DataDocumento).To_ddmmyyyy_ZeroPadded
                End If

                _NumeroDocumento = _UtilService.TryGetValue(_Row("NumeroDocumento"), "")
                _Entidade = _UtilService.TryGetValue(_Row("Entidade"), "")
                _NomeDocumento = _UtilService.TryGetValue(_Row("NomeFicheiro"), "")
                _Descricao = _UtilService.TryGetValue(_Row("Descricao"), "")

                Dim _TipoCategoriaDocumento As Integer = DataRows.Try(_Row, DocumentosPessoal.Columns.Fk_TipoCategoriaDocumento, 0)
                Dim _deCategoria As String = ""
                If _DTList.Exists(Function(x) x._PKTipoCategoriaDocumento = _TipoCategoriaDocumento) Then
                    _deCategoria = _DTList.FirstOrDefault(Function(x) x._PKTipoCategoriaDocumento = _TipoCategoriaDocumento)._CategoriaDocumento
                End If

                ' The key is unique, so the loop runs at most once. The DTO is built from the
                ' single matching row.
                _DTODocPess = New DTODocumentoPessoal(_Row("Pk_DocumentoPessoal"),
                                                      _Row("FK_Pessoal"),
                                                      _DataDocumento,
                                                      _NumeroDocumento,
                                                      _Entidade,
                                                      _Documento,
                                                      _NomeDocumento,
                                                      _Descricao,
                                                      _TipoCategoriaDocumento,
                                                      _deCategoria,
                                                      DataRows.Try(Of Boolean)(_Row, "SinalizacaoRGPD", False))
            Next

            Return _DTODocPess
        End Function
#End Region

#Region "Documentos Pessoal Accao de Formação"
        ''' <summary>
        ''' Returns the documents of one training action, sorted by file name. A NULL document
        ''' becomes an empty byte array, while the file name and description are passed as raw row
        ''' values.
        ''' </summary>
        Public Function GetDocumentosPessoalAccaoFormacao(ByVal FKPessoalAccaoFormacao As Integer) As List(Of DTODocumentoPessoalAccaoFormacao)

            Dim _Lista As New List(Of DTODocumentoPessoalAccaoFormacao)

            Dim _DSDocumentos As DataSet = DB.Select().
                                From(DocumentosPessoalAccaoFormacao.Schema).
                                Where(DocumentosPessoalAccaoFormacao.Columns.Fk_PessoalAccaoFormacao).IsEqualTo(FKPessoalAccaoFormacao).
                                OrderAsc(DocumentosPessoalAccaoFormacao.Columns.NomeFicheiro).
                                ExecuteDataSet()

            Dim _UtilService As New UtilService

            For Each _Row As DataRow In _DSDocumentos.Tables(0).Rows
                Dim _Documento As Byte() = _UtilService.TryGetValue(Of Byte())(_Row("Documento"), New Byte() {})
                _Lista.Add(New DTODocumentoPessoalAccaoFormacao(_Row("Pk_DocumentoPessoalAccaoFormacao"),
                                                                _Row("FK_Pessoal"),
                                                                _Row("FK_PessoalAccaoFormacao"),
                                                                _Documento,
                                                                _Row("NomeFicheiro"),
                                                                _Row("Descricao")))
            Next
            Return _Lista
        End Function

        Public Sub SaveDocumentoPessoalAccaoFormacao(ByVal IDDocumentoPessoalAccaoFormcacao As Integer, ByVal IDPessoal As Integer, ByVal IDPessoalAccaoFormacao As Integer, ByVal NomeFicheiro As String, ByVal Descricao As String, ByVal Documento As Byte(), ByVal LogUtilizadorIP As String)
            ' Or evaluates both sides, so a zero in either key skips the save without raising an
            ' error.
            If IDPessoal = 0 Or IDPessoalAccaoFormacao = 0 Then Exit Sub

            ' A key that matches no row gives a new record, which Save then inserts.
            Dim _DocPessoalAccao As New DocumentosPessoalAccaoFormacao(IDDocumentoPessoalAccaoFormcacao)
            _DocPessoalAccao.Fk_Pessoal = IDPessoal
            _DocPessoalAccao.Fk_PessoalAccaoFormacao = IDPessoalAccaoFormacao
            _DocPessoalAccao.NomeFicheiro = NomeFicheiro
            _DocPessoalAccao.Descricao = Descricao
            _DocPessoalAccao.Documento = Documento
            _DocPessoalAccao.Save(LogUtilizadorIP)
        End Sub

        Public Sub DeleteDocumentoPessoalAccaoFormacao(ByVal IDDocPessoalAccaoFormacao As Integer)
            DocumentosPessoalAccaoFormacao.Delete(IDDocPessoalAccaoFormacao)
        End Sub

        ''' <summary>
        ''' Returns Nothing when the key matches no row. The Documento value is passed straight from
        ''' the row, so a NULL column reaches the DTO as DBNull rather than an empty array.
        ''' </summary>
        Public Function GetDadosDocumentoPessoalAccaoFormacao(ByVal IDDocPessoalAccaoFormacao As Integer) As DTODocumentoPessoalAccaoFormacao

            Dim DS_DocPessoalAFormacao As DataSet = DB.Select().
                                From(DocumentosPessoalAccaoFormacao.Schema).
                                Where(DocumentosPessoalAccaoFormacao.Columns.Pk_DocumentoPessoalAccaoFormacao).IsEqualTo(IDDocPessoalAccaoFormacao).
                                ExecuteDataSet()

            Dim _DTODocPessAcao As DTODocumentoPessoalAccaoFormacao = Nothing

            For Each _Row As DataRow In DS_DocPessoalAFormacao.Tables(0).Rows
                _DTODocPessAcao = New DTODocumentoPessoalAccaoFormacao(_Row("PK_DocumentoPessoalAccaoFormacao"),
                                                                       _Row("FK_Pessoal"),
                                                                       _Row("FK_PessoalAccaoFormacao"),
                                                                       _Row("Documento"),
                                                                       _Row("NomeFicheiro"),
                                                                       _Row("Descricao"))
            Next

            Return _DTODocPessAcao
        End Function
#End Region

#Region "Fotos de Pessoal"

        ''' <summary>
        ''' Turns the staff photo list into a grid DataTable. The staff key fills PK_Aluno, and the
        ''' staff name fills both Nome and NomeAluno.
        ''' </summary>
        Public Function DaListaPessoalFotosDataTable(ByVal Processo As Integer, ByVal Letra As String) As DataTable
            Dim _DT As New DataTable

            _DT.Columns.Add("PK_Aluno", GetType(Integer))
            _DT.Columns.Add("Processo", GetType(Integer))
            _DT.Columns.Add("Nome", GetType(String))
            _DT.Columns.Add("NomeAluno", GetType(String))
            _DT.Columns.Add("Docente", GetType(String))
            _DT.Columns.Add("Foto", GetType(System.Drawing.Image))
            _DT.Columns.Add("PK_Imagem", GetType(Integer))
            _DT.Columns.Add("TemFoto", GetType(String))

            ' The table holds only its schema at this point, so AcceptChanges just marks that
            ' starting state.
            _DT.AcceptChanges()

            Dim lista As List(Of DTOFotosPessoal)
            lista = DaListaPessoalFotos(Processo, Letra)

            For Each _aluno In lista
                Dim _Tem As String = "Sem Foto"
                ' TemFoto is "Com Foto" only when an image record exists (PK_ImagemPessoal is not
                ' 0), and "Sem Foto" otherwise.
                If _aluno.PK_ImagemPessoal <> 0 Then _Tem = "Com Foto"
                _DT.Rows.Add(_aluno.FK_Pessoal, _aluno.Numero_Processo, _aluno.Nome_Pessoal, _aluno.Nome_Pessoal, _aluno.Pessoal_Docente, _aluno.Foto_Pessoal, _aluno.PK_ImagemPessoal, _Tem)
            Next

            Return _DT
        End Function

        ''' <summary>
        ''' Selects active, non-deleted staff sorted by name, then loads each person's image record
        ''' one at a time. This costs one extra lookup per staff member.
        ''' </summary>
        Private Function DaListaPessoalFotos(ByVal Processo As Integer, ByVal Letra As String) As List(Of DTOFotosPessoal)

            Dim _Ds As New DataSet
            Dim UTIL As New UtilService

            ' A non-zero Processo filters on the exact process number and ignores Letra. Otherwise
            ' Letra is used as a LIKE pattern as given, so the caller must supply any wildcard,
            ' for example "A%".
            If Processo <> 0 Then
                _Ds = InovarDal.DALPESSOAL.DB.Select(InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal, InovarDal.DALPESSOAL.Pessoal.Columns.Numproc, InovarDal.DALPESSOAL.Pessoal.Columns.Nome, InovarDal.DALPESSOAL.Pessoal.Columns.Docente).
              From(InovarDal.DALPESSOAL.Pessoal.Schema).
              Where(InovarDal.DALPESSOAL.Pessoal.Columns.Numproc).IsEqualTo(Processo).
              And(InovarDal.DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0).
              And(InovarDal.DALPESSOAL.Pessoal.Columns.Activo).IsNotEqualTo(0).
              OrderAsc(InovarDal.DALPESSOAL.Pessoal.Columns.Nome).
              ExecuteDataSet()

            Else
                _Ds = InovarDal.DALPESSOAL.DB.Select(InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal, InovarDal.DALPESSOAL.Pessoal.Columns.Numproc, InovarDal.DALPESSOAL.Pessoal.Columns.Nome, InovarDal.DALPESSOAL.Pessoal.Columns.Docente).
              From(InovarDal.DALPESSOAL.Pessoal.Schema).
              Where(InovarDal.DALPESSOAL.Pessoal.Columns.Nome).Like(Letra).
              And(InovarDal.DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0).
              And(InovarDal.DALPESSOAL.Pessoal.Columns.Activo).IsNotEqualTo(0).
              OrderAsc(InovarDal.DALPESSOAL.Pessoal.Columns.Nome).
              ExecuteDataSet()
            End If
            Dim _Lista As New List(Of DTOFotosPessoal)

            For Each Ficheiro As DataRow In _Ds.Tables(0).Rows()
                Dim Docente As String = "D"
                ' Only a trimmed value of exactly "N" counts as non-teaching. Any other value,
                ' including an empty one, is mapped to "D".
                If (Trim(Ficheiro("Docente"))) = "N" Then Docente = "N"
                ' Finds the image record by staff key. When there is none, the record is new, so
                ' its key and image carry defaults into the DTO.
                Dim campos As New Imagens_Pessoal(Imagens_Pessoal.Fk_PessoalColumn.ColumnName, Ficheiro("Pk_Pessoal"))
                _Lista.Add(New DTOFotosPessoal(campos.Pk_ImagensPessoal, Ficheiro("Pk_Pessoal"), Ficheiro("Nome"), Ficheiro("Numproc"), Docente, UTIL.ConvertByteArrayToImage(campos.Imagem)))
            Next
            Return _Lista
        End Function

        Public Function VerificaPessoalTemFoto(ByVal IDPessoal As Integer) As Boolean
            Dim _Pessoal_Imagem As New Imagens_Pessoal(Imagens_Pessoal.Columns.Fk_Pessoal, IDPessoal)

            ' IsNew means no image row exists for this staff key. The check only looks for the row
            ' and does not test whether the image column has data.
            Return Not _Pessoal_Imagem.IsNew
        End Function

        Public Function GetPKImagemPessoal(ByVal pkPessoal As Integer) As Integer
            Dim PKImagemPessoal As Integer

            Dim ActiveRecord = New Imagens_Pessoal(Imagens_Pessoal.Columns.Fk_Pessoal, pkPessoal)

            ' Staff without an image record get 0, the Integer default.
            If Not ActiveRecord.IsNew Then
                PKImagemPessoal = ActiveRecord.Pk_ImagensPessoal
            End If

            Return PKImagemPessoal
        End Function

        ''' <summary>
        ''' Passing an existing image key updates that row. A key that matches no row creates a new
        ''' one. The result is the key the record holds after Save.
        ''' </summary>
        Public Function GravaFotoPessoal(ByVal IDImagem As Integer, ByVal IDPessoal As Integer, ByVal Foto As Byte(), ByVal LogUtilizadorIP As String) As Integer
            Dim _Pessoal_Imagem As New Imagens_Pessoal(IDImagem)
            _Pessoal_Imagem.Fk_Pessoal = IDPessoal
            _Pessoal_Imagem.Imagem = Foto
            _Pessoal_Imagem.Save(LogUtilizadorIP)

            Return _Pessoal_Imagem.Pk_ImagensPessoal
        End Function

        Public Sub DeleteFotoPessoal(ByVal PKImagem As Integer, ByVal FKPessoal As Integer, ByVal LogUtilizadorIP As String)

            Dim _TabelasGeraisService As New TabelasGeraisService
            ' The log entry is written before the delete. FKPessoal is only used in the log text
            ' and does not limit which row is deleted.
            _TabelasGeraisService.SaveRegistoLOG(DateTime.Now.Year, "APAGOU FOTO PESSOAL MANUAL", "Apagou Foto PK:" & PKImagem & ", FKPessoal:" & FKPessoal & "", Nothing, LogUtilizadorIP)

            SubSonic.ActiveRecord(Of Imagens_Pessoal).Delete(PKImagem)

        End Sub

        Public Function GetFotoPessoal(ByVal pkPessoal As Integer) As Byte()
            Dim _Pessoal_Imagem As New Imagens_Pessoal(Imagens_Pessoal.Columns.Fk_Pessoal, pkPessoal)

            ' Gives an empty array instead of Nothing when the image is missing, so callers can
            ' check Length without a null test.
            If _Pessoal_Imagem.Imagem Is Nothing Then Return New Byte() {}

            Return _Pessoal_Imagem.Imagem
        End Function

        Public Function GetFotoPessoalByIdUtilizador(ByVal idUser As Integer) As Byte()
            Dim idPessoal = PessoalService.DaIDPessoalPeloIDUtilizador(idUser)

            ' An unlinked user gives Nothing, while a linked user with no photo gives an empty
            ' array. Callers must handle both results.
            If idPessoal = 0 Then Return Nothing

            Return GetFotoPessoal(idPessoal)
        End Function
        ''' <summary>
        ''' Returns the subset of the given staff keys that have a non-NULL image. The keys are
        ''' queried in batches of at most 2000 so that each IN list stays bounded.
        ''' </summary>
        Public Shared Function IdsPessoalComFotos(idsPessoal As List(Of Integer)) As List(Of Integer)
            Dim idPessoalComFoto As New List(Of Integer)

            For Each arrayIds In (New UtilService).GetSplittedList(idsPessoal, 2000)
                ' Distinct removes repeated keys within a batch when a staff member has several
                ' image rows. Results from different batches are appended without further
                ' de-duplication.
                Dim idsDocentesComFoto = DB.Select(Imagens_Pessoal.Columns.Fk_Pessoal).
                                            From(Imagens_Pessoal.Schema).
                                            Where(Imagens_Pessoal.Columns.Fk_Pessoal).In(arrayIds).
                                            And(Imagens_Pessoal.Columns.Imagem).IsNotNull.
                                            ExecuteDataSet.Tables(0).Distinct.ToList

                If idsDocentesComFoto.Any Then
                    idPessoalComFoto.AddRange(idsDocentesComFoto)
                End If
            Next

            Return idPessoalComFoto
        End Function

        Public Function GetFotoPessoalAsBase64(ByVal pkPessoal As Integer) As String
            Dim Foto = GetFotoPessoal(pkPessoal)

            If Foto Is Nothing Then Return String.Empty

            Return Convert.ToBase64String(Foto)
        End Function
        ''' <summary>
        ''' Builds an in-memory ZIP of photos for teaching staff (type 1) or other staff (type 2).
        ''' It returns Nothing when there is no staff, no image row, or no image with data.
        ''' </summary>
        Public Function GetFotosPessoalAsZip(ByVal UtilizadorLOG As String, ByVal Docentes As Boolean) As Byte()

            Dim _tipo As Integer = 0
            If Docentes Then _tipo = 1 Else _tipo = 2
            Dim list As List(Of DTOListaPessoal) = (New PessoalService).DaListaPessoal(True, _tipo)
            Dim allIDs As List(Of Integer) = list.Select(Function(x) x.PK_Pessoal).Distinct().ToList()
            If allIDs Is Nothing OrElse Not allIDs.Any Then
                Return Nothing
            End If

            ' The key list is joined into comma-separated text and inlined into both the count
            ' query and the read query. The keys come from the Integer list, so only numbers
            ' appear in the SQL.
            Dim part = allIDs.ToCsv
            Dim FilesCount As Integer = 0
            ' Counts image rows, including rows with NULL images. This allows an early return
            ' before any logging or ZIP work, but a non-zero count does not guarantee that a photo
            ' will be written.
            FilesCount = Q(BdItem.Empresa, $"SELECT count(FK_Pessoal) tot FROM [Imagens_Pessoal] WHERE FK_Pessoal in ({part}) ", EmptyParam).FirstCell(Of Integer)(0)
            If FilesCount = 0 Then
                Return Nothing
            End If

            Dim command As String = $"SELECT FK_Pessoal, Imagem FROM [Imagens_Pessoal] WHERE FK_Pessoal in ({part}) "
            Dim _pessoalComFoto As New List(Of Integer)


            Dim TABService As New TabelasGeraisService
            ' The export is logged as soon as at least one image row exists, even if the ZIP later
            ' turns out empty.
            TABService.SaveRegistoLOG(DateTime.Now.Year, "EXPORTOU FOTOS DE PESSOAL", "Gerou ficheiro de exportação de fotos", Nothing, UtilizadorLOG)

            Using memoryStream = New MemoryStream(),
                  zipStream = New ZipOutputStream(memoryStream)

                Using con As IDbConnection = InovarDal.ImagensDataConnection.DBFactory.OpenDbConnection(),
                         cmd = CType(con.CreateCommand(), SqlClient.SqlCommand)

                    cmd.CommandText = command
                    ' SequentialAccess streams large image columns, but columns must then be read
                    ' in order. Column 0 (the key) has to be read before column 1 (the image), or
                    ' the earlier value is no longer available.
                    Using reader = cmd.ExecuteReader(CommandBehavior.SequentialAccess)

                        While reader.HasRows
                            If reader.Read() = False Then
                                Exit While
                            End If

                            Dim idPessoal As Integer = reader.GetInt32(0)
                            Dim aluno = list.FirstOrDefault(Function(x) x.PK_Pessoal = idPessoal)

                            ' Skips rows whose key has no matching entry in the staff list,
                            ' because the entry name comes from that list.
                            If aluno Is Nothing Then
                                Continue While
                            End If

                            Dim sqlPhoto = reader.GetSqlBinary(1)
                            Dim photo As Byte() = If(sqlPhoto.IsNull, Nothing, sqlPhoto.Value)

                            If photo Is Nothing Then
                                Continue While
                            End If

                            ' Only the first photo per staff member is written. A second row for
                            ' the same key would otherwise create a duplicate entry name in the
                            ' archive.
                            If _pessoalComFoto.Contains(idPessoal) Then
                                Continue While
                            End If

                            _pessoalComFoto.Add(idPessoal)

                            ' The entry is named after the process number, for example 1234 gives
                            ' "1234.jpg". The bytes are written as stored, whatever their real
                            ' format.
                            Dim zipEntry As New ZipEntry($"{aluno.NumProcesso.ToString}.jpg")

                            zipStream.PutNextEntry(zipEntry)
                            zipStream.Write(photo, 0, photo.Length)
                            zipStream.CloseEntry()
                        End While

                    End Using

                End Using

                ' Finish writes the ZIP central directory, which the archive needs to be readable.
                ' The bytes are extracted afterwards, because MemoryStream.ToArray still works
                ' after the stream is closed.
                zipStream.Finish()
                zipStream.Close()
                memoryStream.Close()

                ' Covers the case where every row had a NULL image or an unknown key, so the count
                ' check passed but no entry was written.
                If Not _pessoalComFoto.Any Then
                    Return Nothing
                End If

                Return memoryStream.ToArray()
            End Using
        End Function

#End Region

#Region "Pessoal Avaliação de Desempenho"
        ''' <summary>
        ''' Fills the attachment fields of the given DTO from the first live (not deleted)
        ''' attachment linked to the performance review. With key 0 or no match, the DTO is returned
        ''' unchanged.
        ''' </summary>
        Public Function GetAnexoPessoalAvaliacaoDesempenho(ByVal PKAvaliacaoDesempenho As Integer, ByVal dto As DTOPessoalAvalDesempAnexo) As DTOPessoalAvalDesempAnexo
            If PKAvaliacaoDesempenho = 0 Then Return dto

            Dim SelectQuery = "SELECT * "
            SelectQuery &= "FROM " & Tables.Pessoal_AvaliacaoDesempenho & " "
            SelectQuery &= "WHERE (" & Pessoal_AvaliacaoDesempenho.Fk_AvaliacaoDesempenhoColumn.QualifiedName & " = @PK) AND (" & Pessoal_AvaliacaoDesempenho.DeletedOnColumn.QualifiedName & " IS NULL)"

            Dim dt As DataTable = Q(BdItem.Empresa, SelectQuery, Parameter("PK", PKAvaliacaoDesempenho))
            If dt.Rows.Count > 0 Then
                ' Missing columns fall back to 0, an empty name and an empty byte array.
                dto._PKAnexo = dt.Rows(0).Try("PK_Pessoal_AvalDesempenho", 0)
                dto._NomeFicheiro = dt.Rows(0).Try("NomeFicheiro", "")
                dto._Anexo = dt.Rows(0).Try("Ficheiro", New Byte() {})
            End If

            Return dto
        End Function

        ''' <summary>
        ''' Loads the attachment first so that its review key and file name can be written to the
        ''' log before the row is deleted. Key 0 does nothing.
        ''' </summary>
        Public Sub DeleteAnexoPessoalAvaliacaoDesempenho(ByVal PKAnexo As Integer, ByVal FKPessoal As Integer, ByVal UtilizadorLog As String)
            If PKAnexo = 0 Then Exit Sub

            Dim _AnexoPessoal_AvalDesemp As New Pessoal_AvaliacaoDesempenho(PKAnexo)
            Dim _TabelasGeraisService As New TabelasGeraisService


            _TabelasGeraisService.SaveRegistoLOG(DateTime.Now.Year, "APAGOU ANEXO AVALIACAO DESEMPENHO", "Apagou PK:" & PKAnexo & "; FKPessoal:" & FKPessoal & "; PKAvalDesemp:" & _AnexoPessoal_AvalDesemp.Fk_AvaliacaoDesempenho & "; NomeAnexo:" & _AnexoPessoal_AvalDesemp.NomeFicheiro & "", Nothing, UtilizadorLog)

            Pessoal_AvaliacaoDesempenho.Delete(PKAnexo)

        End Sub

        ''' <summary>
        ''' Same lookup, but matched on the school mobility review key. Unlike
        ''' GetAnexoPessoalAvaliacaoDesempenho, finding no row resets the DTO to key -1, an empty
        ''' name and no content.
        ''' </summary>
        Public Function GetAnexoPessoalAvalDesempEscMob(ByVal PKAvalDesempEscMob As Integer, ByVal dto As DTOPessoalAvalDesempAnexo) As DTOPessoalAvalDesempAnexo
            If PKAvalDesempEscMob = 0 Then Return dto

            Dim SelectQuery = "SELECT * "
            SelectQuery &= "FROM " & Tables.Pessoal_AvaliacaoDesempenho & " "
            SelectQuery &= "WHERE (" & Pessoal_AvaliacaoDesempenho.Fk_PessoalAvalDesempMobilizaEscColumn.QualifiedName & " = @PK) AND (" & Pessoal_AvaliacaoDesempenho.DeletedOnColumn.QualifiedName & " IS NULL)"

            Dim dt As DataTable = Q(BdItem.Empresa, SelectQuery, Parameter("PK", PKAvalDesempEscMob))
            If dt.Rows.Count > 0 Then
                dto._PKAnexo = dt.Rows(0).Try("PK_Pessoal_AvalDesempenho", 0)
                dto._NomeFicheiro = dt.Rows(0).Try("NomeFicheiro", "")
                dto._Anexo = dt.Rows(0).Try("Ficheiro", New Byte() {})
            Else
                dto._PKAnexo = -1
                dto._NomeFicheiro = ""
                dto._Anexo = Nothing
            End If

            Return dto
        End Function

        ''' <summary>
        ''' Logs the mobility review key and file name of the attachment, then deletes it by primary
        ''' key. Key 0 does nothing.
        ''' </summary>
        Public Sub DeleteAnexoPessoalAvalDesempEscMob(ByVal PKAnexo As Integer, ByVal FKPessoal As Integer, ByVal UtilizadorLog As String)
            If PKAnexo = 0 Then Exit Sub

            Dim _AnexoPessoal_AvalDesemp As New Pessoal_AvaliacaoDesempenho(PKAnexo)
            Dim _TabelasGeraisService As New TabelasGeraisService


            _TabelasGeraisService.SaveRegistoLOG(DateTime.Now.Year, "APAGOU ANEXO AVALIACAO DESEMPENHO ESC MOB", "Apagou PK:" & PKAnexo & "; FKPessoal:" & FKPessoal & "; PKAvalDesempEscMob:" & _AnexoPessoal_AvalDesemp.Fk_PessoalAvalDesempMobilizaEsc & "; NomeAnexo:" & _AnexoPessoal_AvalDesemp.NomeFicheiro & "", Nothing, UtilizadorLog)

            Pessoal_AvaliacaoDesempenho.Delete(PKAnexo)

        End Sub

#End Region

#Region "Pessoal Avaliação de Desempenho Aulas Observadas"
        ''' <summary>
        ''' Fills the DTO from the first live attachment linked to an observed-lesson record. With
        ''' key 0 or no match, the DTO is returned unchanged.
        ''' </summary>
        Public Function GetAnexoPessoalAvaliacaoDesempAulasOBS(ByVal PKAvaliacaoAulaObs As Integer, ByVal dto As DTOPessoalAvalDesempAulasObsAnexo) As DTOPessoalAvalDesempAulasObsAnexo
            If PKAvaliacaoAulaObs = 0 Then Return dto

            Dim SelectQuery = "SELECT * "
            SelectQuery &= "FROM " & Tables.Pessoal_AvaliacaoDesempAulasOB & " "
            SelectQuery &= "WHERE (" & Pessoal_AvaliacaoDesempAulasOB.Fk_PessoalAulasObservadasColumn.QualifiedName & " = @PK) AND (" & Pessoal_AvaliacaoDesempAulasOB.DeletedOnColumn.QualifiedName & " IS NULL)"

            Dim dt As DataTable = Q(BdItem.Empresa, SelectQuery, Parameter("PK", PKAvaliacaoAulaObs))
            If dt.Rows.Count > 0 Then
                dto._PKAnexo = dt.Rows(0).Try("PK_PessoalAvaliacaoDesempAulasOBS", 0)
                dto._NomeFicheiro = dt.Rows(0).Try("NomeFicheiro", "")
                dto._Anexo = dt.Rows(0).Try("Ficheiro", New Byte() {})
            End If

            Return dto
        End Function

        ''' <summary>
        ''' Loads the observed-lesson attachment so that its parent key and file name go into the
        ''' log before the delete. Key 0 does nothing.
        ''' </summary>
        Public Sub DeleteAnexoPessoalAvaliacaoDesempAulasOBS(ByVal PKAnexo As Integer, ByVal FKPessoal As Integer, ByVal UtilizadorLog As String)
            If PKAnexo = 0 Then Exit Sub

            Dim _AnexoPessoal_AvalDesempAulasOBS As New Pessoal_AvaliacaoDesempAulasOB(PKAnexo)
            Dim _TabelasGeraisService As New TabelasGeraisService


            _TabelasGeraisService.SaveRegistoLOG(DateTime.Now.Year, "APAGOU ANEXO AVALIACAO DESEMPENHO AULAS OBSERVADAS", "Apagou PK:" & PKAnexo & "; FKPessoal:" & FKPessoal & "; PKPessoalAulaOBS:" & _AnexoPessoal_AvalDesempAulasOBS.Fk_PessoalAulasObservadas & "; NomeAnexo:" & _AnexoPessoal_AvalDesempAulasOBS.NomeFicheiro & "", Nothing, UtilizadorLog)

            Pessoal_AvaliacaoDesempAulasOB.Delete(PKAnexo)

        End Sub

#End Region

#Region "Pessoal Habilitação"
        ''' <summary>
        ''' Fills the DTO from the first live qualification document linked to the qualification
        ''' record. With key 0 or no match, the DTO is returned unchanged.
        ''' </summary>
        Public Function GetAnexoPessoalHabilitacao(ByVal PKPessoalHabilitacao As Integer, ByVal dto As DTOHabilitacoesPessoal.DTOPessoalHabilitacaoAnexo) As DTOHabilitacoesPessoal.DTOPessoalHabilitacaoAnexo
            If PKPessoalHabilitacao = 0 Then Return dto

            Dim SelectQuery = "SELECT * "
            SelectQuery &= "FROM " & Tables.Pessoal_DocHabilitacao & " "
            SelectQuery &= "WHERE (" & Pessoal_DocHabilitacao.Fk_PessoalHabilitacaoColumn.QualifiedName & " = @PK) AND (" & Pessoal_DocHabilitacao.DeletedOnColumn.QualifiedName & " IS NULL)"

            Dim dt As DataTable = Q(BdItem.Empresa, SelectQuery, Parameter("PK", PKPessoalHabilitacao))
            If dt.Rows.Count > 0 Then
                dto._PKAnexo = dt.Rows(0).Try("PK_PessoalDocHabilitacao", 0)
                dto._NomeFicheiro = dt.Rows(0).Try("NomeFicheiro", "")
                dto._Anexo = dt.Rows(0).Try("Ficheiro", New Byte() {})
            End If

            Return dto
        End Function

        ''' <summary>
        ''' Logs the qualification key and file name, then deletes the document by primary key. Key
        ''' 0 does nothing.
        ''' </summary>
        Public Sub DeleteAnexoPessoalHabilitacao(ByVal PKAnexo As Integer, ByVal FKPessoal As Integer, ByVal UtilizadorLog As String)
            If PKAnexo = 0 Then Exit Sub

            Dim _AnexoPessoal_Habilitacao As New Pessoal_DocHabilitacao(PKAnexo)
            Dim _TabelasGeraisService As New TabelasGeraisService


            _TabelasGeraisService.SaveRegistoLOG(DateTime.Now.Year, "APAGOU ANEXO HABILITACAO", "Apagou PK:" & PKAnexo & "; FKPessoal:" & FKPessoal & "; PKPessoalHabilit:" & _AnexoPessoal_Habilitacao.Fk_PessoalHabilitacao & "; NomeAnexo:" & _AnexoPessoal_Habilitacao.NomeFicheiro & "", Nothing, UtilizadorLog)

            Pessoal_DocHabilitacao.Delete(PKAnexo)

        End Sub
#End Region


#Region "Registo Criminal"
        ''' <summary>
        ''' Returns the key of the first category -999 document for this staff member. Returning
        ''' Nothing from an Integer function gives 0, so 0 means there is none.
        ''' </summary>
        Public Function CheckAnexoPessoalRegistoCriminal(ByVal FKPessoal As Integer) As Integer
            If FKPessoal = 0 Then Return 0

            Dim SelectQuery = "SELECT * "
            SelectQuery &= "FROM " & Tables.DocumentosPessoal & " "
            SelectQuery &= "WHERE (" & DocumentosPessoal.Fk_PessoalColumn.QualifiedName & " = @PK) AND (" & DocumentosPessoal.Fk_TipoCategoriaDocumentoColumn.QualifiedName & " = -999)"

            Dim dt As DataTable = Q(BdItem.Empresa, SelectQuery, Parameter("PK", FKPessoal))
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0).Try("PK_DocumentoPessoal", 0)
            Else
                Return Nothing
            End If

        End Function

        ''' <summary>
        ''' Returns (key, file name, bytes) for a criminal-record document. A key of 0, a missing
        ''' row, or a row from another category all give (0, "", empty array).
        ''' </summary>
        Public Function GetAnexoPessoalRegistoCriminal(ByVal PKAnexo As Integer) As Tuple(Of Integer, String, Byte())
            If PKAnexo = 0 Then Return Tuple.Create(Of Integer, String, Byte())(0, "", New Byte() {})

            Dim SelectQuery = "SELECT * "
            SelectQuery &= "FROM " & Tables.DocumentosPessoal & " "
            ' The category filter stops this method from returning an ordinary staff document even
            ' when the key exists.
            SelectQuery &= "WHERE (" & DocumentosPessoal.Pk_DocumentoPessoalColumn.QualifiedName & " = @PK) AND (" & DocumentosPessoal.Fk_TipoCategoriaDocumentoColumn.QualifiedName & " = -999)"

            Dim dt As DataTable = Q(BdItem.Empresa, SelectQuery, Parameter("PK", PKAnexo))
            If dt.Rows.Count > 0 Then
                Return Tuple.Create(Of Integer, String, Byte())(dt.Rows(0).Try("PK_DocumentoPessoal", 0), dt.Rows(0).Try("NomeFicheiro", ""), dt.Rows(0).Try("Documento", New Byte() {}))
            Else
                Return Tuple.Create(Of Integer, String, Byte())(0, "", New Byte() {})
            End If

        End Function

        ''' <summary>
        ''' Logs the staff key and file name, then deletes the row by key. The category is not
        ''' checked here.
        ''' </summary>
        Public Sub DeleteAnexoRegistoCriminal(ByVal PKAnexo As Integer, ByVal FKPessoal As Integer, ByVal UtilizadorLog As String)
            If PKAnexo = 0 Then Exit Sub

            Dim _AnexoPessoal_RegCrime As New DocumentosPessoal(PKAnexo)
            Dim _TabelasGeraisService As New TabelasGeraisService


            _TabelasGeraisService.SaveRegistoLOG(DateTime.Now.Year, "APAGOU ANEXO REGISTO CRIMINAL", "Apagou PK:" & PKAnexo & "; FKPessoal:" & FKPessoal & "; NomeAnexo:" & _AnexoPessoal_RegCrime.NomeFicheiro & "", Nothing, UtilizadorLog)

            DocumentosPessoal.Delete(PKAnexo)

        End Sub

        ''' <summary>
        ''' Saves a criminal-record document and returns its key, or 0 when no staff key is given.
        ''' Number, entity and description are always cleared, and the date is set to the time of
        ''' saving.
        ''' </summary>
        Public Function SaveAnexoPessoalRegistoCriminal(ByVal PKAnexo As Integer, ByVal FKPessoal As Integer, ByVal NomeFicheiro As String, ByVal Anexo As Byte(), ByVal LogUtilizadorIP As String) As Integer
            If FKPessoal = 0 Then Return 0

            Dim _AnexoPessoalRegCriminal As New DocumentosPessoal(PKAnexo)
            _AnexoPessoalRegCriminal.Fk_Pessoal = FKPessoal
            _AnexoPessoalRegCriminal.DataDocumento = Date.Now
            _AnexoPessoalRegCriminal.NumeroDocumento = ""
            _AnexoPessoalRegCriminal.Entidade = ""
            _AnexoPessoalRegCriminal.NomeFicheiro = NomeFicheiro
            _AnexoPessoalRegCriminal.Descricao = ""
            _AnexoPessoalRegCriminal.Documento = Anexo
            ' Category -999 is what the Registo Criminal lookups filter on and what
            ' GetDocumentosPessoal excludes. Changing it would move the document into the general
            ' list.
            _AnexoPessoalRegCriminal.Fk_TipoCategoriaDocumento = -999
            ' Criminal-record documents are always saved with the RGPD flag set to True.
            _AnexoPessoalRegCriminal.SinalizacaoRGPD = True
            _AnexoPessoalRegCriminal.Save(LogUtilizadorIP)

            Return _AnexoPessoalRegCriminal.Pk_DocumentoPessoal
        End Function

#End Region


    End Class
End Namespace
