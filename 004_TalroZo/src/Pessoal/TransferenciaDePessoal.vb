' Moves staff records between schools and keeps track of the transfer requests that go with them.
' On the sending side, GeraFicheiro builds one RegistoPessoal per staff key through BuildObject
' and serializes the list. CompactaFicheiro then writes that text to a .sr file and packs it into
' a password-protected zip. On the receiving side, a zip file or stored blob is unzipped,
' deserialized by GetListaPessoalImportar and mapped to list DTOs; GuardaFicheiro inserts new
' staff from it, while UpdateInfoFuncionario overwrites an existing person section by section.
' Transfer rows and request rows are created, listed, marked handled and soft-deleted through
' D_TransferenciaFuncionario and D_PedidoTransferenciaFuncionario, and both zip directions read
' the password from the same credential key.
Imports TalroZo.DALDTOs
Imports InovarDal.DALPESSOAL
Imports Ionic.Zip

Namespace Pessoal
    ''' <summary>
    ''' The class has no fields. Every method builds its own service and data objects, so calls can
    ''' come in any order and share state only through the database and the file system.
    ''' </summary>
    Public Class TransferenciaDePessoal
        ''' <summary>
        ''' Bundle of everything exported for one staff member. Each property is a data object built
        ''' from the staff key in BuildObject and written back by its Grava method in
        ''' GuardaFicheiro. It is the element type of the serialized .sr text, so renaming or
        ''' removing a property changes what is serialized and read back on the other side.
        ''' </summary>
        Public Class RegistoPessoal
            Public Property Pessoal As ObjPessoal
            Public Property PessoalCargo As ObjPessoalCargo
            Public Property PessoalDescendente As ObjPessoalDescendente
            Public Property PessoalDesconto As ObjPessoalDesconto
            Public Property PessoalDiasSemanaSubRefeicao As ObjPessoalDiasSemanaSubrefeicao
            Public Property PessoalEscalo As ObjPessoalEscalo
            ''' <summary>
            ''' Scale table for the person, kept apart from PessoalEscalo. GuardaFicheiro passes its
            ''' EscalaoXML list into PessoalEscalo.Grava and falls back to an empty list when this
            ''' property or that list is Nothing.
            ''' </summary>
            Public Property TabelaEscaloes As ObjPessoalEscalo.ObjEscaloes
            Public Property PessoalEstagio As ObjPessoalEstagio
            Public Property PessoalHabilitaco As ObjPessoalHabilitaco
            Public Property PessoalSubsidioFamiliar As ObjPessoalSubsidioFamiliar
            Public Property PessoalSubstTemporarium As ObjPessoalSubstTemporarium
            Public Property PessoalProgressaoCarreira As ObjPessoalProgressaoCarreira
            ''' <summary>
            ''' Service time, built from the staff key like the others and saved by Tempo.Grava
            ''' after the career progression step.
            ''' </summary>
            Public Property Tempo As Tempos
            ''' <summary>
            ''' Discount table. GuardaFicheiro passes its TabelaDescontosXML to
            ''' PessoalDesconto.Grava, or Nothing when this property is Nothing.
            ''' </summary>
            Public Property TabDescontos As ObjTabelaDescontos
            Public Property PessoalAccaoFormacao As ObjRegBioAccaoFormacao
            Public Property PessoalAvalDesempenho As ObjPessoalAvalDesempenho
            Public Property PessoalAulasObservadas As ObjPessoalAulasObservadas
        End Class

        ''' <summary>
        ''' Builds the export text. Each dictionary key is a staff key, and its value tells
        ''' ObjPessoal whether attached documents go in. Records follow the dictionary's key
        ''' enumeration order, and an empty dictionary yields the serialized form of an empty list.
        ''' </summary>
        Public Function GeraFicheiro(lPkPessoal As Dictionary(Of Integer, Boolean)) As String
            ' All records are collected in memory first, so the whole export is built before any
            ' text exists.
            Dim Lst As New List(Of RegistoPessoal)
            For Each PkPessoal As Integer In lPkPessoal.Keys
                ' The dictionary value is the attachments flag for that one key only.
                Lst.Add(BuildObject(PkPessoal, lPkPessoal(PkPessoal)))
            Next

            ' GetListaPessoalImportar(String) reads this text back as List(Of RegistoPessoal), so
            ' both sides must use the same element type.
            Return MilaLia.Core.Extensions.WcfSerialization.Serialize(Lst)
        End Function

        ''' <summary>
        ''' Writes the serialized text as ExpInov.sr inside CaminhoFicheiro, zips it as ExpInov.zip
        ''' in the same folder and deletes the .sr on both outcomes. It returns the zip's full path,
        ''' or Nothing when Zip.Compress reports failure. The folder is joined with a literal
        ''' backslash: for "C:\exp" the result is "C:\exp\ExpInov.zip".
        ''' </summary>
        Public Function CompactaFicheiro(Registos As String, CaminhoFicheiro As String) As String
            ' The names are fixed, so WriteAllText below overwrites any ExpInov.sr already in that
            ' folder.
            Dim SrNome = "ExpInov.sr"
            Dim ZipNome = "ExpInov.zip"

            ' Both DescompactaFicheiro overloads read the .sr back with the same Encoding.Default,
            ' so writer and reader must share it.
            IO.File.WriteAllText(CaminhoFicheiro & "\" & SrNome, Registos, System.Text.Encoding.Default)

            ' The password comes from the credential store under PESSOAL_ZIP_EXPORT. The ?.
            ' operator passes Nothing when GetLogin returns no credential, and the same key is
            ' read again when unzipping.
            Dim cred As i9.Services.CredentialManager.Credential = i9.Services.CredentialManager.Service.GetLogin(i9.Services.CredentialManager.LoginKeys.PESSOAL_ZIP_EXPORT.Id)

            ' On failure the temporary .sr is still removed before returning Nothing, so callers
            ' only get a path when the archive was written.
            If Not Zip.Compress(CaminhoFicheiro, SrNome, ZipNome, cred?.Password) Then
                IO.File.Delete(CaminhoFicheiro & "\" & SrNome)
                Return Nothing
            End If

            ' The success path also removes the .sr, leaving only the zip in the folder.
            IO.File.Delete(CaminhoFicheiro & "\" & SrNome)

            Return CaminhoFicheiro & "\" & ZipNome
        End Function

        ''' <summary>
        ''' Opens a zip on disk, validates its entry paths, extracts everything into CaminhoDescomp
        ''' and reads the first .sr file found there. The text is deserialized into RegistoPessoal
        ''' records. Each record becomes a DTOListaPessoalImportacaoGalmelio whose key, process
        ''' number, name, docente flag, ID number and Cf come from the record's PessoalXML, with the
        ''' full record kept alongside for the later save.
        ''' </summary>
        Public Function DescompactaFicheiro(CaminhoFicheiro As String, CaminhoDescomp As String) As List(Of DTOListaPessoalImportacaoGalmelio)
            Dim LstDefinitiva As New List(Of DTOListaPessoalImportacaoGalmelio)
            Dim ListaOG As New List(Of RegistoPessoal)

            ' The Using block closes the archive before the extracted files are read below.
            Using zip As ZipFile = ZipFile.Read(CaminhoFicheiro)
                ' The password must be set before ExtractAll, which decrypts the entries with it.
                Dim cred As i9.Services.CredentialManager.Credential = i9.Services.CredentialManager.Service.GetLogin(i9.Services.CredentialManager.LoginKeys.PESSOAL_ZIP_EXPORT.Id)
                zip.Password = cred?.Password
                ' Validation runs before ExtractAll, so a bad entry throws an IOException and
                ' nothing is extracted.
                ValidaEntradasZip(zip, CaminhoDescomp)
                ' OverwriteSilently replaces same-named files left in the folder by earlier
                ' imports, without prompting.
                zip.ExtractAll(CaminhoDescomp, ExtractExistingFileAction.OverwriteSilently)
            End Using

            ' The destination folder is not emptied first, so a .sr file already there is also a
            ' candidate. With no .sr file at all, First throws InvalidOperationException.
            Dim array As String() = IO.Directory.GetFiles(CaminhoDescomp, "*.sr")

            ' Reads with Encoding.Default, the same encoding CompactaFicheiro used when writing.
            Dim Registos = IO.File.ReadAllText(array.First, System.Text.Encoding.Default)

            ListaOG = GetListaPessoalImportar(Registos)

            ' One DTO per record, in file order. An empty record list returns an empty list, which
            ' OpenFicheiroPessoal reports as an unreadable file.
            For Each Registo In ListaOG
                Dim objp As New GalmelioDal.DALPESSOAL.Pessoal
                ' FromXML fills objp from the person's XML, and its result replaces the fresh
                ' instance. Only that parsed copy feeds the DTO columns.
                objp = TalroZoExtensions.FromXML(objp, Registo.Pessoal.PessoalXML)
                LstDefinitiva.Add(New DTOListaPessoalImportacaoGalmelio(objp.Pk_Pessoal, objp.Numproc, objp.Nome, objp.Docente, objp.NumeroIdentificacao, objp.Cf, Registo))
            Next

            Return LstDefinitiva
        End Function

        ''' <summary>
        ''' Same steps as the path-based overload, but the zip is read from a byte array, as stored
        ''' in the Dados column of a transfer row. OpenFicheiroPessoal is its caller here.
        ''' </summary>
        Private Function DescompactaFicheiro(Fich As Byte(), CaminhoDescomp As String) As List(Of DTOListaPessoalImportacaoGalmelio)
            Dim LstDefinitiva As New List(Of DTOListaPessoalImportacaoGalmelio)
            Dim ListaOG As New List(Of RegistoPessoal)

            ' The MemoryStream wraps the bytes without writing the archive to disk; only the
            ' extracted entries reach CaminhoDescomp.
            Using zip As ZipFile = ZipFile.Read(New IO.MemoryStream(Fich))
                Dim cred As i9.Services.CredentialManager.Credential = i9.Services.CredentialManager.Service.GetLogin(i9.Services.CredentialManager.LoginKeys.PESSOAL_ZIP_EXPORT.Id)
                zip.Password = cred?.Password
                ValidaEntradasZip(zip, CaminhoDescomp)
                zip.ExtractAll(CaminhoDescomp, ExtractExistingFileAction.OverwriteSilently)
            End Using

            Dim array As String() = IO.Directory.GetFiles(CaminhoDescomp, "*.sr")

            Dim Registos = IO.File.ReadAllText(array.First, System.Text.Encoding.Default)

            ' Same deserialization and DTO mapping as in the path-based overload.
            ListaOG = GetListaPessoalImportar(Registos)

            For Each Registo In ListaOG
                Dim objp As New GalmelioDal.DALPESSOAL.Pessoal
                objp = TalroZoExtensions.FromXML(objp, Registo.Pessoal.PessoalXML)
                LstDefinitiva.Add(New DTOListaPessoalImportacaoGalmelio(objp.Pk_Pessoal, objp.Numproc, objp.Nome, objp.Docente, objp.NumeroIdentificacao, objp.Cf, Registo))
            Next

            Return LstDefinitiva
        End Function

        ''' <summary>
        ''' Rejects any entry whose resolved path falls outside the extraction folder. An empty or
        ''' Nothing folder means the current directory. GetFullPath resolves ".." segments: with
        ''' base "C:\imp\", an entry "..\x.sr" resolves to "C:\x.sr", which does not start with the
        ''' base and throws.
        ''' </summary>
        Private Sub ValidaEntradasZip(zip As ZipFile, CaminhoDescomp As String)
            Dim basePath As String = IO.Path.GetFullPath(If(String.IsNullOrEmpty(CaminhoDescomp), ".", CaminhoDescomp))
            ' The trailing separator stops a sibling folder from passing the prefix test. Without
            ' it, base "C:\imp" would also match "C:\imp2\x.sr".
            If Not basePath.EndsWith(IO.Path.DirectorySeparatorChar.ToString()) Then
                basePath &= IO.Path.DirectorySeparatorChar
            End If
            For Each entrada As ZipEntry In zip.Entries
                ' For an entry with an absolute name, Path.Combine returns that name unchanged,
                ' and it then fails the prefix test like any other escape.
                Dim destino As String = IO.Path.GetFullPath(IO.Path.Combine(basePath, entrada.FileName))
                ' Case is ignored, so "C:\IMP\x.sr" passes for base "C:\imp\".
                If Not destino.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) Then
                    Throw New IO.IOException("Entrada inválida no ficheiro: " & entrada.FileName)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Builds the export record for one staff key by constructing each data object from that
        ''' key. ComDocumentosAnexos only reaches ObjPessoal.
        ''' </summary>
        Public Function BuildObject(idPessoal As Integer, ComDocumentosAnexos As Boolean) As RegistoPessoal
            Dim Regist As New RegistoPessoal
            ' Only the person object receives the attachments flag; the other objects are built
            ' from the key alone.
            Regist.Pessoal = New ObjPessoal(idPessoal, ComDocumentosAnexos)
            Regist.PessoalCargo = New ObjPessoalCargo(idPessoal)
            Regist.PessoalDescendente = New ObjPessoalDescendente(idPessoal)
            Regist.PessoalDesconto = New ObjPessoalDesconto(idPessoal)
            Regist.PessoalDiasSemanaSubRefeicao = New ObjPessoalDiasSemanaSubrefeicao(idPessoal)
            Regist.PessoalEscalo = New ObjPessoalEscalo(idPessoal)
            Regist.TabelaEscaloes = New ObjPessoalEscalo.ObjEscaloes(idPessoal)
            Regist.PessoalEstagio = New ObjPessoalEstagio(idPessoal)
            Regist.PessoalHabilitaco = New ObjPessoalHabilitaco(idPessoal)
            Regist.PessoalSubsidioFamiliar = New ObjPessoalSubsidioFamiliar(idPessoal)
            Regist.PessoalSubstTemporarium = New ObjPessoalSubstTemporarium(idPessoal)
            Regist.PessoalProgressaoCarreira = New ObjPessoalProgressaoCarreira(idPessoal)
            Regist.Tempo = New Tempos(idPessoal)
            ' The discount table is built with the constant 1 instead of idPessoal, so every
            ' exported record carries the same table.
            Regist.TabDescontos = New ObjTabelaDescontos(1)
            Regist.PessoalAccaoFormacao = New ObjRegBioAccaoFormacao(idPessoal)
            Regist.PessoalAvalDesempenho = New ObjPessoalAvalDesempenho(idPessoal)
            Regist.PessoalAulasObservadas = New ObjPessoalAulasObservadas(idPessoal)

            Return Regist
        End Function


        ''' <summary>
        ''' Inverse of the serialization in GeraFicheiro; it expects the text produced there.
        ''' </summary>
        Public Function GetListaPessoalImportar(texto As String) As List(Of RegistoPessoal)
            Return MilaLia.Core.Extensions.WcfSerialization.Deserialize(Of List(Of RegistoPessoal))(texto)
        End Function

        ''' <summary>
        ''' Turns records that are already deserialized into list DTOs, in the same way
        ''' DescompactaFicheiro does, for callers holding the records in memory.
        ''' </summary>
        Public Function GetListaPessoalImportar(ListaP As List(Of RegistoPessoal)) As List(Of DTOListaPessoalImportacaoGalmelio)
            Dim pessoalListGalmelio As New List(Of DTOListaPessoalImportacaoGalmelio)

            For Each pessoa In ListaP
                Dim objp As New GalmelioDal.DALPESSOAL.Pessoal
                objp = TalroZoExtensions.FromXML(objp, pessoa.Pessoal.PessoalXML)
                pessoalListGalmelio.Add(New DTOListaPessoalImportacaoGalmelio(objp.Pk_Pessoal, objp.Numproc, objp.Nome, objp.Docente, objp.NumeroIdentificacao, objp.Cf, pessoa))
            Next

            Return pessoalListGalmelio
        End Function

        ''' <summary>
        ''' Inserts each record as a staff member and returns one status line per record: "text
        ''' (NIF: n) » Importado" or "» Não Importado". GravaPessoal decides whether the person is
        ''' created, taking VerificaNIF. For an imported person, every sub-record is saved against
        ''' the new key. The person is then reactivated and flagged for IGEFE export, and a user
        ''' registration is saved. When PKTransferencia is positive, the transfer row is also marked
        ''' handled.
        ''' </summary>
        Public Function GuardaFicheiro(LPessoal As List(Of RegistoPessoal), PKTransferencia As Integer, UTilizadorLOG As String, FKPessoalTratouPedido As Integer, VerificaNIF As Boolean) As List(Of String)
            Dim ListaInformacao As New List(Of String)

            ' One service instance serves every record in the loop.
            Dim pessoalservice As New PessoalService
            ' The log user is prefixed and cut to 50 characters. "T.P.I.P - " takes 10 of them, so
            ' a 45-character user name keeps only its first 40.
            Dim UtilizadorParaLOG As String = Left("T.P.I.P - " & UTilizadorLOG, 50)

            For Each Registo As RegistoPessoal In LPessoal
                ' Item1 is the new staff key, and Item2 and Item3 build the status text. The same
                ' prefixed log user goes to every save below.
                Dim valores = Registo.Pessoal.GravaPessoal(UtilizadorParaLOG, VerificaNIF)
                Dim PKPessoal As Integer = valores.Item1
                Dim Texto = valores.Item2 & " (NIF: " & valores.Item3 & ")"
                ' A key of 0 means GravaPessoal created nothing: the record is reported, and no
                ' sub-record is written.
                If PKPessoal = 0 Then
                    ListaInformacao.Add(Texto & " » Não Importado")
                Else
                    ' Sub-records are saved only after the person exists, since each Grava
                    ' receives PKPessoal as the owner key.
                    Registo.PessoalCargo.Grava(PKPessoal, UtilizadorParaLOG)
                    Registo.PessoalDescendente.Grava(PKPessoal, UtilizadorParaLOG)
                    ' When the record carries no discount table, Nothing is passed on instead of
                    ' its XML.
                    If Not Registo.TabDescontos Is Nothing Then
                        Registo.PessoalDesconto.Grava(PKPessoal, Registo.TabDescontos.TabelaDescontosXML, UtilizadorParaLOG)
                    Else
                        Registo.PessoalDesconto.Grava(PKPessoal, Nothing, UtilizadorParaLOG)
                    End If
                    Registo.PessoalDiasSemanaSubRefeicao.Grava(PKPessoal, UtilizadorParaLOG)
                    ' Starts as an empty list, so Grava never receives Nothing when the scale
                    ' table or its XML list is missing.
                    Dim EscaloesXML As New List(Of String)
                    If Not Registo.TabelaEscaloes Is Nothing Then
                        If Not Registo.TabelaEscaloes.EscalaoXML Is Nothing Then
                            EscaloesXML = Registo.TabelaEscaloes.EscalaoXML
                        End If
                    End If
                    Registo.PessoalEscalo.Grava(PKPessoal, EscaloesXML, UtilizadorParaLOG)
                    Registo.PessoalEstagio.Grava(PKPessoal, UtilizadorParaLOG)
                    Registo.PessoalHabilitaco.Grava(PKPessoal, UtilizadorParaLOG)
                    Registo.PessoalSubsidioFamiliar.Grava(PKPessoal, UtilizadorParaLOG)
                    Registo.PessoalSubstTemporarium.Grava(PKPessoal, UtilizadorParaLOG)
                    ' From 1 to 15 January, by the server clock, career progression is not saved;
                    ' on 16 January or in any other month it is. The empty Then branch is what
                    ' makes this a skip.
                    If Date.Now.Month = 1 AndAlso Date.Now.Day <= 15 Then
                    Else
                        Registo.PessoalProgressaoCarreira.Grava(PKPessoal, UtilizadorParaLOG)
                    End If
                    ' Service time and the later sections are saved regardless of the date.
                    Registo.Tempo.Grava(PKPessoal, UtilizadorParaLOG)
                    Registo.PessoalAccaoFormacao.Grava(PKPessoal, UtilizadorParaLOG)
                    Registo.PessoalAvalDesempenho.Grava(PKPessoal, UtilizadorParaLOG)
                    Registo.PessoalAulasObservadas.Grava(PKPessoal, UtilizadorParaLOG)

                    ListaInformacao.Add(Texto & " » Importado")

                    ' Reloads the saved person by its new key and clears every exit field, so the
                    ' person starts active: no leave date, no ProcessoTransferido, no exoneration,
                    ' retirement, age limit or death, and no cessation reason.
                    Dim pes As New GalmelioDal.DALPESSOAL.Pessoal(PKPessoal)
                    pes.Activo = True
                    pes.DatasaiHasValue = False
                    pes.ProcessoTransferido = ""
                    pes.ExoneracaoDR = ""
                    pes.ExoneracaoHasValue = False
                    pes.AposentacaoDR = ""
                    pes.AposentacaoDataHasValue = False
                    pes.LimiteIdadeHasValue = False
                    pes.FalecimentoHasValue = False

                    pes.Fk_MotivoCessacaoFuncao = 0
                    pes.DataCessacaoFuncaoHasValue = False
                    pes.DescricaoCessacaoFuncoes = ""

                    ' Marks the person for IGEFE export before the single Save that writes all the
                    ' fields above.
                    pes.ExportarParaIGEFE = True
                    pes.Save(UtilizadorParaLOG)

                    ' Registers the person as a user with the saved name, Cf, ID number and
                    ' process number. The e-mail is passed for two parameters, and the docente
                    ' flag is True only when Docente is "S".
                    pessoalservice.SaveRegistoUtilizador(PKPessoal, pes.Nome, pes.Cf, pes.NumeroIdentificacao, pes.Email, pes.Email, pes.Docente = "S", UtilizadorParaLOG, pes.Numproc, pes.Telemovel)

                    ' This runs inside the loop, so with several records the same transfer row is
                    ' marked again, and its handled date refreshed, for each imported person. Its
                    ' Save uses the raw UTilizadorLOG, unlike the person saves.
                    If PKTransferencia > 0 Then
                        Dim rec As New GalmelioDal.DALPESSOAL.D_TransferenciaFuncionario(PKTransferencia)
                        ' A key with no stored row yields a new entity, and IsNew then skips the
                        ' update.
                        If Not rec.IsNew Then
                            rec.PedidoTratado = True
                            rec.DataPedidoTratado = Date.Now
                            rec.Fk_PessoalTratouPedido = FKPessoalTratouPedido
                            rec.Save(UTilizadorLOG)
                        End If
                    End If
                End If

            Next

            Return ListaInformacao
        End Function

        ''' <summary>
        ''' List row for a transfer: direction, linked person, school, submission date and handled
        ''' state. The constructor copies each parameter into the matching underscore-prefixed
        ''' property. GetTransferenciasPessoal fills _PedidoAceite from the ApagouRegisto column and
        ''' _PedidoTratadoPor with a resolved name.
        ''' </summary>
        Public Class DtoTransferenciaPessoal
            Public Property _PKTransferenciaPessoal As Integer
            Public Property _TipoDeMovimentoEnvio As Boolean
            Public Property _FKPessoal As Integer
            Public Property _Processo As Integer
            Public Property _NomePessoal As String
            Public Property _CodigoEscolaMISI As String
            Public Property _NomeEscolaMISI As String
            Public Property _Observacoes As String
            Public Property _DataSubmissaoRececao As DateTime
            Public Property _PedidoTratado As Boolean
            Public Property _PedidoTratadoData As DateTime
            Public Property _PedidoAceite As Boolean
            Public Property _FKPessoalTratouPedido As Integer
            Public Property _PedidoTratadoPor As String

            ''' <summary>
            ''' GetTransferenciasPessoal passes its fourteen values by position in exactly this
            ''' order, so reordering parameters silently swaps fields of the same type.
            ''' </summary>
            Public Sub New(PKTransferenciaPessoal As Integer, TipoDeMovimentoEnvio As Boolean, FKPessoal As Integer, Processo As Integer,
                           NomePessoal As String, CodigoEscolaMISI As String, NomeEscolaMISI As String, Observacoes As String,
                           DataSubmissaoRececao As DateTime, PedidoTratado As Boolean, PedidoTratadoData As DateTime, PedidoAceite As Boolean, FKPessoalTratouPedido As Integer, PedidoTratadoPor As String)

                _PKTransferenciaPessoal = PKTransferenciaPessoal
                _TipoDeMovimentoEnvio = TipoDeMovimentoEnvio
                _FKPessoal = FKPessoal
                _Processo = Processo
                _NomePessoal = NomePessoal
                _CodigoEscolaMISI = CodigoEscolaMISI
                _NomeEscolaMISI = NomeEscolaMISI
                _Observacoes = Observacoes
                _DataSubmissaoRececao = DataSubmissaoRececao
                _PedidoTratado = PedidoTratado
                _PedidoTratadoData = PedidoTratadoData
                _PedidoAceite = PedidoAceite
                _FKPessoalTratouPedido = FKPessoalTratouPedido
                _PedidoTratadoPor = PedidoTratadoPor
            End Sub
        End Class

        ''' <summary>
        ''' Holds one field change for a staff record: description, table, column, column type, row
        ''' key, and the value before and after in five typed slots (text, bit, integer, float,
        ''' date), plus whether the change was applied. The constructor only copies its arguments.
        ''' </summary>
        Public Class DtoTransferenciaPessoalDetail
            Public Property _PKTransferenciaPessoalDetail As Integer
            Public Property _DescricaoCampo As String
            Public Property _TabelaBD As String
            Public Property _CampoBD As String
            Public Property _TipoCampoBD As AtualizacaoDadosService.TipodeCampoBD
            Public Property _PKRegistoDaTabelaBD As Integer

            Public Property _ValorInicialTexto As String
            Public Property _ValorInicialBit As Boolean
            Public Property _ValorInicialINT As Integer
            Public Property _ValorInicialFloat As Double
            Public Property _ValorInicialDate As DateTime

            Public Property _ValorTexto As String
            Public Property _ValorBit As Boolean
            Public Property _ValorINT As Integer
            Public Property _ValorFloat As Double
            Public Property _ValorDate As DateTime

            Public Property _ValorAtualizado As Boolean

            Public Sub New(PKTransferenciaPessoalDetail As Integer, DescricaoCampo As String, TabelaBD As String, CampoBD As String, TipoCampoBD As AtualizacaoDadosService.TipodeCampoBD,
                           PKRegistoDaTabelaBD As Integer, ValorInicialTexto As String, ValorInicialBit As Boolean, ValorInicialINT As Integer, ValorInicialFloat As Double, ValorInicialDate As DateTime,
                           ValorTexto As String, ValorBit As Boolean, ValorINT As Integer, ValorFloat As Double, ValorDate As DateTime, ValorAtualizado As Boolean)

                _PKTransferenciaPessoalDetail = PKTransferenciaPessoalDetail
                _DescricaoCampo = DescricaoCampo
                _TabelaBD = TabelaBD
                _CampoBD = CampoBD
                _TipoCampoBD = TipoCampoBD
                _PKRegistoDaTabelaBD = PKRegistoDaTabelaBD
                _ValorInicialTexto = ValorInicialTexto
                _ValorInicialBit = ValorInicialBit
                _ValorInicialINT = ValorInicialINT
                _ValorInicialFloat = ValorInicialFloat
                _ValorInicialDate = ValorInicialDate
                _ValorTexto = ValorTexto
                _ValorBit = ValorBit
                _ValorINT = ValorINT
                _ValorFloat = ValorFloat
                _ValorDate = ValorDate
                _ValorAtualizado = ValorAtualizado
            End Sub
        End Class

        ''' <summary>
        ''' Destination school: client key, school code and name, and the web address of its staff
        ''' service. The constructor only copies them.
        ''' </summary>
        Public Class DtoEscolaDestino
            Public Property _PKCliente As Integer
            Public Property _CodigoEscolaMISI As String
            Public Property _NomeEscolaMISI As String
            Public Property _EnderecoWebPessoal As String

            Public Sub New(PKCliente As Integer, CodigoEscolaMISI As String, NomeEscolaMISI As String, EnderecoWebPessoal As String)
                _PKCliente = PKCliente
                _CodigoEscolaMISI = CodigoEscolaMISI
                _NomeEscolaMISI = NomeEscolaMISI
                _EnderecoWebPessoal = EnderecoWebPessoal
            End Sub
        End Class

        ''' <summary>
        ''' Inserts a new transfer row. Envio tells whether this school sent the file, and Ficheiro
        ''' holds the zip bytes later read by OpenFicheiroPessoal. The row starts untreated, with no
        ''' handled date and no handler.
        ''' </summary>
        Public Sub SaveTransferenciaPessoal(Envio As Boolean, CodigoMISI As String, EscolaMISI As String, PKPessoal As Integer, NomeFuncionario As String,
                                            Observacoes As String, Ficheiro As Byte(), UtilizadorLOG As String)

            ' Key 0 gives a new, unsaved entity, so Save inserts a row.
            Dim Reg As New GalmelioDal.DALPESSOAL.D_TransferenciaFuncionario(0)
            Reg.EnvioDeFicheiro = Envio
            Reg.Fk_Pessoal = PKPessoal
            Reg.NomeFuncionario = NomeFuncionario
            Reg.CodigoEscola = CodigoMISI
            Reg.NomeEscola = EscolaMISI
            Reg.Observacoes = Observacoes
            Reg.DataSubmissaoRececao = Date.Now
            Reg.Dados = Ficheiro
            Reg.PedidoTratado = False
            ' The handled date is left empty instead of being set to the 1900 sentinel used when
            ' listing.
            Reg.DataPedidoTratadoHasValue = False
            Reg.Fk_PessoalTratouPedido = 0
            Reg.Save(UtilizadorLOG)
        End Sub

        ''' <summary>
        ''' Entry point for a file received from another school. The file is stored as a received
        ''' transfer, and the sending school's name is used as the log user. Any exception becomes a
        ''' failed ValidationResult carrying its full text, instead of propagating.
        ''' </summary>
        Public Function ReceiveProcessos(CodigoMISI As String, EscolaMISI As String, NomeFuncionario As String, Observacoes As String, Ficheiro As Byte()) As ValidationResult
            Try
                ' The staff key is 0 because the received person has no local record yet.
                SaveTransferenciaPessoal(False, CodigoMISI, EscolaMISI, 0, NomeFuncionario, Observacoes, Ficheiro, EscolaMISI)
                Return New ValidationResult(True, "Pedido registado com sucesso")
            Catch ex As Exception
                Return New ValidationResult(False, ex.ToString())
            End Try
        End Function

        ''' <summary>
        ''' Soft-deletes a transfer row: it is marked handled by FKPessoalTratou and stamped with
        ''' DeletedOn and DeletedBy, but the row stays. An unknown key returns without saving.
        ''' </summary>
        Public Sub DeletePedidoPessoal(PKRegisto As Integer, UtilizadorLOG As String, FKPessoalTratou As Integer)
            Dim Reg As New GalmelioDal.DALPESSOAL.D_TransferenciaFuncionario(PKRegisto)
            If Reg.IsNew Then
                Exit Sub
            End If
            Reg.PedidoTratado = True
            Reg.DataPedidoTratado = Date.Now
            Reg.Fk_PessoalTratouPedido = FKPessoalTratou
            Reg.DeletedOn = Date.Now
            Reg.DeletedBy = UtilizadorLOG
            Reg.Save(UtilizadorLOG)
        End Sub

        ''' <summary>
        ''' Opens the stored zip of a transfer row and returns its first staff record with a
        ''' duplicate check. The tuple holds: whether staff with that NIF already exist, a message,
        ''' the record's DTO, and the existing key. Item1 is False both on errors and when there is
        ''' no duplicate; errors show a non-empty message with a Nothing DTO.
        ''' </summary>
        Public Function OpenFicheiroPessoal(Dto As DtoTransferenciaPessoal, CaminhoDescomp As String) As Tuple(Of Boolean, String, DTOListaPessoalImportacaoGalmelio, Integer)
            Dim DtoTra As DTOListaPessoalImportacaoGalmelio = Nothing

            Dim Reg As New GalmelioDal.DALPESSOAL.D_TransferenciaFuncionario(Dto._PKTransferenciaPessoal)

            ' A missing row or a NULL Dados column returns before any unzip.
            If Reg.IsNew OrElse Reg.Dados Is DBNull.Value Then
                Return Tuple.Create(False, "Não existe registo para transferência", DtoTra, 0)
            End If

            Dim ListaPessoal = DescompactaFicheiro(Reg.Dados, CaminhoDescomp)

            ' An empty deserialized list yields this message rather than an exception.
            If ListaPessoal.Count = 0 Then
                Return Tuple.Create(False, "Não foi possivel ler o ficheiro para transferência", DtoTra, 0)
            End If

            ' Only the first record is checked and returned; any further records are ignored.
            Dim Dtomig = ListaPessoal.Item(0)

            Dim pessS As New PessoalService
            ' Checks the NIF against existing staff, passing the docente flag. Item2 is the
            ' existing process number quoted in the message, and Item3 is the key returned as
            ' Item4.
            Dim VR = pessS.VerificaNIFJaExiste(Dtomig._NIF, Dtomig._Docente)
            If VR.Item1 = True Then
                ' Item1 True still carries the parsed DTO, so the caller receives the record and
                ' the existing key together.
                Return Tuple.Create(True, "Já existe o processo " & VR.Item2 & " com este NIF (" & Dtomig._NIF & ")", Dtomig, VR.Item3)
            End If

            ' No duplicate gives Item1 False, an empty message, the DTO and key 0.
            Return Tuple.Create(False, "", Dtomig, 0)
        End Function

        ''' <summary>
        ''' Lists every transfer row, deleted ones included, with the process number of the linked
        ''' person and the name of whoever handled it.
        ''' </summary>
        Public Function GetTransferenciasPessoal() As List(Of DtoTransferenciaPessoal)
            Dim ListaTransf As New List(Of DtoTransferenciaPessoal)

            ' The LEFT JOIN keeps rows without a linked person; their NumProc then falls back to 0
            ' through dr.Try.
            Dim sql1 As String = "SELECT " & D_TransferenciaFuncionario.Pk_TransferenciaFuncionarioColumn.QualifiedName & ", " & D_TransferenciaFuncionario.EnvioDeFicheiroColumn.QualifiedName & ", "
            sql1 &= D_TransferenciaFuncionario.Fk_PessoalColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", "
            sql1 &= D_TransferenciaFuncionario.NomeFuncionarioColumn.QualifiedName & ", " & D_TransferenciaFuncionario.CodigoEscolaColumn.QualifiedName & ", " & D_TransferenciaFuncionario.NomeEscolaColumn.QualifiedName & ", " & D_TransferenciaFuncionario.ObservacoesColumn.QualifiedName & ", "
            sql1 &= D_TransferenciaFuncionario.DataSubmissaoRececaoColumn.QualifiedName & ", " & D_TransferenciaFuncionario.PedidoTratadoColumn.QualifiedName & ", " & D_TransferenciaFuncionario.DataPedidoTratadoColumn.QualifiedName & ", " & D_TransferenciaFuncionario.Fk_PessoalTratouPedidoColumn.QualifiedName & ", "
            ' The CASE gives 1 while DeletedOn is NULL and 0 once the row is soft-deleted.
            sql1 &= "CASE WHEN (" & D_TransferenciaFuncionario.DeletedOnColumn.QualifiedName & " IS NULL) THEN 1 ELSE 0 END AS ApagouRegisto, " & D_TransferenciaFuncionario.ModifiedByColumn.QualifiedName & " "
            sql1 &= "FROM " & Tables.D_TransferenciaFuncionario & " LEFT OUTER JOIN " & Tables.Pessoal & " ON " & D_TransferenciaFuncionario.Fk_PessoalColumn.QualifiedName & " = " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "

            ' The query has no WHERE and no ORDER BY, so every row comes back in whatever order
            ' the database returns.
            Dim dt As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.GalmelioDX, sql1)

            ' Caches handler names by staff key, so each handler's Pessoal entity is loaded once
            ' per call. Ten rows handled by key 7 load key 7 once.
            Dim LPessPed As New Dictionary(Of Integer, String)

            For Each dr As DataRow In dt.Rows
                Dim PedidoTratado = dr.Try("PedidoTratado", False)
                Dim ApagouRegisto As Boolean = False
                ' ApagouRegisto is read only for handled rows, and untreated rows get False. So a
                ' handled, non-deleted row yields True, and a handled, deleted row yields False.
                If PedidoTratado Then
                    ApagouRegisto = dr.Try("ApagouRegisto", False)
                End If

                Dim NomeCompl As String = ""
                ' FK_PessoalTratouPedido falls back to 0 when absent, which skips the name lookup.
                Dim PKPessoaTratou As Integer = dr.Try("FK_PessoalTratouPedido", 0)
                If PKPessoaTratou > 0 Then
                    If Not LPessPed.ContainsKey(PKPessoaTratou) Then
                        Dim Pess As New GalmelioDal.DALPESSOAL.Pessoal(PKPessoaTratou)
                        LPessPed.Add(PKPessoaTratou, Pess.Nome)
                    End If
                    NomeCompl = LPessPed(PKPessoaTratou)
                End If

                ' With no handler key, or a handler with an empty name, the name falls back to
                ' ModifiedBy. "abc»Ana" gives "Ana", the second part after splitting on "»".
                ' Without "»", the whole ModifiedBy is used.
                If NomeCompl = "" Then
                    Dim ModifiBy() As String
                    ModifiBy = Split(dr.Try("ModifiedBy", ""), "»")
                    If ModifiBy.Length > 1 Then
                        NomeCompl = ModifiBy(1)
                    Else
                        NomeCompl = dr.Try("ModifiedBy", "")
                    End If
                End If

                ' Missing dates fall back to 1 January 1900, the "no date" sentinel used across
                ' this class.
                ListaTransf.Add(New DtoTransferenciaPessoal(dr.Try("PK_TransferenciaFuncionario", 0),
                                                            dr.Try("EnvioDeFicheiro", False),
                                                            dr.Try("FK_Pessoal", 0),
                                                            dr.Try("NumProc", 0),
                                                            dr.Try("NomeFuncionario", ""),
                                                            dr.Try("CodigoEscola", ""),
                                                            dr.Try("NomeEscola", ""),
                                                             dr.Try("Observacoes", ""),
                                                             dr.Try("DataSubmissaoRececao", New Date(1900, 1, 1)),
                                                             PedidoTratado,
                                                             dr.Try("DataPedidoTratado", New Date(1900, 1, 1)),
                                                            ApagouRegisto,
                                                             PKPessoaTratou,
                                                             NomeCompl))
            Next

            Return ListaTransf
        End Function

#Region "Pedidos de Transferencias"

        ''' <summary>
        ''' List row for a transfer request, identified by NIF rather than by a file. _Docente holds
        ''' the joined person's Docente text.
        ''' </summary>
        Public Class DtoPedidoTransferenciaPessoal
            Public Property _PKPedidoTransferenciaPessoal As Integer
            Public Property _TipoDeMovimentoEnvio As Boolean
            Public Property _FKPessoal As Integer
            Public Property _NIF As Integer
            Public Property _Processo As Integer
            Public Property _NomePessoal As String
            Public Property _CodigoEscolaMISI As String
            Public Property _NomeEscolaMISI As String
            Public Property _Texto As String
            Public Property _DataSubmissaoRececao As DateTime
            Public Property _PedidoTratado As Boolean
            Public Property _PedidoTratadoData As DateTime
            Public Property _PedidoAceite As Boolean
            Public Property _FKPessoalTratouPedido As Integer

            Public Property _Docente As String

            ''' <summary>
            ''' GetPedidosTransferenciasPessoal passes its fifteen values by position in this order.
            ''' </summary>
            Public Sub New(PKPedidoTransferenciaPessoal As Integer, TipoDeMovimentoEnvio As Boolean, FKPessoal As Integer, NIF As Integer, Processo As Integer,
                           NomePessoal As String, CodigoEscolaMISI As String, NomeEscolaMISI As String, Texto As String,
                           DataSubmissaoRececao As DateTime, PedidoTratado As Boolean, PedidoTratadoData As DateTime, PedidoAceite As Boolean, FKPessoalTratouPedido As Integer, docente As String)

                _PKPedidoTransferenciaPessoal = PKPedidoTransferenciaPessoal
                _TipoDeMovimentoEnvio = TipoDeMovimentoEnvio
                _FKPessoal = FKPessoal
                _NIF = NIF
                _Processo = Processo
                _NomePessoal = NomePessoal
                _CodigoEscolaMISI = CodigoEscolaMISI
                _NomeEscolaMISI = NomeEscolaMISI
                _Texto = Texto
                _DataSubmissaoRececao = DataSubmissaoRececao
                _PedidoTratado = PedidoTratado
                _PedidoTratadoData = PedidoTratadoData
                _PedidoAceite = PedidoAceite
                _FKPessoalTratouPedido = FKPessoalTratouPedido
                _Docente = docente
            End Sub
        End Class

        ''' <summary>
        ''' Lists every transfer request, deleted ones included, matched to local staff by NIF.
        ''' </summary>
        Public Function GetPedidosTransferenciasPessoal() As List(Of DtoPedidoTransferenciaPessoal)
            Dim ListaTransf As New List(Of DtoPedidoTransferenciaPessoal)

            Dim sql1 As String = "SELECT " & D_PedidoTransferenciaFuncionario.Pk_PedidoTransferenciaFuncionarioColumn.QualifiedName & ", " & D_PedidoTransferenciaFuncionario.PedidoEnviadoColumn.QualifiedName & ", "
            sql1 &= GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & D_PedidoTransferenciaFuncionario.NifColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", "
            sql1 &= GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & D_PedidoTransferenciaFuncionario.CodigoEscolaColumn.QualifiedName & ", " & D_PedidoTransferenciaFuncionario.NomeEscolaColumn.QualifiedName & ", " & D_PedidoTransferenciaFuncionario.TextoColumn.QualifiedName & ", "
            sql1 &= D_PedidoTransferenciaFuncionario.DataSubmissaoRececaoColumn.QualifiedName & ", " & D_PedidoTransferenciaFuncionario.PedidoTratadoColumn.QualifiedName & ", " & D_PedidoTransferenciaFuncionario.DataPedidoTratadoColumn.QualifiedName & ", "
            sql1 &= D_PedidoTransferenciaFuncionario.Fk_PessoalTratouPedidoColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", "
            sql1 &= "CASE WHEN (" & D_PedidoTransferenciaFuncionario.DeletedOnColumn.QualifiedName & " IS NULL) THEN 1 ELSE 0 END AS ApagouRegisto "
            ' The join compares the request NIF with the person's Cf column. A request with no
            ' local match gets the dr.Try defaults for key, process and name. A NIF shared by
            ' several people yields one row per match.
            sql1 &= "FROM " & Tables.D_PedidoTransferenciaFuncionario & " LEFT OUTER JOIN " & Tables.Pessoal & " ON " & D_PedidoTransferenciaFuncionario.NifColumn.QualifiedName & " = " & GalmelioDal.DALPESSOAL.Pessoal.CfColumn.QualifiedName & " "

            Dim dt As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.GalmelioDX, sql1)

            ' Names here come from the join, so no lookup cache is needed.
            For Each dr As DataRow In dt.Rows
                ' Same handled/accepted rule as in GetTransferenciasPessoal: ApagouRegisto counts
                ' only for handled rows.
                Dim PedidoTratado = dr.Try("PedidoTratado", False)
                Dim ApagouRegisto As Boolean = False
                If PedidoTratado Then
                    ApagouRegisto = dr.Try("ApagouRegisto", False)
                End If

                ' DataPedidoTratado is cut to its date part, unlike the submission date, which
                ' keeps its time.
                ListaTransf.Add(New DtoPedidoTransferenciaPessoal(dr.Try("Pk_PedidoTransferenciaFuncionario", 0),
                                                                  dr.Try("PedidoEnviado", False),
                                                                  dr.Try("Pk_Pessoal", 0),
                                                                  dr.Try("Nif", 0),
                                                                  dr.Try("NumProc", 0),
                                                                  dr.Try("Nome", ""),
                                                                  dr.Try("CodigoEscola", ""),
                                                                  dr.Try("NomeEscola", ""),
                                                                  dr.Try("Texto", ""),
                                                                  dr.Try("DataSubmissaoRececao", New Date(1900, 1, 1)),
                                                                  PedidoTratado,
                                                                  dr.Try("DataPedidoTratado", New Date(1900, 1, 1)).Date,
                                                                  ApagouRegisto,
                                                                  dr.Try("FK_PessoalTratouPedido", 0),
                                                                  dr.Try("Docente", "")))
            Next

            Return ListaTransf
        End Function

        ''' <summary>
        ''' Returns the text of the request with the highest key, deleted ones included, passing ""
        ''' as the default to FirstCell.
        ''' </summary>
        Public Function GetUltimoTextoPedidosTransferenciasPessoal() As String
            Return MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.GalmelioDX, "SELECT TOP 1 " & D_PedidoTransferenciaFuncionario.TextoColumn.QualifiedName & " FROM " & Tables.D_PedidoTransferenciaFuncionario & " ORDER BY " & D_PedidoTransferenciaFuncionario.Pk_PedidoTransferenciaFuncionarioColumn.QualifiedName & " DESC").FirstCell("")
        End Function

        ''' <summary>
        ''' Inserts a new request row; pedidoEnviado tells whether this school sent it. The row
        ''' starts untreated, with no handled date or handler.
        ''' </summary>
        Public Sub SavePedidoTransferenciaProcesso(pedidoEnviado As Boolean, codigoMISI As String, escolaMISI As String, nif As String, texto As String, utilizadorLOG As String)
            Dim pedido As New D_PedidoTransferenciaFuncionario(0)
            pedido.PedidoEnviado = pedidoEnviado
            pedido.CodigoEscola = codigoMISI
            pedido.NomeEscola = escolaMISI
            pedido.Nif = nif
            pedido.Texto = texto
            ' DateTime.Now gives server-local time, like the other stamps in this class.
            pedido.DataSubmissaoRececao = DateTime.Now
            pedido.PedidoTratado = False
            pedido.DataPedidoTratadoHasValue = False
            pedido.Fk_PessoalTratouPedido = 0
            pedido.Save(utilizadorLOG)
        End Sub

        ''' <summary>
        ''' Marks a request handled now by fkPessoalTratou, without deleting it. An unknown key does
        ''' nothing.
        ''' </summary>
        Public Sub MarcaPedidoTransferenciaProcessoTratado(idPedidoTransferenciaProcesso As Integer, fkPessoalTratou As Integer, utilizadorLOG As String)
            Dim pedido As New D_PedidoTransferenciaFuncionario(idPedidoTransferenciaProcesso)
            If pedido.IsNew Then
                Exit Sub
            End If
            pedido.PedidoTratado = True
            pedido.DataPedidoTratado = DateTime.Now
            pedido.Fk_PessoalTratouPedido = fkPessoalTratou
            pedido.Save(utilizadorLOG)
        End Sub

        ''' <summary>
        ''' Entry point for a request received from another school. It is stored as not sent, with
        ''' the school name as log user, and exceptions come back as a failed ValidationResult.
        ''' </summary>
        Public Function ReceivePedidoProcessos(CodigoMISI As String, EscolaMISI As String, nif As String, texto As String) As ValidationResult
            Try
                SavePedidoTransferenciaProcesso(False, CodigoMISI, EscolaMISI, nif, texto, EscolaMISI)
                Return New ValidationResult(True, "Pedido registado com sucesso")
            Catch ex As Exception
                Return New ValidationResult(False, ex.ToString())
            End Try
        End Function

        ''' <summary>
        ''' Soft-deletes a request the way DeletePedidoPessoal does for transfers: the row is marked
        ''' handled, stamped with DeletedOn and DeletedBy, and kept.
        ''' </summary>
        Public Sub DeletePedidoTransferenciaProcesso(idPedidoTransferenciaProcesso As Integer, UtilizadorLOG As String, FKPessoalTratou As Integer)
            Dim pedido As New D_PedidoTransferenciaFuncionario(idPedidoTransferenciaProcesso)
            If pedido.IsNew Then
                Exit Sub
            End If
            pedido.PedidoTratado = True
            pedido.DataPedidoTratado = DateTime.Now
            pedido.Fk_PessoalTratouPedido = FKPessoalTratou
            pedido.DeletedOn = DateTime.Now
            pedido.DeletedBy = UtilizadorLOG
            pedido.Save(UtilizadorLOG)
        End Sub

#End Region

#Region "Transferir Informacao"

        ''' <summary>
        ''' Overwrites an existing staff member with data from a transfer. Pes and the lists hold
        ''' the incoming values, and the target is loaded from dtoAtual's key. Each Atualiza flag
        ''' enables one section. After the sections, the person is reactivated and saved, and the
        ''' transfer row is marked handled. Returns "" on success, a fixed message when the person
        ''' is missing, or the exception text; saves made before an exception stay in place.
        ''' </summary>
        Public Function UpdateInfoFuncionario(PKTransferencia As Integer, FKPessoalTratouPedido As Integer, AnoCivil As Integer, AtualizaIdent As Boolean, AtualizaProfissional As Boolean, AtualizaFiscal As Boolean, AtualizaCurriculo As Boolean, AtualizaTempoServico As Boolean, Pes As GalmelioDal.DALPESSOAL.Pessoal,
                                              dtoAtual As DTOLeFuncionario, LEscaloes As List(Of TalroZo.DALDTOs.DTOEscaloesPessoal), LDescontos As List(Of GalmelioDal.DALPESSOAL.PessoalDesconto), LDescendentes As List(Of GalmelioDal.DALPESSOAL.PessoalDescendente), LCurriculo As List(Of GalmelioDal.DALPESSOAL.RegBioAccaoFormacao),
                                              lTemposServico As Generic.List(Of PessoalTempoServico), lTemposServicoFaltas As Generic.List(Of PessoalTempoServicoFalta), PesSubFamil As PessoalSubsidioFamiliar, UtilizadorLOG As String,
                                              AtualizaHabilitacoes As Boolean, AtualizaEstagios As Boolean, AtualizaAvalDesempenho As Boolean, AtualizaAulasObservadas As Boolean,
                                              LHabilit As List(Of PessoalHabilitaco), HabilitacaoDocumentoXML As List(Of String),
                                              LEstagio As List(Of PessoalEstagio),
                                              LAvalDesemp As List(Of PessoalAvaliacaoDesempenho), AvalDesempenhoDocumentoXML As List(Of String),
                                              LAulasObervadas As List(Of PessoalAulasObservada), AulasOBSDocumentoXML As List(Of String),
                                              AtualizaDocumentos As Boolean, LDocumentos As List(Of GalmelioDal.DALIMAGENS.DocumentosPessoal),
                                              LAvalDesempEscMobilXML As List(Of String), AvalDesempEscMobDocumentoXML As List(Of String),
                                              PeloIGEFE As Boolean, AnoLetInt As Integer) As String

            ' Stays empty unless the catch fills it, so an empty return means success.
            Dim MSGERRO As String = ""

            Dim pessoalservice As New PessoalService
            ' The log user is "T.P.U.P - " plus the user, or "T.P.IGEFE - " when PeloIGEFE, each
            ' cut to 50 characters. The final person and document saves use the raw user cut to 50
            ' instead.
            Dim UtilizadorParaLOG As String = Left("T.P.U.P - " & UtilizadorLOG, 50)
            If PeloIGEFE = True Then
                UtilizadorParaLOG = Left("T.P.IGEFE - " & UtilizadorLOG, 50)
            End If


            Try
                Dim PessBD As New GalmelioDal.DALPESSOAL.Pessoal(dtoAtual.DTO_DadosFuncIdentificacao.PK_Pessoal)
                ' The target is found by dtoAtual's key, not by Pes; Pes only supplies values.
                If PessBD.IsNew Then
                    Return "Não encontrou funcionário/docente"
                End If

                If AtualizaIdent Then
                    Dim NU1 As Integer = 0
                    ' Pattern for every field below: a typed default (0, "", False or 1 January
                    ' 1900) is replaced by the source value only when one exists. So a missing
                    ' source value clears the target rather than keeping the old value.
                    If Pes.Id_EstadoCivilHasValue Then NU1 = Pes.Id_EstadoCivil
                    PessBD.Id_EstadoCivil = NU1

                    Dim NUI As Integer = 0
                    If Pes.Fk_TipoIdentificacaoHasValue Then NUI = Pes.Fk_TipoIdentificacao
                    PessBD.Fk_TipoIdentificacao = NUI

                    Dim STR2 As String = ""
                    If Not Pes.NumeroIdentificacao Is DBNull.Value Then STR2 = Pes.NumeroIdentificacao
                    PessBD.NumeroIdentificacao = STR2
                    Dim STR11 As String = ""
                    If Not Pes.NumeroMecanografico Is DBNull.Value Then STR11 = Pes.NumeroMecanografico
                    PessBD.NumeroMecanografico = STR11
                    ' A missing date stays at the 1900 sentinel. Only years after 1900 are stored,
                    ' and anything else clears the field; a source of 1 January 1900 leaves the
                    ' target date empty.
                    Dim D26 As New Date(1900, 1, 1)
                    D26 = D26.Date
                    If Pes.Data_EmiHasValue Then D26 = Pes.Data_Emi.Date
                    If D26.Year > 1900 Then
                        PessBD.Data_Emi = D26
                    Else
                        PessBD.Data_EmiHasValue = False
                    End If
                    Dim D27 As New Date(1900, 1, 1)
                    D27 = D27.Date
                    If Pes.Data_ValHasValue Then D27 = Pes.Data_Val.Date
                    If D27.Year > 1900 Then
                        PessBD.Data_Val = D27
                    Else
                        PessBD.Data_ValHasValue = False
                    End If
                    Dim BOL2 As Boolean = False
                    If Pes.ValidadeTipoIdentNaoAplicaHasValue Then BOL2 = Pes.ValidadeTipoIdentNaoAplica
                    PessBD.ValidadeTipoIdentNaoAplica = BOL2
                    Dim STR4 As String = ""
                    If Not Pes.Morada Is DBNull.Value Then STR4 = Pes.Morada
                    PessBD.Morada = STR4
                    Dim STR16 As String = ""
                    If Not Pes.NumeroBeneficiarioSistSaude Is DBNull.Value Then STR16 = Pes.NumeroBeneficiarioSistSaude
                    PessBD.NumeroBeneficiarioSistSaude = STR16
                    Dim NU19 As Integer = 0
                    If Pes.Id_CodPostalHasValue Then NU19 = Pes.Id_CodPostal
                    PessBD.Id_CodPostal = NU19
                    Dim NU5 As Integer = 0
                    If Pes.DistritoHasValue Then NU5 = Pes.Distrito
                    PessBD.Distrito = NU5
                    Dim NU6 As Integer = 0
                    If Pes.ConcelhoHasValue Then NU6 = Pes.Concelho
                    PessBD.Concelho = NU6
                    Dim NU7 As Integer = 0
                    If Pes.FreguesiaHasValue Then NU7 = Pes.Freguesia
                    PessBD.Freguesia = NU7
                    Dim STR17 As String = ""
                    If Not Pes.Telef Is DBNull.Value Then STR17 = Pes.Telef
                    PessBD.Telef = STR17
                    Dim STR8 As String = ""
                    If Not Pes.Telemovel Is DBNull.Value Then STR8 = Pes.Telemovel
                    PessBD.Telemovel = STR8
                    Dim STR13 As String = ""
                    If Not Pes.Email Is DBNull.Value Then STR13 = Pes.Email
                    PessBD.Email = STR13

                    Dim NU12 As Integer = 0
                    If Pes.NacionalidadeHasValue Then NU12 = Pes.Nacionalidade
                    PessBD.Nacionalidade = NU12
                End If

                ' Professional fields, scales, group code and transitional pay.
                If AtualizaProfissional Then
                    Dim NU1 As Integer = 0
                    If Pes.VinculoHasValue Then NU1 = Pes.Vinculo
                    PessBD.Vinculo = NU1
                    Dim NU4 As Integer = 0
                    If Pes.Id_CategoriaHasValue Then NU4 = Pes.Id_Categoria
                    PessBD.Id_Categoria = NU4
                    Dim DOU1 As Double = 0
                    If Pes.IndiceHasValue Then DOU1 = Pes.Indice
                    PessBD.Indice = DOU1
                    Dim DOU3 As Double = 0
                    If Pes.RemuneracaoTransitoriaHasValue Then DOU3 = Pes.RemuneracaoTransitoria
                    PessBD.RemuneracaoTransitoria = DOU3

                    ' Scales are rewritten only when at least one incoming row has a change date.
                    ' A non-empty list whose dates are all blank changes nothing.
                    If Not LEscaloes Is Nothing AndAlso LEscaloes.Count > 0 AndAlso LEscaloes.Exists(Function(x) x.DataAlteracao <> "") Then
                        ' A first row with key 0 triggers archiving of the current scales through
                        ' SavePessoalEscaloesApagados and their deletion before the rows are
                        ' saved. Rows with a non-zero key are opened by that key and saved over.
                        If LEscaloes(0).PK_PessoalEscalao = 0 Then
                            pessoalservice.SavePessoalEscaloesApagados(PessBD.Pk_Pessoal, UtilizadorParaLOG)
                            GalmelioDal.DALPESSOAL.PessoalEscalo.Delete(GalmelioDal.DALPESSOAL.PessoalEscalo.Columns.IDFuncionario, PessBD.Pk_Pessoal)
                        End If

                        ' Each scale row is saved on its own, so a CDate failure on a later row
                        ' throws and leaves the earlier rows saved.
                        For Each Escalao In LEscaloes
                            Dim PessoalEscalao As New GalmelioDal.DALPESSOAL.PessoalEscalo(Escalao.PK_PessoalEscalao)
                            PessoalEscalao.IDFuncionario = PessBD.Pk_Pessoal
                            PessoalEscalao.IDEscalao = Escalao.FK_Escalao
                            If Escalao.DataAlteracao = "" Then
                                PessoalEscalao.DataAlteracaoHasValue = False
                            Else
                                ' CDate parses with the current culture, and only the date part is
                                ' stored; a blank string clears the date instead.
                                PessoalEscalao.DataAlteracao = CDate(Escalao.DataAlteracao).Date
                            End If
                            If Escalao.DataMudanca = "" Then
                                PessoalEscalao.DataPrevistaHasValue = False
                            Else
                                PessoalEscalao.DataPrevista = CDate(Escalao.DataMudanca).Date
                            End If
                            PessoalEscalao.Save(UtilizadorParaLOG)
                        Next
                    End If

                    ' The group code is copied only for teachers (Docente "S"), falling back to
                    ' "0".
                    If dtoAtual.DTO_DadosFuncIdentificacao.Docente = "S" Then
                        Dim GR As String = "0"
                        If Not Pes.Gr Is DBNull.Value Then GR = Pes.Gr
                        PessBD.Gr = GR
                    End If

                    Dim NU5 As Integer = 0
                    If Pes.RemunTransitoriaIntervaloHasValue Then NU5 = Pes.RemunTransitoriaIntervalo
                    PessBD.RemunTransitoriaIntervalo = NU5
                    Dim NU6 As Integer = 0
                    If Pes.RemunTransitoriaIndiceHasValue Then NU6 = Pes.RemunTransitoriaIndice
                    PessBD.RemunTransitoriaIndice = NU6
                    Dim DOU4 As Double = 0
                    ' RemuneracaoTransitoria is written again here with the same rule as above, so
                    ' its value does not change.
                    If Pes.RemuneracaoTransitoriaHasValue Then DOU4 = Pes.RemuneracaoTransitoria
                    PessBD.RemuneracaoTransitoria = DOU4
                    Dim D27 As New Date(1900, 1, 1)
                    D27 = D27.Date
                    If Pes.DataRemuneracaoTransitoriaHasValue Then D27 = Pes.DataRemuneracaoTransitoria.Date
                    If D27.Year > 1900 Then
                        PessBD.DataRemuneracaoTransitoria = D27
                    Else
                        PessBD.DataRemuneracaoTransitoriaHasValue = False
                    End If
                End If

                ' The fiscal section also covers discounts, family allowance, descendants and
                ' meal-allowance weekdays.
                If AtualizaFiscal Then
                    Dim STR3 As String = ""
                    If Not Pes.Iban Is DBNull.Value Then STR3 = Pes.Iban
                    PessBD.Iban = STR3
                    Dim STR5 As String = ""
                    If Not Pes.Swift_Bic Is DBNull.Value Then STR5 = Pes.Swift_Bic
                    PessBD.Swift_Bic = STR5
                    Dim STR6 As String = ""
                    If Not Pes.Nib Is DBNull.Value Then STR6 = Pes.Nib
                    PessBD.Nib = STR6
                    Dim DOU1 As Double = 0
                    If Pes.NumfilHasValue Then DOU1 = Pes.Numfil
                    PessBD.Numfil = DOU1
                    Dim DOU2 As Double = 0
                    If Pes.NfildefHasValue Then DOU2 = Pes.Nfildef
                    PessBD.Nfildef = DOU2
                    Dim DOU3 As Double = 0
                    If Pes.NumtitHasValue Then DOU3 = Pes.Numtit
                    PessBD.Numtit = DOU3
                    Dim DOU4 As Double = 0
                    If Pes.TaxairsHasValue Then DOU4 = Pes.Taxairs
                    PessBD.Taxairs = DOU4
                    Dim BOL1 As Boolean = False
                    If Pes.IsentoIRSHasValue Then BOL1 = Pes.IsentoIRS
                    PessBD.IsentoIRS = BOL1
                    Dim STR7 As String = ""
                    If Not Pes.TipoRendimentoIRS Is DBNull.Value Then STR7 = Pes.TipoRendimentoIRS
                    PessBD.TipoRendimentoIRS = STR7
                    Dim STR14 As String = "N"
                    If Not Pes.Decdef Is DBNull.Value Then STR14 = Pes.Decdef
                    PessBD.Decdef = STR14

                    ' Incoming discounts are added as new rows (key 0) for this person with fresh
                    ' audit stamps; existing discounts are not removed here. A limit date of 1900
                    ' or earlier is cleared.
                    If Not LDescontos Is Nothing Then
                        For Each Desconto In LDescontos
                            If Desconto.DataLimiteHasValue AndAlso Not Desconto.DataLimite.Year > 1900 Then
                                Desconto.DataLimiteHasValue = False
                            End If
                            Desconto.Fk_Pessoal = PessBD.Pk_Pessoal
                            Desconto.Pk_PessoalDescontos = 0
                            Desconto.CreatedBy = UtilizadorParaLOG
                            Desconto.CreatedOn = Date.Now
                            Desconto.ModifiedBy = UtilizadorParaLOG
                            Desconto.ModifiedOn = Date.Now
                            Desconto.Save(UtilizadorParaLOG)
                        Next
                    End If

                    Dim DOU5 As Double = 0
                    If Pes.EntidadePatronalCGAHasValue Then DOU5 = Pes.EntidadePatronalCGA
                    PessBD.EntidadePatronalCGA = DOU5
                    Dim DOUX As Double = 0
                    If Pes.EntidadePatronalSSHasValue Then DOUX = Pes.EntidadePatronalSS
                    PessBD.EntidadePatronalSS = DOUX
                    Dim STR15 As String = ""
                    If Not Pes.NumeroSSDescontaCGA Is DBNull.Value Then STR15 = Pes.NumeroSSDescontaCGA
                    PessBD.NumeroSSDescontaCGA = STR15

                    ' Family allowance is kept per person and calendar year. The row for AnoCivil
                    ' is looked up and updated, or created with both keys when none exists.
                    If Not PesSubFamil Is Nothing Then

                        Dim LUPI As Integer = 0
                        Dim data2 As String = ""

                        data2 = "SELECT " & PessoalSubsidioFamiliar.Pk_PessoalSubsidioFamiliarColumn.QualifiedName & " "
                        data2 &= "FROM " & Tables.PessoalSubsidioFamiliar & " "
                        data2 &= "WHERE (" & PessoalSubsidioFamiliar.Fk_PessoalColumn.QualifiedName & " = @Pk_Pessoal) AND (" & PessoalSubsidioFamiliar.AnoCivilColumn.QualifiedName & " = @AnoCivil) "

                        ' The person key and the year are bound as parameters rather than joined
                        ' into the text.
                        Dim tb1 As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.GalmelioDX, data2,
                                                                      MilaLia.Core.SQL.Parameter("Pk_Pessoal", PessBD.Pk_Pessoal),
                                                                     New SqlClient.SqlParameter() {MilaLia.Core.SQL.Parameter("AnoCivil", AnoCivil)})
                        ' With several rows for that year, the first one returned is updated.
                        If tb1.Rows.Count > 0 Then
                            LUPI = tb1.Rows(0).Try("Pk_PessoalSubsidioFamiliar", 0)
                        End If

                        Dim PSF As New GalmelioDal.DALPESSOAL.PessoalSubsidioFamiliar(LUPI)

                        If PSF.IsNew Then
                            PSF.Fk_Pessoal = PessBD.Pk_Pessoal
                            PSF.AnoCivil = AnoCivil
                        End If

                        Dim DOU8 As Double = 0
                        If PesSubFamil.RendimentoAgregadoHasValue Then DOU8 = PesSubFamil.RendimentoAgregado
                        PSF.RendimentoAgregado = DOU8

                        Dim DOU6 As Double = 0
                        If PesSubFamil.RendimentoEscalaoHasValue Then DOU6 = PesSubFamil.RendimentoEscalao
                        PSF.RendimentoEscalao = DOU6

                        Dim STR20 As String = ""
                        If Not PesSubFamil.Escalao Is DBNull.Value Then STR20 = PesSubFamil.Escalao
                        ' The allowance level goes to the person, not to the allowance row.
                        PessBD.Escalao = STR20

                        Dim BOL4 As Boolean = False
                        If PesSubFamil.RegimeMonoparentalHasValue Then BOL4 = PesSubFamil.RegimeMonoparental
                        PSF.RegimeMonoparental = BOL4

                        Dim BOL5 As Boolean = False
                        If PesSubFamil.GravidezHasValue Then BOL5 = PesSubFamil.Gravidez
                        PSF.Gravidez = BOL5

                        ' The allowance row is saved here, while the level set on PessBD waits for
                        ' the final Save.
                        PSF.Save(UtilizadorParaLOG)

                    End If

                    ' Descendants are inserted as new rows for this person, and existing ones
                    ' stay.
                    If Not LDescendentes Is Nothing Then
                        For Each Descendente In LDescendentes
                            Descendente.Pk_PessoalDescendentes = 0
                            Descendente.Fk_Pessoal = PessBD.Pk_Pessoal
                            Descendente.Save(UtilizadorParaLOG)
                        Next
                    End If

                    ' The meal-allowance weekdays row is loaded by person and set to Monday
                    ' through Friday whatever the source had; this happens only when the fiscal
                    ' section runs.
                    Dim LST As New PessoalDiasSemanaSubRefeicao(PessoalDiasSemanaSubRefeicao.Columns.Fk_Pessoal, dtoAtual.DTO_DadosFuncIdentificacao.PK_Pessoal)
                    LST.SegundaFeira = True
                    LST.TercaFeira = True
                    LST.QuartaFeira = True
                    LST.QuintaFeira = True
                    LST.SextaFeira = True
                    LST.Save(UtilizadorParaLOG)

                End If

                If AtualizaCurriculo Then
                    If Not LCurriculo Is Nothing Then
                        ' Training actions are appended as new rows, and any existing ones are
                        ' kept.
                        For Each Curr In LCurriculo
                            Curr.Pk_RegBioAccaoFormacao = 0
                            Curr.Fk_Pessoal = PessBD.Pk_Pessoal
                            Curr.Save(UtilizadorParaLOG)
                        Next
                    End If
                End If

                If AtualizaHabilitacoes Then
                    If Not LHabilit Is Nothing Then

                        ' Detaches the current qualifications by negating their owner key, so 123
                        ' becomes -123. They stop matching this person but stay in the table, with
                        ' the change recorded in ModifiedBy. This runs whenever a list was passed,
                        ' so an empty list leaves the person with none.
                        Dim queryUpdate As String = "UPDATE " & GalmelioDal.DALPESSOAL.Tables.PessoalHabilitaco & " SET FK_Pessoal = -1 * FK_Pessoal, " &
                                                "ModifiedON = GETDATE(), " &
                                                "ModifiedBy = @ModifiedBy  WHERE (" &
                                                PessoalHabilitaco.Fk_PessoalColumn.QualifiedName & " = @PKPessoal)"
                        Dim Result = MilaLia.Core.SQL.X(MilaLia.Core.Shared.BdItem.GalmelioDX, queryUpdate, MilaLia.Core.SQL.Parameter("PKPessoal", PessBD.Pk_Pessoal),
                                                           New SqlClient.SqlParameter() {MilaLia.Core.SQL.Parameter("ModifiedBy", UtilizadorParaLOG)})

                        ' Order within each item matters: capture the old key, reset the key, set
                        ' the owner, clean the dates, save, then move the documents to the new
                        ' key.
                        For Each Habilit In LHabilit
                            ' The source key is kept before it is reset to 0, because the attached
                            ' documents still point at it.
                            Dim OLD_PKPessoalHabilitacoes As Integer = Habilit.Pk_PessoalHabilitacoes
                            Habilit.Pk_PessoalHabilitacoes = 0
                            Habilit.Fk_Pessoal = PessBD.Pk_Pessoal
                            ' Completion dates of 1900 or earlier are cleared; the empty Then
                            ' branch keeps later dates.
                            If Habilit.DataConclusaoHasValue AndAlso Habilit.DataConclusao.Year > 1900 Then
                            Else
                                Habilit.DataConclusaoHasValue = False
                            End If
                            Habilit.Save(UtilizadorParaLOG)
                            ' Every document XML is parsed for every qualification, and only
                            ' documents pointing at this qualification's source key are moved to
                            ' the new key and undeleted. With n qualifications and m documents
                            ' that is n×m parses.
                            If Not HabilitacaoDocumentoXML Is Nothing Then
                                For Each DocHabilitacaoXML In HabilitacaoDocumentoXML
                                    Dim DocHabilitacao As New GalmelioDal.DALIMAGENS.Pessoal_DocHabilitacao
                                    DocHabilitacao = TalroZoExtensions.FromXML(DocHabilitacao, DocHabilitacaoXML)
                                    If DocHabilitacao.Fk_PessoalHabilitacao = OLD_PKPessoalHabilitacoes Then
                                        DocHabilitacao.Fk_PessoalHabilitacao = Habilit.Pk_PessoalHabilitacoes
                                        DocHabilitacao.DeletedOnHasValue = False
                                        DocHabilitacao.DeletedBy = ""
                                        DocHabilitacao.Save(UtilizadorParaLOG)
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If

                If AtualizaEstagios Then
                    If Not LEstagio Is Nothing Then
                        ' Same detach-then-insert pattern as qualifications. Internships carry no
                        ' documents, and both DataConclusao and DataDR of 1900 or earlier are
                        ' cleared.
                        Dim queryUpdate As String = "UPDATE " & GalmelioDal.DALPESSOAL.Tables.PessoalEstagio & " SET FK_Pessoal = -1 * FK_Pessoal, " &
                                                "ModifiedON = GETDATE(), " &
                                                "ModifiedBy = @ModifiedBy  WHERE (" &
                                                PessoalEstagio.Fk_PessoalColumn.QualifiedName & " = @PKPessoal)"

                        Dim Result = MilaLia.Core.SQL.X(MilaLia.Core.Shared.BdItem.GalmelioDX, queryUpdate, MilaLia.Core.SQL.Parameter("PKPessoal", PessBD.Pk_Pessoal),
                                                           New SqlClient.SqlParameter() {MilaLia.Core.SQL.Parameter("ModifiedBy", UtilizadorParaLOG)})

                        For Each Estag In LEstagio
                            Estag.Pk_PessoalEstagio = 0
                            Estag.Fk_Pessoal = PessBD.Pk_Pessoal
                            If Estag.DataConclusaoHasValue AndAlso Estag.DataConclusao.Year > 1900 Then
                            Else
                                Estag.DataConclusaoHasValue = False
                            End If
                            If Estag.DataDRHasValue AndAlso Estag.DataDR.Year > 1900 Then
                            Else
                                Estag.DataDRHasValue = False
                            End If
                            Estag.Save(UtilizadorParaLOG)
                        Next
                    End If
                End If

                If AtualizaAvalDesempenho Then
                    If Not LAvalDesemp Is Nothing Then

                        ' Evaluations follow the same detach-then-insert pattern, with their
                        ' documents and mobility records moved by source key.
                        Dim queryUpdate As String = "UPDATE " & GalmelioDal.DALPESSOAL.Tables.PessoalAvaliacaoDesempenho & " SET FK_Pessoal = -1 * FK_Pessoal, " &
                                                "ModifiedON = GETDATE(), " &
                                                "ModifiedBy = @ModifiedBy  WHERE (" &
                                                PessoalAvaliacaoDesempenho.Fk_PessoalColumn.QualifiedName & " = @PKPessoal)"

                        Dim Result = MilaLia.Core.SQL.X(MilaLia.Core.Shared.BdItem.GalmelioDX, queryUpdate, MilaLia.Core.SQL.Parameter("PKPessoal", PessBD.Pk_Pessoal),
                                                           New SqlClient.SqlParameter() {MilaLia.Core.SQL.Parameter("ModifiedBy", UtilizadorParaLOG)})

                        For Each AvDes In LAvalDesemp
                            ' PKAvalDesempenhoOrigem holds the evaluation's source key. Its documents and mobility
                            ' records are matched against it after the evaluation is saved under a
                            ' new key.
                            Dim PKAvalDesempenhoOrigem As Integer = AvDes.Pk_PessoalAvalDesempenho
                            AvDes.Pk_PessoalAvalDesempenho = 0
                            AvDes.Fk_Pessoal = PessBD.Pk_Pessoal
                            ' Incoming rows are undeleted, so a source row that was soft-deleted
                            ' arrives active.
                            AvDes.DeletedOnHasValue = False
                            AvDes.DeletedBy = ""
                            AvDes.Save(UtilizadorParaLOG)
                            If Not AvalDesempenhoDocumentoXML Is Nothing Then
                                For Each XMLDocumentoAvaliacaoDesempeho In AvalDesempenhoDocumentoXML
                                    Dim DocAVDes As New GalmelioDal.DALIMAGENS.Pessoal_AvaliacaoDesempenho
                                    DocAVDes = TalroZoExtensions.FromXML(DocAVDes, XMLDocumentoAvaliacaoDesempeho)
                                    If DocAVDes.Fk_AvaliacaoDesempenho = PKAvalDesempenhoOrigem Then
                                        DocAVDes.Fk_AvaliacaoDesempenho = AvDes.Pk_PessoalAvalDesempenho
                                        DocAVDes.DeletedOnHasValue = False
                                        DocAVDes.DeletedBy = ""
                                        DocAVDes.Save(UtilizadorParaLOG)
                                    End If
                                Next
                            End If
                            If Not LAvalDesempEscMobilXML Is Nothing Then
                                For Each XMLEscMob In LAvalDesempEscMobilXML
                                    Dim esc As New GalmelioDal.DALPESSOAL.PessoalAvalDesempenhoMobilizaEsc
                                    esc = TalroZoExtensions.FromXML(esc, XMLEscMob)
                                    ' The mobility record's source key is taken before Save. The
                                    ' nested document loop matches on it and then moves the
                                    ' documents to the key the record holds after saving. It runs
                                    ' only for the record saved under this evaluation, so each
                                    ' document is saved once.
                                    Dim PK_AvDesMobEsc As Integer = esc.Pk_PessoalAvalDesempenhoMobilizaEsc
                                    If esc.Fk_PessoalAvalDesempenho = PKAvalDesempenhoOrigem Then
                                        esc.Fk_PessoalAvalDesempenho = AvDes.Pk_PessoalAvalDesempenho
                                        esc.DeletedOnHasValue = False
                                        esc.DeletedBy = ""
                                        esc.Save(UtilizadorParaLOG)
                                        If Not AvalDesempEscMobDocumentoXML Is Nothing Then
                                            For Each XMLEscMobDoc In AvalDesempEscMobDocumentoXML
                                                Dim DocEscMobAV As New GalmelioDal.DALIMAGENS.Pessoal_AvaliacaoDesempenho
                                                DocEscMobAV = TalroZoExtensions.FromXML(DocEscMobAV, XMLEscMobDoc)
                                                If DocEscMobAV.Fk_PessoalAvalDesempMobilizaEsc = PK_AvDesMobEsc Then
                                                    DocEscMobAV.Fk_PessoalAvalDesempMobilizaEsc = esc.Pk_PessoalAvalDesempenhoMobilizaEsc
                                                    DocEscMobAV.DeletedOnHasValue = False
                                                    DocEscMobAV.DeletedBy = ""
                                                    DocEscMobAV.Save(UtilizadorParaLOG)
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                            End If


                        Next
                    End If
                End If

                If AtualizaAulasObservadas Then
                    If Not LAulasObervadas Is Nothing Then

                        ' Observed classes use the same pattern. XOld carries the source key so
                        ' that their documents can be matched after the new key is assigned.
                        Dim queryUpdate As String = "UPDATE " & GalmelioDal.DALPESSOAL.Tables.PessoalAulasObservada & " SET FK_Pessoal = -1 * FK_Pessoal, " &
                                                "ModifiedON = GETDATE(), " &
                                                "ModifiedBy = @ModifiedBy  WHERE (" &
                                                PessoalAulasObservada.Fk_PessoalColumn.QualifiedName & " = @PKPessoal)"

                        Dim Result = MilaLia.Core.SQL.X(MilaLia.Core.Shared.BdItem.GalmelioDX, queryUpdate, MilaLia.Core.SQL.Parameter("PKPessoal", PessBD.Pk_Pessoal),
                                                           New SqlClient.SqlParameter() {MilaLia.Core.SQL.Parameter("ModifiedBy", UtilizadorParaLOG)})

                        ' Same order as qualifications: capture the source key, reset it, save,
                        ' then move the documents.
                        For Each AulasObvervadas In LAulasObervadas
                            Dim XOld As Integer = AulasObvervadas.Pk_PessoalAulasObservada
                            AulasObvervadas.Pk_PessoalAulasObservada = 0
                            AulasObvervadas.Fk_Pessoal = PessBD.Pk_Pessoal
                            AulasObvervadas.DeletedOnHasValue = False
                            AulasObvervadas.DeletedBy = ""
                            AulasObvervadas.Save(UtilizadorParaLOG)
                            If Not AulasOBSDocumentoXML Is Nothing Then
                                For Each DocAvAuObss In AulasOBSDocumentoXML
                                    Dim AvDesem As New GalmelioDal.DALIMAGENS.Pessoal_AvaliacaoDesempAulasOB
                                    AvDesem = TalroZoExtensions.FromXML(AvDesem, DocAvAuObss)
                                    If AvDesem.Fk_PessoalAulasObservadas = XOld Then
                                        AvDesem.Fk_PessoalAulasObservadas = AulasObvervadas.Pk_PessoalAulasObservada
                                        AvDesem.DeletedOnHasValue = False
                                        AvDesem.DeletedBy = ""
                                        AvDesem.Save(UtilizadorParaLOG)
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If

                If AtualizaTempoServico Then
                    If Not lTemposServico Is Nothing Then
                        ' Archives the current service-time rows before any of them are removed.
                        CopyPessoalTempoServico(PessBD.Pk_Pessoal, UtilizadorParaLOG)
                        ' Selects rows of every year except the current one. "Current" means
                        ' AnoLetInt for teachers and AnoCivil for everyone else. Those rows are
                        ' deleted, so the current-year row survives and the incoming rows are
                        ' added beside it.
                        Dim queryUpdate As String = "SELECT " & PessoalTempoServico.Pk_PessoalTempoServicoColumn.QualifiedName & " FROM " & Tables.PessoalTempoServico & " "
                        queryUpdate &= "WHERE (" & PessoalTempoServico.Fk_PessoalColumn.QualifiedName & " = @PKPessoal) "
                        queryUpdate &= "AND (" & PessoalTempoServico.AnoColumn.QualifiedName & " <> @AnoLetInt) "

                        ' The year parameter depends on the target's stored Docente flag, not on
                        ' the incoming value.
                        Dim dtoAP As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.GalmelioDX, queryUpdate, MilaLia.Core.SQL.Parameter("PKPessoal", PessBD.Pk_Pessoal),
                                                           New SqlClient.SqlParameter() {MilaLia.Core.SQL.Parameter("AnoLetInt", If(PessBD.Docente = "S", AnoLetInt, AnoCivil))})
                        ' Deletion goes through the service one row at a time, by key.
                        For Each drApaga As DataRow In dtoAP.Rows
                            pessoalservice.ApagaPessoalTempoServico(drApaga.Try("Pk_PessoalTempoServico", 0), UtilizadorParaLOG)
                        Next

                        For Each PessTempo In lTemposServico
                            Dim LColFaltas As New List(Of PessoalTempoServicoFalta)
                            If Not lTemposServicoFaltas Is Nothing Then
                                If lTemposServicoFaltas.Count > 0 Then
                                    ' Absences are picked by the period's source key before that
                                    ' key is reset to 0 below; if these steps were swapped, no
                                    ' absence would match.
                                    LColFaltas = (From item In lTemposServicoFaltas Where item.Fk_PessoalTempoServico = PessTempo.Pk_PessoalTempoServico).ToList
                                End If
                            End If

                            ' Resetting the key to 0 makes Save insert a new row.
                            PessTempo.Pk_PessoalTempoServico = 0
                            PessTempo.Fk_Pessoal = PessBD.Pk_Pessoal
                            ' Imported periods are marked as not served at this school.
                            PessTempo.EstaEscola = False
                            If PessTempo.DataFimHasValue AndAlso Not PessTempo.DataFim.Year > 1900 Then
                                PessTempo.DataFimHasValue = False
                            End If
                            If PessTempo.DataDRHasValue AndAlso Not PessTempo.DataDR.Year > 1900 Then
                                PessTempo.DataDRHasValue = False
                            End If

                            PessTempo.CreatedBy = UtilizadorParaLOG
                            PessTempo.CreatedOn = Date.Now
                            PessTempo.ModifiedBy = UtilizadorParaLOG
                            PessTempo.ModifiedOn = Date.Now

                            ' After Save the entity holds its new key, which the absences below
                            ' take as their owner.
                            PessTempo.Save(UtilizadorParaLOG)

                            If LColFaltas.Count > 0 Then

                                For Each Falta In LColFaltas
                                    Falta.Pk_PessoalTempoServicoFaltas = 0
                                    ' Each absence is inserted under the new period's key.
                                    Falta.Fk_PessoalTempoServico = PessTempo.Pk_PessoalTempoServico
                                    Falta.CreatedBy = UtilizadorParaLOG
                                    Falta.CreatedOn = Date.Now
                                    Falta.ModifiedBy = UtilizadorParaLOG
                                    Falta.ModifiedOn = Date.Now
                                    Falta.Save(UtilizadorParaLOG)
                                Next

                            End If

                        Next
                    End If
                End If

                ' Reactivation runs whatever the section flags are, clearing the same exit fields
                ' that GuardaFicheiro clears for new staff.
                PessBD.Activo = True
                PessBD.DatasaiHasValue = False
                PessBD.ProcessoTransferido = ""
                PessBD.ExoneracaoDR = ""
                PessBD.ExoneracaoHasValue = False
                PessBD.AposentacaoDR = ""
                PessBD.AposentacaoDataHasValue = False
                PessBD.LimiteIdadeHasValue = False
                PessBD.FalecimentoHasValue = False

                PessBD.Fk_MotivoCessacaoFuncao = 0
                PessBD.DataCessacaoFuncaoHasValue = False
                PessBD.DescricaoCessacaoFuncoes = ""

                ' Day counters come from the source only when service time is updated, and missing
                ' values become 0.
                If AtualizaTempoServico Then
                    Dim DOU1 As Double = 0
                    Dim DOU2 As Double = 0
                    Dim DOU3 As Double = 0
                    Dim DOU4 As Double = 0
                    If Pes.Ts_NumDias1PHasValue Then DOU1 = Pes.Ts_NumDias1P
                    PessBD.Ts_NumDias1P = DOU1
                    If Pes.Ts_NumDias2PHasValue Then DOU2 = Pes.Ts_NumDias2P
                    PessBD.Ts_NumDias2P = DOU2
                    If Pes.Ts_NumDiasTransHasValue Then DOU3 = Pes.Ts_NumDiasTrans
                    PessBD.Ts_NumDiasTrans = DOU3
                    If Pes.Ts_NumDiasArt74HasValue Then DOU4 = Pes.Ts_NumDiasArt74
                    PessBD.Ts_NumDiasArt74 = DOU4
                End If

                If AtualizaDocumentos Then
                    If Not LDocumentos Is Nothing Then
                        ' Documents are given this person as owner and category 0, then saved;
                        ' their own keys are not reset here.
                        For Each DocT In LDocumentos
                            DocT.Fk_Pessoal = PessBD.Pk_Pessoal
                            DocT.Fk_TipoCategoriaDocumento = 0
                            DocT.Save(Left(UtilizadorLOG, 50))
                        Next
                    End If
                End If

                ' The Save below writes every PessBD change from all sections at once, so an
                ' exception earlier leaves these person fields unsaved while the sub-record saves
                ' have already run.
                PessBD.ExportarParaIGEFE = True


                ' A single write covers every person field set above.
                PessBD.Save(Left(UtilizadorLOG, 50))


                ' Only a stored transfer row is marked as handled. Negative, zero or unknown
                ' keys skip this step.
                If Not PKTransferencia < 0 Then
                    Dim rec As New GalmelioDal.DALPESSOAL.D_TransferenciaFuncionario(PKTransferencia)
                    If Not rec.IsNew Then
                        rec.PedidoTratado = True
                        rec.DataPedidoTratado = Date.Now
                        rec.Fk_PessoalTratouPedido = FKPessoalTratouPedido
                        rec.Save(UtilizadorParaLOG)
                    End If
                End If


            Catch ex As Exception
                ' The full exception text, stack trace included, goes back to the caller as the
                ' message.
                MSGERRO = ex.ToString
            End Try

            Return MSGERRO

        End Function

        ''' <summary>
        ''' Snapshots a person's service-time rows into PessoalTempoServico_Apagado. When the table
        ''' exists, that person's live archive rows are stamped deleted and the current rows
        ''' appended. Otherwise SELECT INTO creates the table from the same copy. A failed existence
        ''' check counts as "table missing", so the SELECT INTO path runs.
        ''' </summary>
        Private Sub CopyPessoalTempoServico(FKPessoal As Integer, UtilizadorLOG As String)
            'CRIA TABELA SE NÃO EXISTIR
            Dim nomeTabela As String = "PessoalTempoServico_Apagado"
            Dim tableExists As Boolean = False

            Try
                ' The table name is a constant set just above, not caller input.
                Dim QueryIfExists As String = "SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE (TABLE_TYPE = 'BASE TABLE') AND (TABLE_NAME = '" & nomeTabela & "')"
                Dim TabExist As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.GalmelioDX, QueryIfExists)
                tableExists = TabExist.Rows.Count > 0
            Catch ex As Exception
                ' Any error in the check is swallowed and leaves tableExists False.
                Dim Msg As String = ""
            End Try

            Dim SQL As String = ""
            If tableExists Then
                ' Only rows not yet stamped are touched, so each earlier snapshot keeps its own
                ' deletion time.
                SQL = "UPDATE dbo." & nomeTabela & " SET DeletedON = GETDATE(), DeletedBy = @UtilizadorLOG WHERE (FK_Pessoal = @FKPessoal) AND (DeletedON IS NULL) "
                Dim upps = MilaLia.Core.SQL.X(MilaLia.Core.Shared.BdItem.GalmelioDX, SQL, MilaLia.Core.SQL.Parameter("UtilizadorLOG", UtilizadorLOG),
                            New SqlClient.SqlParameter() {MilaLia.Core.SQL.Parameter("FKPessoal", FKPessoal)})

                ' The column lists of the INSERT and the SELECT must stay in the same order, since
                ' INSERT maps columns by position.
                SQL = "INSERT INTO dbo." & nomeTabela & " (PKPTS, FK_Pessoal ,Ano ,AnoDescricao ,Escola ,DataInicio ,DataFim ,Aposentacao ,Antiguidade ,Progressao ,ConcursoAntes ,ConcursoDepois ,Observacoes ,EstaEscola ,TempoDecorrido ,TempoDescontar ,FK_Vinculo ,FK_Grupo ,DataDR "
                SQL &= ",HorarioFonteFinanc111 ,HorarioCompleto ,FK_Avaliacao ,FeriasConcedidas ,FeriasAcumuladas ,FeriasGozadas ,FeriasFaltas ,HorarioFonteFinanc242 ,Horario ,CreatedOn ,CreatedBy ,ModifiedOn ,ModifiedBy ,HorarioFonteFinanc123 ,MeiaJornada ,DocenteAEC ,NovoPostoDeTrabalho "
                SQL &= ",FaltasInjustifDescFerias ,CodigoEscolaME, DeletedON, DeletedBy) "
                ' The new rows start with DeletedON NULL and an empty DeletedBy, so they count as
                ' the live snapshot until the next call stamps them.
                SQL &= "SELECT CAST(PK_PessoalTempoServico AS int) AS PKPTS, FK_Pessoal ,Ano ,AnoDescricao ,Escola ,DataInicio ,DataFim ,Aposentacao ,Antiguidade ,Progressao ,ConcursoAntes ,ConcursoDepois ,Observacoes ,EstaEscola ,TempoDecorrido ,TempoDescontar ,FK_Vinculo ,FK_Grupo ,DataDR "
                SQL &= ",HorarioFonteFinanc111 ,HorarioCompleto ,FK_Avaliacao ,FeriasConcedidas ,FeriasAcumuladas ,FeriasGozadas ,FeriasFaltas ,HorarioFonteFinanc242 ,Horario ,CreatedOn ,CreatedBy ,ModifiedOn ,ModifiedBy ,HorarioFonteFinanc123 ,MeiaJornada ,DocenteAEC ,NovoPostoDeTrabalho "
                SQL &= ",FaltasInjustifDescFerias ,CodigoEscolaME, CAST(NULL AS DATETIME) AS DeletedON, CAST('' AS VARCHAR(150)) AS DeletedBy "
                SQL &= "FROM PessoalTempoServico "
                SQL &= "WHERE (FK_Pessoal = @FKPessoal) "
                Dim upps2 = MilaLia.Core.SQL.X(MilaLia.Core.Shared.BdItem.GalmelioDX, SQL, MilaLia.Core.SQL.Parameter("FKPessoal", FKPessoal))

                Return
            End If


            ' The casts fix the created column types. In SQL Server an expression column drops the
            ' identity property of PK_PessoalTempoServico, and the NULL and '' columns get
            ' DATETIME and VARCHAR(150) instead of inferred types.
            SQL = "SELECT CAST(PK_PessoalTempoServico AS int) AS PKPTS, FK_Pessoal ,Ano ,AnoDescricao ,Escola ,DataInicio ,DataFim ,Aposentacao ,Antiguidade ,Progressao ,ConcursoAntes ,ConcursoDepois ,Observacoes ,EstaEscola ,TempoDecorrido ,TempoDescontar ,FK_Vinculo ,FK_Grupo ,DataDR "
            SQL &= ",HorarioFonteFinanc111 ,HorarioCompleto ,FK_Avaliacao ,FeriasConcedidas ,FeriasAcumuladas ,FeriasGozadas ,FeriasFaltas ,HorarioFonteFinanc242 ,Horario ,CreatedOn ,CreatedBy ,ModifiedOn ,ModifiedBy ,HorarioFonteFinanc123 ,MeiaJornada ,DocenteAEC ,NovoPostoDeTrabalho "
            SQL &= ",FaltasInjustifDescFerias ,CodigoEscolaME, CAST(NULL AS DATETIME) AS DeletedON, CAST('' AS VARCHAR(150)) AS DeletedBy "
            SQL &= "INTO dbo." & nomeTabela & " "
            SQL &= "FROM PessoalTempoServico "
            SQL &= "WHERE (FK_Pessoal = @FKPessoal) "
            Dim ins2 = MilaLia.Core.SQL.X(MilaLia.Core.Shared.BdItem.GalmelioDX, SQL, MilaLia.Core.SQL.Parameter("FKPessoal", FKPessoal))

        End Sub

