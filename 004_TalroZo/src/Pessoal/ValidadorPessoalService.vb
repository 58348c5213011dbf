' Personnel validation checks, each of which runs SQL against the personnel connection and turns
' every result row into a DTOValidadorPessoalDadosFunc holding the person's key, process number,
' name, a teacher flag and a detail text. The school-year checks take a year text whose first four
' characters are the starting year, and derive date bounds and a "YYYY/YY" label from it. The
' out-of-range cargo check runs two queries in a set order: the second skips anyone the first
' already reported. The other checks run one query, or a lookup that feeds a second query's
' filter, and return their rows in name order.
Imports InovarDal.DALPESSOAL
Imports InovarDal.SubSonicHelper
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.GLOBAL_

Namespace Pessoal
Partial Public Class ValidadorPessoalService

#Region "Validadores Pessoal endpoint/_validadores_pessoais"

#Region "Validadores Pessoal Globais"

    ''' <summary>
    ''' Validar Datas de Cargos Vs Datas Contratuais/Limite Ano Letivo
    ''' </summary>
    Private Function Check_DatasCargosInvalidas(ByVal IDEscola As Integer, ByVal AnoLetTexto As String) As List(Of DTOValidadorPessoalDadosFunc)
        ' Finds cargo entries that fall outside their school year. The first query checks entries
        ' labelled with the requested year against fixed bounds. The second checks entries of
        ' every year against bounds computed in SQL from each entry's own label. The result lists
        ' first-query rows, then second-query rows for people not already reported, one item per
        ' cargo row.
        Dim AL As New List(Of DTOValidadorPessoalDadosFunc)
        Dim U As New UtilService

        ' Holds the person keys reported by the first query so the second pass can skip them. A
        ' key is added once per row, so it may repeat, which does not affect the Contains check.
        Dim AL_FuncValidados As New List(Of Integer)

        ' Mid is 1-based, so this takes the first four characters. For "2023/24" it gives 2023.
        ' Text whose first four characters are not a number makes CInt throw.
        Dim AnoLetNum As Integer = CInt(Mid(AnoLetTexto, 1, 4))
        ' The school year runs from 1 September of the starting year to 31 August of the next
        ' year. For 2023 that is 01-09-2023 to 31-08-2024.
        Dim DataInicioDocente As DateTime = New DateTime(AnoLetNum, 9, 1).Date
        Dim DataFimDocente As DateTime = New DateTime(AnoLetNum + 1, 8, 31).Date

        ' Rebuilds the label in the stored AnoLectivo format. For 2023, (2024 & "") is "2024",
        ' Mid(...,3,2) is "24", and the label is "2023/24". This is matched exactly against the
        ' cargo's year column.
        Dim AnoLetNome As String = (AnoLetNum & "/" & Mid((AnoLetNum + 1) & "", 3, 2))

        'Cargos fora Ano Letivo
        Dim sSQL As String = ""
        sSQL &= "SELECT " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente & " "
        sSQL &= ", " & PessoalCargo.AnoLectivoColumn.QualifiedName & ", " & PessoalCargo.DataInicioColumn.QualifiedName & ", " & PessoalCargo.DataTermoColumn.QualifiedName & " "
        sSQL &= "FROM " & Tables.PessoalCargo & " INNER JOIN "
        sSQL &= Tables.Pessoal & " ON " & Tables.PessoalCargo & "." & PessoalCargo.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
        sSQL &= "INNER JOIN " & Tables.Me_CargoSituacao_Pd & " ON " & Me_CargoSituacao_Pd.Pk_CargoSituacaoPDColumn.QualifiedName & " = " & PessoalCargo.Fk_CargoColumn.QualifiedName & " "
        ' A cargo is flagged if it starts before the year's start or ends after its end. Only
        ' cargos labelled with the requested year are checked. This query does not filter on
        ' Activo or Deleted.
        sSQL &= "WHERE ((" & U.SQLDateLess(PessoalCargo.Columns.DataInicio, "@DataInicioDocente") & ") OR (" & U.SQLDateGreater(PessoalCargo.Columns.DataTermo, "@DataFimDocente") & ")) AND (" & PessoalCargo.Columns.AnoLectivo & " = @AnoLetCargo)  "
        ' The grouping lists every selected column, so it only collapses cargo rows that are
        ' identical in person, year and both dates.
        sSQL &= "GROUP BY " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente & " "
        sSQL &= ", " & PessoalCargo.AnoLectivoColumn.QualifiedName & ", " & PessoalCargo.DataInicioColumn.QualifiedName & ", " & PessoalCargo.DataTermoColumn.QualifiedName & " "
        sSQL &= "ORDER BY " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome & " "

        ' The first query parameter is passed on its own and the rest in an array. The names carry
        ' no "@" here, while the SQL text uses "@DataInicioDocente", "@DataFimDocente" and
        ' "@AnoLetCargo".
        Dim DT As DataTable = MilaLia.Core.SQL.Q(
                           ConnString.SubsonicProviderHelpers.Pessoal,
                           sSQL,
                           MilaLia.Core.SQL.Parameter(Of DateTime)("DataInicioDocente", DataInicioDocente.Date),
                           New SqlClient.SqlParameter() {MilaLia.Core.SQL.Parameter(Of DateTime)("DataFimDocente", DataFimDocente.Date),
                                                         MilaLia.Core.SQL.Parameter(Of String)("AnoLetCargo", AnoLetNome)})

        For Each row As DataRow In DT.Rows
            Dim ID_Person As Integer = 0
            Dim ID_Numproc As Integer = 0
            Dim Nome As String = ""
            Dim Docente As Boolean = False

            ' Each column is read only when it is not DBNull, so a null key, number or name leaves
            ' 0 or "" in the DTO instead of throwing.
            If (Not row("Pk_Pessoal") Is DBNull.Value) Then ID_Person = CInt(row("Pk_Pessoal"))
            If (Not row("Numproc") Is DBNull.Value) Then ID_Numproc = CInt(row("Numproc"))
            If (Not row("Nome") Is DBNull.Value) Then Nome = CStr(row("Nome"))
            ' Docente is true only when the trimmed column value is exactly "S". Any other value,
            ' or null, gives false.
            If (Not row("Docente") Is DBNull.Value) Then
                Dim sDocente As String = Trim(CStr(row("Docente")))
                If (sDocente = "S") Then
                    Docente = True
                End If
            End If

            AL_FuncValidados.Add(ID_Person)

            Dim sDateIni As String = ""
            Dim sDateEnd As String = ""
            ' A null date leaves an empty part in the detail. Otherwise the value is read with a
            ' 1900-01-01 fallback and formatted by the zero-padded day-month-year helper.
            If (Not row("DataInicio") Is DBNull.Value) Then sDateIni = MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(MilaLia.Core.Extensions.Data.DataRows.Try(Of DateTime)(row, "DataInicio", New DateTime(1900, 1, 1)))
            If (Not row("DataTermo") Is DBNull.Value) Then sDateEnd = MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(MilaLia.Core.Extensions.Data.DataRows.Try(Of DateTime)(row, "DataTermo", New DateTime(1900, 1, 1)))


            ' The detail reads "<AnoLectivo> » <start> ; <end>", for example "2023/24 » <start
            ' date> ; <end date>", with either date part empty when that column is null.
            AL.Add(New DTOValidadorPessoalDadosFunc(ID_Person,
                                                    ID_Numproc,
                                                    Nome,
                                                    Docente,
                                                    MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, "AnoLectivo", "") & " » " & sDateIni & " ; " & sDateEnd))
        Next


        sSQL = ""
        sSQL &= "SELECT " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente & " "
        sSQL &= ", " & PessoalCargo.AnoLectivoColumn.QualifiedName & ", " & PessoalCargo.DataInicioColumn.QualifiedName & ", " & PessoalCargo.DataTermoColumn.QualifiedName & " "
        sSQL &= "FROM " & Tables.PessoalCargo & " INNER JOIN "
        sSQL &= Tables.Pessoal & " ON " & Tables.PessoalCargo & "." & PessoalCargo.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
        sSQL &= "INNER JOIN " & Tables.Me_CargoSituacao_Pd & " ON " & Me_CargoSituacao_Pd.Pk_CargoSituacaoPDColumn.QualifiedName & " = " & PessoalCargo.Fk_CargoColumn.QualifiedName & " "
        ' Bounds come from each row's own year label. LEFT(label,4)+'0901' gives a text such as
        ' "20230901", and the end is the starting year plus one followed by '0831', as in
        ' "20240831". The column is compared against these texts instead of parameters, and only
        ' active, non-deleted people are included.
        sSQL &= "WHERE (((" & PessoalCargo.Columns.DataInicio & " < LEFT(" & PessoalCargo.AnoLectivoColumn.QualifiedName & ", 4) + '0901')) OR ((" & PessoalCargo.Columns.DataTermo & " > cast(CAST(LEFT(" & PessoalCargo.AnoLectivoColumn.QualifiedName & ", 4) AS INT) + 1 AS varchar(50)) + '0831') )) AND (" & GalmelioDal.DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND (" & GalmelioDal.DALPESSOAL.Pessoal.Columns.Activo & " <> 0)  "
        sSQL &= "GROUP BY " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente & " "
        sSQL &= ", " & PessoalCargo.AnoLectivoColumn.QualifiedName & ", " & PessoalCargo.DataInicioColumn.QualifiedName & ", " & PessoalCargo.DataTermoColumn.QualifiedName & " "
        sSQL &= "ORDER BY " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome & " "

        ' This query has no parameters, so the library's empty-parameter value is passed.
        DT = MilaLia.Core.SQL.Q(
                ConnString.SubsonicProviderHelpers.Pessoal,
                sSQL,
                MilaLia.Core.SQL.EmptyParam
            )

        For Each row As DataRow In DT.Rows
            Dim ID_Person As Integer = 0
            Dim ID_Numproc As Integer = 0
            Dim Nome As String = ""
            Dim Docente As Boolean = False

            If (Not row("Pk_Pessoal") Is DBNull.Value) Then ID_Person = CInt(row("Pk_Pessoal"))
            ' Skips anyone already reported by the requested-year query. The key is read before
            ' the other columns so the skip happens early. A person reported only here may still
            ' appear once per offending cargo row.
            If (AL_FuncValidados.Contains(ID_Person)) Then Continue For

            If (Not row("Numproc") Is DBNull.Value) Then ID_Numproc = CInt(row("Numproc"))
            If (Not row("Nome") Is DBNull.Value) Then Nome = CStr(row("Nome"))
            If (Not row("Docente") Is DBNull.Value) Then
                Dim sDocente As String = Trim(CStr(row("Docente")))
                If (sDocente = "S") Then
                    Docente = True
                End If
            End If

            Dim sDateIni As String = ""
            Dim sDateEnd As String = ""
            If (Not row("DataInicio") Is DBNull.Value) Then sDateIni = MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(MilaLia.Core.Extensions.Data.DataRows.Try(Of DateTime)(row, "DataInicio", New DateTime(1900, 1, 1)))
            If (Not row("DataTermo") Is DBNull.Value) Then sDateEnd = MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(MilaLia.Core.Extensions.Data.DataRows.Try(Of DateTime)(row, "DataTermo", New DateTime(1900, 1, 1)))


            AL.Add(New DTOValidadorPessoalDadosFunc(ID_Person,
                                                    ID_Numproc,
                                                    Nome,
                                                    Docente,
                                                    MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, "AnoLectivo", "") & " » " & sDateIni & " ; " & sDateEnd))
        Next


        ' An empty list means neither query found an out-of-range cargo.
        Return AL
    End Function



    ''' <summary>
    ''' Validar Cargos Iguais como Duplicados com mais de uma entrada/Altura mas com data diferente.
    ''' </summary>
    Private Function Check_CargosMISIDuplicados(ByVal IDEscola As Integer, ByVal AnoLetTexto As String) As List(Of DTOValidadorPessoalDadosFunc)
        ' Reports people who hold the same cargo code more than once within the requested school
        ' year. The year label is built the same way as in the date check, so "2023/24" also
        ' matches "2023/24" here.
        Dim AL As New List(Of DTOValidadorPessoalDadosFunc)
        Dim U As New UtilService

        Dim AL_FuncValidados As New List(Of Integer)

        Dim AnoLetNum As Integer = CInt(Mid(AnoLetTexto, 1, 4))
        Dim AnoLetNome As String = (AnoLetNum & "/" & Mid((AnoLetNum + 1) & "", 3, 2))

        Dim sSQL As String = ""
        sSQL &= "SELECT " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "
        sSQL &= ", " & Me_CargoSituacao_Pd.CodCargoColumn.QualifiedName & ", " & Me_CargoSituacao_Pd.Cargo_SituacaoColumn.QualifiedName & " "
        sSQL &= "FROM " & Tables.PessoalCargo & " INNER JOIN "
        sSQL &= Tables.Pessoal & " ON " & Tables.PessoalCargo & "." & PessoalCargo.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
        sSQL &= "INNER JOIN " & Tables.Me_CargoSituacao_Pd & " ON " & Me_CargoSituacao_Pd.Pk_CargoSituacaoPDColumn.QualifiedName & " = " & PessoalCargo.Fk_CargoColumn.QualifiedName & " "
        ' Filtering on the year happens before grouping, so the count only covers that year's
        ' cargo rows.
        sSQL &= "WHERE (" & PessoalCargo.Columns.AnoLectivo & " = @AnoLetCargo)  "
        ' Grouping by person and cargo code/description makes each group one person holding one
        ' cargo.
        sSQL &= "GROUP BY " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", "
        sSQL &= Me_CargoSituacao_Pd.CodCargoColumn.QualifiedName & ", " & Me_CargoSituacao_Pd.Cargo_SituacaoColumn.QualifiedName & " "
        ' The HAVING clause keeps groups with a positive cargo code that occur more than once. For
        ' example, two rows with code 12 for the same person in "2023/24" give one result row.
        ' Rows with code 0 or a negative code are never reported.
        sSQL &= "HAVING (" & Me_CargoSituacao_Pd.CodCargoColumn.QualifiedName & " > 0) AND (COUNT(" & Me_CargoSituacao_Pd.CodCargoColumn.QualifiedName & ") > 1)  "
        sSQL &= "ORDER BY " & GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " "

        Dim DT As DataTable = MilaLia.Core.SQL.Q(
                           ConnString.SubsonicProviderHelpers.Pessoal,
                           sSQL,
                           MilaLia.Core.SQL.Parameter(Of String)("AnoLetCargo", AnoLetNome)
            )

        For Each row As DataRow In DT.Rows
            Dim ID_Person As Integer = 0
            Dim ID_Numproc As Integer = 0
            Dim Nome As String = ""
            Dim Docente As Boolean = False

            If (Not row("Pk_Pessoal") Is DBNull.Value) Then ID_Person = CInt(row("Pk_Pessoal"))
            If (Not row("Numproc") Is DBNull.Value) Then ID_Numproc = CInt(row("Numproc"))
            If (Not row("Nome") Is DBNull.Value) Then Nome = CStr(row("Nome"))
            If (Not row("Docente") Is DBNull.Value) Then
                Dim sDocente As String = Trim(CStr(row("Docente")))
                If (sDocente = "S") Then
                    Docente = True
                End If
            End If

            ' Collected but not read afterwards in this method.
            AL_FuncValidados.Add(ID_Person)

            ' Falls back to "0" when the code cannot be read. The code is shown to the user as
            ' "Código Cargo: <code>".
            Dim CodCargo As String = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, "CodCargo", "0")

            AL.Add(New DTOValidadorPessoalDadosFunc(ID_Person,
                                                    ID_Numproc,
                                                    Nome,
                                                    Docente,
                                                    "Código Cargo: " & CodCargo))
        Next

        Return AL
    End Function


    ''' <summary>
    ''' Validador a aplicar entre Outubro-Dezembro/Janeiro (Potencial Filho Maior)
    ''' </summary>
    Public Function Check_Filhos24AnosFinalAno(ByVal IDEscola As Integer, ByVal AnoLetTexto As String, ByVal AnoVenc As Integer, ByVal MesVenc As Integer) As List(Of DTOValidadorPessoalDadosFunc)
        ' Lists people with a dependant whose birth year is 24 years before the year in which the
        ' requested school year ends. Only dependants with AbonoFamilia set, not marked
        ' Deficiente, and belonging to an active person are counted. A non-zero AnoVenc also
        ' restricts the list to people with a Vencimentos row for that year and month.
        Dim AL As New List(Of DTOValidadorPessoalDadosFunc)
        Dim U As New UtilService

        Dim AnoLetNum As Integer = CInt(Mid(AnoLetTexto, 1, 4))
        ' End of the school year. For "2023/24" this is 31-08-2024, and it is the reference date
        ' for the age test.
        Dim DataFimAno As DateTime = New DateTime(AnoLetNum + 1, 8, 31).Date

        Dim sSQL As String = ""
        sSQL &= "SELECT " & PessoalDescendente.Columns.NomeDescendente & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente & " "
        sSQL &= "FROM " & Tables.PessoalDescendente & " INNER JOIN "
        sSQL &= Tables.Pessoal & " ON " & Tables.PessoalDescendente & "." & PessoalDescendente.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
        ' The Vencimentos join and its filter are added only when AnoVenc is non-zero. MesVenc is
        ' ignored otherwise.
        If (AnoVenc <> 0) Then sSQL &= "INNER JOIN Vencimentos ON PK_Pessoal = Vencimentos.FK_Pessoal "
        ' DATEDIFF(YEAR, ...) counts calendar-year boundaries, not completed years. With an end
        ' date of 31-08-2024, any birth date in 2000 gives 24, whether the dependant is 23 or 24
        ' on that day.
        sSQL &= "WHERE (DATEDIFF(YEAR," & PessoalDescendente.Columns.DataNascimento & ", @DataFim)= 24) AND (" & PessoalDescendente.Columns.AbonoFamilia & " <> 0) AND (" & PessoalDescendente.Columns.Deficiente & " = 0) AND (" & GalmelioDal.DALPESSOAL.Pessoal.Columns.Activo & " <> 0)  "
        If (AnoVenc <> 0) Then sSQL &= "AND (Vencimentos.Ano = @Ano) AND (Vencimentos.Mes = @Mes) "
        ' Grouping by dependant name and person columns collapses duplicate rows from the
        ' Vencimentos join. A person with two qualifying dependants still yields two rows.
        sSQL &= "GROUP BY " & PessoalDescendente.Columns.NomeDescendente & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente & " "
        sSQL &= "ORDER BY " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome & " "

        Dim DT As New DataTable

        ' Two call forms are needed because the SQL text has one parameter, or three when the
        ' Vencimentos filter is present. The parameter list must match the text that was built.
        If (AnoVenc <> 0) Then
            DT = MilaLia.Core.SQL.Q(
                ConnString.SubsonicProviderHelpers.Pessoal,
                sSQL,
                MilaLia.Core.SQL.Parameter(Of DateTime)("DataFim", DataFimAno.Date),
                New SqlClient.SqlParameter() {MilaLia.Core.SQL.Parameter(Of Integer)("Ano", AnoVenc),
                                              MilaLia.Core.SQL.Parameter(Of Integer)("Mes", MesVenc)})
        Else
            DT = MilaLia.Core.SQL.Q(
                ConnString.SubsonicProviderHelpers.Pessoal,
                sSQL,
                MilaLia.Core.SQL.Parameter(Of DateTime)("DataFim", DataFimAno.Date))
        End If

        For Each row As DataRow In DT.Rows
            Dim ID_Person As Integer = 0
            Dim ID_Numproc As Integer = 0
            Dim Nome As String = ""
            Dim Docente As Boolean = False
            Dim NomeFilho As String = ""

            If (Not row("Pk_Pessoal") Is DBNull.Value) Then ID_Person = CInt(row("Pk_Pessoal"))
            If (Not row("Numproc") Is DBNull.Value) Then ID_Numproc = CInt(row("Numproc"))
            If (Not row("Nome") Is DBNull.Value) Then Nome = CStr(row("Nome"))
            If (Not row("Docente") Is DBNull.Value) Then
                Dim sDocente As String = Trim(CStr(row("Docente")))
                If (sDocente = "S") Then
                    Docente = True
                End If
            End If
            ' The dependant's name becomes the detail text, or "" when it is null.
            If (Not row("NomeDescendente") Is DBNull.Value) Then NomeFilho = CStr(row("NomeDescendente"))

            AL.Add(New DTOValidadorPessoalDadosFunc(ID_Person,
                                                    ID_Numproc,
                                                    Nome,
                                                    Docente,
                                                    NomeFilho))
        Next

        Return AL
    End Function

#End Region

#Region "Validadores Pessoal Docentes endpoint/_validadores_pessoais"

    ''' <summary>
    ''' Lists active, non-deleted teachers who have an escalão record outside the set of escalões
    ''' whose group has IDCategoria -10.
    ''' </summary>
    Private Function Check_TabelaEscaloesInvalida() As List(Of DTOValidadorPessoalDadosFunc)
        Dim AL As New List(Of DTOValidadorPessoalDadosFunc)
        Dim U As New UtilService

        'Escaloes Validos (String)
        Dim EscaloesValidos As String = "(-1"
        Dim sSQL As String = ""
        sSQL &= "SELECT Escaloes.PK_Escaloes "
        sSQL &= "FROM GrupoEscalao INNER JOIN Escaloes ON GrupoEscalao.PK_GrupoEscalao = Escaloes.IDGrupoEscalao "
        sSQL &= "WHERE (GrupoEscalao.IDCategoria = - 10)"

        Dim DT As DataTable = MilaLia.Core.SQL.Q(
                           ConnString.SubsonicProviderHelpers.Pessoal,
                           sSQL,
                           MilaLia.Core.SQL.EmptyParam
                           )

        ' Each key is appended as text straight into the SQL list, so this value is built by
        ' concatenation, not passed as a parameter.
        For Each row As DataRow In DT.Rows
            EscaloesValidos &= ", " & CStr(row("PK_Escaloes"))
        Next

        EscaloesValidos &= ")"

        'Pessoal c/ Escaloes diferentes que a tabela GrupoEscalao
        sSQL = ""
        sSQL &= "SELECT " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente & " "
        sSQL &= "FROM " & Tables.PessoalEscalo & " INNER JOIN "
        sSQL &= Tables.Pessoal & " ON " & Tables.PessoalEscalo & "." & PessoalEscalo.Columns.IDFuncionario & " = " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
        ' Only teachers stored as 'S' are checked. Under SQL NOT IN semantics, a null IDEscalao
        ' does not match and that row is not reported.
        sSQL &= "WHERE (" & PessoalEscalo.Columns.IDEscalao & " NOT IN " & EscaloesValidos & ") AND (" & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente & " = 'S') AND (" & GalmelioDal.DALPESSOAL.Pessoal.Columns.Activo & " <> 0) AND (" & GalmelioDal.DALPESSOAL.Pessoal.Columns.Deleted & " = 0) "
        ' Grouping by person columns gives one row per teacher, even when several of that
        ' teacher's escalão rows are outside the valid list.
        sSQL &= "GROUP BY " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente & " "
        sSQL &= "ORDER BY " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome & " "

        DT = MilaLia.Core.SQL.Q(
                            ConnString.SubsonicProviderHelpers.Pessoal,
                            sSQL,
                            MilaLia.Core.SQL.EmptyParam
                           )

        For Each row As DataRow In DT.Rows
            Dim ID_Person As Integer = 0
            Dim ID_Numproc As Integer = 0
            Dim Nome As String = ""
            Dim Docente As Boolean = False

            If (Not row("Pk_Pessoal") Is DBNull.Value) Then ID_Person = CInt(row("Pk_Pessoal"))
            If (Not row("Numproc") Is DBNull.Value) Then ID_Numproc = CInt(row("Numproc"))
            If (Not row("Nome") Is DBNull.Value) Then Nome = CStr(row("Nome"))
            If (Not row("Docente") Is DBNull.Value) Then
                Dim sDocente As String = Trim(CStr(row("Docente")))
                If (sDocente = "S") Then
                    Docente = True
                End If
            End If

            ' This check has no detail to show, so the text is empty.
            AL.Add(New DTOValidadorPessoalDadosFunc(ID_Person,
                                                    ID_Numproc,
                                                    Nome,
                                                    Docente,
                                                    ""))
        Next


        ' An empty list means every matching teacher's escalão records are in the valid set.
        Return AL
    End Function
#End Region

#End Region

End Class
End Namespace
