' Builds and maintains the monthly list of worker exits held in SaidaTrabalhadorSIOE rows, and
' exports it as an Excel workbook. A month is seeded once from the Pessoal table: each person
' whose cessation date falls in that month becomes a row. The personnel reason code is mapped to a
' sub-reason and its parent reason, and destination school data comes from
' D_TransferenciaFuncionario. GetDados reads the month's non-deleted rows and joins name and
' process number by NIF, and both the Excel export and DeleteAll start from it. Reasons and
' sub-reasons are fixed catalogues held in static properties and found by reflection.
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.OrmObjectsExtensions
Imports InovarDal.PessoalDataConnection
Imports InovarDal.PessoalOrmModel
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports ManageExcel, NPOI.SS.UserModel, PrettyXLSX = ManageExcel.PretyXLS2007
Imports ServiceStack.OrmLite

Public Class SaidaTrabalhadorService

    ''' <summary>
    ''' Order matters here: the data sheet is created first, then the version sheet, and
    ''' SelectFirstSheet makes the workbook open on the data sheet. The bytes are taken inside the
    ''' Using block, before the workbook object is disposed.
    ''' </summary>
    Public Shared Function GetExcel(ByVal ano As Integer, ByVal mes As Integer) As Byte()
        Using excel As New PrettyXLSX()
            Dim saidasTrabalhadores = GetDados(ano, mes)
            BuildSheetSaidaTrabalhadores(excel, saidasTrabalhadores)

            SIOEService.BuildSheetVersion(excel)
            excel.AutoSizeColumns()
            excel.SelectFirstSheet()
            Return excel.AsByteArray()
        End Using
    End Function

    ''' <summary>
    ''' Writes three kinds of rows in order: a group title row, a column header row, then one row
    ''' per exit. The workbook is passed ByRef, but the method never reassigns it.
    ''' </summary>
    Private Shared Sub BuildSheetSaidaTrabalhadores(ByRef excel As PrettyXLSX, dados As List(Of DTOSaidaTrabalhadorSIOE))
        excel.CreatSingleShet("Saída do Trabalhador")

        ' Integers converted to the NPOI alignment enums; every cell in the sheet uses this same
        ' pair.
        Dim h As HorizontalAlignment = 2
        Dim v As VerticalAlignment = 1

        ' Topo
        ' Estilo do topo
        Dim style1_Grupo As Short = 55
        Dim font_size_Grupo As Integer = 14

        ' The second arguments 1, 3 and 3 add up to seven, the number of header cells below. Group
        ' 1 sits over NIF, group 2 over the three exit columns, and group 3 over entry date, SIOE
        ' code and designation.
        Dim secondRowContent As New List(Of PrettyXLSX.Cell) From {
            New PrettyXLSX.Cell("1 - Trabalhador ao Serviço da Entidade", 1, style1_Grupo, h, v, font_size_Grupo, True),
            New PrettyXLSX.Cell("2 - Dados sobre a saída do trabalhador", 3, style1_Grupo, h, v, font_size_Grupo, True),
            New PrettyXLSX.Cell("3 - Entidade de destino (opcional)", 3, style1_Grupo, h, v, font_size_Grupo, True)
        }

        ' Although named second, this row is added before the header row, so it is the sheet's
        ' first line.
        excel.AddRow(secondRowContent.ToArray, font_size_Grupo)


        ' Header
        Dim style1 As Short = 31
        Dim font_size As Integer = 12

        Dim firstRowContent As New List(Of PrettyXLSX.Cell) From {
            New PrettyXLSX.Cell("NIF", 1, style1, h, v, font_size, True),
            New PrettyXLSX.Cell("Data de saída", 1, style1, h, v, font_size, True),
            New PrettyXLSX.Cell("Motivo de saída", 1, style1, h, v, font_size, True),
            New PrettyXLSX.Cell("Sub-motivo de saída", 1, style1, h, v, font_size, True),
            New PrettyXLSX.Cell("Data de entrada", 1, style1, h, v, font_size, True),
            New PrettyXLSX.Cell("Código SIOE", 1, style1, h, v, font_size, True),
            New PrettyXLSX.Cell("Designação", 1, style1, h, v, font_size, True)
        }

        excel.AddRow(firstRowContent.ToArray, font_size)

        ' DADOS
        Dim style As Short = 64
        Dim font_size_dados As Integer = 11

        For Each movimentoSIOE As DTOSaidaTrabalhadorSIOE In dados
            ' Reason and sub-reason are stored as ids and shown as catalogue descriptions. An id
            ' with no catalogue entry, such as 0 from an unmapped personnel reason, prints as an
            ' empty cell. The entry date is formatted with an empty-string fallback.
            Dim valuesToAdd = New List(Of PrettyXLSX.Cell) From {
                New PrettyXLSX.Cell(CStr(movimentoSIOE.NIF), 1, style, h, v, font_size_dados, True),
                New PrettyXLSX.Cell(movimentoSIOE.DataSaida.To_ddmmyyyy_ZeroPadded(), 1, style, h, v, font_size_dados, True),
                New PrettyXLSX.Cell(MotivoCessacao.GetDescricaoMotivo(movimentoSIOE.MotivoSaida), 1, style, h, v, font_size_dados, True),
                New PrettyXLSX.Cell(SubMotivoCessacao.GetDescricaoSubMotivo(movimentoSIOE.SubMotivoSaida), 1, style, h, v, font_size_dados, True),
                New PrettyXLSX.Cell(movimentoSIOE.DataEntrada.To_ddmmyyyy_ZeroPadded(""), 1, style, h, v, font_size_dados, True),
                New PrettyXLSX.Cell(movimentoSIOE.CodigoSIOE, 1, style, h, v, font_size_dados, True),
                New PrettyXLSX.Cell(movimentoSIOE.Designacao, 1, style, h, v, font_size_dados, True)
            }

            excel.AddRow(valuesToAdd.ToArray, font_size_dados)
        Next
    End Sub

    ''' <summary>
    ''' Returns the destination school of a person's transfer record that is not soft-deleted,
    ''' taking the first row the server returns. With no such record, both fields are empty strings.
    ''' </summary>
    Public Shared Function GetInfoEntidadeDestino(idPessoal As Integer) As EntidadeDestino
        Dim consulta As String = "
            SELECT TOP 1 
                   CodigoEscola,
                   NomeEscola 
            FROM D_TransferenciaFuncionario
            WHERE FK_Pessoal = @idPessoal
              AND DeletedOn IS NULL
        "
        Dim dt = SQL.Q(BdItem.PESSOAL, consulta, SQL.Parameter("idPessoal", idPessoal))

        If dt.Rows.Count = 0 Then Return New EntidadeDestino("", "")

        Dim row = dt.Rows(0)
        Dim codigoEscola = row.Try(Of Integer)("CodigoEscola")
        Dim nomeEscola = row.Try(Of String)("NomeEscola")

        ' A school code of 0 becomes an empty string, so the SIOE code column stays blank instead
        ' of showing 0.
        Return New EntidadeDestino(If(codigoEscola = 0, "", codigoEscola.ToString), nomeEscola)
    End Function

#Region "PRIMEIRO CARREGAMENTO"

    ''' <summary>
    ''' Seeds the month only when it has no rows at all, and reports whether it did.
    ''' IsPrimeiroCarregamento counts soft-deleted rows too, so a month emptied by DeleteAll is not
    ''' seeded again.
    ''' </summary>
    Public Shared Function TrataPrimeiroCarregamento(ano As Integer, mes As Integer, user As String) As Boolean
        If Not IsPrimeiroCarregamento(ano, mes) Then Return False
        CarregaDadosPrimeiroCarregamento(ano, mes, user)
        Return True
    End Function

    Public Shared Sub CarregaDadosPrimeiroCarregamento(ano As Integer, mes As Integer, user As String)
        ' Month bounds for the BETWEEN filter. DaysInMonth handles month lengths; for example, mes
        ' 2 in a leap year gives day 29.
        Dim primeiroDiaMesSelecionado = New Date(ano, mes, 1)
        Dim ultimoDiaMesSelecionado = New Date(ano, mes, Date.DaysInMonth(ano, mes))
        Dim consulta As String = "
            SELECT DISTINCT 
                   P.PK_Pessoal, 
                   P.Cf AS NIF, 
                   P.DataCessacaoFuncao,
                   P.FK_MotivoCessacaoFuncao
            FROM Pessoal P
            WHERE P.DataCessacaoFuncao IS NOT NULL
              AND P.DataCessacaoFuncao BETWEEN @primeiroDiaMesSelecionado AND @ultimoDiaMesSelecionado
        "
        Dim dt = SQL.Q(BdItem.PESSOAL,
                       consulta,
                       SQL.Parameter("primeiroDiaMesSelecionado", primeiroDiaMesSelecionado),
                       SQL.Parameter("ultimoDiaMesSelecionado", ultimoDiaMesSelecionado))

        ' No person left in this month, so nothing is built or saved.
        If dt.Rows.Count = 0 Then Exit Sub
        Dim saidas As New List(Of SaidaTrabalhadorSIOE)


        For Each row As DataRow In dt.Rows
            Dim idPessoal = row.Try(Of Integer)("PK_Pessoal")
            Dim nif = row.Try(Of Integer)("NIF")
            Dim dataCessacao = row.Try(Of Date)("DataCessacaoFuncao")
            Dim idMotivoCessacao = row.Try(Of Integer)("FK_MotivoCessacaoFuncao")
            ' Personnel reason code translated to a sub-reason. For example, code 4 gives
            ' sub-reason 21 with parent 1, so the row gets MotivoSaida 1 and SubMotivoSaida 21.
            ' Codes outside the Select Case give the 0/0 placeholder, whose ParentId holds a
            ' value, so .Value below does not throw.
            Dim motivoSIOE = GetCorrespondenciaMotivoPessoal(idMotivoCessacao)
            ' One extra query per person to fetch destination school data.
            Dim entidadeDestino = GetInfoEntidadeDestino(idPessoal)

            saidas.Add(New SaidaTrabalhadorSIOE With {
                .Ano = ano,
                .Mes = mes,
                .NIF = nif,
                .DataSaida = dataCessacao,
                .MotivoSaida = motivoSIOE.ParentId.Value,
                .SubMotivoSaida = motivoSIOE.Id,
                .DataEntrada = Nothing,
                .CodigoSIOE = entidadeDestino.CodigoSIOE,
                .Designacao = entidadeDestino.NomeEscola
            })
        Next

        ' Rows are saved one at a time through the list overload of Save, each with the given
        ' user.
        Save(saidas, user)


    End Sub

    ''' <summary>
    ''' True when no row exists for the year and month. Deleted rows count as well, since the filter
    ''' has no DeletedOn condition.
    ''' </summary>
    Private Shared Function IsPrimeiroCarregamento(ano As Integer, mes As Integer) As Boolean

        Using db = PessoalDataConnection.DBFactory.OpenDbConnection
            Return db.Count(Of SaidaTrabalhadorSIOE)(Function(x) x.Ano = ano AndAlso x.Mes = mes) = 0
        End Using

    End Function

