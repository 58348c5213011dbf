' Builds a zip of CSV exports for the school. ExportCSV asks Queries for eight SQL texts, each
' keyed by a file name, and runs each one against the Comum database. It turns each result table
' into CSV text and compresses the map of names to texts into one byte array. When the school's
' NIF is in a fixed list, TrataBrivoza takes over the run step and rewrites identifier columns
' with the school code before conversion. Each helper in the Others region reads one value from
' the Comum database, for the queries or for that check.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.[Shared]

Namespace ExportacaoMicrosoft
Public Class Exportador

    Public Shared Function ExportCSV(UsarEmailInstitucional As Boolean, prefixosUsers As Boolean) As Byte()
        Dim bdUsers = SQL.GetBdName(BdItem.Utilizadores)
        Dim bdRegular = SQL.GetBdName(BdItem.Regular)
        Dim bdProfissional = SQL.GetBdName(BdItem.Profissional)
        ' The value is a pk_EscolaAgrupamento, the same key school.csv uses as SIS ID, and it
        ' becomes the School SIS ID of every teacher row.
        Dim idEscolaSede = GetIdEscolaSedeEscolasAgrupamento()

        ' Teacher and Student each run twice. The plain files use the last word of the name as
        ' Last Name. The _NomeCompleto files use everything after the first word and leave Middle
        ' Name empty.
        Dim toDo = New Dictionary(Of String, String) From {
            {"school.csv", Queries.[School]()},
            {"teacher.csv", Queries.[Teacher](bdUsers, idEscolaSede, UsarEmailInstitucional, False, prefixosUsers)},
            {"section.csv", Queries.[Section](bdRegular, bdProfissional)},
            {"student.csv", Queries.[Student](bdRegular, bdProfissional, UsarEmailInstitucional, False, prefixosUsers)},
            {"studentEnrollment.csv", Queries.[StudentEnrollment](bdRegular, bdProfissional, prefixosUsers)},
            {"teacherRoster.csv", Queries.[TeacherRoster](bdRegular, bdProfissional, prefixosUsers)},
            {"teacher_NomeCompleto.csv", Queries.[Teacher](bdUsers, idEscolaSede, UsarEmailInstitucional, True, prefixosUsers)},
            {"student_NomeCompleto.csv", Queries.[Student](bdRegular, bdProfissional, UsarEmailInstitucional, True, prefixosUsers)}
        }

        Dim result = New Dictionary(Of String, String)
        If (IsBrivoza) Then
            result = TrataBrivoza(toDo)
        Else
            For Each q As KeyValuePair(Of String, String) In toDo
                Dim dt = SQL.Q(BdItem.Comum, q.Value, SQL.EmptyParam)
                result.Add(q.Key, dt.ToCsv(True))
            Next
        End If

        Return Zip.CompressStrings(result)
    End Function

    Private Shared Function IsBrivoza() As Boolean
        Dim BrivozaNifs = {
            "600074676", "600074617", "600074960", "600083217",
            "600083381", "600085031", "600082768", "600074366",
            "600074951", "600085325", "600074692"
        }

        Dim nifEscola = GetNifEscola()

        Return BrivozaNifs.Contains(nifEscola)
    End Function

    Private Shared Function TrataBrivoza(toDo As Dictionary(Of String, String)) As Dictionary(Of String, String)
        Dim codEscola = GetCodEscola()
        Dim SISID_Columns = {
            "SIS ID", "School SIS ID", "Course SIS ID", "Section SIS ID",
            "Student Number", "Username"
        }

        Dim result As New Dictionary(Of String, String)
        For Each q As KeyValuePair(Of String, String) In toDo
            Dim dt = SQL.Q(BdItem.Comum, q.Value, SQL.EmptyParam)
            For Each columnUniformizar As String In SISID_Columns
                If dt.Columns.Contains(columnUniformizar) Then
                    ' Every file's identifier columns get the same prefix, so references across
                    ' files, such as Section SIS ID in the enrollment and roster files, still
                    ' match.
                    UpdateCells(dt, columnUniformizar, codEscola)
                End If
            Next
            result.Add(q.Key, dt.ToCsv(True))
        Next

        Return result
    End Function

    Private Shared Sub UpdateCells(dt As DataTable, colName As String, value As String)
        Dim c As DataColumn = dt.Columns(colName)
        ' Lets the loop write into the column even when the query result left it read-only.
        c.ReadOnly = False
        For Each Row As DataRow In dt.Rows
            Dim valCell = Row.Try(colName, "")
            ' Blank cells stay blank instead of becoming just the code and a dot. For example,
            ' code 123 and SIS ID a_45 give 123.a_45.
            If String.IsNullOrWhiteSpace(valCell) Then Continue For

            Row(colName) = value & "." & valCell
        Next
    End Sub

#Region "Others"

    Friend Shared Function GetIdEscolaSedeEscolasAgrupamento() As Integer
        ' Takes the active row with the highest fk_escolasede. FirstCell is given 0 as the
        ' fallback.
        Return SQL.Q(BdItem.Comum, "select top 1 pk_EscolaAgrupamento from D_EscolasAgrupamento where Activa = 1 order by fk_escolasede desc", SQL.EmptyParam).FirstCell(Of Integer)(0)
    End Function

    Friend Shared Function GetCodEscola() As String
        Return SQL.Q(BdItem.Comum, "select top 1 CodigoEscola from D_Escola", SQL.EmptyParam).FirstCell("")
    End Function

    Friend Shared Function GetNifEscola() As String
        Return SQL.Q(BdItem.Comum, "select top 1 NIF from D_Escola", SQL.EmptyParam).FirstCell("")
    End Function

#End Region

End Class


End Namespace
