Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico
    Partial Public Class MatriculaService

        ''' <summary>
        ''' For every enrolment of the class: the highest share, in whole percent (rounded down), that its unjustified
        ''' absences in a subject reach of that subject offer's MaximoFaltas, over all the class's subjects or only
        ''' pkMatrizCurricular when above 0. 50 is half the maximum, 100 or more the maximum reached; an enrolment
        ''' without absences, or a subject with no maximum set, gives 0.
        ''' </summary>
        Public Function Get_PercentagemFaltas(pkTurma As Integer, pkMatrizCurricular As Integer) As Dictionary(Of Integer, Integer)
            Dim res As New Dictionary(Of Integer, Integer)
            Dim dtMatriculas = DB.Select(Matricula.Columns.Pk_Matricula).From(Matricula.Schema).Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteDataSet().Tables(0)
            For Each r As DataRow In dtMatriculas.Rows
                res(r.Try(Matricula.Columns.Pk_Matricula, 0)) = 0
            Next

            Dim sqlText As String = "SELECT " & LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " Fk_Matricula, " &
                OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " Pk_OfertaCurricular, " &
                OfertaCurricular.MaximoFaltasColumn.QualifiedName & " MaximoFaltas, COUNT(*) NumFaltas" &
                " FROM " & DALENSINOBASICO.Tables.MatriculaFaltum &
                " JOIN " & DALENSINOBASICO.Tables.LinhaMatricula & " ON " & MatriculaFaltum.Fk_LinhaMatriculaColumn.QualifiedName & " = " & LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName &
                " JOIN " & DALENSINOBASICO.Tables.OfertaTurno & " ON " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName &
                " JOIN " & DALENSINOBASICO.Tables.OfertaCurricular & " ON " & OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName &
                " JOIN " & DALENSINOBASICO.Tables.Matricula & " ON " & LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " = " & Matricula.Pk_MatriculaColumn.QualifiedName &
                " WHERE " & Matricula.Fk_TurmaColumn.QualifiedName & " = @pkTurma AND " & MatriculaFaltum.Fk_TipoFaltaColumn.QualifiedName & " = @tipoFalta" &
                If(pkMatrizCurricular > 0, " AND " & OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = @pkMatrizCurricular", "") &
                " GROUP BY " & LinhaMatricula.Fk_MatriculaColumn.QualifiedName & ", " & OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & ", " & OfertaCurricular.MaximoFaltasColumn.QualifiedName
            Dim dt = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlText,
                                        MilaLia.Core.SQL.Parameter("pkTurma", pkTurma),
                                        MilaLia.Core.SQL.Parameter("tipoFalta", CInt(TipoFaltaEnum.FI)),
                                        MilaLia.Core.SQL.Parameter("pkMatrizCurricular", pkMatrizCurricular))
            For Each r As DataRow In dt.Rows
                Dim pkMatricula As Integer = r.Try("Fk_Matricula", 0)
                Dim percentagem = PercentagemDoMaximoFaltas(r.Try("NumFaltas", 0), r.Try("MaximoFaltas", ""))
                If percentagem > res.Try(pkMatricula, 0) Then res(pkMatricula) = percentagem
            Next
            Return res
        End Function

        ''' <summary>
        ''' Get_PercentagemFaltas over several classes, in one dictionary keyed by enrolment.
        ''' </summary>
        Public Function Get_PercentagemFaltas(pksTurma As List(Of Integer)) As Dictionary(Of Integer, Integer)
            Dim res As New Dictionary(Of Integer, Integer)
            For Each pkTurma In pksTurma.Distinct()
                For Each kv In Get_PercentagemFaltas(pkTurma, 0)
                    res(kv.Key) = kv.Value
                Next
            Next
            Return res
        End Function

        ''' <summary>
        ''' numFaltas as a whole percentage (rounded down) of the maximum, which the offer keeps as text; no maximum
        ''' (empty, not a number, 0 or less) gives 0.
        ''' </summary>
        Public Shared Function PercentagemDoMaximoFaltas(numFaltas As Integer, maximoFaltas As String) As Integer
            Dim maximo As Double
            If Not Double.TryParse(If(maximoFaltas, "").Trim(), Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, maximo) OrElse maximo <= 0 Then Return 0
            Return CInt(Math.Floor(numFaltas * 100 / maximo))
        End Function

    End Class
End Namespace
