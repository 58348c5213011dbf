' Copies the vocational module recorded on teachers' lesson summaries onto the matching student
' absence records. Run selects the summaries in a date range whose class belongs to one of the
' years returned for the vocational level and that have a module set. For each summary it runs one
' UPDATE. That UPDATE sets the module on the absences whose enrolment line is on the same turno
' offer and whose date and start and end times equal the summary's. It also stamps who changed
' them and when. Summaries are processed one at a time, so when several match the same absences,
' the last one processed sets the value.
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.DALENSINOBASICO
Imports System.Data.SqlClient

Namespace EnsinoBasico.Utilitarios
    Public Class CopiarModulosSumariosParaFaltas

        Public Sub Run(dataInicio As Date, dataTermo As Date, user As String, ip As String)
            Dim util As New UtilService
            ' These year keys become the IN list that restricts summaries to classes in vocational
            ' years.
            Dim listaPksVocacionalAno11 As List(Of Integer) = util.GetPKsAnosNiveisEscolares(NivelEnsino.Vocacional)
            ' Using disposes the result table when the loop ends; both bounds are passed as dates
            ' without time, and BETWEEN includes both ends.
            Using dtOfertasTurnoComModuloNosSumario As DataTable = SQL.Q(BdItem.InovarDb,
                                                              DB.Select() _
                                                                .From(ProfessorSumario.Schema) _
                                                                .InnerJoin(Turma.Pk_TurmaColumn, ProfessorSumario.Fk_TurmaColumn).BuildSqlStatement &
                                                              " WHERE " & ProfessorSumario.Columns.DataSumario & " BETWEEN @dataInicio AND @dataTermo" &
                                                              " AND " & Turma.Columns.Fk_Ano & " IN " & TalroZo.GLOBAL_.UtilService.BuildIN(listaPksVocacionalAno11, "") &
                                                              " AND " & ProfessorSumario.Columns.Fk_MatrizModuloVocacional & " IS NOT NULL",
                                                              SQL.Parameter("dataInicio", dataInicio.Date),
                                                              SQL.Parameter("dataTermo", dataTermo.Date))
                For Each r As DataRow In dtOfertasTurnoComModuloNosSumario.Rows
                    ' Null turno offer or date fall back to 0 and 1900-01-01, values that then
                    ' simply match no absence in the update.
                    Dim fkOfertaTurno As Integer = CType(r.Try(ProfessorSumario.Columns.Fk_OfertaTurno, 0), Integer)
                    Dim dataSumario As Date = CType(r.Try(Of Date)(ProfessorSumario.Columns.DataSumario, #1/1/1900#), Date)
                    Dim horaInicioSumario As String = CType(r.Try(ProfessorSumario.Columns.HoraInicio), String)
                    Dim horaTermoSumario As String = CType(r.Try(ProfessorSumario.Columns.HoraTermo), String)
                    ' Summaries with no module are left out by the query above.
                    Dim fkModuloVocacional As Integer = CType(r.Try(ProfessorSumario.Columns.Fk_MatrizModuloVocacional, 0), Integer)
                    ' The module key is concatenated as an integer while user-derived and row
                    ' values go through parameters; the join through LinhaMatricula is what links
                    ' each absence to the summary's turno offer.
                    SQL.X(BdItem.InovarDb, "UPDATE " & Tables.MatriculaFaltum & " SET " & MatriculaFaltum.Fk_MatrizModuloVocacionalColumn.QualifiedName & " = " & fkModuloVocacional &
                                           ", " & MatriculaFaltum.ModifiedByColumn.QualifiedName & " = @modifiedBy" &
                                           ", " & MatriculaFaltum.ModifiedOnColumn.QualifiedName & " = GETDATE()" &
                                           " FROM " & Tables.MatriculaFaltum &
                                           " JOIN " & Tables.LinhaMatricula & " ON " & MatriculaFaltum.Fk_LinhaMatriculaColumn.QualifiedName & " = " & LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName &
                                           " WHERE " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = @idOfertaTurno" &
                                             " AND " & MatriculaFaltum.DataFaltaColumn.QualifiedName & " = @data" &
                                             " AND " & MatriculaFaltum.HoraInicioColumn.QualifiedName & " = @horaInicio" &
                                             " AND " & MatriculaFaltum.HoraTermoColumn.QualifiedName & " = @horaTermo",
                               SQL.Parameter("modifiedBy", UtilService.BuildBySubSonic(user, ip, 50)),
                               SQL.Parameter("idOfertaTurno", fkOfertaTurno),
                               SQL.Parameter("data", dataSumario.Date),
                               SQL.Parameter("horaInicio", horaInicioSumario),
                               SQL.Parameter("horaTermo", horaTermoSumario))
                Next
            End Using
        End Sub
    End Class
End Namespace
