' Reads and writes school data through SubSonic record classes and the DB query builder: MISI
' school, private-school and grouping lookups by code or key, a school's characterization with its
' autonomy, parallelism, contract and entity-element child rows, FCT and PAP regulations,
' per-school report print exclusions, and grouping (agrupamento) rows. The class has no fields,
' and every method builds its own query or record, so calls share no state and can come in any
' order. Saving a characterization writes the main row first, then runs the three child-sync
' methods, then upserts entity elements. Lookups return 0, "" or placeholder lists when nothing
' matches, so callers test those values rather than catching errors.
Imports BriteRix.DAL
Imports BriteRix.DALIDENT
Imports BriteRix.DALDTOs

Namespace DAL
Public Class EscolaService

    Public Function LerEscola(ByVal PKEscola As Integer) As Escola
        ' The record is returned as constructed from the key, with no existence check; other
        ' methods here test IsNew on records built this way.
        Dim e As New Escola(PKEscola)
        Return e
    End Function

    Public Function DaIDREPeloCae(ByVal IDCae As Integer) As Integer
        Dim dsRES As New DataSet
        ' Only Fk_Dre is selected, so Item(0) is that column; the first matching row wins, and
        ' with no row the function falls through to 0.
        dsRES = DB.Select(Cae.Columns.Fk_Dre).From(Cae.Schema) _
            .Where(Cae.Columns.Pk_Cae).IsEqualTo(IDCae).ExecuteDataSet
        If dsRES.Tables(0).Rows.Count <> 0 Then
            Return CInt(dsRES.Tables(0).Rows(0).Item(0))
        End If
        Return 0
    End Function


