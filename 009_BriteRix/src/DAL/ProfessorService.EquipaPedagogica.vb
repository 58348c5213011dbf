' Data-access routines of the professor service for a class's pedagogical team: per-period absence
' totals, qualitative assessment syntheses per pupil, meeting minutes with their agenda items,
' other participants and attachments, lesson-summary numbering and the lesson periods already
' summarised on a day. Most reads build queries with SubSonic's fluent Select and copy the rows
' into DTOs. A few reads build raw SQL text and run it through ServicoUtil.GetDataSet on the
' SubSonicProvider connection. Writes follow one pattern: look up an existing key (0 when none),
' construct the record from that key, set its fields and Save, so the same call either inserts or
' updates. Parent records are saved before their children because the children take the parent's
' key after Save.
Imports System.Data.OleDb
Imports SubSonic
Imports BriteRix.DALIMAGENS
Imports BriteRix.DALIDENT
Imports MilaLia.Core.DateUtils
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALDTOs

Namespace DAL

    Partial Public Class ProfessorService

#Region "FALTAS"

#Region "SINTESE"

        ''' <summary>
        ''' Stores four absence totals for one synthesis and period as upserts, one row per absence
        ''' type. The types are not in the same order as the parameters: type 1 takes
        ''' FInjustificada, 2 takes FMaterial, 3 takes FDisciplinar and 4 takes FJustificada.
        ''' Example: a call with FJustificada=2 and FInjustificada=5 writes TotalDias 2 on the type
        ''' 4 row and 5 on the type 1 row.
        ''' </summary>
        Public Sub GravaSintesesFaltas(ByVal IDProfessorSintese As Integer, ByVal Periodo As Integer, ByVal FJustificada As Integer, ByVal FInjustificada As Integer, ByVal FMaterial As Integer, ByVal FDisciplinar As Integer, ByVal UtilizadorLOG As String)
            Dim TabelaFaltas As New DataSet
            Dim PKSintese As Integer = 0
            ' Finds the existing type 1 row for this synthesis and period by joining to the
            ' absence-type table and filtering on its TipoFalta value.
            TabelaFaltas = DB.Select(ProfessorSintesesFalta.Columns.Pk_ProfessorSinteseFalta).From(ProfessorSintesesFalta.Schema) _
                    .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, ProfessorSintesesFalta.Fk_TipoFaltaColumn) _
                    .Where(ProfessorSintesesFalta.Columns.Fk_ProfessorSintese).IsEqualTo(IDProfessorSintese) _
                    .And(ProfessorSintesesFalta.Columns.Periodo).IsEqualTo(Periodo) _
                    .And(TipoFaltum.Columns.TipoFalta).IsEqualTo(1) _
                    .ExecuteDataSet()

            ' With no row, key 0 gives an empty record, so Save inserts it. Otherwise the first
            ' match is updated, and any further matches for the same type are ignored.
            If TabelaFaltas.Tables(0).Rows.Count = 0 Then
                PKSintese = 0
            Else
                PKSintese = CInt(TabelaFaltas.Tables(0).Rows(0).Item(0))
            End If
            Dim ProfSinteseFalta As New ProfessorSintesesFalta(PKSintese)
            ProfSinteseFalta.Fk_ProfessorSintese = IDProfessorSintese
            ProfSinteseFalta.Fk_TipoFalta = 1
            ProfSinteseFalta.Periodo = Periodo
            ProfSinteseFalta.TotalDias = FInjustificada
            ProfSinteseFalta.Save(UtilizadorLOG)

            ' Same lookup and upsert for type 2 (FMaterial). PKSintese is reassigned in both
            ' branches, so a key from the previous type never carries over.
            TabelaFaltas = DB.Select(ProfessorSintesesFalta.Columns.Pk_ProfessorSinteseFalta).From(ProfessorSintesesFalta.Schema) _
                    .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, ProfessorSintesesFalta.Fk_TipoFaltaColumn) _
                    .Where(ProfessorSintesesFalta.Columns.Fk_ProfessorSintese).IsEqualTo(IDProfessorSintese) _
                    .And(ProfessorSintesesFalta.Columns.Periodo).IsEqualTo(Periodo) _
                    .And(TipoFaltum.Columns.TipoFalta).IsEqualTo(2) _
                    .ExecuteDataSet()

            If TabelaFaltas.Tables(0).Rows.Count = 0 Then
                PKSintese = 0
            Else
                PKSintese = CInt(TabelaFaltas.Tables(0).Rows(0).Item(0))
            End If
            Dim ProfSinteseFalta1 As New ProfessorSintesesFalta(PKSintese)
            ProfSinteseFalta1.Fk_ProfessorSintese = IDProfessorSintese
            ProfSinteseFalta1.Fk_TipoFalta = 2
            ProfSinteseFalta1.Periodo = Periodo
            ProfSinteseFalta1.TotalDias = FMaterial
            ProfSinteseFalta1.Save(UtilizadorLOG)

            ' Same lookup and upsert for type 3 (FDisciplinar).
            TabelaFaltas = DB.Select(ProfessorSintesesFalta.Columns.Pk_ProfessorSinteseFalta).From(ProfessorSintesesFalta.Schema) _
                    .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, ProfessorSintesesFalta.Fk_TipoFaltaColumn) _
                    .Where(ProfessorSintesesFalta.Columns.Fk_ProfessorSintese).IsEqualTo(IDProfessorSintese) _
                    .And(ProfessorSintesesFalta.Columns.Periodo).IsEqualTo(Periodo) _
                    .And(TipoFaltum.Columns.TipoFalta).IsEqualTo(3) _
                    .ExecuteDataSet()

            If TabelaFaltas.Tables(0).Rows.Count = 0 Then
                PKSintese = 0
            Else
                PKSintese = CInt(TabelaFaltas.Tables(0).Rows(0).Item(0))
            End If
            Dim ProfSinteseFalta2 As New ProfessorSintesesFalta(PKSintese)
            ProfSinteseFalta2.Fk_ProfessorSintese = IDProfessorSintese
            ProfSinteseFalta2.Fk_TipoFalta = 3
            ProfSinteseFalta2.Periodo = Periodo
            ProfSinteseFalta2.TotalDias = FDisciplinar
            ProfSinteseFalta2.Save(UtilizadorLOG)

            ' Same lookup and upsert for type 4 (FJustificada).
            TabelaFaltas = DB.Select(ProfessorSintesesFalta.Columns.Pk_ProfessorSinteseFalta).From(ProfessorSintesesFalta.Schema) _
                    .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, ProfessorSintesesFalta.Fk_TipoFaltaColumn) _
                    .Where(ProfessorSintesesFalta.Columns.Fk_ProfessorSintese).IsEqualTo(IDProfessorSintese) _
                    .And(ProfessorSintesesFalta.Columns.Periodo).IsEqualTo(Periodo) _
                    .And(TipoFaltum.Columns.TipoFalta).IsEqualTo(4) _
                    .ExecuteDataSet()

            If TabelaFaltas.Tables(0).Rows.Count = 0 Then
                PKSintese = 0
            Else
                PKSintese = CInt(TabelaFaltas.Tables(0).Rows(0).Item(0))
            End If
            Dim ProfSinteseFalta3 As New ProfessorSintesesFalta(PKSintese)
            ProfSinteseFalta3.Fk_ProfessorSintese = IDProfessorSintese
            ProfSinteseFalta3.Fk_TipoFalta = 4
            ProfSinteseFalta3.Periodo = Periodo
            ProfSinteseFalta3.TotalDias = FJustificada
            ProfSinteseFalta3.Save(UtilizadorLOG)

        End Sub

#End Region

#End Region

#Region "EQUIPA PEdAGÓGICA"

#Region "SINTESES"

        ''' <summary>
        ''' Returns the key of the synthesis for this pupil, class and period, or 0 when none
        ''' exists. GravaDadosEquipaPedagogica treats 0 as a request to create a new synthesis. If
        ''' several rows match, the first row returned wins.
        ''' </summary>
        Public Function DaPKEquipaPedagogicaSinteses(ByVal IDAluno As Integer, ByVal IDTurma As Integer, ByVal Periodo As Integer) As Integer

            Dim RetorndoSinteses As New DataSet

            RetorndoSinteses = DB.Select(EquipaPedagogicaSintese.Columns.Pk_EquipaPedagogicaSinteses).From(EquipaPedagogicaSintese.Schema) _
                    .Where(EquipaPedagogicaSintese.Columns.Fk_Aluno).IsEqualTo(IDAluno) _
                    .And(EquipaPedagogicaSintese.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                    .And(EquipaPedagogicaSintese.Columns.Periodo).IsEqualTo(Periodo) _
                    .ExecuteDataSet()

            If RetorndoSinteses.Tables(0).Rows.Count = 0 Then
                Return 0
            Else
                Return RetorndoSinteses.Tables(0).Rows(0).Item(0)
            End If

        End Function

        ''' <summary>
        ''' Builds the checklist of qualitative assessment items for one synthesis. Each saved row
        ''' comes back with one of four flags set from its stored type. When the synthesis has no
        ''' saved rows, as with PKEquipaPedagogica 0, the school's whole item list is returned
        ''' instead, with key 0 and no flag set, so saving that list later inserts every item.
        ''' </summary>
        Public Function DaDadosAvaliacaoEquipaPedagogica(ByVal PKEquipaPedagogica As Integer, ByVal IDEscola As Integer) As List(Of DTOAvaliacaoQualitativa)


            Dim ListaRetunoo As New List(Of DTOAvaliacaoQualitativa)
            Dim Tabela As New DataSet

            ' These fixed codes 1 to 4 go into every DTO. GravaDadosEquipaPedagogica writes the
            ' code of the chosen flag back as Fk_TipoAvaliacaoQualitativa.
            Dim CodigoNaRevela As Integer = 1
            Dim CodigoRevelaPorVezes As Integer = 2
            Dim CodigoRevela As Integer = 3
            Dim CodigoNaoObse As Integer = 4

            ' Loads the saved answers joined to their item descriptions, ordered by the item's
            ' Tipo, which is the same order the fallback list uses.
            Tabela = DB.Select(EquipaPedagogicaSintesesAvaliacao.Columns.Pk_EquipaPedagogicaSintesesAvaliacao, _
                            EquipaPedagogicaSintesesAvaliacao.Columns.Fk_AvaliacaoQualitativa, _
                             AvaliacaoQualitativa.Columns.Descricao, _
                            EquipaPedagogicaSintesesAvaliacao.Columns.Fk_TipoAvaliacaoQualitativa).From(EquipaPedagogicaSintesesAvaliacao.Schema) _
                            .InnerJoin(AvaliacaoQualitativa.Pk_AvaliacaoQualitativaColumn, EquipaPedagogicaSintesesAvaliacao.Fk_AvaliacaoQualitativaColumn) _
                            .Where(EquipaPedagogicaSintesesAvaliacao.Columns.Fk_EquipaPedagogicaSinteses).IsEqualTo(PKEquipaPedagogica) _
                            .OrderAsc(AvaliacaoQualitativa.Columns.Tipo) _
                            .ExecuteDataSet()

            For Each linha As DataRow In Tabela.Tables(0).Rows

                Dim NaoRevela As Boolean = False
                Dim RevelaPorVezes As Boolean = False
                Dim Revela As Boolean = False
                Dim NaoObs As Boolean = False

                ' Each row triggers one more query, which resolves the stored type key to its Tipo
                ' value. If the type is not found, all four flags stay false.
                Dim TabelaTipoAvaliacao As DataSet = DB.Select() _
                .From(TipoAvaliacaoQualitativa.Schema) _
                .Where(TipoAvaliacaoQualitativa.Columns.Pk_TipoAvaliacaoQualitativa).IsEqualTo(linha.Item(EquipaPedagogicaSintesesAvaliacao.Columns.Fk_TipoAvaliacaoQualitativa)) _
                .ExecuteDataSet()

                If TabelaTipoAvaliacao.Tables(0).Rows.Count <> 0 Then

                    ' A Tipo from 1 to 4 sets exactly one flag, and any other value leaves all
                    ' four false. Example: a stored type whose Tipo is 3 sets only Revela.
                    Select Case CInt(TabelaTipoAvaliacao.Tables(0).Rows(0).Item(TipoAvaliacaoQualitativa.Columns.Tipo))

                        Case 1
                            NaoRevela = True
                        Case 2
                            RevelaPorVezes = True
                        Case 3
                            Revela = True
                        Case 4
                            NaoObs = True
                    End Select

                End If

                ListaRetunoo.Add(New DTOAvaliacaoQualitativa(linha.Item("PK_EquipaPedagogicaSintesesAvaliacao"), linha.Item("Fk_AvaliacaoQualitativa"), linha.Item("Descricao"), NaoRevela, RevelaPorVezes, Revela, NaoObs, CodigoNaRevela, CodigoRevelaPorVezes, CodigoRevela, CodigoNaoObse))

            Next

            ' An empty list means nothing has been saved for this synthesis, so the item list for
            ' IDEscola is offered instead.
            If ListaRetunoo.Count = 0 Then

                Tabela = DB.Select() _
                                .From(AvaliacaoQualitativa.Schema) _
                                .Where(AvaliacaoQualitativa.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                .OrderAsc(AvaliacaoQualitativa.Columns.Tipo) _
                                .ExecuteDataSet()

                For Each linha As DataRow In Tabela.Tables(0).Rows

                    ListaRetunoo.Add(New DTOAvaliacaoQualitativa(0, linha.Item("Pk_AvaliacaoQualitativa"), linha.Item("Descricao"), False, False, False, False, CodigoNaRevela, CodigoRevelaPorVezes, CodigoRevela, CodigoNaoObse))

                Next

            End If

            Return ListaRetunoo

        End Function

        ''' <summary>
        ''' Upserts the synthesis header, then one answer row per list item. The header is saved
        ''' first because new answer rows need its key.
        ''' </summary>
        Public Sub GravaDadosEquipaPedagogica(ByVal PKEquipaPedagogica As Integer, ByVal Lista As List(Of DTOAvaliacaoQualitativa), ByVal IDAluno As Integer, ByVal IDTurma As Integer, ByVal IDMatricula As Integer, ByVal Periodo As Integer, ByVal Observacoes As String)

            Dim EQSinteses As New EquipaPedagogicaSintese(PKEquipaPedagogica)
            EQSinteses.Fk_Matricula = IDMatricula
            EQSinteses.Fk_Turma = IDTurma
            EQSinteses.Fk_Aluno = IDAluno
            EQSinteses.Periodo = Periodo
            EQSinteses.Observacoes = Observacoes
            EQSinteses.Save()

            Dim EQSelecao As EquipaPedagogicaSintesesAvaliacao
            Dim FKselecao As Integer = 0


            For Each item As DTOAvaliacaoQualitativa In Lista

                ' A DTO key of 0, as the fallback list produces, creates a new answer row; any
                ' other key overwrites that existing answer.
                EQSelecao = New EquipaPedagogicaSintesesAvaliacao(item.PK_EquipaPedagogicaSintesesAvaliacao)
                FKselecao = 0

                ' Select Case True takes the first flag that is set, checking in the order
                ' NaoRevela, RevelaPorVezes, Revela, NaoObservado. If no flag is set, the stored
                ' type key is 0.
                Select Case True

                    Case item.NaoRevela
                        FKselecao = item.FK_NaoRevela
                    Case item.RevelaPorVezes
                        FKselecao = item.FK_RevelaPorVezes
                    Case item.Revela
                        FKselecao = item.FK_Revela
                    Case item.NaoObservado
                        FKselecao = item.FK_NaoObservado
                End Select

                EQSelecao.Fk_EquipaPedagogicaSinteses = EQSinteses.Pk_EquipaPedagogicaSinteses
                EQSelecao.Fk_AvaliacaoQualitativa = item.FK_AvaliacaoQualitativa
                EQSelecao.Fk_TipoAvaliacaoQualitativa = FKselecao

                EQSelecao.Save()

            Next


        End Sub

#End Region

#Region "ACTAS"

        ''' <summary>
        ''' Lists a class's minutes in date order, with president and secretary names, lock state
        ''' and whether any attachment exists. Attachments come from the image database in a single
        ''' query and are then matched to each minute in memory.
        ''' </summary>
        Public Function DaListaActasEquipaPedagogica(ByVal IDTurma As Integer) As List(Of DTOActasEquipaPedagogica)

            Dim ListaRetorno As New List(Of DTOActasEquipaPedagogica)
            Dim TabelaRetorno As DataSet = DB.Select _
            .From(EquipaPedagogicaActa.Schema) _
            .Where(EquipaPedagogicaActa.Columns.Fk_Turma).IsEqualTo(IDTurma) _
            .OrderAsc(EquipaPedagogicaActa.Columns.Data) _
            .ExecuteDataSet()

            ' The distinct minute keys feed the In filter of the attachment query.
            Dim ListaIDDocumentoAnexos = DataTables.Distinct(TabelaRetorno.Tables(0), "Pk_EquipaPedagogicaActas")

            ' With no minutes the key list would be empty, so one placeholder value keeps the In
            ' clause non-empty; the loop below then has no rows to process.
            If ListaIDDocumentoAnexos.Count = 0 Then
                ListaIDDocumentoAnexos.Add(-1)
            End If

            Dim TabelaAnexos As DataSet = DALIMAGENS.DB.Select() _
                .From(FicheiroAtasDTProfissional.Schema) _
                .Where(FicheiroAtasDTProfissional.Columns.Fk_EquipaPedagogicaActas).In(ListaIDDocumentoAnexos) _
                .ExecuteDataSet()

            Dim Presidente As DALIDENT.Professor
            Dim Secratario As DALIDENT.Professor
            Dim Bloqueada As Boolean

            For Each linha As DataRow In TabelaRetorno.Tables(0).Rows

                ' Builds the two professor records from the identity database by key, and their
                ' Nome values fill the DTO.
                Presidente = New DALIDENT.Professor(linha.Item("FK_Presidente"))
                Secratario = New DALIDENT.Professor(linha.Item("FK_Secretario"))
                Bloqueada = False
                Dim Anexo As Boolean = False

                ' A null lock column counts as unlocked.
                If linha.Item("ActaBloqueada") IsNot DBNull.Value Then
                    Bloqueada = linha.Item("ActaBloqueada")
                End If

                ' Filters the prefetched attachment table on this minute's key; any match marks
                ' the minute as having an attachment.
                Dim TabelaAnexosLinha() As DataRow = TabelaAnexos.Tables(0).Select("Fk_EquipaPedagogicaActas = " & DataRows.Try(linha, "Pk_EquipaPedagogicaActas", 0) & "")

                If TabelaAnexosLinha.Length > 0 Then
                    Anexo = True
                End If

                ' The DataRows.Try fallbacks apply here: 1 Jan 1900 for a missing date, which is
                ' then formatted as a short date string, an empty string for Hora, and 0 for the
                ' professor keys.
                ListaRetorno.Add(New DTOActasEquipaPedagogica(DataRows.Try(linha, "Pk_EquipaPedagogicaActas", 0), DataRows.Try(linha, "Data", New DateTime(1900, 1, 1)).ToShortDateString, DataRows.Try(linha, "Hora", ""), DataRows.Try(linha, "FK_Presidente", 0), Presidente.Nome, DataRows.Try(linha, "FK_Secretario", 0), Secratario.Nome, Bloqueada, Anexo))

            Next

            Return ListaRetorno

        End Function

        ''' <summary>
        ''' Returns the agenda items of one minute as key and text pairs. No ordering is requested,
        ''' so the rows keep whatever order the database returns.
        ''' </summary>
        Public Function DaListaActasOrdemTrabalhos(ByVal IDActa As Integer) As List(Of DTOActasOrdemTrabalho)

            Dim ListaRetorno As New List(Of DTOActasOrdemTrabalho)
            Dim TabelaRetorno As DataSet

            TabelaRetorno = DB.Select _
                .From(EquipaPedagogicaActasOrdemTrabalho.Schema) _
                .Where(EquipaPedagogicaActasOrdemTrabalho.Columns.Fk_EquipaPedagogicaActas).IsEqualTo(IDActa) _
                .ExecuteDataSet()

            For Each linha As DataRow In TabelaRetorno.Tables(0).Rows

                ListaRetorno.Add(New DTOActasOrdemTrabalho(linha.Item("PK_EquipaPedagogicaActasOrdemTrabalhos"), linha.Item("OrdemTrabalhos")))

            Next

            Return ListaRetorno

        End Function

        ''' <summary>
        ''' Returns the other participants of one minute, sorted by subject.
        ''' </summary>
        Public Function DaListaActasOutrosElementos(ByVal IDActa As Integer) As List(Of DTOActasOutrosElementos)

            Dim ListaRetorno As New List(Of DTOActasOutrosElementos)
            Dim TabelaRetorno As DataSet

            TabelaRetorno = DB.Select _
                .From(EquipaPedagogicaActasOutrosElemento.Schema) _
                .Where(EquipaPedagogicaActasOutrosElemento.Columns.Fk_EquipaPedagogicaActas).IsEqualTo(IDActa) _
                .OrderAsc(EquipaPedagogicaActasOutrosElemento.Columns.Disciplina) _
                .ExecuteDataSet()

            For Each linha As DataRow In TabelaRetorno.Tables(0).Rows

                ListaRetorno.Add(New DTOActasOutrosElementos(linha.Item("PK_EquipaPedagogicaActasOutrosElementos"), linha.Item("Disciplina"), linha.Item("Professor")))

            Next

            Return ListaRetorno

        End Function

        ''' <summary>
        ''' Upserts a minute, then its agenda items and other participants. Child items with key 0
        ''' are inserted and the rest are updated. Existing child rows that are missing from the
        ''' lists stay in place, because nothing here deletes.
        ''' </summary>
        Public Sub GravaActaEquipaPegagogica(ByVal IDActa As Integer, ByVal IDTurma As Integer, ByVal Data As Date, ByVal Hora As String, ByVal IDPresidente As Integer, ByVal IDSecretario As Integer, ByVal TextoActa As String, ByVal Bloqueada As Boolean, ByVal ListaOrdem As List(Of DTOActasOrdemTrabalho), ByVal ListaOutros As List(Of DTOActasOutrosElementos), ByVal UtilizadorLOG As String)

            Dim Actas As New EquipaPedagogicaActa(IDActa)
            Actas.Fk_Turma = IDTurma
            Actas.Data = Data
            Actas.Hora = Hora
            Actas.Fk_Presidente = IDPresidente
            Actas.Fk_Secretario = IDSecretario
            Actas.Acta = TextoActa
            Actas.ActaBloqueada = Bloqueada
            Actas.Save(UtilizadorLOG)

            Dim Ordem As EquipaPedagogicaActasOrdemTrabalho
            Dim Outros As EquipaPedagogicaActasOutrosElemento

            For Each item As DTOActasOrdemTrabalho In ListaOrdem

                Ordem = New EquipaPedagogicaActasOrdemTrabalho(item.PK_EquipaPedagogicaActasOrdemTrabalhos)
                ' For a new minute this key exists only after the Save above, which is why the
                ' minute is saved before its children.
                Ordem.Fk_EquipaPedagogicaActas = Actas.Pk_EquipaPedagogicaActas
                Ordem.OrdemTrabalhos = item.Descricao
                Ordem.Save(UtilizadorLOG)

            Next

            For Each item As DTOActasOutrosElementos In ListaOutros

                Outros = New EquipaPedagogicaActasOutrosElemento(item.PK_EquipaPedagogicaActasOutrosElementos)
                Outros.Fk_EquipaPedagogicaActas = Actas.Pk_EquipaPedagogicaActas
                Outros.Disciplina = item.Disciplina
                Outros.Professor = item.Professor
                Outros.Save(UtilizadorLOG)

            Next

        End Sub

        ''' <summary>
        ''' Sets or clears the lock flag of an existing minute. An unknown IDActa gives a new,
        ''' unsaved record, and nothing is written.
        ''' </summary>
        Public Sub BloqueiaDesbloqueiaActa(ByVal IDActa As Integer, ByVal Valor As Boolean, ByVal UtilizadorLOG As String)

            Dim Acta As New EquipaPedagogicaActa(IDActa)

            If Not Acta.IsNew Then

                Acta.ActaBloqueada = Valor
                Acta.Save(UtilizadorLOG)

            End If

        End Sub

#End Region

#End Region

#Region "Sumarios"

        ''' <summary>
        ''' Obtem o numero ordinal do sumario que vai ser inserido
        ''' Correr exactamente logo antes de gravar o sumario
        ''' </summary>
        Public Function GetNumeracaoSumario(ByVal IDDisciplina As Integer, ByVal IDOfertaTurno As Integer, ByVal IDTurma As Integer, ByVal DataSumario As Date) As Integer
            Dim ds As DataSet
            Dim sql As String
            ' Only the Select and From part comes from the query builder; the WHERE text is
            ' appended by hand, with the ids concatenated into it.
            sql = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario).From(ProfessorSumario.Schema).BuildSqlStatement()
            sql &= "WHERE (" & ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & _
                    ") AND (" & ProfessorSumario.Columns.Fk_Disciplina & " = " & IDDisciplina & _
                    ") AND (" & ProfessorSumario.Columns.Fk_OfertaTurno & " = " & IDOfertaTurno & ") "
            ' Counts summaries dated up to and including the new summary's day. Example: with
            ' summaries on days 3, 10 and 17 for the same subject, shift and class, a summary
            ' dated day 12 gets number 3 and one dated day 20 gets number 4.
            sql &= " AND " & UtilService.SQLDateLessOrEqual(ProfessorSumario.Columns.DataSumario, DataSumario.Date) & ""
            ' Runs the text on the default SubSonicProvider connection. Only the row count is
            ' used, so with no earlier summaries the number is 1.
            ds = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sql)
            Return ds.Tables(0).Rows.Count + 1 'o sumario a inserir representa a contagem geral do sumario para a Disciplina X em OfertaTurno X
        End Function

#Region "Turma"


#Region "PROFESSOR DE TURMA"

        ''' <summary>
        ''' Returns False when the class has any professor-shift row in its curricular offers while
        ''' IDProfessor is that class's director, and True otherwise. If IDProfessor is not the
        ''' director, the join yields no rows and the result is True.
        ''' </summary>
        Public Function VerificaPodeApagarProfessorDTurma(ByVal IDTurma As Integer, ByVal IDProfessor As Integer, ByVal IDProfessorTurno As Integer) As Boolean

            Dim dsResultado As DataSet = New DataSet
            ' Joins class, curricular offer, offer shift and professor shift, starting from the
            ' offers of IDTurma.
            dsResultado = DB.Select(ProfessorTurno.Columns.Pk_ProfessorTurno) _
                            .From(OfertaCurricular.Schema) _
                            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                            .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                            .InnerJoin(ProfessorTurno.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                            .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                            .And(Turma.Columns.Fk_ProfessorDirectorTurma).IsEqualTo(IDProfessor) _
                            .ExecuteDataSet()

            If dsResultado.Tables(0).Rows.Count = 0 Then
                Return True
            Else
                Return False
            End If

        End Function

#End Region

#End Region

#Region "SumarioTCurso"

        ''' <summary>
        ''' Maps lesson periods 1 to 12 to whether this professor already has a summary for that
        ''' period, shift and class on DataSumario's day.
        ''' </summary>
        Public Function DaListaSumariosTemposDiasMarcados(ByVal FKProfessor As Integer, ByVal FKOfertaTurno As Integer, ByVal IDTurma As Integer, ByVal DataSumario As Date) As Dictionary(Of Integer, Boolean)

            Dim Tabela As DataSet
            Dim ListaTempos As New Dictionary(Of Integer, Boolean)

            ' Every period starts unmarked, so callers can read keys 1 to 12 without checking
            ' whether a key is present.
            ListaTempos.Add(1, False)
            ListaTempos.Add(2, False)
            ListaTempos.Add(3, False)
            ListaTempos.Add(4, False)
            ListaTempos.Add(5, False)
            ListaTempos.Add(6, False)
            ListaTempos.Add(7, False)
            ListaTempos.Add(8, False)
            ListaTempos.Add(9, False)
            ListaTempos.Add(10, False)
            ListaTempos.Add(11, False)
            ListaTempos.Add(12, False)

            Dim SQL As String = DB.Select(AnoLectivoTempoLectivo.Columns.Tempo).From(ProfessorSumario.Schema) _
                                .InnerJoin(AnoLectivoTempoLectivo.Pk_AnoLectivoTempoLectivoColumn, ProfessorSumario.Fk_TempoLectivoColumn).BuildSqlStatement()

            ' The date is written as dd-MM-yyyy, and CONVERT style 105 reads that same
            ' day-month-year layout. DataSumario's time of day is left out of the string.
            SQL &= "WHERE(" & ProfessorSumario.Columns.Fk_Professor & " = " & FKProfessor & _
                    ") AND (" & ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & ")  AND (" & _
                    ProfessorSumario.Columns.Fk_OfertaTurno & " = " & FKOfertaTurno & ") AND (" & ProfessorSumario.Columns.DataSumario & " = CONVERT(DATETIME,'" & DataSumario.ToString("dd-MM-yyyy") & "',105)) "
            SQL &= "ORDER BY " & AnoLectivoTempoLectivo.Columns.Tempo & ""

            Tabela = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)

            For Each linha As DataRow In Tabela.Tables(0).Rows

                ' Marks a summarised period as True, and duplicate rows just set True again. A
                ' Tempo outside 1 to 12 is added as a new key, because the Dictionary indexer adds
                ' a missing key on assignment.
                ListaTempos.Item(CInt(linha.Item("Tempo"))) = True

            Next

            Return ListaTempos

        End Function

        ''' <summary>
        ''' Lists the professor's SumarioDTurmaDCurso rows for one school year and summary type,
        ''' newest first.
        ''' </summary>
        Public Function DaListaSumariosDTurmaDCurso(ByVal FKProfessor As Integer, ByVal IDTurma As Integer, ByVal TipoSumario As String, ByVal AnoLectivo As Integer) As List(Of DTOSumarioDTurmaDCurso)

            Dim ListaRetorno As New List(Of DTOSumarioDTurmaDCurso)

            Dim Tabela As New DataSet


            ' IDTurma 0 drops the class filter and returns rows for every class.
            If IDTurma = 0 Then

                Tabela = DB.Select() _
                            .From(SumarioDTurmaDCurso.Schema) _
                            .Where(SumarioDTurmaDCurso.Columns.Fk_Professor).IsEqualTo(FKProfessor) _
                            .And(SumarioDTurmaDCurso.Columns.TipoSumario).Like(TipoSumario) _
                            .And(SumarioDTurmaDCurso.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                            .OrderDesc(SumarioDTurmaDCurso.Columns.DataSumario) _
                            .ExecuteDataSet()

            Else

                Tabela = DB.Select() _
                            .From(SumarioDTurmaDCurso.Schema) _
                            .Where(SumarioDTurmaDCurso.Columns.Fk_Professor).IsEqualTo(FKProfessor) _
                            .And(SumarioDTurmaDCurso.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                            .And(SumarioDTurmaDCurso.Columns.TipoSumario).Like(TipoSumario) _
                            .And(SumarioDTurmaDCurso.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                            .OrderDesc(SumarioDTurmaDCurso.Columns.DataSumario) _
                            .ExecuteDataSet()

            End If

            For Each linha As DataRow In Tabela.Tables(0).Rows

                ' DataSumario is converted to text and parsed back through UtilService.CDateMinha
                ' before it goes into the DTO.
                ListaRetorno.Add(New DTOSumarioDTurmaDCurso(linha.Item("PK_SumarioDTurmaDCurso"), UtilService.CDateMinha(CStr(linha.Item("DataSumario"))), linha.Item("Sumario"), linha.Item("FK_Professor"), _
                                    linha.Item("FK_Turma"), linha.Item("TipoSumario"), linha.Item("AnoLectivo")))

            Next

            Return ListaRetorno

        End Function

#End Region

#End Region

    End Class

End Namespace
