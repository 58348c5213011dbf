Option Strict On

Imports InovarDal
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL
Imports System.Data.SqlClient

Namespace GLOBAL_.MISI
''' <summary>
''' SQL filters and grade ranges for each assessment type.
''' </summary>
Public Class Avaliacao
    ''' <summary>
    ''' Obtém o SQL para a filtragem de média com base no tipo de avaliação, considerando o código qualitativo (bom, satisfatório...)
    ''' </summary>
    ''' <param name="column">Nome da coluna</param>
    ''' <param name="avaliation">Tipo de avaliação</param>
    ''' <returns>SQL</returns>
    Public Shared Function GetScoresToSQL(column As String, avaliation As TipoAvaliacao) As String
        ' -1 marks qualitative grades and -2 any other type, and both return early. The column
        ' name goes into the SQL text exactly as given.
        Dim values = GetScoresRange(avaliation)
        If values.Item1 = -1 Then
            Return " ISNUMERIC({0}) = 0 ".FormatWith(column)
        ElseIf values.Item1 = -2 Then
            Return " {0} IS NULL ".FormatWith(column)
        End If
        ' The value is compared as a number, read with a decimal comma or point; a value that
        ' does not read as a number (e.g. "-") gives NULL and falls outside the range.
        Return " (ISNUMERIC({0}) = 1 AND CASE WHEN ISNUMERIC(REPLACE({0}, ',', '.') + 'e0') = 1 THEN CAST(REPLACE({0}, ',', '.') AS FLOAT) END BETWEEN {1} AND {2}) ".FormatWith(column, values.Item1, values.Item2)
    End Function

    ''' <summary>
    ''' Gets the possible score range for the specified score type
    ''' </summary>
    ''' <param name="avaliation">The score type</param>
    ''' <returns>The range of values</returns>
    Public Shared Function GetScoresRange(avaliation As TipoAvaliacao) As Tuple(Of Integer, Integer)
        ' Bounds are inclusive. Qualitative returns (-1, -1) and any unlisted type returns (-2,
        ' -2). GetScoresToSQL relies on these values.
        If avaliation = TipoAvaliacao.Niveis Then
            Return Tuple.Create(0, 5)
        ElseIf avaliation = TipoAvaliacao.Valores Then
            Return Tuple.Create(0, 20)
        ElseIf avaliation = TipoAvaliacao.Percentagem Then
            Return Tuple.Create(0, 100)
        ElseIf avaliation = TipoAvaliacao.Pontos Then
            Return Tuple.Create(0, 200)
        ElseIf avaliation = TipoAvaliacao.Qualitativa Then
            Return Tuple.Create(-1, -1)
        Else
            Return Tuple.Create(-2, -2)
        End If
    End Function

    ''' <summary>
    ''' Obtém as notas qualitativas para determinado ano lectivo, se existirem
    ''' </summary>
    ''' <param name="schoolYear">Ano lectivo</param>
    ''' <returns>O conjunto de notas</returns>
    Public Shared Function GetQualitativeScoresOn(schoolYear As Integer) As IEnumerable(Of String)
        ' The WHERE is appended after BuildSqlStatement, so the built query must not have a WHERE
        ' of its own. ISNULL turns a null grade into '0', so a null alone does not select a row.
        Using dt = Q(ConnString.SubsonicProviderHelpers.Basico, _
                     DALENSINOBASICO.DB _
                        .Select("DISTINCT " & DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1P & " Nota1P", DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2P & " Nota2P", DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3P & " Nota3P") _
                        .From(DALENSINOBASICO.LinhaMatriculaNota.Schema) _
                        .InnerJoin(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, DALENSINOBASICO.LinhaMatriculaNota.Fk_LinhaMatriculaColumn) _
                        .InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn) _
                        .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                        .BuildSqlStatement() & " WHERE (ISNUMERIC(ISNULL(" & DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1P & ", '0')) = 0 " & _
                            "OR ISNUMERIC(ISNULL(" & DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2P & ", '0')) = 0 " & _
                            "OR ISNUMERIC(ISNULL(" & DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3P & ", '0')) = 0" & _
                        ") AND " & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @schoolYear", _
                         Parameter(Of Integer)("schoolYear", schoolYear))

            Dim l = New List(Of String)

            For Each row As DataRow In dt.Rows
                ' A row is returned when any one of its three grades is non-numeric, so each grade
                ' is tested again here. A null defaults to "0" and is skipped.
                Dim nota1P = row.Try(Of String)("Nota1P", "0")
                Dim nota2P = row.Try(Of String)("Nota2P", "0")
                Dim nota3P = row.Try(Of String)("Nota3P", "0")

                If Not IsNumeric(nota1P) Then
                    l.Add(nota1P)
                End If
                If Not IsNumeric(nota2P) Then
                    l.Add(nota2P)
                End If
                If Not IsNumeric(nota3P) Then

                    l.Add(nota3P)
                End If
            Next

            ' DISTINCT in SQL works on whole rows, so the same grade can still appear from several
            ' rows. Distinct reads only the list, so disposing the table does not affect it.
            Return l.Distinct()
        End Using

    End Function

End Class
End Namespace
