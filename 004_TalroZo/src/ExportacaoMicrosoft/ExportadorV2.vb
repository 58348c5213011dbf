' Builds a zip of CSV files (organisations, users, roles, classes, optional courses, enrollments
' and student birth dates) from the school databases. ExportCSV resolves database names and school
' codes, asks QueriesV2 for one SQL text per file, runs every text against the same database item
' and turns each result into CSV text keyed by file name. The four export flags, handed to
' QueriesV2, decide which student subsystems appear. When IsBrivoza matches, TrataBrivoza runs the
' same texts but rewrites identifier cells before conversion.
Imports i9.Services.Utils.IO
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data

Namespace ExportacaoMicrosoft
Public Class ExportadorV2


    Public Shared Function ExportCSV(UsarEmailInstitucional As Boolean, ficheiroCourses As Boolean, expRegular As Boolean, expProfissional As Boolean, expEFA As Boolean, expRecorrente As Boolean) As Byte()
        ' These names are placed before .dbo. inside the generated SQL, which lets the single
        ' database that runs the queries read tables from the others.
        Dim bdUsers As String = SQL.GetBdName(CType(12, BdItem))
        Dim bdRegular As String = SQL.GetBdName(CType(2, BdItem))
        Dim bdProfissional As String = SQL.GetBdName(CType(1, BdItem))
        Dim bdRecorrente As String = SQL.GetBdName(CType(14, BdItem))
        Dim bdEFA As String = SQL.GetBdName(CType(5, BdItem))

        ' Always True here, so every prefixo argument below asks for the user prefixes.
        Dim prefixo As Boolean = True
        Dim codEscola As String = GetCodEscola()
        Dim codEscolaSede As Integer = GetCodEscolaSedeEscolasAgrupamento()
        Dim Q As QueriesV2 = New QueriesV2(bdUsers, expRegular, bdRegular, expProfissional, bdProfissional, expEFA, bdEFA, expRecorrente, bdRecorrente)
        Dim toDo As Dictionary(Of String, String) = New Dictionary(Of String, String)
        toDo.Add("orgs.csv", Q.Orgs())
        toDo.Add("users.csv", Q.Users(CStr(codEscolaSede), UsarEmailInstitucional, False, prefixo))
        ' Roles uses the D_Escola code as orgSourcedId for teachers and staff, and the head-school
        ' code for the Recorrente student part.
        toDo.Add("roles.csv", Q.Roles(codEscola, CStr(codEscolaSede), UsarEmailInstitucional, False, prefixo))
        ' With ficheiroCourses each class row also carries courseSourcedId, which points at the
        ' courses.csv added under the same flag on the next line.
        toDo.Add("classes.csv", Q.Classes(CStr(codEscolaSede), ficheiroCourses))
        If ficheiroCourses Then toDo.Add("courses.csv", Q.Courses(CStr(codEscolaSede)))
        toDo.Add("enrollments.csv", Q.Enrollments(prefixo))
        toDo.Add("demographics.csv", Q.DemographicsStudent(UsarEmailInstitucional, False, prefixo))
        ' Same text as users.csv but with fullLastName True, so for teachers and staff familyName
        ' is everything after the first space rather than only the last word.
        toDo.Add("users_NomeCompleto.csv", Q.Users(CStr(codEscolaSede), UsarEmailInstitucional, True, prefixo))

        Dim ficheiros As Dictionary(Of String, String) = New Dictionary(Of String, String)
        ' For the schools listed in IsBrivoza, identifier columns are also prefixed with the
        ' school code.
        Dim isbrivoza As Boolean = ExportadorV2.IsBrivoza()

        If isbrivoza Then
            ficheiros = TrataBrivoza(toDo)
        Else
            For Each ficheiro In toDo
                Dim dt = SQL.Q(CType(9, BdItem), ficheiro.Value, SQL.EmptyParam)
                Dim csv = DataTables.ToCsv(dt, True)
                ficheiros.Add(ficheiro.Key, csv)
            Next
        End If

        Return Zip.CompressStrings(ficheiros)
    End Function

    ''' <summary>
    ''' Compares the D_Escola NIF as an exact string against a fixed list, so any other formatting
    ''' of the stored value gives False.
    ''' </summary>
    Private Shared Function IsBrivoza() As Boolean
        Dim enviaNifs As String() = {"600074676", "600074617", "600074960", "600083217", "600083381", "600085031", "600082768", "600074366", "600074951", "600085325", "600074692"}
        Dim nifescola As String = GetNifEscola()

        Return enviaNifs.Contains(nifescola)
    End Function

    Private Shared Function TrataBrivoza(toDo As Dictionary(Of String, String)) As Dictionary(Of String, String)
        Dim CodEscola = GetCodEscola()
        ' These two names, plus every column whose name ends in sourcedId in any letter case
        ' (sourcedId, userSourcedId, orgSourcedId, classSourcedId and so on), get the school code
        ' in front.
        Dim colunasACedido As String() = {"userNumber", "username"}
        Dim ficheiros As Dictionary(Of String, String) = New Dictionary(Of String, String)

        For Each ficheiro In toDo
            Dim dt = SQL.Q(CType(9, BdItem), ficheiro.Value, SQL.EmptyParam)
            Dim sigla As String = "sourcedId"
            For Each col As DataColumn In dt.Columns
                If colunasACedido.Contains(col.ColumnName) OrElse col.ColumnName.EndsWith(sigla, StringComparison.OrdinalIgnoreCase) Then
                    UpdateCells(dt, col, CodEscola)
                End If
            Next
            Dim csv = DataTables.ToCsv(dt, True)
            ficheiros.Add(ficheiro.Key, csv)
        Next

        Return ficheiros
    End Function

    Private Shared Sub UpdateCells(dt As DataTable, col As DataColumn, value As String)
        ' Cleared first so the assignments below do not fail when the query result marks the
        ' column read-only.
        col.ReadOnly = False
        For Each row As DataRow In dt.Rows
            Dim colValue As String = DataRows.Try(Of String)(row, col.ColumnName, "")
            ' Blank cells are left alone, so an empty parentSourcedId stays empty; otherwise
            ' school code 1234 and value 56 give 1234_56.
            If String.IsNullOrWhiteSpace(colValue) Then Continue For
            row.Item(col.ColumnName) = value & "_" & colValue
        Next
    End Sub

    Private Shared Function GetCodEscola() As String
        Return DataTables.FirstCell(Of String)(SQL.Q(CType(9, BdItem), "select top 1 CodigoEscola from D_Escola", SQL.EmptyParam), "")
    End Function

    Private Shared Function GetNifEscola() As String
        Return DataTables.FirstCell(Of String)(SQL.Q(CType(9, BdItem), "select top 1 NIF from D_Escola", SQL.EmptyParam), "")
    End Function

    Private Shared Function GetCodEscolaSedeEscolasAgrupamento() As Integer
        ' With no active row the default "" is read, and the code is 0.
        Dim valor As String = DataTables.FirstCell(Of String)(SQL.Q(CType(9, BdItem), "select top 1 CodigoEscola from D_EscolasAgrupamento where Activa = 1 order by fk_escolasede desc", SQL.EmptyParam), "")
        Return If(String.IsNullOrWhiteSpace(valor), 0, CInt(valor))
    End Function

    Private Shared Function GetIdEscolaSedeEscolasAgrupamento() As Integer
        ' Same row choice as the query above but reads the primary key, defaulting to 0.
        Return DataTables.FirstCell(Of Integer)(SQL.Q(CType(9, BdItem), "select top 1 pk_EscolaAgrupamento from D_EscolasAgrupamento where Activa = 1 order by fk_escolasede desc", SQL.EmptyParam), 0)
    End Function
End Class
End Namespace
