' Reads yearly account records from the SASE database through the DALSASE query builder and the
' MilaLia SQL helper, and turns each row into DTOs. GetListaContasGerencia selects the accounts
' whose start date falls in a given year and, for each one, calls GetCargosContaGerencia to attach
' the people holding positions on it. RefrescaListCargos reaches the same helper by first
' resolving an account's key from its exact start and end dates through GetIDContaGerencia.
' GetUltimaDataAlteracao compares an account's own modification stamp with the newest stamp among
' its sector rows. The class holds no fields, so no state is shared between calls.
Imports InovarDal
Imports MilaLia.Core.Extensions

Namespace SASE
Public Class ListaContasGerencia
    Implements SASE.IBDConContaGerencia

    ''' <summary>
    ''' Returns an empty list rather than Nothing when the year has no accounts. Each returned DTO
    ''' also carries its position holders, so one extra query runs per account row.
    ''' </summary>
    Public Function GetListaContasGerencia(ByVal ano As Integer) As System.Collections.Generic.List(Of DALDTOsSASE.DTOInfoContaGerencia) Implements SASE.IBDConContaGerencia.GetListaContasGerencia

        Dim ldto As New List(Of DALDTOsSASE.DTOInfoContaGerencia)

        ' Each column gets a short alias so the row reader below can look values up by name.
        ' Renaming an alias here means renaming the matching Try key in the loop.
        Dim sqlequery As String = DALSASE.DB.Select(
            DALSASE.ContaGerencium.Columns.Pk_ContaGerencia & " pk",
            DALSASE.ContaGerencium.Columns.DataInicio & " di",
            DALSASE.ContaGerencium.Columns.DataFim & " df",
            DALSASE.ContaGerencium.Columns.Descricao & " de",
            DALSASE.ContaGerencium.Columns.DataAprovacao & " dap",
            DALSASE.ContaGerencium.Columns.Activa & " at",
            DALSASE.ContaGerencium.Columns.ValorJuros & " vj",
            DALSASE.ContaGerencium.Columns.ValorDepositos & " vd",
            DALSASE.ContaGerencium.Columns.ValorCheques & " vc",
            DALSASE.ContaGerencium.Columns.NumeroActa & " na",
            DALSASE.ContaGerencium.Columns.DescActa & " da"
        ).From(DALSASE.ContaGerencium.Schema).BuildSqlStatement()

        ' The filter is appended as raw text after the built statement, while the year itself is
        ' bound as the @ano parameter rather than concatenated. An account starting in the given
        ' year is returned even when it ends in the following year.
        sqlequery &= "WHERE YEAR(" & DALSASE.ContaGerencium.Columns.DataInicio & ") = @ano "

        Dim dt As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, sqlequery, MilaLia.Core.SQL.Parameter(Of Integer)("ano", ano))

        ' This early return only skips the loop; the caller gets the same empty list either way.
        If dt.Rows.Count = 0 Then
            Return ldto
        End If

        For Each row As DataRow In dt.Rows

            ' Each Try call names the alias to read and a fallback of the target type. Dates fall
            ' back to the year-1900 value, text to empty, numbers to 0 and the active flag to
            ' False.
            Dim pk As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(row, "pk", 0)
            ' The positions are loaded before the DTO is built because the constructor takes the
            ' list directly.
            Dim lcargos As List(Of DALDTOsSASE.DTOCargo) = GetCargosContaGerencia(pk)

            ' The seventh constructor argument is a literal False and is not read from the row.
            ldto.Add(New DALDTOsSASE.DTOInfoContaGerencia(MilaLia.Core.Extensions.Data.DataRows.Try(row, "di", New Date(1900, 1, 1)),
                                                  MilaLia.Core.Extensions.Data.DataRows.Try(row, "df", New Date(1900, 1, 1)),
                                                  MilaLia.Core.Extensions.Data.DataRows.Try(row, "de", ""),
                                                  MilaLia.Core.Extensions.Data.DataRows.Try(row, "dap", New Date(1900, 1, 1)),
                                                  MilaLia.Core.Extensions.Data.DataRows.Try(row, "at", False),
                                                  lcargos, False,
                                                  MilaLia.Core.Extensions.Data.DataRows.Try(row, "vj", 0.0),
                                                  MilaLia.Core.Extensions.Data.DataRows.Try(row, "vd", 0.0),
                                                  MilaLia.Core.Extensions.Data.DataRows.Try(row, "vc", 0.0),
                                                  MilaLia.Core.Extensions.Data.DataRows.Try(row, "na", 0),
                                                  MilaLia.Core.Extensions.Data.DataRows.Try(row, "da", ""))
                     )

        Next


        Return ldto

    End Function

    ''' <summary>
    ''' Joins position records to the link table on the position key and keeps only the links for
    ''' the given account. The method returns one DTO per link row, and an account id with no links
    ''' yields an empty list.
    ''' </summary>
    Private Function GetCargosContaGerencia(ByVal idcontagerencia As Integer) As List(Of DALDTOsSASE.DTOCargo)
        Dim ldto As New List(Of DALDTOsSASE.DTOCargo)

        ' ExecuteDataSet returns a set whose first table holds the joined rows. The aliases given
        ' here feed the Try lookups in the loop below.
        Dim dt As DataTable = DALSASE.DB.Select(
            DALSASE.Cargo.Columns.TipoCargo & " tipo",
            DALSASE.Cargo.Columns.CargoX & " cargo",
            DALSASE.Cargo.Columns.NomeResponsavel & " nome",
            DALSASE.Cargo.Columns.Sexo & " sexo",
            DALSASE.Cargo.Columns.Morada & " morada",
            DALSASE.Cargo.Columns.CP1 & " cp1",
            DALSASE.Cargo.Columns.CP2 & " cp2",
            DALSASE.Cargo.Columns.Localidade & " localidade",
            DALSASE.Cargo.Columns.Telefone1 & " telm1",
            DALSASE.Cargo.Columns.Telefone2 & " telm2",
            DALSASE.Cargo.Columns.Fax & " fax",
            DALSASE.Cargo.Columns.Email & " email",
            DALSASE.CargoContaGerencium.Columns.InicioCargo & " inicio",
            DALSASE.CargoContaGerencium.Columns.TermoCargo & " termo"
        ).From(DALSASE.Cargo.Schema).InnerJoin(DALSASE.CargoContaGerencium.Fk_CargoColumn, DALSASE.Cargo.Pk_CargoColumn).Where(DALSASE.CargoContaGerencium.Columns.Fk_ContaGerencia).IsEqualTo(idcontagerencia).ExecuteDataSet.Tables(0)

        For Each row As DataRow In dt.Rows

            ' The term start and end dates come from the link table, not from the position record,
            ' and fall back to the year-1900 value.
            Dim di As Date = MilaLia.Core.Extensions.Data.DataRows.Try(row, "inicio", New Date(1900, 1, 1))
            Dim tc As Date = MilaLia.Core.Extensions.Data.DataRows.Try(row, "termo", New Date(1900, 1, 1))

            ' di and tc are already Date values, so IsDate is true for them. A missing date
            ' therefore reaches the DTO as the year-1900 fallback rather than Date.MinValue.
            ldto.Add(New DALDTOsSASE.DTOCargo(MilaLia.Core.Extensions.Data.DataRows.Try(row, "tipo", ""),
                                              MilaLia.Core.Extensions.Data.DataRows.Try(row, "cargo", ""),
                                              MilaLia.Core.Extensions.Data.DataRows.Try(row, "nome", ""),
                                              MilaLia.Core.Extensions.Data.DataRows.Try(row, "sexo", ""),
                                              MilaLia.Core.Extensions.Data.DataRows.Try(row, "morada", ""),
                                              MilaLia.Core.Extensions.Data.DataRows.Try(row, "cp1", ""),
                                              MilaLia.Core.Extensions.Data.DataRows.Try(row, "cp2", ""),
                                              MilaLia.Core.Extensions.Data.DataRows.Try(row, "localidade", ""),
                                              MilaLia.Core.Extensions.Data.DataRows.Try(row, "telm1", ""),
                                              MilaLia.Core.Extensions.Data.DataRows.Try(row, "telm2", ""),
                                              MilaLia.Core.Extensions.Data.DataRows.Try(row, "fax", ""),
                                              MilaLia.Core.Extensions.Data.DataRows.Try(row, "email", ""),
                                              If(IsDate(di), di, Date.MinValue),
                                              If(IsDate(tc), tc, Date.MinValue)))
        Next

        Return ldto
    End Function

    ''' <summary>
    ''' Builds a fixed list of three position types. Only the type and display label are filled,
    ''' with Secretário shown as Secretário(a); every other field is empty and both dates are
    ''' Date.MinValue.
    ''' </summary>
    Public Function DevolveListaTipoCargos() As System.Collections.Generic.List(Of DALDTOsSASE.DTOCargo) Implements SASE.IBDConContaGerencia.DevolveListaTipoCargos
        Dim ldto As New List(Of DALDTOsSASE.DTOCargo)

        ldto.Add(New DALDTOsSASE.DTOCargo("Presidente", "Presidente", "", "", "", "", "", "", "", "", "", "", Date.MinValue, Date.MinValue))
        ldto.Add(New DALDTOsSASE.DTOCargo("Vice-Presidente", "Vice-Presidente", "", "", "", "", "", "", "", "", "", "", Date.MinValue, Date.MinValue))
        ldto.Add(New DALDTOsSASE.DTOCargo("Secretário", "Secretário(a)", "", "", "", "", "", "", "", "", "", "", Date.MinValue, Date.MinValue))

        Return ldto

    End Function

    ''' <summary>
    ''' Returns the later of two modification stamps as text. It returns an empty string when cg is
    ''' Nothing, when no account matches both dates, or when the matched account has no sector rows.
    ''' </summary>
    Public Function GetUltimaDataAlteracao(ByVal cg As DALDTOsSASE.DTOInfoContaGerencia, ByVal ldto As List(Of DALDTOsSASE.DTOContaGerencia)) As String Implements SASE.IBDConContaGerencia.GetUltimaDataAlteracao

        If cg Is Nothing Then
            Return ""
        End If

        ' The account is matched on its exact start and end dates. If several accounts match, only
        ' the first returned row is used.
        Dim dtcg As System.Data.DataTable = DALSASE.DB.Select(
               DALSASE.ContaGerencium.Columns.Pk_ContaGerencia & " id",
               DALSASE.ContaGerencium.Columns.ModifiedOn & " datamod"
       ).From(DALSASE.ContaGerencium.Schema).Where(DALSASE.ContaGerencium.Columns.DataInicio).IsEqualTo(cg.datainicio) _
         .And(DALSASE.ContaGerencium.Columns.DataFim).IsEqualTo(cg.datafim).ExecuteDataSet.Tables(0)

        If dtcg.Rows.Count = 0 Then
            Return ""
        End If

        Dim id As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(dtcg.Rows(0), "id", 0)
        Dim datamod1 As Date = MilaLia.Core.Extensions.Data.DataRows.Try(dtcg.Rows(0), "datamod", New Date(1900, 1, 1))

        ' TOP 1 together with a descending order on ModifiedOn returns only the newest sector
        ' stamp for the account, as a single row.
        Dim dtcgs As System.Data.DataTable = DALSASE.DB.Select(
               "TOP 1 " & DALSASE.ContaGerenciaSectore.Columns.ModifiedOn & " datamod2"
       ).From(DALSASE.ContaGerenciaSectore.Schema).Where(DALSASE.ContaGerenciaSectore.Columns.Fk_ContaGerencia).IsEqualTo(id) _
         .OrderDesc(DALSASE.ContaGerenciaSectore.Columns.ModifiedOn).ExecuteDataSet.Tables(0)

        If dtcgs.Rows.Count = 0 Then
            Return ""
        End If

        Dim datamod2 As Date = MilaLia.Core.Extensions.Data.DataRows.Try(dtcgs.Rows(0), "datamod2", New Date(1900, 1, 1))

        ' Ties go to the account's own stamp. For example, an account stamped on day 3 whose
        ' newest sector is stamped on day 10 of the same month yields the sector's date, formatted
        ' day-month-year with zero padding.
        If datamod2 > datamod1 Then
            Return datamod2.To_ddmmyyyy_ZeroPadded()
        Else
            Return datamod1.To_ddmmyyyy_ZeroPadded()
        End If

    End Function

    ''' <summary>
    ''' Finds the account key by exact start and end dates and reads the single scalar value the
    ''' query returns.
    ''' </summary>
    Private Function GetIDContaGerencia(ByVal datainicio As Date, ByVal datafim As Date) As Integer
        Return DALSASE.DB.Select(
                DALSASE.ContaGerencium.Columns.Pk_ContaGerencia
        ).From(DALSASE.ContaGerencium.Schema).Where(DALSASE.ContaGerencium.Columns.DataInicio).IsEqualTo(datainicio) _
         .And(DALSASE.ContaGerencium.Columns.DataFim).IsEqualTo(datafim).ExecuteScalar(Of Integer)
    End Function


    ''' <summary>
    ''' Reloads the position holders for the account identified by its dates. It reuses the join
    ''' from the yearly listing, so both paths build identical DTOs.
    ''' </summary>
    Public Function RefrescaListCargos(ByVal datainicio As Date, ByVal datafim As Date) As System.Collections.Generic.List(Of DALDTOsSASE.DTOCargo) Implements SASE.IBDConContaGerencia.RefrescaListCargos
        ''buscar o id da contagerencia com os datasd passados como parametros
        Dim pk As Integer = GetIDContaGerencia(datainicio, datafim)

        Return GetCargosContaGerencia(pk)
    End Function

    Public Function GetValoresContaGerencia(ByVal datainicio As Date, ByVal datafim As Date, idescola As Integer, ByVal recalcular As Boolean, ByVal calculoRefeitorioFC As Boolean) As System.Collections.Generic.List(Of DALDTOsSASE.DTOContaGerencia) Implements SASE.IBDConContaGerencia.GetValoresContaGerencia

        Return Nothing
    End Function

    Public Function GetInfoDRE() As DALDTOsSASE.DTODRE Implements SASE.IBDConContaGerencia.GetInfoDRE
        Return Nothing

    End Function

    Public Sub GravaDre(ByVal dre As DALDTOsSASE.DTODRE) Implements SASE.IBDConContaGerencia.GravaDre

    End Sub

    Public Sub AlteraDatasContaGerencia(ByVal ldatasold As System.Collections.Generic.List(Of Date), ByVal ldatasnew As System.Collections.Generic.List(Of Date)) Implements SASE.IBDConContaGerencia.AlteraDatasContaGerencia

    End Sub

    Public Sub ApagaInfoContaGerencia(ByVal cg As DALDTOsSASE.DTOInfoContaGerencia) Implements SASE.IBDConContaGerencia.ApagaInfoContaGerencia
    End Sub

    Public Function GetDicionarioSectoresEncargos(ByVal lsectores As System.Collections.Generic.List(Of String)) As Object Implements SASE.IBDConContaGerencia.GetDicionarioSectoresEncargos
        Return Nothing
    End Function

    Public Sub GravaInfoContaGerencia(ByVal cg As DALDTOsSASE.DTOInfoContaGerencia, ByVal lsave As System.Collections.Generic.List(Of DALDTOsSASE.DTOCargo), ByVal ldel As System.Collections.Generic.List(Of DALDTOsSASE.DTOCargo), ByVal LOGUtilizadorIP As String) Implements SASE.IBDConContaGerencia.GravaInfoContaGerencia

    End Sub
    Public Sub GravaValoresContaGerencia(ByVal ldto As System.Collections.Generic.List(Of DALDTOsSASE.DTOContaGerencia), ByVal datainicio As Date, ByVal datafim As Date, ByVal valorAnteriorEmCofre As Double, ByVal valorAnteriorEmDeposito As Double, ByVal valorSeguinteEmCofre As Double, ByVal valorSeguinteEmDeposito As Double, ByVal LOGUtilizadorIP As String) Implements SASE.IBDConContaGerencia.GravaValoresContaGerencia

    End Sub

End Class
End Namespace
