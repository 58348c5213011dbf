Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
''' <summary>
''' The identity log of a staff record's lists (qualifications, internships, steps, training, posts, evaluations,
''' observed classes, trainee supervision) and of its recovered service time, as CheckAlteracoesTempoServico logs the
''' service time: each edited item against the stored one, by key; a new item is logged from "--", a removed one to
''' "--", a changed one from its stored text to its edited text (SaveAlteracaoIdentificacao).
''' </summary>
Partial Public Class PessoalServiceNew

    Private Shared Function Txt(V As Object) As String
        If V Is Nothing OrElse TypeOf V Is DBNull Then Return ""
        If TypeOf V Is Date Then
            Dim D As Date = CDate(V)
            ' A date in or before year 1900 is shown as empty text, so a default date reads the
            ' same as no date. Any later date becomes zero-padded day-month-year text, such as
            ' 05-03-2021.
            Return If(D.Year <= 1900, "", D.To_ddmmyyyy_ZeroPadded)
        End If
        ' Invariant culture keeps the decimal point fixed whatever the thread culture is. For
        ' example, 2.5 always becomes "2.5" and never "2,5", so the stored and edited texts stay
        ' comparable.
        If TypeOf V Is Double OrElse TypeOf V Is Single OrElse TypeOf V Is Decimal Then Return CDbl(V).ToString(Globalization.CultureInfo.InvariantCulture)
        Return Trim(CStr(V))
    End Function

    Private Shared Function Junta(ParamArray Valores() As Object) As String
        ' Every value goes through Txt, so an empty slot keeps its place between the separators.
        ' For example, ("A", Nothing, 3) gives "A |  | 3".
        Return String.Join(" | ", Valores.Select(Function(v) Txt(v)))
    End Function

    ''' <summary>Logs the differences between the stored items and the edited ones (key 0: a new item).</summary>
    Private Sub RegistaDiferencas(FKPessoal As Integer, TipoRegisto As String, Guardados As Dictionary(Of Integer, String), Editados As IEnumerable(Of KeyValuePair(Of Integer, String)), UtilizadorLOG As String)
        ' Holds the stored keys that an edited item matched. The second loop then logs only the
        ' stored items that no longer appear as removed.
        Dim Vistos As New HashSet(Of Integer)
        For Each E In Editados
            Dim Antes As String = Nothing
            ' An edited key that is 0 or absent from the stored items is logged as new. A key
            ' repeated in the edited list is compared twice against the same stored text.
            If E.Key <> 0 AndAlso Guardados.TryGetValue(E.Key, Antes) Then
                Vistos.Add(E.Key)
                ' Both texts come from the same joining, so a change in any joined field logs the
                ' whole line, previous text first. Equal text logs nothing.
                If Antes <> E.Value Then SaveAlteracaoIdentificacao(FKPessoal, TipoRegisto, Antes, E.Value, UtilizadorLOG)
            Else
                SaveAlteracaoIdentificacao(FKPessoal, TipoRegisto, "--", E.Value, UtilizadorLOG)
            End If
        Next
        ' Removals are logged only after all additions and changes.
        For Each G In Guardados
            If Not Vistos.Contains(G.Key) Then SaveAlteracaoIdentificacao(FKPessoal, TipoRegisto, G.Value, "--", UtilizadorLOG)
        Next
    End Sub

    Private Shared Function Par(Chave As Integer, Texto As String) As KeyValuePair(Of Integer, String)
        Return New KeyValuePair(Of Integer, String)(Chave, Texto)
    End Function

    ''' <summary>The stored rows of a staff table (not deleted where it keeps DeletedOn): key -> text.</summary>
    Private Shared Function Guardados(Tabela As String, ColunaPK As String, FKPessoal As Integer, Texto As Func(Of DataRow, String), Optional TemDeletedOn As Boolean = False) As Dictionary(Of Integer, String)
        ' With TemDeletedOn, rows that carry a DeletedOn are left out, so an item deleted earlier
        ' is not reported as removed again.
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                   "SELECT * FROM " & Tabela & " WHERE (FK_Pessoal = @FK)" & If(TemDeletedOn, " AND (DeletedOn IS NULL)", ""), SQL.Parameter("FK", FKPessoal))
        ' The key is read with a default of 0. ToDictionary throws if two rows give the same key.
        ' A stored key of 0 can never be matched by an edited item, because edited key 0 always
        ' counts as new.
        Return T.Rows.Cast(Of DataRow).ToDictionary(Function(r) r.Try(ColunaPK, 0), Texto)
    End Function

    Public Sub CheckAlteracoesHabilitacoes(FKPessoal As Integer, Lista As List(Of DTOHabilitacoesPessoal), UtilizadorLOG As String)
        ' A Nothing list compares nothing. An empty list instead logs every stored item as
        ' removed.
        If Lista Is Nothing Then Exit Sub
        ' One lambda builds the text for both the stored and the edited items, so an unchanged
        ' item produces identical text.
        Dim Texto = Function(h As DTOHabilitacoesPessoal) Junta(h.Habilitacao, h.Curso, h.Instituicao, h.Classificacao, h.DataConclusao)
        ' ToDictionary throws if the stored list repeats a key.
        Dim G = New PessoalService().DaListaHabilitacoesPessoal(FKPessoal).ToDictionary(Function(h) h.PK_PessoalHabilitacao, Texto)
        RegistaDiferencas(FKPessoal, "HABILITAÇÕES", G, Lista.Select(Function(h) Par(h.PK_PessoalHabilitacao, Texto(h))), UtilizadorLOG)
    End Sub

    Public Sub CheckAlteracoesEstagio(FKPessoal As Integer, Lista As List(Of DTOEstagiosPessoal), UtilizadorLOG As String)
        If Lista Is Nothing Then Exit Sub
        Dim Texto = Function(e As DTOEstagiosPessoal) Junta(e.TipoEstagioNome, e.Designacao, e.Entidade, e.Classificacao, e.Conclusao)
        ' Same flow as the qualifications check: stored texts by key, then the edited list in the
        ' same format.
        Dim G = New PessoalService().DaListaEstagiosPessoal(FKPessoal).ToDictionary(Function(e) e.PK_PessoalEstagio, Texto)
        RegistaDiferencas(FKPessoal, "ESTÁGIOS", G, Lista.Select(Function(e) Par(e.PK_PessoalEstagio, Texto(e))), UtilizadorLOG)
    End Sub

    ''' <summary>The steps against the stored ones of the person's category.</summary>
    Public Sub CheckAlteracoesEscaloes(TipoRegisto As String, FKPessoal As Integer, Lista As List(Of DTOEscaloesPessoal), UtilizadorLOG As String)
        If Lista Is Nothing Then Exit Sub
        ' The record is loaded only to get its category. With no category value, 0 is passed to
        ' the stored-steps query.
        Dim P As New DALPESSOAL.Pessoal(FKPessoal)
        Dim Texto = Function(e As DTOEscaloesPessoal) Junta(e.Escalao, e.Indice, e.DataAlteracao)
        ' Entries with key 0 are dropped, and GroupBy keeps the first entry for each key, so a
        ' repeated key in the stored steps cannot make ToDictionary throw.
        Dim G = New PessoalService().DaListaEscaloesPessoalExistente(FKPessoal, If(P.Id_CategoriaHasValue, P.Id_Categoria, 0)).
            Where(Function(e) e.PK_PessoalEscalao <> 0).GroupBy(Function(e) e.PK_PessoalEscalao).ToDictionary(Function(x) x.Key, Function(x) Texto(x.First()))
        RegistaDiferencas(FKPessoal, TipoRegisto, G, Lista.Select(Function(e) Par(e.PK_PessoalEscalao, Texto(e))), UtilizadorLOG)
    End Sub

    Public Sub CheckAlteracoesAccaoFormacao(TipoRegisto As String, FKPessoal As Integer, Lista As List(Of DTOPessoalAccaoFormacao), UtilizadorLOG As String)
        If Lista Is Nothing Then Exit Sub
        ' The columns joined here and the DTO fields joined on the next line must keep the same
        ' order. If they drift apart, every item logs as changed on each save.
        Dim G = Guardados(Tables.RegBioAccaoFormacao, "PK_RegBioAccaoFormacao", FKPessoal,
                          Function(r) Junta(r("Ano"), r("Formacao"), r("InstituicaoFormacao"), r("Horas"), r("Classificacao")))
        RegistaDiferencas(FKPessoal, TipoRegisto, G, Lista.Select(Function(a) Par(a.PK_RegBioAccaoFormacao, Junta(a.Ano, a.Formacao, a._Instituicao, a.Horas, a._Classificacao))), UtilizadorLOG)
    End Sub

    Public Sub CheckAlteracoesCargos(TipoRegisto As String, FKPessoal As Integer, Lista As List(Of DTOPessoalCargos), UtilizadorLOG As String)
        If Lista Is Nothing Then Exit Sub
        Dim Texto = Function(c As DTOPessoalCargos) Junta(c.Nome_Cargo, c.Ano_Lectivo, c.Data_Inicio, c.Data_Termo, c.Reducao_CL)
        ' The text format comes from the same lambda as the edited side below.
        Dim G = New PessoalService().DaListaPessoalCargos(FKPessoal).ToDictionary(Function(c) c.PK_PessoalCargo, Texto)
        RegistaDiferencas(FKPessoal, TipoRegisto, G, Lista.Select(Function(c) Par(c.PK_PessoalCargo, Texto(c))), UtilizadorLOG)
    End Sub

    Public Sub CheckAlteracoesAvalDesempenho(TipoRegisto As String, FKPessoal As Integer, Lista As List(Of DTOPessoalAvalDesempenho), UtilizadorLOG As String)
        If Lista Is Nothing Then Exit Sub
        ' True limits the stored side to rows whose DeletedOn is null.
        Dim G = Guardados(Tables.PessoalAvaliacaoDesempenho, "PK_PessoalAvalDesempenho", FKPessoal,
                          Function(r) Junta(r("AnoLetivo"), r("DataAvaliacao"), r("CodAvaliacao"), r("AvaliacaoQuantitativa"), r("EscalaoAtual")), True)
        RegistaDiferencas(FKPessoal, TipoRegisto, G, Lista.Select(Function(a) Par(a._PKPessoalAvalDesempenho, Junta(a._AnoLetivo, a._DataAvaliacao, a._CodAvaliacao, a._AvaliacaoQuantitativa, a._EscalaoAtual))), UtilizadorLOG)
    End Sub

    Public Sub CheckAlteracoesAulasObservadas(TipoRegisto As String, FKPessoal As Integer, Lista As List(Of DTOPessoalAvalDesempAulasObs), UtilizadorLOG As String)
        If Lista Is Nothing Then Exit Sub
        Dim G = Guardados(Tables.PessoalAulasObservada, "PK_PessoalAulasObservada", FKPessoal,
                          Function(r) Junta(r("DataObservacao"), r("EscalaoObservacao"), r("DispensadoObservacao"), r("MobilizaEscalaoObservacao"), r("OutrasObservacoes")), True)
        RegistaDiferencas(FKPessoal, TipoRegisto, G, Lista.Select(Function(a) Par(a._PKPessoalAulaOBS, Junta(a._DataObservacao, a._EscalaoObservacao, a._DispensadoObservacao, a._MobilizaEscalaoObservacao, a._OutrasObservacoes))), UtilizadorLOG)
    End Sub

    ''' <summary>The trainee's supervisors (supervisor's tax number and semester) against the stored ones.</summary>
    Public Sub CheckAlteracoesProfessorEstagiario(TipoRegisto As String, FKPessoal As Integer, Lista As List(Of DTODadosFuncSitProfissional.DTODadosFuncSitPEstagiario), UtilizadorLOG As String)
        If Lista Is Nothing Then Exit Sub
        Dim G = Guardados(Tables.PessoalProfessorEstagiario, "PK_PessoalProfessorEstagiario", FKPessoal, Function(r) Junta(r("NifOrientador"), r("Semestre")), True)
        ' The stored supervisor tax number is compared with the DTO's _Orientador field, and the
        ' semester with _Semestre.
        RegistaDiferencas(FKPessoal, TipoRegisto, G, Lista.Select(Function(e) Par(e._PKPessoalProfEstagiario, Junta(e._Orientador, e._Semestre))), UtilizadorLOG)
    End Sub

    ''' <summary>
    ''' The recovered service time (the Ts_* fields of the staff record) against the edited values, one log row per
    ''' field that differs. RegistaLog False logs nothing (every caller passes True).
    ''' </summary>
    Public Sub CheckAlteracoesRecuperacaoTS(P As DALPESSOAL.Pessoal, NumDias1P As Double, NumDias2P As Double, NumDiasTrans As Double, NumDiasArt74 As Double, CalculoCongelamento1P As Double, CalculoCongelamento2P As Double,
                                            BeneficiaDL74 As Boolean, FormacaoB18002577F As Boolean, CumpreModuloArt37ECD As Boolean, DiasRemanConcReposicao As Double, DiasEmListaProg57Esc As Double, DiasNaoUtilDescong As Double,
                                            UtilizadorLOG As String, DataB18002577F As String,
                                            TSProg1TData As String, TSProg1TIndice As String, TSProg1TDias As Integer, TSProg2TData As String, TSProg2TIndice As String, TSProg2TDias As Integer,
                                            TSProg3TData As String, TSProg3TIndice As String, TSProg3TDias As Integer, TSProg4TData As String, TSProg4TIndice As String, TSProg4TDias As Integer,
                                            RegistaLog As Boolean)
        ' Nothing is logged when logging is off, the record is missing, or the record has never
        ' been saved.
        If Not RegistaLog OrElse P Is Nothing OrElse P.IsNew Then Exit Sub
        ' Each edited value is boxed as Object, so Txt formats it by its runtime type. Doubles use
        ' the invariant culture, Booleans give "True"/"False", and Integers and strings go through
        ' CStr and Trim.
        Dim Campos As New List(Of Tuple(Of String, Object)) From {
            Tuple.Create(Of String, Object)("Ts_NumDias1P", NumDias1P), Tuple.Create(Of String, Object)("Ts_NumDias2P", NumDias2P), Tuple.Create(Of String, Object)("Ts_NumDiasTrans", NumDiasTrans),
            Tuple.Create(Of String, Object)("Ts_NumDiasArt74", NumDiasArt74), Tuple.Create(Of String, Object)("Ts_CalculoCongelamento1P", CalculoCongelamento1P),
            Tuple.Create(Of String, Object)("Ts_CalculoCongelamento2P", CalculoCongelamento2P), Tuple.Create(Of String, Object)("Ts_BeneficiaDL74", BeneficiaDL74),
            Tuple.Create(Of String, Object)("Ts_FormacaoB18002577F", FormacaoB18002577F), Tuple.Create(Of String, Object)("Ts_CumpreModuloArt37ECD", CumpreModuloArt37ECD),
            Tuple.Create(Of String, Object)("Ts_DiasRemanConcReposicao", DiasRemanConcReposicao), Tuple.Create(Of String, Object)("Ts_DiasEmListaProg57Esc", DiasEmListaProg57Esc),
            Tuple.Create(Of String, Object)("Ts_DiasNaoUtilDescong", DiasNaoUtilDescong), Tuple.Create(Of String, Object)("Ts_DataB18002577F", DataB18002577F),
            Tuple.Create(Of String, Object)("Ts_Prog1T_Data", TSProg1TData), Tuple.Create(Of String, Object)("Ts_Prog1T_Indice", TSProg1TIndice), Tuple.Create(Of String, Object)("Ts_Prog1T_Dias", TSProg1TDias),
            Tuple.Create(Of String, Object)("Ts_Prog2T_Data", TSProg2TData), Tuple.Create(Of String, Object)("Ts_Prog2T_Indice", TSProg2TIndice), Tuple.Create(Of String, Object)("Ts_Prog2T_Dias", TSProg2TDias),
            Tuple.Create(Of String, Object)("Ts_Prog3T_Data", TSProg3TData), Tuple.Create(Of String, Object)("Ts_Prog3T_Indice", TSProg3TIndice), Tuple.Create(Of String, Object)("Ts_Prog3T_Dias", TSProg3TDias),
            Tuple.Create(Of String, Object)("Ts_Prog4T_Data", TSProg4TData), Tuple.Create(Of String, Object)("Ts_Prog4T_Indice", TSProg4TIndice), Tuple.Create(Of String, Object)("Ts_Prog4T_Dias", TSProg4TDias)}
        For Each C In Campos
            ' The stored value is read by column name from the same record, so each name in the
            ' list must be a real column of the staff table.
            Dim Antes As String = Txt(P.GetColumnValue(Of Object)(C.Item1))
            Dim Depois As String = Txt(C.Item2)
            ' A stored null and an edited zero or False are the same, as CheckAlteracoesTempoServico treats them.
            If Antes = "" AndAlso (Depois = "0" OrElse Depois = "False") Then Continue For
            ' Substring(3) drops the "Ts_" prefix. For example, "Ts_Prog1T_Data" is logged under
            ' "RECUPERAÇÃO TEMPO SERVIÇO - Prog1T_Data". A stored date comes out as dd-mm-yyyy, so
            ' the edited date text must use that format to compare equal.
            If Antes <> Depois Then SaveAlteracaoIdentificacao(P.Pk_Pessoal, "RECUPERAÇÃO TEMPO SERVIÇO - " & C.Item1.Substring(3), Antes, Depois, UtilizadorLOG)
        Next
    End Sub

End Class
End Namespace