#Region "MISI"

    Public Function DaNomeEscolaMISI(ByVal Codigo As Integer) As String
        Dim NomeEscola As String = ""
        Dim dsEscola As New DataSet
        ' Returns "" when no MISI school has this code, so callers cannot tell "not found" from a
        ' blank name.
        dsEscola = DB.Select(EscolasMISI.Columns.Nome) _
               .From(EscolasMISI.Schema) _
               .Where(EscolasMISI.Columns.Cod_Escola).IsEqualTo(Codigo).ExecuteDataSet
        If dsEscola.Tables(0).Rows.Count <> 0 Then
            NomeEscola = CStr(dsEscola.Tables(0).Rows(0).Item(0))
        End If
        Return NomeEscola
    End Function
    Public Function DaIDEscolaMISI(ByVal Codigo As Integer) As Integer
        Dim escola As Integer = 0
        Dim dsEscola As New DataSet
        ' The key column is selected by code; 0 is returned both from the early exit and the
        ' fall-through when nothing matches.
        dsEscola = DB.Select(EscolasMISI.Columns.Pk_EscolaMISI) _
               .From(EscolasMISI.Schema) _
               .Where(EscolasMISI.Columns.Cod_Escola).IsEqualTo(Codigo).ExecuteDataSet
        If dsEscola.Tables(0).Rows.Count <> 0 Then
            ' Assigned from Object without CInt, relying on implicit conversion; the sibling
            ' DaCodigoEscolaMISI converts explicitly.
            escola = dsEscola.Tables(0).Rows(0).Item(0)
            Return escola
        End If
        Return escola
    End Function

    Public Function DaCodigoEscolaMISI(ByVal IDEscola As Integer) As Integer
        Dim escola As Integer = 0
        Dim dsEscola As New DataSet
        ' Reverse of DaIDEscolaMISI: the table key goes in, the code comes out, and 0 means no row
        ' has that key.
        dsEscola = DB.Select(EscolasMISI.Columns.Cod_Escola) _
               .From(EscolasMISI.Schema) _
               .Where(EscolasMISI.Columns.Pk_EscolaMISI).IsEqualTo(IDEscola).ExecuteDataSet
        If dsEscola.Tables(0).Rows.Count <> 0 Then
            escola = CInt(dsEscola.Tables(0).Rows(0).Item(0))
            Return escola
        End If
        Return escola
    End Function

    ''' <summary>The MISI code of a school (of its D_EscolasMISI entry; "" when it has none).</summary>
    Public Function GetCodigoEscolaMISI(ByVal IDEscola As Integer) As String
        ' The inner join keeps only schools whose Fk_EscolaMISI points at an existing EscolasMISI
        ' row; the filter is on the school's own key.
        Dim dsEscola As DataSet = DB.Select(EscolasMISI.Cod_EscolaColumn.QualifiedName) _
               .From(EscolasMISI.Schema) _
               .InnerJoin(Escola.Fk_EscolaMISIColumn, EscolasMISI.Pk_EscolaMISIColumn) _
               .Where(Escola.Pk_EscolaColumn).IsEqualTo(IDEscola).ExecuteDataSet
        ' Both cases end in "": a school with no MISI link yields no row because of the inner
        ' join, and a linked row with a null code yields DBNull. Only a real code reaches CStr.
        If dsEscola.Tables(0).Rows.Count = 0 OrElse dsEscola.Tables(0).Rows(0).Item(0) Is DBNull.Value Then Return ""
        Return CStr(dsEscola.Tables(0).Rows(0).Item(0))
    End Function

    Public Function DaNomeEscolaPrivadaMISI(ByVal Codigo As String) As String
        Dim NomeEscola As String = ""
        Dim dsEscola As New DataSet
        ' Codigo is used as a LIKE pattern, so without wildcards it acts as equality; if it
        ' contains % or _ several rows can match, and only the first designation is returned.
        dsEscola = DB.Select(EscolasPrivadoMISI.Columns.Designacao) _
               .From(EscolasPrivadoMISI.Schema) _
               .Where(EscolasPrivadoMISI.Columns.Codigo).Like(Codigo).ExecuteDataSet
        If dsEscola.Tables(0).Rows.Count <> 0 Then
            NomeEscola = CStr(dsEscola.Tables(0).Rows(0).Item(0))
        End If
        Return NomeEscola
    End Function
    Public Function DaIDEscolaPrivadaMISI(ByVal Codigo As String) As Integer
        Dim escolaPrivadoMISI As Integer = 0
        Dim dsEscola As New DataSet
        ' Same LIKE matching on Codigo as DaNomeEscolaPrivadaMISI; 0 is returned when no row
        ' matches.
        dsEscola = DB.Select(EscolasPrivadoMISI.Columns.Pk_EscolasPrivadoMISI) _
               .From(EscolasPrivadoMISI.Schema) _
               .Where(EscolasPrivadoMISI.Columns.Codigo).Like(Codigo).ExecuteDataSet
        If dsEscola.Tables(0).Rows.Count <> 0 Then
            escolaPrivadoMISI = dsEscola.Tables(0).Rows(0).Item(0)
            Return escolaPrivadoMISI
        End If
        Return escolaPrivadoMISI
    End Function

    Public Function DaCodigoEscolaPrivadaMISI(ByVal IDEscolaMisi As Integer) As String
        ' The initial string is what the caller gets back unchanged when the key matches no row.
        Dim escolaPrivadoMISI As String = "0000000"
        Dim dsEscola As New DataSet
        dsEscola = DB.Select(EscolasPrivadoMISI.Columns.Codigo) _
               .From(EscolasPrivadoMISI.Schema) _
               .Where(EscolasPrivadoMISI.Columns.Pk_EscolasPrivadoMISI).IsEqualTo(IDEscolaMisi).ExecuteDataSet
        If dsEscola.Tables(0).Rows.Count <> 0 Then
            escolaPrivadoMISI = dsEscola.Tables(0).Rows(0).Item(0)
            Return escolaPrivadoMISI
        End If
        Return escolaPrivadoMISI
    End Function
#End Region

    '***********************************************************************************
    'VERIFICA SE ESCOLA É PRIVADA OU "NORMAL"
    'FALSE = ESCOLA "NORMAL" (B3 E B2/B3) // TRUE = ESCOLA PRIVADA (ENS. ESPEC)
    '***********************************************************************************
    Public Function VerificaEscola_E_Privada(ByVal IDEscola As Integer) As Boolean
        Dim e As New Escola(IDEscola)

        ' A null EscolaPrivada counts as not private, so True comes back only when the flag is set
        ' and True.
        If e.EscolaPrivadaHasValue Then
            If e.EscolaPrivada = True Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

#Region "ESCOLA CARACTERIZAÇÃO"
    '***********************************************************************************
    'DEVOLVE DADOS DE CARACTERIZAÇÃO DA ESCOLA
    '***********************************************************************************
    Public Function DaDadosCaracterizacaoEscola(ByVal IDEscola As Integer) As DTOCaracterizacaoEscolaMISI
        ' Loaded through the Fk_Escola column rather than its own key, so it reaches the school's
        ' characterization row if one exists.
        Dim C As New EscolaCaracterizacaoMISI(EscolaCaracterizacaoMISI.Columns.Fk_Escola, IDEscola)
        Dim listaT As New List(Of Integer)
        Dim listaE As New List(Of DTOElementosEntidadeEscolaMISI)
        Dim listaAut As New List(Of DTOEscolaAutonomiaMISI)
        Dim listaPara As New List(Of DTOEscolaParalelismoMISI)
        Dim ret As DTOCaracterizacaoEscolaMISI = Nothing
        ' With no row, a DTO with key 0, empty lists, empty strings and zero codes is returned, so
        ' callers never get Nothing; key 0 is also what the save methods here pass to create a new
        ' record.
        If C.IsNew Then
            ret = New DTOCaracterizacaoEscolaMISI(0, listaAut, listaPara, listaT, 0, "", listaE, "", "", "", "", "", 0)
        Else
            'Autonomias
            Dim dsAutonomias As New DataSet
            ' Autonomies come ordered by their Autonomia value. A null DataAutonomia becomes "",
            ' which is the same value GravaEscolaAutonomiaMISI reads as "no date".
            dsAutonomias = DB.Select().From(EscolaAutonomiaMISI.Schema).Where(EscolaAutonomiaMISI.Columns.Fk_Escola).IsEqualTo(IDEscola).OrderAsc(EscolaAutonomiaMISI.Columns.Autonomia).ExecuteDataSet
            For Each r As DataRow In dsAutonomias.Tables(0).Rows
                Dim dataAut As String = ""
                If r.Item("DataAutonomia") IsNot DBNull.Value Then dataAut = CStr(r.Item("DataAutonomia"))
                listaAut.Add(New DTOEscolaAutonomiaMISI(CInt(r.Item("PK_EscolaAutonomiaMISI")), CStr(r.Item("Autonomia")), CInt(r.Item("NivelEnsino")), dataAut))
            Next
            'Parelismo
            Dim dsParalelismo As New DataSet
            ' Same pattern as autonomies: ordered by Paralelismo value, with a null date mapped to
            ' "".
            dsParalelismo = DB.Select().From(EscolaParalelismoMISI.Schema).Where(EscolaParalelismoMISI.Columns.Fk_Escola).IsEqualTo(IDEscola).OrderAsc(EscolaParalelismoMISI.Columns.Paralelismo).ExecuteDataSet
            For Each r As DataRow In dsParalelismo.Tables(0).Rows
                Dim dataPara As String = ""
                If r.Item("DataParalelismo") IsNot DBNull.Value Then dataPara = CStr(r.Item("DataParalelismo"))
                listaPara.Add(New DTOEscolaParalelismoMISI(CInt(r.Item("PK_EscolaParalelismoMISI")), CStr(r.Item("Paralelismo")), CInt(r.Item("NivelEnsino")), dataPara))
            Next
            'Contrato 
            Dim dsContratos As New DataSet
            ' Only the integer contract codes are kept, in query order; GravaEscolaContratosMISI
            ' matches on these codes, not on row keys.
            dsContratos = DB.Select().From(EscolaContratoMISI.Schema).Where(EscolaContratoMISI.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet
            For Each r As DataRow In dsContratos.Tables(0).Rows
                listaT.Add(CInt(r.Item("Contrato")))
            Next
            'Entidade Elementos
            Dim dsElementosEscola As New DataSet
            ' Each element keeps its row key in the DTO, so a later save updates that row instead
            ' of inserting a copy.
            dsElementosEscola = DB.Select().From(EscolaEntidadeElementosMISI.Schema).Where(EscolaEntidadeElementosMISI.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet
            For Each r As DataRow In dsElementosEscola.Tables(0).Rows
                listaE.Add(New DTOElementosEntidadeEscolaMISI(CInt(r.Item("PK_EscolaEntidadeElementosMISI")), CStr(r.Item("DesignacaoElemento"))))
            Next

            Dim DataProv As String = ""
            Dim DataEmissaoA As String = ""
            Dim DataEmissaoD As String = ""
            ' Dates are assigned to String variables through implicit conversion; a missing date
            ' stays "", matching the empty-string test the save side uses.
            If C.DataAutProvisoriaHasValue Then DataProv = C.DataAutProvisoria.Date
            If C.DataEmissaoAlvaraHasValue Then DataEmissaoA = C.DataEmissaoAlvara.Date
            If C.DataEmissaoDefenitivaHasValue Then DataEmissaoD = C.DataEmissaoDefenitiva.Date
            ' The DTO constructor is positional, with 13 arguments in the same order as the
            ' placeholder built for a school with no characterization.
            ret = New DTOCaracterizacaoEscolaMISI(C.Pk_EscolaCaracterizacaoMISI, listaAut, listaPara, listaT, C.TipoEntidade, C.DesignacaoEntidade, listaE, DataProv, C.Alvara, DataEmissaoA, C.AutorDefinitiva, DataEmissaoD, C.LotacaoTurmas)
        End If
        Return ret
    End Function

    '***********************************************************************************
    'APAGA UM TITULAR DE UMA ESCOLA PRIVADA
    '***********************************************************************************
    Public Sub ApagaElementoEscolaEntidadeTitular(ByVal IDElemento As Integer)
        ' Deletes by element key alone, with no school check. This is the only path in this class
        ' that removes entity elements, since saving the characterization only inserts or updates
        ' them.
        EscolaEntidadeElementosMISI.Delete(IDElemento)
    End Sub

    '***********************************************************************************
    'GRAVA DADO DE CARACTERIZAÇÃO DE UMA ESCOLA PRIVADA
    '***********************************************************************************
    Public Function GravaCaracterizacaoEscolaMISI(ByVal IDEscola As Integer, ByVal C As DTOCaracterizacaoEscolaMISI) As Integer
        ' The DTO's key picks the row. Key 0, or a key that loads nothing, produces a new row on
        ' Save, and Fk_Escola is overwritten either way.
        Dim e As New EscolaCaracterizacaoMISI(C.PK_Caracterizacao)
        e.Fk_Escola = IDEscola
        e.TipoEntidade = C.Cod_TipoEntidade
        e.DesignacaoEntidade = C.Designacao_Entidade
        ' An empty date string clears the date; any other text is parsed by UtilService.CDateMinha
        ' and cut to its date part. The same rule applies to the alvará and
        ' definitive-authorization dates below.
        If C.Data_Provisoria = "" Then
            e.DataAutProvisoriaHasValue = False
        Else
            e.DataAutProvisoria = UtilService.CDateMinha(C.Data_Provisoria).Date
        End If
        e.Alvara = C.Nome_Alvara
        If C.Data_Alvara = "" Then
            e.DataEmissaoAlvaraHasValue = False
        Else
            e.DataEmissaoAlvara = UtilService.CDateMinha(C.Data_Alvara).Date
        End If
        e.AutorDefinitiva = C.Autorizacao_Def
        If C.Data_Autorizacao = "" Then
            e.DataEmissaoDefenitivaHasValue = False
        Else
            e.DataEmissaoDefenitiva = UtilService.CDateMinha(C.Data_Autorizacao).Date
        End If
        e.LotacaoTurmas = C.Lotacao_Turmas
        ' The main row is saved before the child collections are synced. The children are keyed by
        ' IDEscola, not by this row's key.
        e.Save()

        ' Each sync inserts, updates and deletes rows so the school's stored set matches the DTO
        ' lists.
        GravaEscolaAutonomiaMISI(IDEscola, C)
        GravaEscolaParalelismoMISI(IDEscola, C)
        GravaEscolaContratosMISI(IDEscola, C)

        Dim elemento As EscolaEntidadeElementosMISI
        ' Elements are upserted by their own keys, so one with key 0 is inserted and one with an
        ' existing key is updated. Elements stored but missing from the list are not removed here.
        For Each el As DTOElementosEntidadeEscolaMISI In C.Elementos_Entidade
            elemento = New EscolaEntidadeElementosMISI(el.PK_ElementoEntidade)
            elemento.Fk_Escola = IDEscola
            elemento.DesignacaoElemento = el.Nome_Elemento
            elemento.Save()
        Next
        ' Read after Save so that a newly inserted row reports its new key; the sync methods rely
        ' on the same behaviour when they collect kept keys.
        Return e.Pk_EscolaCaracterizacaoMISI
    End Function
    '***********************************************************************************
    'GRAVA AUTONOMIA DE UMA ESCOLA PRIVADA
    '***********************************************************************************
    Public Sub GravaEscolaAutonomiaMISI(ByVal IDEscola As Integer, ByVal C As DTOCaracterizacaoEscolaMISI)
        ' Syncs by value, not by the DTO's row keys. Each DTO autonomy is matched to a stored row
        ' by school and Autonomia value: a missing one is inserted, a found one gets its level and
        ' date updated. Every kept or created key is collected, and rows of the school outside
        ' that set are deleted. Example: stored A (key 5) and B (key 6), DTO holds B and C; B is
        ' updated, C is inserted as key 9, the kept list is {6, 9}, and key 5 is deleted.
        Dim ds As New DataSet
        Dim ListaIDAut As New List(Of Integer)
        Dim AutonomiaEsc As EscolaAutonomiaMISI
        Dim autonomiaE As EscolaAutonomiaMISI
        For Each a In C.Tipos_Autonomia
            ds = DB.Select(EscolaAutonomiaMISI.Columns.Pk_EscolaAutonomiaMISI) _
            .From(EscolaAutonomiaMISI.Schema) _
            .Where(EscolaAutonomiaMISI.Columns.Fk_Escola).IsEqualTo(IDEscola) _
            .And(EscolaAutonomiaMISI.Columns.Autonomia).IsEqualTo(a.Autonomia_Pedagogica).ExecuteDataSet
            ' No row with this value means the autonomy is new for the school, so a record is
            ' built from key 0 and filled in.
            If ds.Tables(0).Rows.Count = 0 Then
                'não existe,  GRAVA
                AutonomiaEsc = New EscolaAutonomiaMISI(0)
                AutonomiaEsc.Fk_Escola = IDEscola
                AutonomiaEsc.Autonomia = a.Autonomia_Pedagogica
                AutonomiaEsc.NivelEnsino = a.Nivel_Ensino
                If a.Data_Autonomia = "" Then
                    AutonomiaEsc.DataAutonomiaHasValue = False
                Else
                    AutonomiaEsc.DataAutonomia = UtilService.CDateMinha(a.Data_Autonomia).Date
                End If
                AutonomiaEsc.Save()
                ' Recording the new key keeps the pruning query below from deleting the row just
                ' inserted.
                ListaIDAut.Add(AutonomiaEsc.Pk_EscolaAutonomiaMISI)
            Else
                'existe, ve se mudou e actualiza
                autonomiaE = New EscolaAutonomiaMISI(CInt(ds.Tables(0).Rows(0).Item("Pk_EscolaAutonomiaMISI")))
                ' Updates happen unconditionally. The Autonomia value is not rewritten because it
                ' is the match key. Two DTO entries with the same value land on the same row, and
                ' the later one's level and date win.
                autonomiaE.NivelEnsino = a.Nivel_Ensino
                If a.Data_Autonomia = "" Then
                    autonomiaE.DataAutonomiaHasValue = False
                Else
                    autonomiaE.DataAutonomia = UtilService.CDateMinha(a.Data_Autonomia).Date
                End If
                autonomiaE.Save()
                ListaIDAut.Add(autonomiaE.Pk_EscolaAutonomiaMISI)
            End If
        Next
        ' Must run after the loop, once every kept key is known; running it earlier would delete
        ' rows that the loop then re-inserts with new keys.
        ds = DB.Select(EscolaAutonomiaMISI.Columns.Pk_EscolaAutonomiaMISI) _
        .From(EscolaAutonomiaMISI.Schema) _
        .Where(EscolaAutonomiaMISI.Columns.Fk_Escola).IsEqualTo(IDEscola) _
        .And(EscolaAutonomiaMISI.Columns.Pk_EscolaAutonomiaMISI).NotIn(ListaIDAut).ExecuteDataSet

        For Each r As DataRow In ds.Tables(0).Rows
            EscolaAutonomiaMISI.Delete(CInt(r.Item("Pk_EscolaAutonomiaMISI")))
        Next
    End Sub
    '***********************************************************************************
    'GRAVA PARALELISMO DE UMA ESCOLA PRIVADA
    '***********************************************************************************
    Public Sub GravaEscolaParalelismoMISI(ByVal IDEscola As Integer, ByVal C As DTOCaracterizacaoEscolaMISI)
        ' Same match-insert-update-prune scheme as GravaEscolaAutonomiaMISI, but matched on the
        ' Paralelismo value and pruned against the kept parallelism keys.
        Dim ds As New DataSet
        Dim ListaIDAut As New List(Of Integer)
        Dim AutonomiaEsc As EscolaParalelismoMISI
        Dim autonomiaE As EscolaParalelismoMISI
        For Each a In C.Tipos_Pararelismo
            ds = DB.Select(EscolaParalelismoMISI.Columns.Pk_EscolaParalelismoMISI) _
            .From(EscolaParalelismoMISI.Schema) _
            .Where(EscolaParalelismoMISI.Columns.Fk_Escola).IsEqualTo(IDEscola) _
            .And(EscolaParalelismoMISI.Columns.Paralelismo).IsEqualTo(a.Paralelismo_Pedagogico).ExecuteDataSet
            If ds.Tables(0).Rows.Count = 0 Then
                'não existe,  GRAVA
                AutonomiaEsc = New EscolaParalelismoMISI(0)
                AutonomiaEsc.Fk_Escola = IDEscola
                AutonomiaEsc.Paralelismo = a.Paralelismo_Pedagogico
                AutonomiaEsc.NivelEnsino = a.Nivel_Ensino
                If a.Data_Paralelismo = "" Then
                    AutonomiaEsc.DataParalelismoHasValue = False
                Else
                    AutonomiaEsc.DataParalelismo = UtilService.CDateMinha(a.Data_Paralelismo).Date
                End If
                AutonomiaEsc.Save()
                ' Without this key in the list, the pruning query below would delete the row just
                ' created.
                ListaIDAut.Add(AutonomiaEsc.Pk_EscolaParalelismoMISI)
            Else
                'existe, ve se mudou e actualiza
                autonomiaE = New EscolaParalelismoMISI(CInt(ds.Tables(0).Rows(0).Item("Pk_EscolaParalelismoMISI")))
                autonomiaE.NivelEnsino = a.Nivel_Ensino
                If a.Data_Paralelismo = "" Then
                    autonomiaE.DataParalelismoHasValue = False
                Else
                    autonomiaE.DataParalelismo = UtilService.CDateMinha(a.Data_Paralelismo).Date
                End If
                autonomiaE.Save()
                ListaIDAut.Add(autonomiaE.Pk_EscolaParalelismoMISI)
            End If
        Next
        ' Deletes the school's parallelism rows whose keys were neither matched nor created in the
        ' loop.
        ds = DB.Select(EscolaParalelismoMISI.Columns.Pk_EscolaParalelismoMISI) _
         .From(EscolaParalelismoMISI.Schema) _
         .Where(EscolaParalelismoMISI.Columns.Fk_Escola).IsEqualTo(IDEscola) _
         .And(EscolaParalelismoMISI.Columns.Pk_EscolaParalelismoMISI).NotIn(ListaIDAut).ExecuteDataSet

        For Each r As DataRow In ds.Tables(0).Rows
            EscolaParalelismoMISI.Delete(CInt(r.Item("Pk_EscolaParalelismoMISI")))
        Next

    End Sub

    '***********************************************************************************
    'GRAVA OS CONSTRATOS DE UMA ESCOLA PRIVADA
    '***********************************************************************************
    Public Sub GravaEscolaContratosMISI(ByVal IDEscola As Integer, ByVal C As DTOCaracterizacaoEscolaMISI)
        ' Contracts carry only a code, so existing matches are left untouched and only missing
        ' codes are inserted. A code repeated in the list is inserted once, because the second
        ' pass finds the row the first pass created.
        Dim ds As New DataSet
        For i As Integer = 0 To C.Tipos_Contratos.Count - 1
            ds = DB.Select(EscolaContratoMISI.Columns.Pk_EscolaContratoMISI) _
            .From(EscolaContratoMISI.Schema) _
            .Where(EscolaContratoMISI.Columns.Fk_Escola).IsEqualTo(IDEscola) _
            .And(EscolaContratoMISI.Columns.Contrato).IsEqualTo(C.Tipos_Contratos(i)).ExecuteDataSet
            If ds.Tables(0).Rows.Count = 0 Then
                Dim cE As New EscolaContratoMISI(0)
                cE.Fk_Escola = IDEscola
                cE.Contrato = C.Tipos_Contratos(i)
                cE.Save()
            End If
        Next
        ' Pruning compares contract codes, not row keys. Example: stored codes {1, 3}, list {3,
        ' 4}; the loop inserts 4, and this query finds 1 and deletes it.
        ds = DB.Select(EscolaContratoMISI.Columns.Pk_EscolaContratoMISI) _
                    .From(EscolaContratoMISI.Schema) _
                    .Where(EscolaContratoMISI.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                    .And(EscolaContratoMISI.Columns.Contrato).NotIn(C.Tipos_Contratos).ExecuteDataSet
        For Each r As DataRow In ds.Tables(0).Rows
            EscolaContratoMISI.Delete(CInt(r.Item("Pk_EscolaContratoMISI")))
        Next
    End Sub
#End Region


    '***********************************************************************************
    'DEVOLVE NOME DA ESCOLA DE UM USER PARA EXIBIR N PAGINA DE LOGIN
    '***********************************************************************************
    Public Function DaNomeEscola(ByVal IDEscola As Integer) As String
        ' Fk_EscolaMISI points into the private-school table when EscolaPrivada is True, and into
        ' EscolasMISI otherwise, including when the flag is null. A school with no MISI link
        ' yields "".
        Dim e As New Escola(IDEscola)
        If e.Fk_EscolaMISIHasValue Then

            If e.EscolaPrivadaHasValue Then
                If e.EscolaPrivada = True Then
                    Dim ePR As New EscolasPrivadoMISI(e.Fk_EscolaMISI)
                    Return ePR.Designacao
                Else
                    Dim ePS As New EscolasMISI(e.Fk_EscolaMISI)
                    Return ePS.Nome
                End If
            Else
                Dim ePS As New EscolasMISI(e.Fk_EscolaMISI)
                Return ePS.Nome

            End If

        Else
            Return ""
        End If
    End Function

    '***********************************************************************************
    'DEVOLVE NOME DO AGRUPAMENTO MISI PELO CODIGO
    '***********************************************************************************
    Public Function DaNomeEscolaAgrupamentoMISI(ByVal codigo As Integer) As String
        ' Loaded by the grouping code column; Nome_Agrupamento goes through
        ' UtilService.TryGetValue with "" as the fallback argument.
        Dim AgrupMISI As New AgrupamentosMISI(AgrupamentosMISI.Columns.Cod_Agrupamento, codigo)
        Dim util As New UtilService
        Return util.TryGetValue(Of String)(AgrupMISI.Nome_Agrupamento, "")
    End Function


#Region "REGULAMENTOS"

    '***********************************************************************************
    'Devolve uma lista de dto de regulamento FCT para uma escola selecionada
    '***********************************************************************************
    Public Function DaListaRegulamentosFCT(ByVal IDEscola As Integer) As List(Of DTORegulamentoFCT)
        Dim listaD As New List(Of DTORegulamentoFCT)
        Dim ds As New DataSet
        ' All of the school's FCT rows, in query order, each mapped to a DTO by column name.
        ds = DB.Select().From(RegulamentoFCT.Schema).Where(RegulamentoFCT.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet
        For Each dr As DataRow In ds.Tables(0).Rows
            listaD.Add(New DTORegulamentoFCT(CInt(dr.Item("PK_RegulamentoFCT")), CStr(dr.Item("Clausula")), CStr(dr.Item("Titulo")), CStr(dr.Item("Descricao"))))
        Next
        Return listaD
    End Function

    '***********************************************************************************
    'Grava um regulamento FCT para uma escola específica
    '***********************************************************************************
    Public Sub GravaRegulamentoFCT(ByVal IDRegulamento As Integer, ByVal IDEscola As Integer, ByVal Clausula As String, ByVal Titulo As String, ByVal Descricao As String)
        ' A key that loads a row is updated; key 0, as used elsewhere here for new records, yields
        ' an insert. The school and all three texts are written every time.
        Dim R As New RegulamentoFCT(IDRegulamento)
        R.Fk_Escola = IDEscola
        R.Clausula = Clausula
        R.Titulo = Titulo
        R.Descricao = Descricao
        R.Save()
    End Sub

    '***********************************************************************************
    'Apaga um regulamento FCT para uma escola específica
    '***********************************************************************************
    Public Sub ApagaRegulamentoFCT(ByVal IDRegulamento As Integer)
        ' Deletes by regulation key alone, with no check of the owning school.
        RegulamentoFCT.Delete(IDRegulamento)
    End Sub

    '***********************************************************************************
    'Devolve uma lista de dto de regulamento PAP para uma escola selecionada
    '***********************************************************************************
    Public Function DaListaRegulamentosPAP(ByVal IDEscola As Integer) As List(Of DTORegulamentoFCT)
        Dim listaD As New List(Of DTORegulamentoFCT)
        Dim ds As New DataSet
        ' PAP rows are returned in the FCT DTO type, with the PAP key placed in the DTO's key
        ' slot.
        ds = DB.Select().From(RegulamentoPAP.Schema).Where(RegulamentoPAP.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet
        For Each dr As DataRow In ds.Tables(0).Rows
            listaD.Add(New DTORegulamentoFCT(CInt(dr.Item("PK_RegulamentoPAP")), CStr(dr.Item("Clausula")), CStr(dr.Item("Titulo")), CStr(dr.Item("Descricao"))))
        Next
        Return listaD
    End Function
    '***********************************************************************************
    'Grava um regulamento PAP para uma escola específica
    '***********************************************************************************
    Public Sub GravaRegulamentoPAP(ByVal IDRegulamento As Integer, ByVal IDEscola As Integer, ByVal Clausula As String, ByVal Titulo As String, ByVal Descricao As String)
        ' Same save pattern as GravaRegulamentoFCT, applied to the PAP table.
        Dim R As New RegulamentoPAP(IDRegulamento)
        R.Fk_Escola = IDEscola
        R.Clausula = Clausula
        R.Titulo = Titulo
        R.Descricao = Descricao
        R.Save()
    End Sub

    '***********************************************************************************
    'Apaga um regulamento PAP para uma escola específica
    '***********************************************************************************
    Public Sub ApagaRegulamentoPAP(ByVal IDRegulamento As Integer)
        RegulamentoPAP.Delete(IDRegulamento)
    End Sub
#End Region

#Region "RELATORIOS"

    '***********************************************************************************
    'Devolve uma lista com Nomes dos Relatorios que não imprime
    '***********************************************************************************
    Public Function DaListaRelatoriosNaoImprimir(ByVal IDEscola As Integer, ByVal NomeBarraImpressao As String) As List(Of String)
        Dim listaD As New List(Of String)
        Dim ds As New DataSet
        ' Only rows with MostrarRelatorio = 0 are returned, for this school and print bar, ordered
        ' by report name.
        ds = DB.Select().From(ConfiguracaoImpressaoRelatorio.Schema).Where(ConfiguracaoImpressaoRelatorio.Columns.Fk_Escola).IsEqualTo(IDEscola).And(ConfiguracaoImpressaoRelatorio.Columns.NomeBarraImpressao).IsEqualTo(NomeBarraImpressao).And(ConfiguracaoImpressaoRelatorio.Columns.MostrarRelatorio).IsEqualTo(0).OrderAsc(ConfiguracaoImpressaoRelatorio.Columns.NomeRelatorio).ExecuteDataSet
        For Each dr As DataRow In ds.Tables(0).Rows
            listaD.Add(CStr(dr.Item("NomeRelatorio")))
        Next
        Return listaD
    End Function
    '***********************************************************************************
    'Grava uma lista com Nomes dos Relatorios que não imprime
    '***********************************************************************************
    Public Sub GravaListaRelatoriosNaoImprimir(ByVal IDEscola As Integer, ByVal NomeBarraImpressao As String, ByVal ListaR As List(Of String))
        'apaga
        Dim ds As New DataSet
        ' All existing rows for this school and print bar are deleted before the list is
        ' rewritten, so the stored set becomes exactly ListaR; an empty list clears the
        ' configuration.
        ds = DB.Select(ConfiguracaoImpressaoRelatorio.Columns.Pk_ConfiguracaoImpressaoRelatorio).From(ConfiguracaoImpressaoRelatorio.Schema).Where(ConfiguracaoImpressaoRelatorio.Columns.Fk_Escola).IsEqualTo(IDEscola).And(ConfiguracaoImpressaoRelatorio.Columns.NomeBarraImpressao).IsEqualTo(NomeBarraImpressao).ExecuteDataSet
        For Each dr As DataRow In ds.Tables(0).Rows
            ConfiguracaoImpressaoRelatorio.Delete(CInt(dr.Item("Pk_ConfiguracaoImpressaoRelatorio")))
        Next
        'cria
        For i As Integer = 0 To ListaR.Count - 1
            ' Every row is saved with MostrarRelatorio False, which is the filter
            ' DaListaRelatoriosNaoImprimir reads back. A duplicate name in ListaR creates two rows
            ' and appears twice when read.
            Dim c As New ConfiguracaoImpressaoRelatorio(0)
            c.Fk_Escola = IDEscola
            c.NomeBarraImpressao = NomeBarraImpressao
            c.NomeRelatorio = ListaR(i)
            c.MostrarRelatorio = False
            c.Save()
        Next
    End Sub

#End Region

#Region "AGRUPAMENTO"
    '******************************************************************************************
    ' CHECKS WHEN INFO IS LOADED AFTER LOGIN SE EXISTE ALGUMA ESCOLA DO AGRUPAMENTO É CRIADA
    ' Este metodo também é invocado aquando da extensão do periodo lectivo
    '******************************************************************************************
    Public Sub CheckEscolasAgrupamentoTemDados(IDEscola As Integer, UtilizadorLOG As String)
        Dim ds As New DataSet
        ' No Where clause is used, so this tests whether the grouping table has any row at all,
        ' not rows for IDEscola.
        ds = DALIDENT.DB.Select(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento) _
           .From(EscolasAgrupamento.Schema).ExecuteDataSet
        If ds.Tables(0).Rows.Count = 0 Then
            ' Only for an empty table, one seed row is built from the MISI record that the
            ' school's Fk_EscolaMISI points to.
            Dim esc = New Escola(IDEscola)
            Dim escMISI = New EscolasMISI(esc.Fk_EscolaMISI)

            Dim ea = New EscolasAgrupamento(0)
            ' Both the school code and the MISI code fields take the same Cod_Escola value.
            ea.CodigoEscola = escMISI.Cod_Escola
            ea.CodigoEscolaMISI = escMISI.Cod_Escola
            ea.NomeEscola = escMISI.Nome
            ' Fk_Escola and Fk_EscolaSede are set to 1 whatever IDEscola is, and the minutes field
            ' is set to 45.
            ea.Fk_Escola = 1
            ea.Fk_EscolaSede = 1
            ea.NumMinutosUmTempoLectivo_Unused = 45
            ea.Activa = True
            ea.Save(UtilizadorLOG)
        End If
    End Sub

    '******************************************************************************************
    ' GETS ID EscolaAgrupamento OF FATHER SCHOOL
    '******************************************************************************************
    Public Function GetIDEscolaAgrupamentoSede(ByVal IDEscola As Integer) As Integer
        Dim ea As Integer = 0
        Try
            Dim ds As DataSet
            ' The first query is not filtered by IDEscola: it takes the first row in the whole
            ' table with a non-zero Fk_EscolaSede, guarding against a null key.
            ds = DALIDENT.DB.Select(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento) _
               .From(EscolasAgrupamento.Schema) _
                .Where(EscolasAgrupamento.Columns.Fk_EscolaSede).IsNotEqualTo(0).ExecuteDataSet
            If ds.Tables(0).Rows.Count <> 0 Then
                If ds.Tables(0).Rows(0).Item(0) IsNot DBNull.Value Then
                    ea = ds.Tables(0).Rows(0).Item(0)
                End If
            End If
            ' IDEscola is only used as a fallback, when no seat row was found, by loading the
            ' grouping row whose Fk_Escola equals it.
            If ea = 0 Then
                Dim e As New EscolasAgrupamento(EscolasAgrupamento.Columns.Fk_Escola, IDEscola)
                ea = e.Pk_EscolaAgrupamento
            End If
        Catch ex As Exception
            ' Rethrows the original exception unchanged, so callers see the same error as without
            ' the Try.
            Throw

        End Try
        Return ea
    End Function

    '******************************************************************************************
    ' GETS LIST OF EscolasAgrup FROM ONE AGRUPMENTO
    '******************************************************************************************
    Public Function GetListaEscolas(IDEscola As Integer) As Dictionary(Of Integer, String)
        Dim res = New Dictionary(Of Integer, String)
        Dim ds = New DataSet
        ' All grouping rows whose Fk_Escola equals IDEscola, as key-to-name pairs.
        ds = DALIDENT.DB.Select(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, EscolasAgrupamento.Columns.NomeEscola) _
               .From(EscolasAgrupamento.Schema) _
                .Where(EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet

        For Each r As DataRow In ds.Tables(0).Rows
            Dim idEsc As Integer = 0
            Dim nomeEsc As String = ""
            ' A null key maps to 0 and a null name to "". The ContainsKey test keeps the first row
            ' for a key and skips later duplicates, including several null-key rows.
            If r.Item("Pk_EscolaAgrupamento") IsNot DBNull.Value Then idEsc = r.Item("Pk_EscolaAgrupamento")
            If r.Item("NomeEscola") IsNot DBNull.Value Then nomeEsc = r.Item("NomeEscola")
            If Not res.ContainsKey(idEsc) Then res.Add(idEsc, nomeEsc)
        Next
        Return res
    End Function

    '******************************************************************************************
    'VERIFICA SE EXISTEM ESCOLAS ASSOCIADAS A UM AGRUPAMENTO
    '******************************************************************************************
    Public Function DaListaEscolaAgrupamento(ByVal pkEscola As Integer) As List(Of EscolasAgrupamento)
        ' The query is built step by step on one SqlQuery and materialised as typed records; an
        ' empty list means no school is tied to pkEscola.
        Dim qr As SubSonic.SqlQuery = DALIDENT.DB.Select()
        qr = qr.From(EscolasAgrupamento.Schema)
        qr = qr.Where(EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(pkEscola)
        Return qr.ExecuteAsCollection(Of EscolasAgrupamentoCollection)().ToList()
    End Function
#End Region

#Region "DADOS ESCOLAS & AGRUPAMENTOS MISI"
    '******************************************************************************************
    'Devolve uma lista com dados de uma escola pertencente a um agrupamento MISI
    '******************************************************************************************
    Public Function DaDadosEscolaPeloCodigo(ByVal codigo As String) As List(Of String)
        ' Three slots: record key, name, and kind (1 for a MISI school, 2 for a MISI grouping, 3
        ' for a private school). The Integer literals in the array become the strings "0", "" and
        ' "0", which are returned unchanged when nothing matches.
        Dim res As List(Of String) = (New String() {0, "", 0}).ToList
        Dim util As New UtilService
        ' A non-numeric code returns the defaults before any CInt call can throw.
        If Not IsNumeric(codigo) Then
            Return res
        End If
        'verifica se existe no agrupamento
        If codigo.Length > 6 Then
            'é privada, vai buscar à tabela das escolas privadas
            Dim eP As New EscolasPrivadoMISI(EscolasPrivadoMISI.Columns.Codigo, codigo)
            If Not eP.IsNew Then
                res(0) = eP.Pk_EscolasPrivadoMISI
                res(1) = eP.Designacao
                res(2) = 3
            End If
            Return res
        Else
            ' Safe to convert here because the code is numeric and has at most six characters.
            Dim eE As New EscolasMISI(EscolasMISI.Columns.Cod_Escola, CInt(codigo))
            If Not eE.IsNew Then
                res(0) = eE.Pk_EscolaMISI
                res(1) = eE.Nome
                res(2) = 1
                Return res
            Else
                ' Reached only when no MISI school has the code, so a school code takes priority
                ' over a grouping code with the same value.
                Dim eA As New AgrupamentosMISI(AgrupamentosMISI.Columns.Cod_Agrupamento, CInt(codigo))
                If Not eA.IsNew Then
                    res(0) = eA.Pk_AgrupamentoMISI
                    res(1) = eA.Nome_Agrupamento
                    res(2) = 2
                    Return res
                End If
            End If
        End If
        Return res
    End Function

    '******************************************************************************************
    'Devolve uma lista com dados de uma escola do MISI
    '******************************************************************************************
    Public Function DaDadosEscolaMISI(ByVal codigo As Integer) As List(Of String)
        ' Six slots in fixed order: key, code, grouping id, name, Sede and Freguesia; all six stay
        ' "" when the code is unknown.
        Dim res As List(Of String) = (New String() {"", "", "", "", "", ""}).ToList
        'verifica se existe no agrupamento
        Dim eE As New EscolasMISI(EscolasMISI.Columns.Cod_Escola, codigo)
        If eE.IsNew Then
            Return res
        End If
        res(0) = eE.Pk_EscolaMISI
        res(1) = eE.Cod_Escola
        res(2) = eE.Agrup_Id
        res(3) = eE.Nome
        ' Sede holds the "S" or "N" text written by GravaEscolaMISI.
        res(4) = eE.Sede
        res(5) = eE.Freguesia
        Return res
    End Function

    '******************************************************************************************
    'Devolve uma lista com dados de uma escola privada do MISI
    '******************************************************************************************
    Public Function DaDadosEscolaMISIPrivado(ByVal codigo As Integer) As List(Of String)
        ' Uses the same six-slot layout as DaDadosEscolaMISI so callers can read either result the
        ' same way; slots 2, 4 and 5 are always "".
        Dim res As List(Of String) = (New String() {"", "", "", "", "", ""}).ToList
        'verifica se existe no agrupamento
        Dim eE As New EscolasPrivadoMISI(EscolasPrivadoMISI.Columns.Codigo, codigo)
        If eE.IsNew Then
            Return res
        End If
        res(0) = eE.Pk_EscolasPrivadoMISI
        res(1) = eE.Codigo
        res(2) = ""
        res(3) = eE.Designacao
        res(4) = ""
        res(5) = ""
        Return res
    End Function

    '******************************************************************************************
    'Grava um agrupamento de escolas MISI
    '******************************************************************************************
    Public Function GravaEscolaAgrupamento(ByVal pkEscolaAgrupamento As Integer, codigo As String, codigoEscolaMISI As Integer, nome As String, user As String) As Integer
        ' Update only: a key that loads nothing returns 0 and nothing is saved, so new grouping
        ' rows come from CheckEscolasAgrupamentoTemDados rather than from here.
        Dim e As New EscolasAgrupamento(pkEscolaAgrupamento)
        If e.IsNew Then
            Return 0
        End If
        e.CodigoEscola = codigo
        e.CodigoEscolaMISI = codigoEscolaMISI
        e.NomeEscola = nome
        ' The user name is cut to its first 50 characters before being passed to Save.
        e.Save(Left(user, 50))
        Return e.Pk_EscolaAgrupamento
    End Function

    '******************************************************************************************
    'Grava um agrupamento de escolas em MISI
    '******************************************************************************************
    Public Sub GravaAgrupamentoMISI(ByVal cod As Integer, ByVal nome As String, UtilizadorLOG As String)
        ' Upsert by code: an existing grouping with this code is updated; otherwise a new record
        ' is created, and it gets the code from the assignment below.
        Dim a As New AgrupamentosMISI(AgrupamentosMISI.Columns.Cod_Agrupamento, cod)
        a.Cod_Agrupamento = cod
        a.Nome_Agrupamento = nome
        a.Save(UtilizadorLOG)
    End Sub

    '******************************************************************************************
    'Grava uma escola do MISI
    '******************************************************************************************
    Public Sub GravaEscolaMISI(ByVal cod As Integer, ByVal agrpID As Integer, ByVal nome As String, ByVal sede As Boolean, ByVal freguesia As String, UtilizadorLOG As String)
        ' Upsert by school code, the same as GravaAgrupamentoMISI; the Boolean sede flag is stored
        ' as "S" or "N".
        Dim a As New EscolasMISI(EscolasMISI.Columns.Cod_Escola, cod)
        a.Cod_Escola = cod
        a.Agrup_Id = agrpID
        a.Nome = nome
        a.Sede = If(sede, "S", "N")
        a.Freguesia = freguesia
        a.Save(UtilizadorLOG)
    End Sub

    '******************************************************************************************
    'Grava uma escola privada do MISI
    '******************************************************************************************
    Public Sub GravaEscolaMISIPrivado(ByVal cod As Integer, ByVal nome As String, UtilizadorLOG As String)
        ' Upsert by private-school code.
        Dim a As New EscolasPrivadoMISI(EscolasPrivadoMISI.Columns.Codigo, cod)
        a.Codigo = cod
        a.Designacao = nome
        ' Dre is set to "--" only on insert, so an existing row's Dre survives updates.
        If a.IsNew Then
            a.Dre = "--"
        End If
        a.Save(UtilizadorLOG)
    End Sub
#End Region


End Class
End Namespace
