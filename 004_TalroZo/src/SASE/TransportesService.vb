Imports InovarDal.DALSASE
Imports TalroZo.DALDTOsSASE
Imports MilaLia.Core.Extensions.Data

Namespace SASE
    ''' <summary>
    ''' The students' transport records (S_FichaTransporte), their monthly passes (S_Passe) and boarding points.
    ''' </summary>
    Partial Public Class TransportesService

        ''' <summary>
        ''' The passes of the school's transport records for that month of the school year. With SoLevantados,
        ''' only passes picked up that month; a non-empty Pesquisa keeps the passes whose number or pass type
        ''' contains it.
        ''' </summary>
        Public Function GetListaPassesParaMes(IDEscola As Integer, Mes As Integer, AnoLectivo As Integer, SoLevantados As Boolean, Pesquisa As String) As List(Of DTOPasseTransporteV2)
            ' Passes reach a school and year only through their transport record, so the inner
            ' join drops any pass without one, while the left joins keep a pass that lacks a pass
            ' type, boarding point or company. Each column gets a lowercase alias that the loop
            ' below reads by name. A pass with several PasseTipoPasse rows comes back once per
            ' row. Only the given school's records match; its group's schools are not added here.
            Dim dt As DataTable = DB.Select(Passe.Columns.Pk_Passe & " idpasse",
                                            Passe.Columns.Mes & " mes",
                                            Passe.Columns.LevantouPasseNoMes & " levantou",
                                            Passe.Columns.RequisitaPasseMesSeguinte & " requisita",
                                            Passe.Columns.ValorAPagar & " valoraPagar",
                                            Passe.Columns.ValorTotalPasse & " valorTotal",
                                            Passe.Columns.Fk_LocalEntrada & " idlocalentrada",
                                            Passe.Columns.Fk_EmpresaTransportadora & " idtransportadora",
                                            FichaTransporte.Columns.Pk_FichaTransporte & " idfichatransporte",
                                            FichaTransporte.Columns.Fk_Aluno & " idaluno",
                                            FichaTransporte.Columns.Fk_Turma & " idturma",
                                            FichaTransporte.Columns.Fk_AnoEscolar & " idano",
                                            PasseTipoPasse.Columns.NumeroPasse & " numeropasse",
                                            PasseTipoPasse.Columns.Fk_TipoPasse & " idtipopasse",
                                            TipoPasse.Columns.Descricao & " nometipopasse",
                                            LocalEntrada.Columns.Designacao & " nomelocalentrada",
                                            Empresa.Columns.Nome & " nometransportadora").
                From(Passe.Schema).
                InnerJoin(FichaTransporte.Pk_FichaTransporteColumn, Passe.Fk_FichaTransporteColumn).
                LeftOuterJoin(PasseTipoPasse.Fk_PasseColumn, Passe.Pk_PasseColumn).
                LeftOuterJoin(TipoPasse.Pk_TipoPasseColumn, PasseTipoPasse.Fk_TipoPasseColumn).
                LeftOuterJoin(LocalEntrada.Pk_LocalEntradaColumn, Passe.Fk_LocalEntradaColumn).
                LeftOuterJoin(Empresa.Pk_EmpresaColumn, Passe.Fk_EmpresaTransportadoraColumn).
                Where(FichaTransporte.Columns.Fk_Escola).IsEqualTo(IDEscola).
                And(FichaTransporte.Columns.AnoLectivo).IsEqualTo(AnoLectivo).
                And(Passe.Columns.Mes).IsEqualTo(Mes).ExecuteDataSet.Tables(0)

            ' Both SoLevantados and Pesquisa are applied in memory to each row, after the whole
            ' month has been loaded.
            Dim lista As New List(Of DTOPasseTransporteV2)
            For Each dr As DataRow In dt.Rows
                ' Every key read here is an alias from the select list above, so the two must be
                ' renamed together.
                Dim p As New DTOPasseTransporteV2 With {
                    .PK_PasseTransporte = dr.Try("idpasse", 0),
                    .FK_FichaTransporte = dr.Try("idfichatransporte", 0),
                    .FK_Aluno = dr.Try("idaluno", 0),
                    .FK_Turma = dr.Try("idturma", 0),
                    .FK_AnoEscolar = dr.Try("idano", 0),
                    .FK_Transportadora = dr.Try("idtransportadora", 0),
                    .Nome_Transportadora = dr.Try("nometransportadora", ""),
                    .FK_LocalEntrada = dr.Try("idlocalentrada", 0),
                    .Nome_LocalEntrada = dr.Try("nomelocalentrada", ""),
                    .FK_TipoPasse = dr.Try("idtipopasse", 0),
                    .Nome_TiposPasses = dr.Try("nometipopasse", ""),
                    .NumeroPasse = dr.Try("numeropasse", ""),
                    .Mes = dr.Try("mes", 0),
                    .ValorTotal = dr.Try("valorTotal", 0.0),
                    .ValorAPagar = dr.Try("valoraPagar", 0.0),
                    .LevantouPasse_DoMes = dr.Try("levantou", False),
                    .RequisitaPasse_MesSeguinte = dr.Try("requisita", False)}
                ' With SoLevantados set, a pass whose picked-up flag is false is skipped before
                ' the search is tried.
                If SoLevantados AndAlso Not p.LevantouPasse_DoMes Then Continue For
                ' A blank or whitespace-only Pesquisa applies no search. Otherwise the match is an
                ' ordinal, case-insensitive substring test: for example, "ab" keeps a pass
                ' numbered "XAB12" or one whose type name contains "Ab".
                If Not String.IsNullOrWhiteSpace(Pesquisa) AndAlso
                    Not (p.NumeroPasse.IndexOf(Pesquisa, StringComparison.OrdinalIgnoreCase) >= 0 OrElse
                         p.Nome_TiposPasses.IndexOf(Pesquisa, StringComparison.OrdinalIgnoreCase) >= 0) Then Continue For
                ' Kept passes stay in the order the database returned them, because the query sets
                ' no ORDER BY.
                lista.Add(p)
            Next
            ' When no pass matches, the result is an empty list, never Nothing.
            Return lista
        End Function

        ''' <summary>The class name written on each transport record, by record id.</summary>
        Public Function GetListaNomeTurmaPorIdsFichaTransporte(IdsFichaTransporte As List(Of Integer)) As Dictionary(Of Integer, String)
            ' The dictionary is created first, so every exit, including the early one, returns a
            ' dictionary rather than Nothing.
            Dim d As New Dictionary(Of Integer, String)
            ' Null or empty input returns before any query, so no IN clause is built from an empty
            ' list.
            If IdsFichaTransporte Is Nothing OrElse IdsFichaTransporte.Count = 0 Then Return d
            ' Repeated ids are removed before they go into the IN list.
            Dim dt As DataTable = DB.Select(FichaTransporte.Columns.Pk_FichaTransporte, FichaTransporte.Columns.NomeTurma).
                From(FichaTransporte.Schema).Where(FichaTransporte.Columns.Pk_FichaTransporte).In(IdsFichaTransporte.Distinct.ToList).
                ExecuteDataSet.Tables(0)
            For Each dr As DataRow In dt.Rows
                ' Assigning through the indexer overwrites a repeated key instead of throwing. An
                ' id with no matching record gets no entry, so callers must check for the key
                ' before reading it.
                d(dr.Try(FichaTransporte.Columns.Pk_FichaTransporte, 0)) = dr.Try(FichaTransporte.Columns.NomeTurma, "")
            Next
            Return d
        End Function

        ''' <summary>The boarding points' names, by id.</summary>
        Public Function GetLocaisEntradaPorListaIds(IdsLocaisEntrada As List(Of Integer)) As Dictionary(Of Integer, String)
            Dim d As New Dictionary(Of Integer, String)
            ' As with the class names above, null or empty input gives an empty dictionary and
            ' sends no query.
            If IdsLocaisEntrada Is Nothing OrElse IdsLocaisEntrada.Count = 0 Then Return d
            Dim dt As DataTable = DB.Select(LocalEntrada.Columns.Pk_LocalEntrada, LocalEntrada.Columns.Designacao).
                From(LocalEntrada.Schema).Where(LocalEntrada.Columns.Pk_LocalEntrada).In(IdsLocaisEntrada.Distinct.ToList).
                ExecuteDataSet.Tables(0)
            For Each dr As DataRow In dt.Rows
                ' An id with no boarding point row is left out of the result rather than mapped to
                ' an empty name.
                d(dr.Try(LocalEntrada.Columns.Pk_LocalEntrada, 0)) = dr.Try(LocalEntrada.Columns.Designacao, "")
            Next
            Return d
        End Function

        ''' <summary>The parish of each boarding point, by boarding point id (0 when none is set).</summary>
        Public Function GetlistaIdsFreguesiaPorListaIdsLocalEntrada(IdsLocaisEntrada As List(Of Integer)) As Dictionary(Of Integer, Integer)
            Dim d As New Dictionary(Of Integer, Integer)
            ' Null or empty input returns the empty dictionary before querying.
            If IdsLocaisEntrada Is Nothing OrElse IdsLocaisEntrada.Count = 0 Then Return d
            Dim dt As DataTable = DB.Select(LocalEntrada.Columns.Pk_LocalEntrada, LocalEntrada.Columns.Fk_Freguesia).
                From(LocalEntrada.Schema).Where(LocalEntrada.Columns.Pk_LocalEntrada).In(IdsLocaisEntrada.Distinct.ToList).
                ExecuteDataSet.Tables(0)
            For Each dr As DataRow In dt.Rows
                ' An id not found in LocalEntrada gets no key at all, which callers must tell
                ' apart from the 0 given for a point with no parish.
                d(dr.Try(LocalEntrada.Columns.Pk_LocalEntrada, 0)) = dr.Try(LocalEntrada.Columns.Fk_Freguesia, 0)
            Next
            Return d
        End Function

    End Class
End Namespace
