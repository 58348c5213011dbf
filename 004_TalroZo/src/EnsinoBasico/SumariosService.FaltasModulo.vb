Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class SumariosService

        ''' <summary>
        ''' The module absence of each enrolment on the day, in the lesson from horainicio to horatermo of the module
        ''' pkModulo: {Pk_MatriculaFaltaModulo, Fk_TipoFalta}, or {0, 0} for an enrolment without one. Every enrolment
        ''' of pksMatriculas gets an entry.
        ''' </summary>
        Public Function DaListaFaltasDiaModulo(pksMatriculas As List(Of Integer), dia As Date, pkModulo As Integer, horainicio As String, horatermo As String) As Dictionary(Of Integer, Integer())
            ' Every enrolment starts with {0, 0}, so one with no absence row still gets an entry.
            ' Duplicate keys in pksMatriculas collapse into a single entry.
            Dim res As New Dictionary(Of Integer, Integer())
            For Each pk In pksMatriculas
                res(pk) = {0, 0}
            Next
            ' With no enrolment to look up, the method returns the empty dictionary and runs no
            ' query.
            If res.Count = 0 Then Return res
            ' The day is matched as a half-open range from midnight of dia up to midnight of the
            ' next day, so a DataFalta carrying a time of day still counts for that day. The start
            ' and end times must equal horainicio and horatermo exactly. The aliases given in the
            ' Select are the names read back below.
            Dim dt = DB.Select(MatriculaFaltaModulo.Pk_MatriculaFaltaModuloColumn.QualifiedName & " Pk_MatriculaFaltaModulo",
                               MatriculaFaltaModulo.Fk_TipoFaltaColumn.QualifiedName & " Fk_TipoFalta",
                               LinhaMatriculaModulo.Fk_MatriculaColumn.QualifiedName & " Fk_Matricula") _
                .From(MatriculaFaltaModulo.Schema) _
                .InnerJoin(LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn, MatriculaFaltaModulo.Fk_LinhaMatriculaModuloColumn) _
                .InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn) _
                .InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn) _
                .InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn) _
                .Where(LinhaMatriculaModulo.Fk_MatriculaColumn).In(res.Keys.ToList()) _
                .And(MatrizModular.Fk_ModuloColumn).IsEqualTo(pkModulo) _
                .And(MatriculaFaltaModulo.DataFaltaColumn).IsGreaterThanOrEqualTo(dia.Date) _
                .And(MatriculaFaltaModulo.DataFaltaColumn).IsLessThan(dia.Date.AddDays(1)) _
                .And(MatriculaFaltaModulo.HoraInicioColumn).IsEqualTo(horainicio) _
                .And(MatriculaFaltaModulo.HoraTermoColumn).IsEqualTo(horatermo) _
                .ExecuteDataSet().Tables(0)
            ' Each row overwrites the entry for its enrolment, so when an enrolment has several
            ' matching absences the last row read is the one returned.
            For Each r As DataRow In dt.Rows
                res(r.Try("Fk_Matricula", 0)) = {r.Try("Pk_MatriculaFaltaModulo", 0), r.Try("Fk_TipoFalta", 0)}
            Next
            Return res
        End Function

    End Class
End Namespace
