' Reads and updates the per-vínculo discount flags of budget rubrics, and the rubric fields that
' go with them. DaListaAbonosVinculoDescontos joins each rubric row to its AbonosVinculoDesconto
' row and flattens the result into DTORubricasDescontos objects. ActualizaDadosAbonosVinculos
' writes those DTOs back in two steps: first the discount row, then, through
' ActualizaDadosRubrica, the rubric's abbreviation and its default-in-salary flag. The two
' GetAbonosMostrarSempre queries read that same flag to list the rubrics that are always shown.
Imports InovarDal.DALVENC
Imports InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers
Imports Milalia.Core.SQL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Services
Imports TalroZo.DALDTOs
Imports SubSonic

Namespace Pessoal
Public Class AbonosVinculosService


    ''' <summary>
    ''' Keeps only rubrics whose Privado value is non-zero and whose joined discount row belongs to
    ''' IdVinculo, sorted by Ordem. Every column except the last is aliased, so the mapping loop
    ''' reads it by alias; the last keeps its own column name.
    ''' </summary>
    Public Function DaListaAbonosVinculoDescontos(ByVal IdVinculo As Integer) As List(Of DTORubricasDescontos)

        Dim ListaResult As New List(Of DTORubricasDescontos)

        Dim dt As DataTable = DB.Select(AbonosVinculoDesconto.IdColumn.QualifiedName & " as Id",
                                        TabelaOrcamento.IdColumn.QualifiedName & " as IdAbono",
                                        TabelaOrcamento.DesignacaoColumn.QualifiedName & " as Designacao",
                                        AbonosVinculoDesconto.AdseColumn.QualifiedName & " as ADSE",
                                        AbonosVinculoDesconto.CgaColumn.QualifiedName & " as CGA",
                                        AbonosVinculoDesconto.IrsColumn.QualifiedName & " as IRS",
                                        AbonosVinculoDesconto.SsColumn.QualifiedName & " as SS",
                                        AbonosVinculoDesconto.SS10PercColumn.QualifiedName & " as SS10Perc",
                                        TabelaOrcamento.AbreviaturaColumn.QualifiedName & " as Abreviatura",
                                        TabelaOrcamento.TipoClassificacaoColumn.QualifiedName & " as TipoClassificacao",
                                        TabelaOrcamento.ClassificacaoEconColumn.QualifiedName & " as ClassificacaoEcon",
                                        TabelaOrcamento.OrdemColumn.QualifiedName & " as Ordem", TabelaOrcamento.PorDefeitoNoVencimentoColumn.QualifiedName
                                       ).
                       From(TabelaOrcamento.Schema).LeftOuterJoin(AbonosVinculoDesconto.IDAbonoColumn, TabelaOrcamento.IdColumn).Where(
                TabelaOrcamento.PrivadoColumn.QualifiedName).IsNotEqualTo(0).And(AbonosVinculoDesconto.Columns.IDVinculo).IsEqualTo(IdVinculo).OrderAsc(TabelaOrcamento.OrdemColumn.QualifiedName).ExecuteDataSet().Tables(0)

        For Each dr As DataRow In dt.Rows
            Dim DTO As New DTORubricasDescontos

            ' Each field is read through DataRows.Try with the fallback given as the third
            ' argument, so a DTO is always filled in. Id is the discount row's key and FkAbono is
            ' the rubric's key; ActualizaDadosAbonosVinculos later needs both.
            DTO.Id = DataRows.Try(Of Int32)(dr, "Id", 0)
            DTO.FkAbono = DataRows.Try(Of Int32)(dr, "IdAbono", 0)

            DTO.Designacao = DataRows.Try(Of String)(dr, "Designacao", "")

            DTO.Desconta_ADSE = DataRows.Try(Of Boolean)(dr, "ADSE", False)
            ' CGA is read as a string code, while ADSE, IRS, SS and SS10Perc are read as booleans.
            DTO.CodigoCGA = DataRows.Try(Of String)(dr, "CGA", "")
            DTO.Desconta_IRS = DataRows.Try(Of Boolean)(dr, "IRS", False)
            DTO.Desconta_SS = DataRows.Try(Of Boolean)(dr, "SS", False)
            DTO.SS10Perc = DataRows.Try(Of Boolean)(dr, "SS10Perc", False)
            DTO.Ordem = DataRows.Try(Of Int32)(dr, "Ordem", 0)
            DTO.Abreviatura = DataRows.Try(Of String)(dr, "Abreviatura", "")
            DTO.TipoClassificacao = DataRows.Try(Of String)(dr, "TipoClassificacao", "")
            DTO.ClassificacaoEcon = DataRows.Try(Of String)(dr, "ClassificacaoEcon", "")
            ' This column has no alias in the select, so it is read by TabelaOrcamento's own
            ' column name.
            DTO._PorDefeitoNoVencimento = DataRows.Try(Of Boolean)(dr, TabelaOrcamento.Columns.PorDefeitoNoVencimento, False)
            ListaResult.Add(DTO)
        Next

        Return ListaResult
    End Function


    Public Function GetAbonosMostrarSempre() As List(Of Integer)
        Dim qrySelP As String = "SELECT " & TabelaOrcamento.IdColumn.QualifiedName & " "
        qrySelP &= "FROM " & Tables.TabelaOrcamento & " "
        ' ISNULL(...,0) makes a NULL flag count as off, so only rubrics whose flag is explicitly
        ' non-zero are returned.
        qrySelP &= "WHERE (ISNULL(" & TabelaOrcamento.PorDefeitoNoVencimentoColumn.QualifiedName & ",0) <> 0)"

        Dim dt As DataTable = SQL.Q(VencimentosP, qrySelP, SQL.EmptyParam)
        ' With no matching rows this returns an empty list, never Nothing.
        If dt.Rows.Count = 0 Then
            Return New List(Of Int32)
        Else
            Return dt.ColumnAsList("ID")
        End If
    End Function

    ''' <summary>
    ''' Uses the same filter as GetAbonosMostrarSempre but returns the rubrics' TipoClassificacao
    ''' codes instead of their ids.
    ''' </summary>
    Public Function GetAbonosMostrarSempre_Codigos() As List(Of String)
        Dim qrySelP As String = "SELECT " & TabelaOrcamento.TipoClassificacaoColumn.QualifiedName & " "
        qrySelP &= "FROM " & Tables.TabelaOrcamento & " "
        qrySelP &= "WHERE (ISNULL(" & TabelaOrcamento.PorDefeitoNoVencimentoColumn.QualifiedName & ",0) <> 0)"

        Dim dt As DataTable = SQL.Q(VencimentosP, qrySelP, SQL.EmptyParam)
        If dt.Rows.Count = 0 Then
            Return New List(Of String)
        Else
            Return dt.ColumnAsList(Of String)("TipoClassificacao")
        End If
    End Function


    ''' <summary>
    ''' The constructor loads the discount row by Dados.Id, and only the five discount fields are
    ''' copied onto it before saving. The rubric update runs after that save, so the discount row is
    ''' already written even if the rubric step exits early.
    ''' </summary>
    Public Sub ActualizaDadosAbonosVinculos(ByVal Dados As DTORubricasDescontos, ByVal LogUtilizadorIP As String)
        Dim DALDados As New AbonosVinculoDesconto(Dados.Id)
        DALDados.Irs = Dados.Desconta_IRS
        DALDados.Cga = Dados.CodigoCGA
        DALDados.Ss = Dados.Desconta_SS
        DALDados.Adse = Dados.Desconta_ADSE
        DALDados.SS10Perc = Dados.SS10Perc
        DALDados.Save(LogUtilizadorIP)

        ActualizaDadosRubrica(Dados.FkAbono, Dados.Abreviatura, Dados._PorDefeitoNoVencimento, LogUtilizadorIP)
    End Sub

    Public Sub ActualizaDadosRubrica(ByVal PKAbono As Integer, ByVal Abreviatura As String, ByVal PorDefeitoNoVencimento As Boolean, ByVal LogUtilizadorIP As String)
        ' A zero key means there is no rubric to update.
        If PKAbono = 0 Then Exit Sub

        Dim DALRubric As New TabelaOrcamento(PKAbono)
        ' IsNew after loading means no record has that key, so the method returns here instead of
        ' saving a new rubric.
        If DALRubric.IsNew Then Exit Sub


        DALRubric.Abreviatura = Abreviatura
        DALRubric.PorDefeitoNoVencimento = PorDefeitoNoVencimento
        DALRubric.Save(LogUtilizadorIP)
    End Sub

    ''' <summary>
    ''' The record's IsNew state is not checked here. Valor_Abono is always 0, so the caller is left
    ''' to set the amount.
    ''' </summary>
    Public Function GetInfoRubricaAbono(ByVal IDAbono As Integer) As DTOVencimentoAbono
        Dim DALRub As New TabelaOrcamento(IDAbono)
        Return New DTOVencimentoAbono With {
            .FK_Abono = DALRub.Id,
            .Classificacao_Economica = DALRub.ClassificacaoEcon,
            .Nome_Abono = DALRub.Designacao,
            .Codigo_Abono = DALRub.TipoClassificacao,
            .Abono_Retroactivo = DALRub.Retroactivo,
            .Valor_Abono = 0
            }

    End Function

End Class
End Namespace
