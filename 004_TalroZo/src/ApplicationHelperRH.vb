' Logs once per school per day the version reported by an online update service, and reads those
' logs back. GetVersaoOnline creates the D_LogVersao table through CriaTabela if it is missing,
' skips the call when today already has a row, and otherwise saves the version string or the error
' text. The two readers query that table. GetVersaoOnlineSeSuperior returns a logged version only
' when it is newer than the running one. Versions are stored in the BuildVersion form "major.mmm
' rN" and parsed back by splitting on "." and " ". Reader failures are logged through
' TabelasGeraisService, and the reader then returns Nothing.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports System.Data
Imports InovarDal
Imports InovarDal.DALVENC
Imports SubSonic
Imports System.Web

Public Class ApplicationHelperRH
#Region "VERSAO"
    ''' <summary>
    ''' Returns False without touching the database when the table exists. Otherwise it builds a
    ''' CREATE TABLE with an identity primary key. The key is named identityName, or, if that is
    ''' blank, "PK_" plus the table name with its prefix removed. The prefix runs up to the first
    ''' underscore, so "D_LogVersao" gives "PK_LogVersao". Schema entries are added in dictionary
    ''' order as "name type".
    ''' </summary>
    Private Shared Function CriaTabela(ByVal tabela As String, ByVal schema As Dictionary(Of String, String), Optional ByVal identityName As String = "") As Boolean
        If VerificaExisteTabela(tabela, SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP) Then Return False
        Dim ID As String = identityName
        If ID = "" Then
            Dim PREFIX As String = Split(tabela, "_")(0) + "_"
            ID = "PK_" + Replace(tabela, PREFIX, "")
        End If
        Dim strSQL As String = "CREATE TABLE [dbo].[" + tabela + "] (" + ID + " INT IDENTITY PRIMARY KEY"

        For Each k In schema
            strSQL = strSQL + ", " + k.Key + " " + k.Value
        Next
        ' Every table created here also gets the same six nullable audit columns after the schema
        ' columns.
        strSQL += ", CreatedOn DATETIME NULL, CreatedBy VARCHAR(250) NULL, ModifiedOn DATETIME NULL, ModifiedBy VARCHAR(250) NULL, DeletedOn DATETIME NULL, DeletedBy VARCHAR(250) NULL)"

        SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, strSQL, SQL.EmptyParam)
        Return True
    End Function
    ''' <summary>
    ''' Looks only at base tables with an exact name match. Single quotes are doubled so the name
    ''' stays a valid SQL literal.
    ''' </summary>
    Private Shared Function VerificaExisteTabela(table As String, BaseDados As String) As Boolean
        Dim _SQL = "SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE (TABLE_TYPE = 'BASE TABLE') AND (TABLE_NAME = '" & Replace(table, "'", "''") & "')"
        Dim _Table = SQL.Q(BaseDados, _SQL, SQL.EmptyParam)
        Return (_Table.Rows.Count > 0)
    End Function
    ''' <summary>
    ''' Minor is zero-padded to three digits, so (2, 5, 17) gives "2.005 r17". The readers depend on
    ''' this layout when parsing.
    ''' </summary>
    Public Shared Function BuildVersion(ByVal major As Integer, minor As Integer, revision As Integer) As String 'Version In string form
        Return major & "." & DaMinorVersion(minor) & " r" & revision
    End Function
    ''' <summary>
    ''' PadLeft only widens and never truncates, so a minor of 1234 stays "1234".
    ''' </summary>
    Private Shared Function DaMinorVersion(ByVal MinorV As String) As String 'Version In string form
        Return Trim(MinorV).PadLeft(3, "0"c)
    End Function

    Public Shared Sub GetVersaoOnline(ByVal IDEscola As Integer, ByVal Programa As MilaLia.Core.Shared.AppItem)
        Dim _ok As Boolean = False
        Dim strVersao As String = ""
        Dim strLogURl As String = ""
        Dim textoerro As String = ""
        Try
            If Not VerificaExisteTabela("D_LogVersao", SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP) Then
                Dim tabela = New Dictionary(Of String, String)()
                tabela.Clear()
                tabela("FK_Escola") = "INT NULL"
                tabela("Dia") = "Datetime NULL"
                tabela("Versao") = "VARCHAR(50) NULL"
                tabela("LogURL") = "VARCHAR(200) NULL"
                tabela("Erro") = "VARCHAR(2000) NULL"
                CriaTabela("D_LogVersao", tabela, "PK_LogVersao")
            End If
            ' Set only after the table check and creation succeed. If either throws, no log row is
            ' saved, because the table may not exist.
            _ok = True

            Dim _Table As New DataTable
            Dim _SQL As String = ""
            _SQL = "SELECT " & GalmelioDal.DALVENC.D_LogVersao.Pk_LogVersaoColumn.QualifiedName & " "
            _SQL &= "FROM " & GalmelioDal.DALVENC.Tables.D_LogVersao & " "
            _SQL &= "WHERE (" & GalmelioDal.DALVENC.D_LogVersao.Fk_EscolaColumn.QualifiedName & " = " & IDEscola & ") AND (" & GalmelioDal.DALVENC.D_LogVersao.DiaColumn.QualifiedName & " = '" & Date.Now.Date.ToSqlDate & "') "
            _Table = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, _SQL, SQL.EmptyParam)

            ' A row for this school and today already exists, so the service is not called. Exit
            ' Sub inside the Try also skips the save below.
            If _Table.Rows.Count > 0 Then
                Exit Sub
            End If

            Dim update = New BelmeRex.API.Client("", Programa)
            Dim vers = update.GetOnlineVersion()
            strVersao = BuildVersion(vers.Major, vers.Minor, vers.Revision)
            strLogURl = vers.LogURL

        Catch ex As Exception
            ' A failing lookup or service call still produces a row when _ok is set, with Versao
            ' and LogURL empty and Erro holding the exception text.
            textoerro = ex.ToString()
        End Try

        If _ok Then
            Dim dr = New GalmelioDal.DALVENC.D_LogVersao(0)
            dr.Fk_Escola = IDEscola
            dr.Dia = Date.Now.Date
            dr.Versao = strVersao
            dr.LogURL = strLogURl
            dr.Erro = textoerro

            dr.Save()
        End If
    End Sub
    Public Shared Function GetVersaoOnlineDoDia(ByVal IDEscola As Integer, ByVal Dia As Date, ByVal UtilizadorLOG As String) As DTOVersaoUpdaterRH
        Dim RetVal As DTOVersaoUpdaterRH = Nothing
        Try
            Dim _Table As New DataTable
            Dim _SQL As String = ""
            _SQL = "SELECT * FROM " & GalmelioDal.DALVENC.Tables.D_LogVersao & " "
            _SQL &= "WHERE (" & GalmelioDal.DALVENC.D_LogVersao.Fk_EscolaColumn.QualifiedName & " = " & IDEscola & ") AND (" & GalmelioDal.DALVENC.D_LogVersao.DiaColumn.QualifiedName & " = '" & Dia.ToSqlDate & "') "
            _Table = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, _SQL, SQL.EmptyParam)
            If _Table.Rows.Count > 0 Then
                Dim versao As String = DataRows.Try(_Table.Rows(0), "Versao", "")
                ' Dropping the dots and " r" turns "2.005 r17" into 200517. An empty Versao from
                ' an error-only row makes CLng throw, which ends in the Catch with Nothing
                ' returned.
                Dim iversao As Long = CLng(Replace(Replace(versao, ".", ""), " r", ""))

                RetVal = New DTOVersaoUpdaterRH(Dia, versao, iversao, DataRows.Try(_Table.Rows(0), "LogURL", ""), DataRows.Try(_Table.Rows(0), "Erro", ""))
            End If
        Catch ex As Exception
            Dim serviceR As New Pessoal.TabelasGeraisService
            ' Mid keeps only the first 500 characters of the exception text for the log.
            serviceR.SaveRegistoLOG(Date.Now.Year, "ERRO AO LER VERSAO GRAVADA BD", Mid(ex.ToString(), 1, 500), Nothing, UtilizadorLOG)


        End Try
        Return RetVal
    End Function
    Public Shared Function GetVersaoOnlineSeSuperior(ByVal IDEscola As Integer, ByVal versaoAtual As Version, ByVal UtilizadorLOG As String) As DTOVersaoUpdaterRH
        Dim RetVal As DTOVersaoUpdaterRH = Nothing
        Dim strVersao As String = BuildVersion(versaoAtual.Major, versaoAtual.Minor, versaoAtual.Revision)
        ' Only rows dated yesterday or earlier are considered, so a version first logged today is
        ' not offered yet.
        Dim DiaAnterior As Date = Date.Now.Date.AddDays(-1)
        Try
            Dim _Table As New DataTable
            ' Gets the lowest log id for this school where the running version was recorded. The
            ' next query looks only at rows logged after it.
            Dim PK As Integer = GalmelioDal.DALVENC.DB.Select(New Aggregate(D_LogVersao.Columns.Pk_LogVersao, AggregateFunction.Min)) _
                .From(D_LogVersao.Schema) _
                .Where(D_LogVersao.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                .And(D_LogVersao.Columns.Versao).IsEqualTo(strVersao) _
                .ExecuteScalar(Of Integer)()

            _Table = GalmelioDal.DALVENC.DB.Select("TOP(1) * ") _
                .From(D_LogVersao.Schema) _
                .Where(D_LogVersao.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                .And(D_LogVersao.Columns.Pk_LogVersao).IsGreaterThan(PK) _
                .And(D_LogVersao.Columns.Dia).IsLessThanOrEqualTo(DiaAnterior) _
                .And(D_LogVersao.Columns.Versao).IsNotEqualTo(strVersao) _
                .ExecuteDataSet().Tables(0)
            If _Table.Rows.Count > 0 Then

                Dim versao As String = DataRows.Try(_Table.Rows(0), "Versao", "")
                Dim iversao As Long = CLng(Replace(Replace(versao, ".", ""), " r", ""))

                ' For "2.005 r18", res is {"2", "005 r18"} and res2 is {"005", "r18"}. Removing
                ' "r" leaves revision "18".
                Dim res() = versao.Split("."c)
                Dim major = res(0)
                Dim res2() = res(1).Split(" "c)
                Dim minor = res2(0)

                Dim revision = res2(1).Replace("r", "")
                ' Compared by major, then minor, then revision, and must be strictly higher. When
                ' running 2.5 r17, "2.005 r18" is accepted but "2.005 r17" is not.
                If CDbl(major) > versaoAtual.Major OrElse (CDbl(major) = versaoAtual.Major AndAlso (CDbl(minor) > versaoAtual.Minor OrElse (CDbl(minor) = versaoAtual.Minor AndAlso CDbl(revision) > versaoAtual.Revision))) Then ' versao encontrada mais atual
                    ' The row's Dia is used, with the current time as fallback. Nothing is
                    ' returned when the found version is not strictly higher.
                    RetVal = New DTOVersaoUpdaterRH(DataRows.Try(_Table.Rows(0), "Dia", Date.Now), versao, iversao, DataRows.Try(_Table.Rows(0), "LogURL", ""), DataRows.Try(_Table.Rows(0), "Erro", ""))
                End If

            End If

        Catch ex As Exception
            Dim serviceR As New Pessoal.TabelasGeraisService
            serviceR.SaveRegistoLOG(Date.Now.Year, "ERRO AO LER VERSAO GRAVADA BD", Mid(ex.ToString(), 1, 500), Nothing, UtilizadorLOG)
        End Try
        Return RetVal
    End Function

#End Region


End Class
