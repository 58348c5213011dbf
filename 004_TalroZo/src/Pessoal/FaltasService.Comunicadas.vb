' Builds lists of absence notices ("comunicações de falta") for review screens. Each method builds
' SQL from SubSonic column metadata, runs it with named parameters through SQL.Q on the Pessoal
' provider, and maps each row into a DTOFaltaComunicada. Absence type codes are replaced by their
' descriptions from AutorizarAprovarValidarService.GetTiposDeFaltasPedidosAusencia. Both methods
' drop notices already linked from FaltasFuncionario. Both sort the final list with
' ComparadorDTOFaltaComunicada, so that comparer, not the SQL ORDER BY, sets the order callers
' see.
Imports Telerik.Reporting
Imports System.Data.SqlClient
Imports Telerik.Reporting.OrmDataSourceSerialization
Imports InovarDal.DALPESSOAL
Imports InovarDal.SubSonicHelper
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Web
Imports SubSonic
Imports System.Data.Common
Imports InovarDal.DAL
Imports MilaLia.Utilizadores
Imports InovarDal
Imports MilaLia.Core.Extensions.String
Imports MilaLia.Core.Extensions.Collections.Generic
Imports MilaLia.Utilizadores.Extensions
Imports MilaLia.Notificacoes
Imports RecorrenteService.Models.Pessoal