#End Region

    Public Shared Function GetDados(ano As Integer, mes As Integer) As List(Of DTOSaidaTrabalhadorSIOE)
        Using db = PessoalDataConnection.DBFactory.OpenDbConnection
            Dim result As New List(Of DTOSaidaTrabalhadorSIOE)

            ' Only rows that are not soft-deleted are read.
            Dim saidas As List(Of SaidaTrabalhadorSIOE) = db.SelectParam(Of SaidaTrabalhadorSIOE)(Function(x) x.Ano = ano AndAlso x.Mes = mes AndAlso x.DeletedOn = Nothing)
            ' An empty month returns here, before GetDCPessoal, which would otherwise build an IN
            ' clause with no values.
            If saidas Is Nothing OrElse Not saidas.Any Then Return result
            Dim nifs As List(Of Integer) = saidas.Select(Function(x) x.NIF).ToList
            ' A single query fetches name and process number for all NIFs, rather than one query
            ' per row.
            Dim dicionarioPessoais As Dictionary(Of Integer, InfoPessoal) = GetDCPessoal(nifs)

            For Each item As SaidaTrabalhadorSIOE In saidas

                ' A NIF not found in Pessoal gets process number 0 and an empty name rather than
                ' failing.
                Dim info As InfoPessoal = If(dicionarioPessoais.ContainsKey(item.NIF), dicionarioPessoais(item.NIF), New InfoPessoal(0, ""))

                result.Add(New DTOSaidaTrabalhadorSIOE With {
                    .Ano = item.Ano,
                    .CodigoSIOE = item.CodigoSIOE,
                    .CreatedBy = item.CreatedBy,
                    .CreatedOn = item.CreatedOn,
                    .DataEntrada = item.DataEntrada,
                    .DataSaida = item.DataSaida,
                    .DeletedBy = item.DeletedBy,
                    .DeletedOn = item.DeletedOn,
                    .Designacao = item.Designacao,
                    .Id = item.Id,
                    .Mes = item.Mes,
                    .ModifiedBy = item.ModifiedBy,
                    .ModifiedOn = item.ModifiedOn,
                    .MotivoSaida = item.MotivoSaida,
                    .NIF = item.NIF,
                    .SubMotivoSaida = item.SubMotivoSaida,
                    .Nome = info.Nome,
                    .NumeroProcesso = info.NumeroProcesso
                })
            Next

            Return result
        End Using
    End Function

    ''' <summary>
    ''' Maps each NIF (column CF) to its process number and name. The integer NIFs are joined
    ''' directly into the IN list, so no parameters are passed. DISTINCT spans all three columns, so
    ''' one CF can still yield several rows, for example with two process numbers.
    ''' </summary>
    Private Shared Function GetDCPessoal(nifs As List(Of Integer)) As Dictionary(Of Integer, InfoPessoal)
        Dim result As New Dictionary(Of Integer, InfoPessoal)
        Dim consulta As String = $"
            SELECT DISTINCT
                   P.CF, 
                   P.NUMPROC, 
                   P.NOME
            FROM Pessoal P
            WHERE P.CF IN ({String.Join(", ", nifs)})
        "
        Dim dt = SQL.Q(BdItem.PESSOAL, consulta, SQL.EmptyParam)
        For Each row As DataRow In dt.Rows
            Dim cf = row.Try(Of Integer)("CF")
            Dim numproc = row.Try(Of Integer)("NUMPROC")
            Dim nome = row.Try(Of String)("NOME")

            ' Keeps the first row read for each CF; later rows for the same CF are ignored.
            If result.ContainsKey(cf) Then Continue For
            result(cf) = New InfoPessoal(numproc, nome)
        Next

        Return result
    End Function

    ''' <summary>
    ''' Saves each item in list order, passing the user through to PessoalDataConnection.Save.
    ''' </summary>
    Public Shared Sub Save(saidasTrabalhadoresSIOE As List(Of SaidaTrabalhadorSIOE), user As String)
        For Each saidaTrabalhadorSIOE In saidasTrabalhadoresSIOE
            PessoalDataConnection.Save(saidaTrabalhadorSIOE, user)
        Next
    End Sub

    Public Shared Sub Save(saidaTrabalhadorSIOE As SaidaTrabalhadorSIOE, user As String)
        PessoalDataConnection.Save(saidaTrabalhadorSIOE, user)
    End Sub

    ''' <summary>
    ''' Soft-deletes one row using its own connection. The row stays in the table, which is why
    ''' IsPrimeiroCarregamento still sees the month as loaded.
    ''' </summary>
    Public Shared Sub Delete(saidaTrabalhadorSIOE As SaidaTrabalhadorSIOE, user As String)
        Using db = PessoalDataConnection.DBFactory.OpenDbConnection
            db.SoftDelete(saidaTrabalhadorSIOE, user)
        End Using
    End Sub

    ''' <summary>
    ''' Soft-deletes every active row of the month, found through GetDados, over one shared
    ''' connection. Each DTO is converted back to a plain SaidaTrabalhadorSIOE, so SoftDelete
    ''' receives the entity type without the Nome and NumeroProcesso extras.
    ''' </summary>
    Public Shared Sub DeleteAll(ano As Integer, mes As Integer, user As String)
        Dim movimentosAEliminar As List(Of DTOSaidaTrabalhadorSIOE) = GetDados(ano, mes)

        Using db = PessoalDataConnection.DBFactory.OpenDbConnection
            For Each movimento In movimentosAEliminar
                db.SoftDelete(movimento.ToSaidaTrabalhadorSIOE, user)
            Next
        End Using
    End Sub

#Region "INNER CLASSES"

    ''' <summary>
    ''' Maps personnel cessation codes to SIOE sub-reasons. Code 6 and any code above 15 are not
    ''' listed and fall to Case Else, which returns a placeholder with id 0, parent 0 and no
    ''' description.
    ''' </summary>
    Public Shared Function GetCorrespondenciaMotivoPessoal(idMotivoPessoal As Integer) As SubMotivoCessacao
        Select Case idMotivoPessoal
            Case 1 : Return SubMotivoCessacao.SM_CaducidadeVerificacaoTermoCertoOuRenovacao
            Case 2 : Return SubMotivoCessacao.SM_ExoneracaoPedidoTrabalhador
            Case 3 : Return SubMotivoCessacao.SM_ReformaAposentacaoIncapacidadeInvalidez
            Case 4 : Return SubMotivoCessacao.SM_ReformaAposentacaoIdadeLimite70
            Case 5 : Return SubMotivoCessacao.SM_Morte
            Case 7 : Return SubMotivoCessacao.SM_DenunciaEmpregadorPeriodoExperimental
            Case 8 : Return SubMotivoCessacao.SM_RevogacaoContratoTrabalho
            Case 9 : Return SubMotivoCessacao.SM_DenunciaAvisoPrevioParteTrabalhador
            Case 10 : Return SubMotivoCessacao.SM_DespedimentoInadaptacao
            Case 11 : Return SubMotivoCessacao.SM_DespedimentoColetivo
            Case 12 : Return SubMotivoCessacao.SM_DespedimentoExtincaoPostoTrabalho
            Case 13 : Return SubMotivoCessacao.SM_Mobilidade
            Case 14 : Return SubMotivoCessacao.SM_CedenciaInteressePublico
            Case 15 : Return SubMotivoCessacao.SM_OutrasCausasSaidaTrabalhadores
            Case Else : Return New SubMotivoCessacao(0, 0, "")
        End Select
    End Function

    ''' <summary>
    ''' Reason catalogue: each instance is a public shared property, and GetAll finds them by
    ''' reflection, so adding such a property adds an entry.
    ''' </summary>
    Public Class MotivoCessacao
        Public Shared Property M_CausasSaidaComCessacaoRelacaoLaboral As New MotivoCessacao(1, "Causas de saída com cessação da relação laboral")
        Public Shared Property M_CausasSaidaSemCessacaoRelacaoLaboral As New MotivoCessacao(2, "Causas de saída sem cessação da relação laboral")
        Public Shared Property M_OutrasCausasSaidaTrabalhadores As New MotivoCessacao(3, "Outras causas de saída de trabalhadores")

        Public Property Id As Integer
        Public Property Descricao As String

        Public Sub New(id As Integer, descricao As String)
            Me.Id = id
            Me.Descricao = descricao
        End Sub

        Public Shared Function GetDescricaoMotivo(id As Integer) As String
            Return GetDescricaoById(Of MotivoCessacao)(id)
        End Function

        Public Shared Function GetMotivos() As List(Of MotivoCessacao)
            Return GetAll(Of MotivoCessacao)()
        End Function

        ''' <summary>
        ''' Searches the whole catalogue on every call; an unknown id returns an empty string.
        ''' </summary>
        Protected Shared Function GetDescricaoById(Of T As MotivoCessacao)(id As Integer) As String
            Dim item As T = GetAll(Of T)().FirstOrDefault(Function(x) x.Id = id)

            Return If(item IsNot Nothing, item.Descricao, "")
        End Function

        ''' <summary>
        ''' Reads all public static properties declared on T and casts their values to T. Without
        ''' FlattenHierarchy, the base class's statics are excluded, so GetAll(Of SubMotivoCessacao)
        ''' returns only the SM_ entries and GetAll(Of MotivoCessacao) only the M_ entries. Any
        ''' public shared property added to either class must hold a value of that type, or the cast
        ''' fails.
        ''' </summary>
        Protected Shared Function GetAll(Of T As MotivoCessacao)() As List(Of T)
            Dim properties As Reflection.PropertyInfo() = GetType(T).GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
            Return properties.Select(Function(p) CType(p.GetValue(Nothing), T)).ToList
        End Function
    End Class

    ''' <summary>
    ''' Sub-reasons whose ParentId points to a MotivoCessacao Id: 1 with cessation of the labour
    ''' relation, 2 without, 3 other causes. Ids 1 to 37 skip 29.
    ''' </summary>
    Public Class SubMotivoCessacao
        Inherits MotivoCessacao

        Public Shared Property SM_CaducidadeVerificacaoTermoCertoOuRenovacao As New SubMotivoCessacao(1, 1, "Caducidade por verificação do termo certo ou da sua renovação")
        Public Shared Property SM_CaducidadeVerificacaoTermoIncerto As New SubMotivoCessacao(2, 1, "Caducidade por verificação do termo incerto")
        Public Shared Property SM_CessacaoComissaoServicoDetermineCessacaoContrato As New SubMotivoCessacao(3, 1, "Cessação da comissão de serviço que determine a cessação do contrato")
        Public Shared Property SM_CessacaoMotivoDisciplinar As New SubMotivoCessacao(4, 1, "Cessação por motivo disciplinar")
        Public Shared Property SM_CessacaoMutuoAcordo As New SubMotivoCessacao(5, 1, "Cessação por mútuo acordo")
        Public Shared Property SM_DenunciaAvisoPrevioParteTrabalhador As New SubMotivoCessacao(6, 1, "Denúncia com aviso prévio por parte do trabalhador")
        Public Shared Property SM_DenunciaEmpregadorPeriodoExperimental As New SubMotivoCessacao(7, 1, "Denúncia do empregador durante o período experimental")
        Public Shared Property SM_DenunciaTrabalhadorAbandonoTrabalho As New SubMotivoCessacao(8, 1, "Denúncia do trabalhador (presunção) resultante do abandono do trabalho")
        Public Shared Property SM_DenunciaTrabalhadorPeriodoExperimental As New SubMotivoCessacao(9, 1, "Denúncia do trabalhador durante o período experimental")
        Public Shared Property SM_DenunciaSemAvisoPrevioParteTrabalhador As New SubMotivoCessacao(10, 1, "Denúncia sem aviso prévio por parte do trabalhador")
        Public Shared Property SM_DespedimentoColetivo As New SubMotivoCessacao(11, 1, "Despedimento coletivo")
        Public Shared Property SM_DespedimentoExtincaoPostoTrabalho As New SubMotivoCessacao(12, 1, "Despedimento por extinção do posto de trabalho")
        Public Shared Property SM_DespedimentoFactoImputavelTrabalhador As New SubMotivoCessacao(13, 1, "Despedimento por facto imputável ao trabalhador")
        Public Shared Property SM_DespedimentoInadaptacao As New SubMotivoCessacao(14, 1, "Despedimento por inadaptação")
        Public Shared Property SM_EncerramentoEmpresa As New SubMotivoCessacao(15, 1, "Encerramento de empresa")
        Public Shared Property SM_ExoneracaoPedidoTrabalhador As New SubMotivoCessacao(16, 1, "Exoneração a pedido do trabalhador")
        Public Shared Property SM_ExtincaoPessoaColetiva As New SubMotivoCessacao(17, 1, "Extinção da pessoa coletiva")
        Public Shared Property SM_ExtinçãoResolucaoJustaCausaParteTrabalhador As New SubMotivoCessacao(18, 1, "Extinção ou resolução com justa causa por parte do trabalhador")
        Public Shared Property SM_Morte As New SubMotivoCessacao(19, 1, "Morte")
        Public Shared Property SM_ReformaAposentacaoIncapacidadeInvalidez As New SubMotivoCessacao(20, 1, "Reforma ou aposentação por incapacidade ou invalidez")
        Public Shared Property SM_ReformaAposentacaoIdadeLimite70 As New SubMotivoCessacao(21, 1, "Reforma ou aposentação por limite de idade (70 anos)")
        Public Shared Property SM_ReformaAposentacaoVelhice As New SubMotivoCessacao(22, 1, "Reforma ou aposentação por velhice")
        Public Shared Property SM_RevogacaoContratoTrabalho As New SubMotivoCessacao(23, 1, "Revogação do contrato de trabalho")
        Public Shared Property SM_CedenciaInteressePublico As New SubMotivoCessacao(24, 2, "Cedência de interesse público")
        Public Shared Property SM_CedenciaOcasionalTrabalhadorPeloMenosUmAno As New SubMotivoCessacao(25, 2, "Cedência ocasional de trabalhador por, pelo menos, um ano")
        Public Shared Property SM_ComissaoServico As New SubMotivoCessacao(26, 2, "Comissão de serviço")
        Public Shared Property SM_ConclusaoSemSucessoPeriodoExperimentalFuncao As New SubMotivoCessacao(27, 2, "Conclusão sem sucesso do período experimental de função")
        Public Shared Property SM_InicioPeriodoExperimentalFuncao As New SubMotivoCessacao(28, 2, "Início de período experimental de função")
        Public Shared Property SM_LicencaSemRemuneracao As New SubMotivoCessacao(30, 2, "Licença sem remuneração")
        Public Shared Property SM_Mobilidade As New SubMotivoCessacao(31, 2, "Mobilidade")
        Public Shared Property SM_PreReformaSuspensaoPrestacaoTrabalho As New SubMotivoCessacao(32, 2, "Pré-reforma com suspensão da prestação de trabalho")
        Public Shared Property SM_ProcessoReorganizacaoServico As New SubMotivoCessacao(33, 2, "Processo de reorganização do serviço")
        Public Shared Property SM_SituacaoValorizacaoProfissional As New SubMotivoCessacao(34, 2, "Situação de valorização profissional")
        Public Shared Property SM_SuspensaoContratoTrabalhoDoencaOuImpedimento As New SubMotivoCessacao(35, 2, "Suspensão do contrato de trabalho por doença ou impedimento")
        Public Shared Property SM_TrabalhadoresEmReservaPreAposentacaoDisponibilidade As New SubMotivoCessacao(36, 2, "Trabalhadores em reserva, pré-aposentação ou disponibilidade")
        Public Shared Property SM_OutrasCausasSaidaTrabalhadores As New SubMotivoCessacao(37, 3, "Outras causas de saída de trabalhadores")

        ''' <summary>
        ''' Nullable, but every catalogue entry and the Case Else placeholder set it.
        ''' </summary>
        Public Property ParentId As Integer?

        Public Sub New(id As Integer, parentId As Integer?, descricao As String)
            MyBase.New(id, descricao)
            Me.ParentId = parentId
        End Sub

        Public Shared Function GetDescricaoSubMotivo(id As Integer) As String
            Return GetDescricaoById(Of SubMotivoCessacao)(id)
        End Function

        ''' <summary>
        ''' Filters sub-reasons by parent. For example, idMotivo 2 returns the twelve entries 24 to
        ''' 28 and 30 to 36. A null ParentId compared with an integer yields Nothing, which Where
        ''' treats as no match.
        ''' </summary>
        Public Shared Function GetSubMotivos(idMotivo As Integer) As List(Of SubMotivoCessacao)
            Return GetAll(Of SubMotivoCessacao).Where(Function(x) x.ParentId = idMotivo).ToList()
        End Function
    End Class

    ''' <summary>
    ''' Destination school data, with the code kept as text so a missing code can be an empty
    ''' string.
    ''' </summary>
    Public Class EntidadeDestino
        Public Property CodigoSIOE As String
        Public Property NomeEscola As String

        Public Sub New(codigoSIOE As String, nomeEscola As String)
            Me.CodigoSIOE = codigoSIOE
            Me.NomeEscola = nomeEscola
        End Sub
    End Class

    ''' <summary>
    ''' An exit row plus name and process number from Pessoal, used for display and export.
    ''' </summary>
    Public Class DTOSaidaTrabalhadorSIOE
        Inherits SaidaTrabalhadorSIOE

        Public Property NumeroProcesso As Integer
        Public Property Nome As String

        ''' <summary>
        ''' Copies every stored field into a new base entity, leaving out Nome and NumeroProcesso.
        ''' </summary>
        Public Function ToSaidaTrabalhadorSIOE() As SaidaTrabalhadorSIOE
            Return New SaidaTrabalhadorSIOE With {
                .Ano = Me.Ano,
                .CodigoSIOE = Me.CodigoSIOE,
                .CreatedBy = Me.CreatedBy,
                .CreatedOn = Me.CreatedOn,
                .DataEntrada = Me.DataEntrada,
                .DataSaida = Me.DataSaida,
                .DeletedBy = Me.DeletedBy,
                .DeletedOn = Me.DeletedOn,
                .Designacao = Me.Designacao,
                .Id = Me.Id,
                .Mes = Me.Mes,
                .ModifiedBy = Me.ModifiedBy,
                .ModifiedOn = Me.ModifiedOn,
                .MotivoSaida = Me.MotivoSaida,
                .NIF = Me.NIF,
                .SubMotivoSaida = Me.SubMotivoSaida
            }
        End Function
    End Class

    ''' <summary>
    ''' Name and process number looked up by NIF; GetDados uses (0, "") for a person not found.
    ''' </summary>
    Public Class InfoPessoal
        Public Property NumeroProcesso As Integer
        Public Property Nome As String

        Public Sub New(numeroProcesso As Integer, nome As String)
            Me.NumeroProcesso = numeroProcesso
            Me.Nome = nome
        End Sub
    End Class

#End Region

End Class