#End Region

#Region "Old EFA"

        ''' <summary>
        ''' Lookup helpers that each load one catalogue entity by key and return one of its text
        ''' columns; every call loads the entity again.
        ''' </summary>
        Public Function GetTipoEnsinoDescr(FKTipoEnsino As Integer) As String
            Dim objEF As New GalmelioDal.DALPESSOAL.Me_Tipologia_Univ(FKTipoEnsino)

            Return objEF.Descricao
        End Function

        Public Function GetTipoHabilitacaoDescr(FKHabilitacao As Integer) As String
            Dim objEF As New GalmelioDal.DALPESSOAL.Me_FormacaoAcademica(FKHabilitacao)

            Return objEF.FormacaoAcademica
        End Function

        Public Function GetTipoEstagioDescr(FKTipoEstagio As Integer) As String
            Dim objEF As New GalmelioDal.DALPESSOAL.Me_TipoEstagio(FKTipoEstagio)

            Return objEF.Tipo
        End Function

        Public Function GetUniversidadeDescr(FKUniversidade As Integer) As String
            Dim objEF As New GalmelioDal.DALPESSOAL.Me_Universidade(FKUniversidade)

            Return objEF.Universidade
        End Function

        Public Function GetCursoDescr(FKCurso As Integer) As String
            Dim objEF As New GalmelioDal.DALPESSOAL.Me_CursosSuperiore(FKCurso)

            Return objEF.Curso
        End Function

#End Region

    End Class
End Namespace