Namespace Pessoal


    Partial Public Class FaltasService


        ''' <summary>
        ''' Returns notices with no DataAutorizacao yet, using different filters for teaching ('S')
        ''' and non-teaching ('N') staff and joining the two result sets with UNION. Staff whose
        ''' Docente value is neither 'S' nor 'N' never appear. UNION also removes rows that are
        ''' identical in every selected column.
        ''' </summary>
        Public Function GetFaltasComunicadasPorAutorizar(dataInicio As Date, dataFim As Date, dataFimFerias As Date, anoCivil As Integer) As List(Of TalroZo.DALDTOs.DTOFaltaComunicada)

            Dim lp As New List(Of DALDTOs.DTOFaltaComunicada)
            ' UtilService is only used here to build the date-range conditions through
            ' SQLIsBetweenParam.
            Dim util As New TalroZo.GLOBAL_.UtilService

            ' Obter todas as comunicações de falta não autorizadas para docentes
            Dim sqlDocentes As String = DB.Select(ComunicacaoFalta.Pk_ComunicacaoFaltasColumn.QualifiedName,
                                                  DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName,
                                                  ComunicacaoFalta.GrupoComunicacaoColumn.QualifiedName,
                                                  DALPESSOAL.Pessoal.DocenteColumn.QualifiedName,
                                                  DALPESSOAL.Pessoal.NumprocColumn.QualifiedName,
                                                  DALPESSOAL.Pessoal.NomeColumn.QualifiedName,
                                                  ComunicacaoFalta.EntregouPlanoColumn.QualifiedName,
                                                  ComunicacaoFalta.TipoFaltaColumn.QualifiedName,
                                                  ComunicacaoFalta.AutorizacaoColumn.QualifiedName,
                                                  ComunicacaoFalta.TemposColumn.QualifiedName,
                                                  ComunicacaoFalta.HorasColumn.QualifiedName,
                                                  ComunicacaoFalta.MeioDiaColumn.QualifiedName,
                                                  ComunicacaoFalta.DespachoColumn.QualifiedName,
                                                  ComunicacaoFalta.DiaFaltaColumn.QualifiedName,
                                                  ComunicacaoFalta.CreatedOnColumn.QualifiedName,
                                                  "CAST(" & ComunicacaoFalta.ObservacoesColumn.QualifiedName & " AS VARCHAR(MAX)) Observacoes",
                                                  "CAST(" & ComunicacaoFalta.ObservacoesAutorizacaoColumn.QualifiedName & " AS VARCHAR(MAX)) ObservacoesAutorizacao").
                From(ComunicacaoFalta.Schema).
                LeftOuterJoin(Falta.Pk_FaltaColumn, ComunicacaoFalta.IDFaltaColumn).
                LeftOuterJoin(D_ClassificacaoFaltum.Pk_ClassificacaoFaltaColumn, ComunicacaoFalta.Fk_ClassificacaoFaltaColumn).
                InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, ComunicacaoFalta.Fk_FuncionarioColumn).
                BuildSqlStatement()

            ' Teaching staff are filtered by date window rather than by calendar year, so anoCivil
            ' has no effect on this half of the UNION.
            sqlDocentes &= "WHERE (" & ComunicacaoFalta.DataAutorizacaoColumn.QualifiedName & " IS NULL) AND (" & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " = 'S') "
            ' Any type other than 'Pedido de Férias' must fall in the dataInicio..DataFim window.
            ' Example: with the window 1 Sep..30 Sep and DataFimFerias 31 Dec, a notice of another
            ' type dated 15 Oct is left out.
            sqlDocentes &= "AND ((" & ComunicacaoFalta.TipoFaltaColumn.QualifiedName & " <> 'Pedido de Férias' AND " & util.SQLIsBetweenParam(ComunicacaoFalta.DiaFaltaColumn.QualifiedName, "dataInicio", "DataFim") & ") "
            ' A 'Pedido de Férias' uses the longer dataInicio..DataFimFerias window, so the 15 Oct
            ' request from the previous example is included. The literal must match the TipoFalta
            ' values stored in the column exactly.
            sqlDocentes &= "OR (" & ComunicacaoFalta.TipoFaltaColumn.QualifiedName & " = 'Pedido de Férias' AND " & util.SQLIsBetweenParam(ComunicacaoFalta.DiaFaltaColumn.QualifiedName, "dataInicio", "DataFimFerias") & ")) "
            ' Drops notices already turned into a FaltasFuncionario record. The "<> 0" test
            ' removes unlinked rows from the subquery. It also removes NULL keys, which would
            ' otherwise make NOT IN match nothing.
            sqlDocentes &= "AND (" & ComunicacaoFalta.Pk_ComunicacaoFaltasColumn.QualifiedName & " NOT IN (SELECT " & FaltasFuncionario.Fk_ComunicacaoFaltaColumn.QualifiedName & " FROM " & Tables.FaltasFuncionario & " WHERE (" & FaltasFuncionario.Fk_ComunicacaoFaltaColumn.QualifiedName & " <> 0))) "

            ' Obter todas as comunicações de falta não autorizadas para não docentes
            Dim sqlNaoDocentes As String = DB.Select(ComunicacaoFalta.Pk_ComunicacaoFaltasColumn.QualifiedName,
                                                    DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName,
                                                    ComunicacaoFalta.GrupoComunicacaoColumn.QualifiedName,
                                                    DALPESSOAL.Pessoal.DocenteColumn.QualifiedName,
                                                    DALPESSOAL.Pessoal.NumprocColumn.QualifiedName,
                                                    DALPESSOAL.Pessoal.NomeColumn.QualifiedName,
                                                    ComunicacaoFalta.EntregouPlanoColumn.QualifiedName,
                                                    ComunicacaoFalta.TipoFaltaColumn.QualifiedName,
                                                    ComunicacaoFalta.AutorizacaoColumn.QualifiedName,
                                                    ComunicacaoFalta.TemposColumn.QualifiedName,
                                                    ComunicacaoFalta.HorasColumn.QualifiedName,
                                                    ComunicacaoFalta.MeioDiaColumn.QualifiedName,
                                                    ComunicacaoFalta.DespachoColumn.QualifiedName,
                                                    ComunicacaoFalta.DiaFaltaColumn.QualifiedName,
                                                    ComunicacaoFalta.CreatedOnColumn.QualifiedName,
                                                    "CAST(" & ComunicacaoFalta.ObservacoesColumn.QualifiedName & " AS VARCHAR(MAX)) Observacoes",
                                                    "CAST(" & ComunicacaoFalta.ObservacoesAutorizacaoColumn.QualifiedName & " AS VARCHAR(MAX)) ObservacoesAutorizacao").
                From(ComunicacaoFalta.Schema).
                LeftOuterJoin(Falta.Pk_FaltaColumn, ComunicacaoFalta.IDFaltaColumn).
                LeftOuterJoin(D_ClassificacaoFaltum.Pk_ClassificacaoFaltaColumn, ComunicacaoFalta.Fk_ClassificacaoFaltaColumn).
                InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, ComunicacaoFalta.Fk_FuncionarioColumn).
                BuildSqlStatement()

            ' Non-teaching staff are filtered by calendar year instead of a date window. A notice
            ' dated in anoCivil passes no matter what dataInicio, dataFim or dataFimFerias hold.
            sqlNaoDocentes &= "WHERE (" & ComunicacaoFalta.DataAutorizacaoColumn.QualifiedName & " IS NULL) AND (" & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " = 'N') AND (YEAR(" & ComunicacaoFalta.DiaFaltaColumn.QualifiedName & ") = @AnoCivil) "
            ' The exclusion subquery only looks at FaltasFuncionario rows dated in the same
            ' anoCivil. A link recorded under a different year's Data_Falta does not hide the
            ' notice here.
            sqlNaoDocentes &= "AND (" & ComunicacaoFalta.Pk_ComunicacaoFaltasColumn.QualifiedName & " NOT IN (SELECT " & FaltasFuncionario.Fk_ComunicacaoFaltaColumn.QualifiedName & " FROM " & Tables.FaltasFuncionario & " WHERE (YEAR(" & FaltasFuncionario.Data_FaltaColumn.QualifiedName & ") = @AnoCivil) AND (" & FaltasFuncionario.Fk_ComunicacaoFaltaColumn.QualifiedName & " <> 0))) "
            ' This ORDER BY sits after the second SELECT, so SQL Server applies it to the whole
            ' UNION result. The later lp.Sort reorders the list anyway, and List.Sort is not
            ' stable, so this order is not kept even among ties.
            sqlNaoDocentes &= "ORDER BY " & ComunicacaoFalta.Columns.DiaFalta & " DESC, " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " ASC "

            ' Combinar os resultados das duas consultas
            Dim sqlGeral As String = sqlDocentes & " UNION " & sqlNaoDocentes

            ' All four parameters are always supplied, although each half of the UNION uses only
            ' some of them. The dates are passed through .Date so any time part is dropped before
            ' the range comparisons.
            Dim dt = SQL.Q(SubsonicProviderHelpers.Pessoal, sqlGeral, SQL.Parameter("dataInicio", dataInicio.Date), SQL.Parameter("DataFim", dataFim.Date), SQL.Parameter("DataFimFerias", dataFimFerias.Date), SQL.Parameter("AnoCivil", anoCivil))

            ' Obter tipos de faltas
            Dim tiposDeFaltas = AutorizarAprovarValidarService.GetTiposDeFaltasPedidosAusencia()
            ' Each row becomes one DTO. Missing or unreadable columns fall back to the default
            ' given to DataRows.Try rather than raising an error.
            For Each row As DataRow In dt.Rows
                ' The raw TipoFalta value is the key for the lookup below. It is also the value
                ' the SQL compared with 'Pedido de Férias'.
                Dim tipoFalta = DataRows.Try(Of String)(row, ComunicacaoFalta.Columns.TipoFalta, "")

                Dim nomeTipoFalta As String

                Dim dTOTipoFaltaPedidoAusencia = tiposDeFaltas.FirstOrDefault(Function(x) x._PK = tipoFalta)
                ' Uses the catalogue description when the code is known. Otherwise the raw code is
                ' shown unchanged, and a missing TipoFalta gives an empty name.
                nomeTipoFalta = If(dTOTipoFaltaPedidoAusencia IsNot Nothing, dTOTipoFaltaPedidoAusencia._Descricao, tipoFalta)

                ' The first constructor argument is always 0 in this file. Despacho is passed
                ' twice: as a flag that is True only for "A", and as the raw code. A missing
                ' Despacho defaults to "P", so its flag is False.
                lp.Add(New DALDTOs.DTOFaltaComunicada(
                    0,
                    DataRows.Try(row, ComunicacaoFalta.Columns.Pk_ComunicacaoFaltas, 0),
                    DataRows.Try(row, DALPESSOAL.Pessoal.Columns.Pk_Pessoal, 0),
                    DataRows.Try(row, ComunicacaoFalta.Columns.GrupoComunicacao, 0),
                    DataRows.Try(Of String)(row, DALPESSOAL.Pessoal.Columns.Docente, "N"),
                    DataRows.Try(row, DALPESSOAL.Pessoal.Columns.Numproc, 0),
                    DataRows.Try(Of String)(row, DALPESSOAL.Pessoal.Columns.Nome, ""),
                    DataRows.Try(Of Boolean)(row, ComunicacaoFalta.Columns.EntregouPlano, False),
                    nomeTipoFalta,
                    DataRows.Try(Of String)(row, ComunicacaoFalta.Columns.Autorizacao, ""),
                    DataRows.Try(row, ComunicacaoFalta.Columns.Tempos, 0),
                    DataRows.Try(row, ComunicacaoFalta.Columns.Horas, 0),
                    DataRows.Try(Of Boolean)(row, ComunicacaoFalta.Columns.MeioDia, False),
                    If(DataRows.Try(Of String)(row, ComunicacaoFalta.Columns.Despacho, "P") = "A", True, False),
                    DataRows.Try(Of String)(row, ComunicacaoFalta.Columns.Despacho, "P"),
                    DataRows.Try(Of Date)(row, ComunicacaoFalta.Columns.DiaFalta, New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded(),
                    DataRows.Try(Of Date)(row, ComunicacaoFalta.Columns.CreatedOn, New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded(),
                    DataRows.Try(Of String)(row, ComunicacaoFalta.Columns.Observacoes, ""),
                    DataRows.Try(Of String)(row, ComunicacaoFalta.Columns.ObservacoesAutorizacao, "")))
            Next

            ' The final order comes from this comparer, whatever the SQL returned.
            lp.Sort(New DALDTOs.ComparadorDTOFaltaComunicada())

            Return lp
        End Function

        ''' <summary>
        ''' Obtêm as comunicações de falta por despachar
        ''' </summary>
        Public Function GetFaltasComunicadasPorDespachar(dataInicio As Date, dataFim As Date, dataFimFerias As Date, ByVal docente As String) As List(Of TalroZo.DALDTOs.DTOFaltaComunicada)

            Dim lp As New List(Of DALDTOs.DTOFaltaComunicada)
            Dim util As New TalroZo.GLOBAL_.UtilService

            ' The select list matches the other method's, but D_ClassificacaoFaltum is not joined
            ' here. The InnerJoin on Pessoal drops notices whose Fk_Funcionario has no matching
            ' staff row.
            Dim sql As String = DB.Select(ComunicacaoFalta.Pk_ComunicacaoFaltasColumn.QualifiedName,
                                          DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName,
                                          ComunicacaoFalta.GrupoComunicacaoColumn.QualifiedName,
                                          DALPESSOAL.Pessoal.DocenteColumn.QualifiedName,
                                          DALPESSOAL.Pessoal.NumprocColumn.QualifiedName,
                                          DALPESSOAL.Pessoal.NomeColumn.QualifiedName,
                                          ComunicacaoFalta.EntregouPlanoColumn.QualifiedName,
                                          ComunicacaoFalta.TipoFaltaColumn.QualifiedName,
                                          ComunicacaoFalta.AutorizacaoColumn.QualifiedName,
                                          ComunicacaoFalta.TemposColumn.QualifiedName,
                                          ComunicacaoFalta.HorasColumn.QualifiedName,
                                          ComunicacaoFalta.MeioDiaColumn.QualifiedName,
                                          ComunicacaoFalta.DespachoColumn.QualifiedName,
                                          ComunicacaoFalta.DiaFaltaColumn.QualifiedName,
                                          ComunicacaoFalta.CreatedOnColumn.QualifiedName,
                                          "CAST(" & ComunicacaoFalta.ObservacoesColumn.QualifiedName & " AS VARCHAR(MAX)) Observacoes",
                                          "CAST(" & ComunicacaoFalta.ObservacoesAutorizacaoColumn.QualifiedName & " AS VARCHAR(MAX)) ObservacoesAutorizacao").
                From(ComunicacaoFalta.Schema).
                LeftOuterJoin(Falta.Pk_FaltaColumn, ComunicacaoFalta.IDFaltaColumn).
                InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, ComunicacaoFalta.Fk_FuncionarioColumn).
                BuildSqlStatement()

            ' Uses the same two-window rule as the other method. 'Pedido de Férias' may run up to
            ' DataFimFerias, and every other type must fall within dataInicio..DataFim.
            sql &= "WHERE ((" & ComunicacaoFalta.TipoFaltaColumn.QualifiedName & " <> 'Pedido de Férias' AND " & util.SQLIsBetweenParam(ComunicacaoFalta.DiaFaltaColumn.QualifiedName, "dataInicio", "DataFim") & ") "

            sql &= "OR (" & ComunicacaoFalta.TipoFaltaColumn.QualifiedName & " = 'Pedido de Férias' AND " & util.SQLIsBetweenParam(ComunicacaoFalta.DiaFaltaColumn.QualifiedName, "dataInicio", "DataFimFerias") & ")) "
            ' As in the other method, notices already linked from FaltasFuncionario are excluded,
            ' with no year restriction on the subquery.
            sql &= "AND (" & ComunicacaoFalta.Pk_ComunicacaoFaltasColumn.QualifiedName & " NOT IN (SELECT " & FaltasFuncionario.Fk_ComunicacaoFaltaColumn.QualifiedName & " FROM " & Tables.FaltasFuncionario & " WHERE (" & FaltasFuncionario.Fk_ComunicacaoFaltaColumn.QualifiedName & " <> 0))) "

            ' Filter para o tipo de funcionario
            If Trim(docente) <> "" Then
                ' Added only when docente is not blank. Trim returns "" for Nothing, so a Nothing
                ' argument also skips this filter and returns both staff groups.
                sql &= "AND (" & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " = @Docente) "
            End If

            ' Orders by the absence day, but lp.Sort below sets the final order.
            sql &= "ORDER BY " & ComunicacaoFalta.DiaFaltaColumn.QualifiedName & " "

            ' Docente is always passed, with Nothing turned into "", even when the query has no
            ' @Docente placeholder. The dates are truncated with .Date so time parts cannot push a
            ' day outside the window.
            Dim dt = MilaLia.Core.SQL.Q(SubsonicProviderHelpers.Pessoal, sql, MilaLia.Core.SQL.Parameter("dataInicio", dataInicio.Date), MilaLia.Core.SQL.Parameter("DataFim", dataFim.Date), MilaLia.Core.SQL.Parameter("DataFimFerias", dataFimFerias.Date), MilaLia.Core.SQL.Parameter("Docente", If(docente, "")))

            ' Get tipos de faltas
            Dim tiposDeFaltas = AutorizarAprovarValidarService.GetTiposDeFaltasPedidosAusencia()
            For Each row As DataRow In dt.Rows
                Dim tipoFalta = DataRows.Try(Of String)(row, ComunicacaoFalta.Columns.TipoFalta, "")

                Dim nomeTipoFalta As String

                ' Maps the stored type code to its description the same way as the other method.
                ' Unknown codes are shown unchanged.
                Dim dTOTipoFaltaPedidoAusencia = tiposDeFaltas.FirstOrDefault(Function(x) x._PK = tipoFalta)
                nomeTipoFalta = If(dTOTipoFaltaPedidoAusencia IsNot Nothing, dTOTipoFaltaPedidoAusencia._Descricao, tipoFalta)

                ' The DTO is built with the same argument order and the same defaults as in
                ' GetFaltasComunicadasPorAutorizar. Changes to the constructor must be made in
                ' both places.
                lp.Add(New DALDTOs.DTOFaltaComunicada(
                    0,
                    DataRows.Try(row, ComunicacaoFalta.Columns.Pk_ComunicacaoFaltas, 0),
                    DataRows.Try(row, DALPESSOAL.Pessoal.Columns.Pk_Pessoal, 0),
                    DataRows.Try(row, ComunicacaoFalta.Columns.GrupoComunicacao, 0),
                    DataRows.Try(Of String)(row, DALPESSOAL.Pessoal.Columns.Docente, "N"),
                    DataRows.Try(row, DALPESSOAL.Pessoal.Columns.Numproc, 0),
                    DataRows.Try(Of String)(row, DALPESSOAL.Pessoal.Columns.Nome, ""),
                    DataRows.Try(Of Boolean)(row, ComunicacaoFalta.Columns.EntregouPlano, False),
                    nomeTipoFalta,
                    DataRows.Try(Of String)(row, ComunicacaoFalta.Columns.Autorizacao, ""),
                    DataRows.Try(row, ComunicacaoFalta.Columns.Tempos, 0),
                    DataRows.Try(row, ComunicacaoFalta.Columns.Horas, 0),
                    DataRows.Try(Of Boolean)(row, ComunicacaoFalta.Columns.MeioDia, False),
                    If(DataRows.Try(Of String)(row, ComunicacaoFalta.Columns.Despacho, "P") = "A", True, False),
                    DataRows.Try(Of String)(row, ComunicacaoFalta.Columns.Despacho, "P"),
                    DataRows.Try(Of Date)(row, ComunicacaoFalta.Columns.DiaFalta, New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded(),
                    DataRows.Try(Of Date)(row, ComunicacaoFalta.Columns.CreatedOn, New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded(),
                    DataRows.Try(Of String)(row, ComunicacaoFalta.Columns.Observacoes, ""),
                    DataRows.Try(Of String)(row, ComunicacaoFalta.Columns.ObservacoesAutorizacao, "")))
            Next

            ' The comparer sets the final order, replacing the ORDER BY on DiaFalta.
            lp.Sort(New DALDTOs.ComparadorDTOFaltaComunicada())

            Return lp
        End Function

    End Class


End Namespace
