' Stores and processes staff requests to change personal data, across two databases: INOVAR holds
' the request header, one detail row per requested field, and the live Pessoal and
' PessoalSubsidioFamiliar rows, while IMAGENS holds the file attachments.
' SavePedidoAtualizacaoDados saves the header first, then uses its key to save the attachments
' and, through SavePedidoAtualizacaoDadosDetails, the detail rows. The Get functions read the
' header, the details and both kinds of attachment back. SavePedidoAtualizacaoDados_Validacao
' closes a request; on acceptance it writes each requested value into the live tables with dynamic
' UPDATEs, logs old and new values as history and flags each applied detail. Throughout, the date
' 1900-01-01 stands for "no date".
Imports InovarDal
Imports System.Linq
Imports System.Data.SqlClient
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOsPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections





Namespace Pessoal
    Public Class AtualizacaoDadosService

        ''' <summary>
        ''' Returns the request headers joined with the owner's Pessoal row. A positive
        ''' PKAtualizacaoDados selects that single request even if it is soft-deleted. Otherwise it
        ''' lists the person's requests that are not deleted, optionally limited to one submission
        ''' day. The list always has at least one element, because an empty result is replaced by a
        ''' placeholder built from the Pessoal record.
        ''' </summary>
        Public Function GetPedidoAtualizacaoDados(PKAtualizacaoDados As Integer, FKPessoal As Integer, DataSubmissao As Date) As List(Of DtoAtualizacaoDados)
            Dim retList As New List(Of DtoAtualizacaoDados)
            Dim strSQL As String = "SELECT " & DALPESSOAL.D_AtualizacaoDado.Pk_AtualizacaoDadosColumn.QualifiedName & ", "
            strSQL &= DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", "
            strSQL &= DALPESSOAL.D_AtualizacaoDado.DataSubmissaoColumn.QualifiedName & ", " & DALPESSOAL.D_AtualizacaoDado.ObservacoesColumn.QualifiedName & ", " & DALPESSOAL.D_AtualizacaoDado.PedidoTratadoColumn.QualifiedName & ", " & DALPESSOAL.D_AtualizacaoDado.DataPedidoTratadoColumn.QualifiedName & ", "
            strSQL &= DALPESSOAL.D_AtualizacaoDado.MotivoRecusouPedidoColumn.QualifiedName & " "
            strSQL &= "FROM " & DALPESSOAL.Tables.D_AtualizacaoDado & " INNER JOIN "
            strSQL &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.D_AtualizacaoDado.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
            ' The key filter takes priority, so FKPessoal and DataSubmissao are ignored in the
            ' query whenever a request key is given.
            If PKAtualizacaoDados > 0 Then
                strSQL &= "WHERE (" & DALPESSOAL.D_AtualizacaoDado.Pk_AtualizacaoDadosColumn.QualifiedName & " = @PKAtualizacaoDados) "
            Else
                strSQL &= "WHERE (" & DALPESSOAL.D_AtualizacaoDado.DeletedOnColumn.QualifiedName & " IS NULL) AND (" & DALPESSOAL.D_AtualizacaoDado.Fk_PessoalColumn.QualifiedName & " = @FKPessoal) "
                ' Year 1900 or earlier, including the default Date, means "no day filter". The
                ' half-open range from midnight up to DATEADD one day covers the whole calendar
                ' day, so a submission at 15:30 on the chosen day matches and one at 00:00 the
                ' next day does not.
                If DataSubmissao.Year > 1900 Then
                    strSQL &= "AND (" & DALPESSOAL.D_AtualizacaoDado.DataSubmissaoColumn.QualifiedName & " >= @DataSubmissao) AND (" & DALPESSOAL.D_AtualizacaoDado.DataSubmissaoColumn.QualifiedName & " < DATEADD(day, 1, @DataSubmissao))"
                End If
            End If
            ' All three parameters are always sent, even when the SQL text does not reference
            ' them. Passing DataSubmissao.Date drops the time part, so the range starts at
            ' midnight.
            Dim dt = SQL.Q(BdItem.INOVAR, strSQL, SQL.Parameter("PKAtualizacaoDados", PKAtualizacaoDados), SQL.Parameter("FKPessoal", FKPessoal), SQL.Parameter("DataSubmissao", DataSubmissao.Date))
            If dt.Rows.Count > 0 Then
                For Each dr As DataRow In dt.Rows
                    ' Docente is stored as a character flag, and only "S" (after trimming) becomes
                    ' 1, which converts to True in the Boolean DTO field. PedidoTratado fills
                    ' _DadosForamAtualizados and DataPedidoTratado fills _DataAtualizouDados; the
                    ' 1900 fallback dates keep empty columns recognisable as "no date".
                    retList.Add(New DtoAtualizacaoDados(dr.Try("Pk_AtualizacaoDados", 0), dr.Try("PK_Pessoal", 0), dr.Try("NumProc", 0), dr.Try("Nome", ""), If(Trim(dr.Try("Docente", "")) = "S", 1, 0), dr.Try("Observacoes", ""), dr.Try("DataSubmissao", New Date(1900, 1, 1)), dr.Try("PedidoTratado", False), dr.Try("DataPedidoTratado", New Date(1900, 1, 1)).Date, dr.Try("MotivoRecusouPedido", "")))
                Next
            Else
                'Caso não tenham ainda sido pedidas atualizações deste Pessoal, é devolvido um Dto que conterá a informação do Pessoal
                Dim Q As New DALPESSOAL.Pessoal(FKPessoal)
                ' Placeholder with key 0 and today's date, so the caller can show the person's
                ' name and number before any request exists. This branch also runs when a positive
                ' PKAtualizacaoDados matched nothing, and it then uses FKPessoal regardless.
                retList.Add(New DtoAtualizacaoDados(0, FKPessoal, Q.Numproc, Q.Nome, If(Trim(Q.Docente) = "S", 1, 0), "", Date.Now.Date, False, New Date(1900, 1, 1).Date, ""))
            End If
            Return retList
        End Function

        ''' <summary>
        ''' Loads every detail row of one request, one per field the person asked to change. Each
        ''' row keeps both the original (ValorInicial*) and the requested (Valor*) value in columns
        ''' for every type, and TipoCampoBD decides which pair is meaningful.
        ''' </summary>
        Public Function GetPedidoAtualizacaoDadosDetails(FKPedidoAtualizacao As Integer) As List(Of DtoAtualizaDadosDetail)
            Dim retList As New List(Of DtoAtualizaDadosDetail)
            Dim strSQL As String = "SELECT * FROM " & DALPESSOAL.Tables.D_AtualizacaoDadosDetelhe & " "
            strSQL &= "WHERE (" & DALPESSOAL.D_AtualizacaoDadosDetelhe.Fk_AtualizacaoDadosColumn.QualifiedName & " = @FKPedidoAtualizacao) "
            Dim dt = SQL.Q(BdItem.INOVAR, strSQL, SQL.Parameter("FKPedidoAtualizacao", FKPedidoAtualizacao))
            For Each dr As DataRow In dt.Rows
                ' TipoCampoBD is read as an integer and passed where a TipodeCampoBD is expected,
                ' so the stored numbers must match the enum values 0 to 4.
                retList.Add(New DtoAtualizaDadosDetail(dr.Try("PK_AtualizacaoDadosDetalhes", 0), dr.Try("DescricaoCampo", ""), dr.Try("TabelaBD", ""), dr.Try("CampoBD", ""), dr.Try("TipoCampoBD", 0),
                                                       dr.Try("PK_RegistoDaTabela", 0), dr.Try("ValorInicialTexto", ""), dr.Try("ValorInicialBit", False), dr.Try("ValorInicialINT", 0), dr.Try("ValorInicialFloat", 0.0), dr.Try("ValorInicialDate", New Date(1900, 1, 1)),
                                                       dr.Try("ValorTexto", ""), dr.Try("ValorBit", False), dr.Try("ValorINT", 0), dr.Try("ValorFloat", 0.0), dr.Try("ValorDate", New Date(1900, 1, 1)), dr.Try("ValorAtualizado", False)))
            Next
            Return retList
        End Function

        ''' <summary>
        ''' Reads the curriculum attachments linked to a request from the IMAGENS database, for
        ''' display only.
        ''' </summary>
        Public Function GetAnexosCurriculosAtualizacaoDados_ApenasConsulta(FKPedidoAtualizacao As Integer) As List(Of DTOAnexoFalta)
            Dim retList As New List(Of DTOAnexoFalta)
            Dim strSQL As String = "SELECT * FROM " & DALIMAGENS.Tables.Pessoal_AtualizacaoDadosFormacao & " "
            strSQL &= "WHERE (" & DALIMAGENS.Pessoal_AtualizacaoDadosFormacao.Fk_AtualizacaoDadosColumn.QualifiedName & " = @FKPedidoAtualizacao) "
            Dim dt = SQL.Q(BdItem.IMAGENS, strSQL, SQL.Parameter("FKPedidoAtualizacao", FKPedidoAtualizacao))
            For Each dr As DataRow In dt.Rows
                ' A NULL Documento column leaves the byte array as Nothing instead of failing the
                ' cast from DBNull.
                Dim docBytes As Byte() = Nothing
                If dr("Documento") IsNot DBNull.Value Then
                    docBytes = dr("Documento")
                End If
                ' The first DTO field gets FK_AcaoFormacao, the key of the training action, rather
                ' than the attachment row key. SavePedidoAtualizacaoDados_Validacao relies on this
                ' when it reads _PKAnexo back as the training action key.
                retList.Add(New DTOAnexoFalta(dr.Try("FK_AcaoFormacao", 0),
                                              dr.Try("NomeFicheiro", ""),
                                              dr.Try("DescricaoFicheiro", ""),
                                              docBytes))
            Next
            Return retList
        End Function
        ''' <summary>
        ''' Splits a request's attachments by TipoDeAnexo: type 0 goes to the observation list in
        ''' Item1, and type 999 becomes the criminal record attachment in Item2. Item2 is Nothing
        ''' when no type-999 row exists. If several exist, the loop keeps the last one returned.
        ''' </summary>
        Public Function GetAnexosPedidoAtualizacaoDados(FKPedidoAtualizacao As Integer) As Tuple(Of List(Of DTOAnexoFalta), DTOAnexoFalta)
            Dim retList As New List(Of DTOAnexoFalta)
            Dim AnexoRegCrim As DTOAnexoFalta = Nothing
            ' One query loads every type, and the two DataTable.Select filters then divide the
            ' rows in memory.
            Dim strSQL As String = "SELECT * FROM " & DALIMAGENS.Tables.Pessoal_AtualizacaoDado & " "
            strSQL &= "WHERE (" & DALIMAGENS.Pessoal_AtualizacaoDado.Fk_AtualizacaoDadosColumn.QualifiedName & " = @FKPedidoAtualizacao) "
            Dim dt = SQL.Q(BdItem.IMAGENS, strSQL, SQL.Parameter("FKPedidoAtualizacao", FKPedidoAtualizacao))
            'Anexos das Observações - TipoDeAnexo deve ser = 0
            For Each dr As DataRow In dt.Select("TipoDeAnexo = 0")
                Dim docBytes As Byte() = Nothing
                If dr("Documento") IsNot DBNull.Value Then
                    docBytes = dr("Documento")
                End If
                retList.Add(New DTOAnexoFalta(dr.Try("PK_PessoalAtualizacaoDados", 0),
                                              dr.Try("NomeFicheiro", ""),
                                              dr.Try("DescricaoFicheiro", ""),
                                              docBytes))
            Next
            'Anexo do Registo Criminal - TipoDeAnexo deve ser = 999
            For Each dr As DataRow In dt.Select("TipoDeAnexo = 999")
                Dim docBytes As Byte() = Nothing
                If dr("Documento") IsNot DBNull.Value Then
                    docBytes = dr("Documento")
                End If
                ' Each pass overwrites AnexoRegCrim, so only one criminal record attachment is
                ' ever returned.
                AnexoRegCrim = New DTOAnexoFalta(dr.Try("PK_PessoalAtualizacaoDados", 0),
                                              dr.Try("NomeFicheiro", ""),
                                              dr.Try("DescricaoFicheiro", ""),
                                              docBytes)
            Next
            Return Tuple.Create(retList, AnexoRegCrim)
        End Function

        ''' <summary>
        ''' Creates or updates a request header, adds its attachments, then saves the field details
        ''' and curriculum attachments. The header must be saved first, because every later row is
        ''' linked through Q.Pk_AtualizacaoDados, which is read only after Save.
        ''' </summary>
        Public Sub SavePedidoAtualizacaoDados(PKAtualizacaoDados As Integer, FKPessoal As Integer, LDto As List(Of DtoAtualizaDadosDetail), Observacoes As String, AnexosObs As List(Of DTOAnexoFalta), AnexosCurriculo As Dictionary(Of Integer, DTOAnexoFalta), UtilizadorLOG As String, MotivoRecusouPedido As String, PedidoTratado As Boolean, AnexoRegCriminal As DTOAnexoFalta)
            'PKAtualizacaoDados = 0 -> É um novo pedido, senão vem com PK
            Dim Q As New DALPESSOAL.D_AtualizacaoDado(PKAtualizacaoDados)
            Q.Fk_Pessoal = FKPessoal
            ' The submission date is reset to now on every save, including when an existing
            ' request is updated.
            Q.DataSubmissao = Date.Now
            Q.Observacoes = Observacoes
            Q.MotivoRecusouPedido = MotivoRecusouPedido
            Q.PedidoTratado = PedidoTratado
            Q.Save(UtilizadorLOG)
            ' Observation attachments are always created as new rows (key 0) with TipoDeAnexo 0,
            ' so saving the same list twice stores duplicates.
            For Each Anexo As DTOAnexoFalta In AnexosObs
                Dim QA As New DALIMAGENS.Pessoal_AtualizacaoDado(0)
                QA.Fk_AtualizacaoDados = Q.Pk_AtualizacaoDados
                QA.NomeFicheiro = Anexo._NomeAnexo
                QA.DescricaoFicheiro = Anexo._DescricaoAnexo
                QA.Documento = Anexo._Anexo
                QA.TipoDeAnexo = 0
                QA.Save(UtilizadorLOG)
            Next
            ' The criminal record file is stored only when both the DTO and its bytes are present,
            ' as type 999, which GetAnexosPedidoAtualizacaoDados reads back as Item2.
            If AnexoRegCriminal IsNot Nothing Then
                If AnexoRegCriminal._Anexo IsNot Nothing Then
                    Dim QA As New DALIMAGENS.Pessoal_AtualizacaoDado(0)
                    QA.Fk_AtualizacaoDados = Q.Pk_AtualizacaoDados
                    QA.NomeFicheiro = AnexoRegCriminal._NomeAnexo
                    QA.DescricaoFicheiro = AnexoRegCriminal._DescricaoAnexo
                    QA.Documento = AnexoRegCriminal._Anexo
                    QA.TipoDeAnexo = 999
                    QA.Save(UtilizadorLOG)
                End If
            End If
            ' SavePedidoAtualizacaoDadosDetails exits on key 0, so details are written only when
            ' the header save produced a key.
            SavePedidoAtualizacaoDadosDetails(Q.Pk_AtualizacaoDados, LDto, AnexosCurriculo, UtilizadorLOG)
        End Sub

        ''' <summary>
        ''' Closes a request. It records the outcome, and on acceptance copies the requested values
        ''' into Pessoal and PessoalSubsidioFamiliar, writes a history entry per field, flags each
        ''' applied detail, and stores training and criminal record attachments. An unknown PKPedido
        ''' makes it return without changes.
        ''' </summary>
        Public Sub SavePedidoAtualizacaoDados_Validacao(PKPedido As Integer, PedidoTratado As Boolean, RecusouPedido As Boolean, MotivoRecusa As String, LdtoCampos As List(Of DtoAtualizaDadosDetail), LAnexosFormac As List(Of DTOAnexoFalta), UtilizadorLOG As String, AnexoRegCrim As DTOAnexoFalta)
            Dim PessoalService As New PessoalServiceNew
            Dim Q As New DALPESSOAL.D_AtualizacaoDado(PKPedido)
            If Q.IsNew Then Exit Sub

            Q.PedidoTratado = PedidoTratado
            ' The handling date is set on both refusal and acceptance.
            Q.DataPedidoTratado = Date.Now
            If RecusouPedido Then
                ' On refusal only the reason and the outcome are saved. No field is written and no
                ' attachment is stored.
                Q.MotivoRecusouPedido = MotivoRecusa
                Q.Save(UtilizadorLOG)
            Else
                Q.Save(UtilizadorLOG)

                'Grava valores nos campos indicados, apenas os que estão na tabela pessoal
                If LdtoCampos IsNot Nothing Then
                    ' SQLWheres collects "column = value" assignments for the SET clause, and
                    ' SQLParams holds the parameters for the text values among them.
                    Dim strSQL As String = "UPDATE Pessoal SET "
                    Dim SQLWheres As New List(Of String)
                    Dim SQLParams As New List(Of SqlParameter)
                    ' Only details with a real key that target Pessoal are applied here. The -999
                    ' marker row used for training changes is skipped because its key is not
                    ' positive.
                    For Each Atualizacao In LdtoCampos.Where(Function(x) x._PKAtualizaDadosDetail > 0 And x._TabelaBD = "Pessoal")
                        '——— Boolean ———
                        Select Case Atualizacao._TipoCampoBD
                            Case TipodeCampoBD.Booleano
                                ' Booleans are written inline as the literals 1 or 0, so no
                                ' parameter is needed.
                                SQLWheres.Add(NomeColunaSQL(Atualizacao._CampoBD) & " = " & If(Atualizacao._ValorBit = True, 1, 0))

                                'Histórico
                                PessoalService.SaveAlteracaoIdentificacao(Q.Fk_Pessoal, UCase(Atualizacao._DescricaoCampo) & " - Pedido Atualização Dados", If(Atualizacao._ValorInicialBit = True, "Sim", "Não"), If(Atualizacao._ValorBit = True, "Sim", "Não"), UtilizadorLOG)
                                '——— DateTime ———
                            Case TipodeCampoBD.Data
                                ' A year of 1900 or earlier clears the column to NULL.
                                ' RegCrim_Emissao is the only Pessoal column written with its time
                                ' part; every other date is written as a date only.
                                If Atualizacao._ValorDate.Year > 1900 Then
                                    If Atualizacao._CampoBD = "RegCrim_Emissao" Then
                                        SQLWheres.Add(NomeColunaSQL(Atualizacao._CampoBD) & " = '" & Atualizacao._ValorDate.ToSqlDateTime & "'")
                                    Else
                                        SQLWheres.Add(NomeColunaSQL(Atualizacao._CampoBD) & " = '" & Atualizacao._ValorDate.ToSqlDate & "'")
                                    End If
                                Else
                                    SQLWheres.Add(NomeColunaSQL(Atualizacao._CampoBD) & " = NULL")
                                End If

                                'Histórico
                                PessoalService.SaveAlteracaoIdentificacao(Q.Fk_Pessoal, UCase(Atualizacao._DescricaoCampo) & " - Pedido Atualização Dados", If(Atualizacao._ValorInicialDate.Year > 1900, Atualizacao._ValorInicialDate.To_ddmmyyyy_ZeroPadded, "--"), If(Atualizacao._ValorDate.Year > 1900, Atualizacao._ValorDate.To_ddmmyyyy_ZeroPadded, "--"), UtilizadorLOG)

                                '——— Double ———
                            Case TipodeCampoBD.Float
                                ' A Double converted to string follows the current culture, which
                                ' may use a comma as decimal separator. The comma is replaced so
                                ' SQL reads 12,5 as 12.5.
                                SQLWheres.Add(NomeColunaSQL(Atualizacao._CampoBD) & " = " & Replace(Atualizacao._ValorFloat, ",", ".") & "")
                                'Histórico
                                PessoalService.SaveAlteracaoIdentificacao(Q.Fk_Pessoal, UCase(Atualizacao._DescricaoCampo) & " - Pedido Atualização Dados", Atualizacao._ValorInicialFloat, Atualizacao._ValorFloat, UtilizadorLOG)

                                '——— Int32 ———
                            Case TipodeCampoBD.Inteiro
                                ' Integer columns are often lookup keys, so history goes through
                                ' SaveAlteracaoLogPessoal, which turns known keys into readable
                                ' text.
                                SQLWheres.Add(NomeColunaSQL(Atualizacao._CampoBD) & " = " & Atualizacao._ValorINT)
                                'Histórico
                                SaveAlteracaoLogPessoal(Q.Fk_Pessoal, UCase(Atualizacao._DescricaoCampo) & " - Pedido Atualização Dados", Atualizacao._ValorInicialINT, Atualizacao._ValorINT, Atualizacao._CampoBD, UtilizadorLOG)
                                '——— Strings ———
                            Case TipodeCampoBD.Texto
                                ' The parameter index is taken before Add, and Count - 1 after Add
                                ' gives the same index. The first text field therefore binds
                                ' @Valor0, the second @Valor1, and so on. A Nothing text is stored
                                ' as an empty string.
                                SQLParams.Add(SQL.Parameter("Valor" & SQLParams.Count, If(Atualizacao._ValorTexto, "")))
                                SQLWheres.Add(NomeColunaSQL(Atualizacao._CampoBD) & " = @Valor" & (SQLParams.Count - 1))

                                'Histórico
                                PessoalService.SaveAlteracaoIdentificacao(Q.Fk_Pessoal, UCase(Atualizacao._DescricaoCampo) & " - Pedido Atualização Dados", Atualizacao._ValorInicialTexto, Atualizacao._ValorTexto, UtilizadorLOG)
                        End Select
                        ' Marks the detail as applied. A key that no longer exists is skipped
                        ' without error.
                        Dim QD As New DALPESSOAL.D_AtualizacaoDadosDetelhe(Atualizacao._PKAtualizaDadosDetail)
                        If Not QD.IsNew Then
                            QD.ValorAtualizado = True
                            QD.Save(UtilizadorLOG)
                        End If
                    Next
                    ' The UPDATE runs only if at least one assignment was built. It also stamps
                    ' ModifiedON and ModifiedBY and limits the change to the request owner's
                    ' Pessoal row.
                    If SQLWheres.Count > 0 Then
                        strSQL &= SQLWheres.ToCsv & ", ModifiedON = GETDATE(), ModifiedBY = @UtilizadorLOG WHERE (PK_Pessoal = @FkPessoal) "
                        ' The owner key is combined with the collected @ValorN parameters into one
                        ' array for the call.
                        SQL.X(BdItem.INOVAR, strSQL, SQL.Parameter("UtilizadorLOG", UtilizadorLOG), New SqlParameter() {SQL.Parameter("FkPessoal", Q.Fk_Pessoal)}.Concat(SQLParams).ToArray)
                    End If

                    'Agora os campos na tabela PessoalSubsidioFamiliar
                    ' Each child record key gets its own UPDATE, holding only the fields of the
                    ' details that point at that record.
                    Dim FilhoPK As Integer = 0
                    ' The child record keys come from _PKRegistoDaTabelaBD of the
                    ' PessoalSubsidioFamiliar details, with duplicates removed, so two fields of
                    ' the same family member end up in a single UPDATE.
                    For Each FilhoPK In LdtoCampos.Where(Function(x) x._PKAtualizaDadosDetail > 0 And x._TabelaBD = "PessoalSubsidioFamiliar").Select(Function(x) x._PKRegistoDaTabelaBD).Distinct().ToList()
                    ' strSQL is rebuilt for each child row, so the text from the Pessoal update or
                    ' the previous child is discarded.
                    strSQL = "UPDATE PessoalSubsidioFamiliar SET "
                    ' Both lists are emptied, so parameter numbering restarts at @Valor0 for each
                    ' child UPDATE.
                    SQLWheres.Clear()
                    SQLParams.Clear()

                    ' Only the details whose record key equals the current child key are gathered
                    ' here. The type handling mirrors the Pessoal branch, except that no child
                    ' date column keeps its time part.
                    For Each Atualizacao In LdtoCampos.Where(Function(x) x._PKAtualizaDadosDetail > 0 And x._TabelaBD = "PessoalSubsidioFamiliar" And x._PKRegistoDaTabelaBD = FilhoPK)
                        FilhoPK = Atualizacao._PKRegistoDaTabelaBD
                        '——— Boolean ———
                        Select Case Atualizacao._TipoCampoBD
                            Case TipodeCampoBD.Booleano
                                SQLWheres.Add(NomeColunaSQL(Atualizacao._CampoBD) & " = " & If(Atualizacao._ValorBit = True, 1, 0))
                                'Histórico
                                PessoalService.SaveAlteracaoIdentificacao(Q.Fk_Pessoal, UCase(Atualizacao._DescricaoCampo) & " - Pedido Atualização Dados", If(Atualizacao._ValorInicialBit = True, "Sim", "Não"), If(Atualizacao._ValorBit = True, "Sim", "Não"), UtilizadorLOG)

                                '——— DateTime ———
                            Case TipodeCampoBD.Data
                                If Atualizacao._ValorDate.Year > 1900 Then
                                    SQLWheres.Add(NomeColunaSQL(Atualizacao._CampoBD) & " = '" & Atualizacao._ValorDate.ToSqlDate & "'")
                                Else
                                    SQLWheres.Add(NomeColunaSQL(Atualizacao._CampoBD) & " = NULL")
                                End If

                                'Histórico
                                PessoalService.SaveAlteracaoIdentificacao(Q.Fk_Pessoal, UCase(Atualizacao._DescricaoCampo) & " - Pedido Atualização Dados", If(Atualizacao._ValorInicialDate.Year > 1900, Atualizacao._ValorInicialDate.To_ddmmyyyy_ZeroPadded, "--"), If(Atualizacao._ValorDate.Year > 1900, Atualizacao._ValorDate.To_ddmmyyyy_ZeroPadded, "--"), UtilizadorLOG)

                                '——— Double ———
                            Case TipodeCampoBD.Float
                                SQLWheres.Add(NomeColunaSQL(Atualizacao._CampoBD) & " = " & Replace(Atualizacao._ValorFloat, ",", ".") & "")
                                'Histórico
                                PessoalService.SaveAlteracaoIdentificacao(Q.Fk_Pessoal, UCase(Atualizacao._DescricaoCampo) & " - Pedido Atualização Dados", Atualizacao._ValorInicialFloat, Atualizacao._ValorFloat, UtilizadorLOG)

                                '——— Int32 ———
                            Case TipodeCampoBD.Inteiro
                                SQLWheres.Add(NomeColunaSQL(Atualizacao._CampoBD) & " = " & Atualizacao._ValorINT)
                                'Histórico
                                SaveAlteracaoLogPessoal(Q.Fk_Pessoal, UCase(Atualizacao._DescricaoCampo) & " - Pedido Atualização Dados", Atualizacao._ValorInicialINT, Atualizacao._ValorINT, Atualizacao._CampoBD, UtilizadorLOG)
                                '——— Strings ———
                            Case TipodeCampoBD.Texto
                                SQLParams.Add(SQL.Parameter("Valor" & SQLParams.Count, If(Atualizacao._ValorTexto, "")))
                                SQLWheres.Add(NomeColunaSQL(Atualizacao._CampoBD) & " = @Valor" & (SQLParams.Count - 1))

                                'Histórico
                                PessoalService.SaveAlteracaoIdentificacao(Q.Fk_Pessoal, UCase(Atualizacao._DescricaoCampo) & " - Pedido Atualização Dados", Atualizacao._ValorInicialTexto, Atualizacao._ValorTexto, UtilizadorLOG)
                        End Select
                        Dim QD As New DALPESSOAL.D_AtualizacaoDadosDetelhe(Atualizacao._PKAtualizaDadosDetail)
                        If Not QD.IsNew Then
                            QD.ValorAtualizado = True
                            QD.Save(UtilizadorLOG)
                        End If
                    Next
                    ' A child key of 0 has no row to target, so its fields are logged and flagged
                    ' but no UPDATE is run.
                    If SQLWheres.Count > 0 AndAlso FilhoPK > 0 Then
                        strSQL &= SQLWheres.ToCsv & ", ModifiedON = GETDATE(), ModifiedBY = @UtilizadorLOG WHERE (PK_PessoalSubsidioFamiliar = @PKSubFamiliar) "
                        SQL.X(BdItem.INOVAR, strSQL, SQL.Parameter("UtilizadorLOG", UtilizadorLOG), New SqlParameter() {SQL.Parameter("PKSubFamiliar", FilhoPK)}.Concat(SQLParams).ToArray)
                    End If
                    Next

                    ' The -999 key is a marker detail that signals a training change. Its
                    ' attachments are saved as training documents for the person, each linked to
                    ' the training action key carried in _PKAnexo.
                    If LdtoCampos.Exists(Function(x) x._PKAtualizaDadosDetail = -999) Then
                        'Se existir LdtoCampos, então é porque se quer alterar formação - Adicionar o anexo
                        If LAnexosFormac.Count > 0 Then
                            With New ImagensService
                                For Each aAcao In LAnexosFormac

                                    Dim FK_AcaoFormacao = aAcao._PKAnexo
                                    ' The first argument is 0 on every call, so each attachment is
                                    ' passed as a new document.
                                    .SaveDocumentoPessoalAccaoFormacao(0, Q.Fk_Pessoal, FK_AcaoFormacao, aAcao._NomeAnexo, aAcao._DescricaoAnexo, aAcao._Anexo, UtilizadorLOG)

                                Next
                            End With

                        End If
                    End If

                    ' Criminal record handling sits inside the LdtoCampos check, so it is skipped
                    ' when LdtoCampos is Nothing. The key returned by
                    ' CheckAnexoPessoalRegistoCriminal for the person is passed to the save call.
                    If AnexoRegCrim IsNot Nothing Then
                        'Se AnexoRegCrim <> Nothing, então é porque existe anexo do registo criminal que se quer alterar
                        With New ImagensService
                            Dim PK_AnexoRegistoCrim As Integer = .CheckAnexoPessoalRegistoCriminal(Q.Fk_Pessoal)
                            .SaveAnexoPessoalRegistoCriminal(PK_AnexoRegistoCrim, Q.Fk_Pessoal, AnexoRegCrim._DescricaoAnexo, AnexoRegCrim._Anexo, UtilizadorLOG)
                        End With

                    End If

                End If
            End If
        End Sub

        ''' <summary>
        ''' Writes one history entry for an integer field change. For the lookup columns listed
        ''' below, the old and new keys are resolved to their readable descriptions, with "--" when
        ''' a key matches no record. Any other column logs the raw numbers. The column name is
        ''' compared after UCase on both sides, so letter case does not matter.
        ''' </summary>
        Private Sub SaveAlteracaoLogPessoal(PKPessoal As Integer, Descricao As String, IntInicial As Integer, IntFinal As Integer, CampoBD As String, UtilizadorLOG As String)
            Dim PessoalService As New PessoalServiceNew
            'Histórico
            Select Case UCase(CampoBD)
                Case UCase("ID_EstadoCivil")
                    Dim EstadoCivilInicial As String = "--"
                    Dim EstadoCivilFinal As String = "--"
                    Dim QU As New DALPESSOAL.EstadosCivi(IntInicial)
                    If Not QU.IsNew Then EstadoCivilInicial = QU.EstadoCivil
                    Dim QU2 As New DALPESSOAL.EstadosCivi(IntFinal)
                    If Not QU2.IsNew Then EstadoCivilFinal = QU2.EstadoCivil

                    PessoalService.SaveAlteracaoIdentificacao(PKPessoal, Descricao, EstadoCivilInicial, EstadoCivilFinal, UtilizadorLOG)

                Case UCase("FK_TipoIdentificacao")
                    Dim TipoIdentif As String = "--"
                    Dim TipoIdentif2 As String = "--"
                    Dim QU As New DALPESSOAL.Me_TipoIdentificacao(IntInicial)
                    If Not QU.IsNew Then TipoIdentif = QU.Descricao
                    Dim QU2 As New DALPESSOAL.Me_TipoIdentificacao(IntFinal)
                    If Not QU2.IsNew Then TipoIdentif2 = QU2.Descricao

                    PessoalService.SaveAlteracaoIdentificacao(PKPessoal, Descricao, TipoIdentif, TipoIdentif2, UtilizadorLOG)

                Case UCase("ID_CodPostal")
                    Dim CP As String = "--"
                    Dim CP2 As String = "--"
                    Dim QU As New DALMISI.T_Codigos_Postai(IntInicial)
                    ' A postal code is shown as Codigo-CP3 followed by the locality name.
                    If Not QU.IsNew Then CP = QU.Codigo & "-" & QU.CP3 & " " & QU.Localidade
                    Dim QU2 As New DALMISI.T_Codigos_Postai(IntFinal)
                    If Not QU2.IsNew Then CP2 = QU2.Codigo & "-" & QU2.CP3 & " " & QU2.Localidade

                    PessoalService.SaveAlteracaoIdentificacao(PKPessoal, Descricao, CP, CP2, UtilizadorLOG)

                Case UCase("Distrito")
                    Dim distrito As String = "--"
                    Dim distrito2 As String = "--"
                    Dim QU As New DALPESSOAL.Me_Distrito(IntInicial)
                    If Not QU.IsNew Then distrito = QU.Distrito
                    Dim QU2 As New DALPESSOAL.Me_Distrito(IntFinal)
                    If Not QU2.IsNew Then distrito2 = QU2.Distrito

                    PessoalService.SaveAlteracaoIdentificacao(PKPessoal, Descricao, distrito, distrito2, UtilizadorLOG)

                Case UCase("Concelho")
                    Dim concelho As String = "--"
                    Dim concelho2 As String = "--"
                    Dim QU As New DALPESSOAL.Me_Concelho(IntInicial)
                    If Not QU.IsNew Then concelho = QU.Concelho
                    Dim QU2 As New DALPESSOAL.Me_Concelho(IntFinal)
                    If Not QU2.IsNew Then concelho2 = QU2.Concelho

                    PessoalService.SaveAlteracaoIdentificacao(PKPessoal, Descricao, concelho, concelho2, UtilizadorLOG)

                Case UCase("Freguesia")
                    Dim freguesia As String = "--"
                    Dim freguesia2 As String = "--"
                    Dim QU As New DALPESSOAL.Me_Freguesia(IntInicial)
                    If Not QU.IsNew Then freguesia = QU.Freguesia
                    Dim QU2 As New DALPESSOAL.Me_Freguesia(IntFinal)
                    If Not QU2.IsNew Then freguesia2 = QU2.Freguesia

                    PessoalService.SaveAlteracaoIdentificacao(PKPessoal, Descricao, freguesia, freguesia2, UtilizadorLOG)

                Case Else
                    PessoalService.SaveAlteracaoIdentificacao(PKPessoal, Descricao, IntInicial, IntFinal, UtilizadorLOG)

            End Select
        End Sub

        ''' <summary>
        ''' Wraps a column name in square brackets and doubles any closing bracket inside it, so
        ''' "a]b" becomes "[a]]b]". Nothing gives "[]". Column names cannot be sent as parameters,
        ''' so they are quoted this way before being put into the UPDATE text.
        ''' </summary>
        Private Shared Function NomeColunaSQL(Nome As String) As String
            Return "[" & If(Nome, "").Replace("]", "]]") & "]"
        End Function

        ''' <summary>
        ''' Writes each detail DTO to the request's detail table and adds the curriculum
        ''' attachments. Nothing is written when the request key is 0.
        ''' </summary>
        Private Sub SavePedidoAtualizacaoDadosDetails(PKAtualizacaoDados As Integer, LDto As List(Of DtoAtualizaDadosDetail), AnexosCurriculo As Dictionary(Of Integer, DTOAnexoFalta), UtilizadorLOG As String)
            If PKAtualizacaoDados = 0 Then Exit Sub
            For Each Detail In LDto
                ' A positive key reloads and overwrites the existing detail. Any other key,
                ' including the -999 marker, creates a new row.
                Dim Q As New DALPESSOAL.D_AtualizacaoDadosDetelhe(If(Detail._PKAtualizaDadosDetail > 0, Detail._PKAtualizaDadosDetail, 0))
                Q.Fk_AtualizacaoDados = PKAtualizacaoDados
                Q.DescricaoCampo = Detail._DescricaoCampo
                Q.TabelaBD = Detail._TabelaBD
                Q.CampoBD = Detail._CampoBD
                Q.TipoCampoBD = Detail._TipoCampoBD
                Q.Pk_RegistoDaTabela = Detail._PKRegistoDaTabelaBD
                Q.ValorInicialTexto = Detail._ValorInicialTexto
                Q.ValorInicialBit = Detail._ValorInicialBit
                Q.ValorInicialINT = Detail._ValorInicialINT
                Q.ValorInicialFloat = Detail._ValorInicialFloat
                ' Only year 1900 is treated as empty here, and the HasValue flag is cleared so the
                ' column is stored without a date instead of holding 1900-01-01.
                If Detail._ValorInicialDate.Year = 1900 Then
                    Q.ValorInicialDateHasValue = False
                Else
                    Q.ValorInicialDate = Detail._ValorInicialDate
                End If
                Q.ValorTexto = Detail._ValorTexto
                Q.ValorBit = Detail._ValorBit
                Q.ValorINT = Detail._ValorINT
                Q.ValorFloat = Detail._ValorFloat
                If Detail._ValorDate.Year = 1900 Then
                    Q.ValorDateHasValue = False
                Else
                    Q.ValorDate = Detail._ValorDate
                End If
                Q.ValorAtualizado = Detail._ValorAtualizado
                Q.Save(UtilizadorLOG)
            Next

            ' Each dictionary key is a training action key, and every entry is saved as a new
            ' attachment row. GetAnexosCurriculosAtualizacaoDados_ApenasConsulta reads them back,
            ' placing the key in the DTO's first field.
            For Each aKey In AnexosCurriculo.Keys
                Dim Q As New DALIMAGENS.Pessoal_AtualizacaoDadosFormacao(0)
                Q.Fk_AtualizacaoDados = PKAtualizacaoDados
                Q.Fk_AcaoFormacao = aKey
                Q.NomeFicheiro = AnexosCurriculo(aKey)._NomeAnexo
                Q.DescricaoFicheiro = AnexosCurriculo(aKey)._DescricaoAnexo
                Q.Documento = AnexosCurriculo(aKey)._Anexo
                Q.Save(UtilizadorLOG)
            Next

        End Sub

        ''' <summary>
        ''' The numeric values match the integers stored in the detail table's TipoCampoBD column,
        ''' which both the readers and the Select Case in SavePedidoAtualizacaoDados_Validacao
        ''' depend on.
        ''' </summary>
        Public Enum TipodeCampoBD
            Inteiro = 0
            [Float] = 1
            Texto = 2
            Booleano = 3
            Data = 4
        End Enum

        ''' <summary>
        ''' Header of one request as read by GetPedidoAtualizacaoDados. _Processo comes from
        ''' NumProc, _DadosForamAtualizados from PedidoTratado and _DataAtualizouDados from
        ''' DataPedidoTratado. A _PKAtualizacaoDados of 0 marks the placeholder returned when the
        ''' person has no requests yet.
        ''' </summary>
        Public Class DtoAtualizacaoDados
            Public Property _PKAtualizacaoDados As Integer
            Public Property _FKPessoal As Integer
            Public Property _Processo As Integer
            Public Property _Nome As String
            Public Property _Docente As Boolean
            Public Property _Observacoes As String
            Public Property _DataSubmissao As Date
            Public Property _DadosForamAtualizados As Boolean
            Public Property _DataAtualizouDados As Date
            Public Property _MotivoRecusouPedido As String

            Public Sub New(PKAtualizacaoDados As Integer, FKPessoal As Integer, Processo As Integer, Nome As String, Docente As Boolean, Observacoes As String, DataSubmissao As Date, DadosForamAtualizados As Boolean, DataAtualizouDados As Date, MotivoRecusouPedido As String)
                _PKAtualizacaoDados = PKAtualizacaoDados
                _FKPessoal = FKPessoal
                _Processo = Processo
                _Nome = Nome
                _Docente = Docente
                _Observacoes = Observacoes
                _DataSubmissao = DataSubmissao
                _DadosForamAtualizados = DadosForamAtualizados
                _DataAtualizouDados = DataAtualizouDados
                _MotivoRecusouPedido = MotivoRecusouPedido
            End Sub
        End Class

        ''' <summary>
        ''' One requested field change. _TabelaBD and _CampoBD name the target table and column,
        ''' _PKRegistoDaTabelaBD identifies the child row for PessoalSubsidioFamiliar, and only the
        ''' ValorInicial and Valor pair that matches _TipoCampoBD is used when the change is
        ''' applied. _ValorAtualizado is set once the value has been written to the live table.
        ''' </summary>
        Public Class DtoAtualizaDadosDetail
            Public Property _PKAtualizaDadosDetail As Integer
            Public Property _DescricaoCampo As String
            Public Property _TabelaBD As String
            Public Property _CampoBD As String
            Public Property _TipoCampoBD As TipodeCampoBD
            Public Property _PKRegistoDaTabelaBD As Integer
            Public Property _ValorInicialTexto As String
            Public Property _ValorInicialBit As Boolean
            Public Property _ValorInicialINT As Integer
            Public Property _ValorInicialFloat As Double
            Public Property _ValorInicialDate As Date
            Public Property _ValorTexto As String
            Public Property _ValorBit As Boolean
            Public Property _ValorINT As Integer
            Public Property _ValorFloat As Double
            Public Property _ValorDate As Date
            Public Property _ValorAtualizado As Boolean

            Public Sub New(PKAtualizaDadosDetail As Integer, DescricaoCampo As String, TabelaBD As String, CampoBD As String, TipoCampoBD As TipodeCampoBD, PKRegistoDaTabelaBD As Integer, ValorInicialTexto As String, ValorInicialBit As Boolean, ValorInicialINT As Integer, ValorInicialFloat As Double, ValorInicialDate As Date, ValorTexto As String, ValorBit As Boolean, ValorINT As Integer, ValorFloat As Double, ValorDate As Date, ValorAtualizado As Boolean)
                _PKAtualizaDadosDetail = PKAtualizaDadosDetail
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


    End Class

End Namespace
