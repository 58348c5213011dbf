Imports InovarDal.DALENSINOBASICO

Namespace EnsinoBasico
Partial Public Class MatriculasNovoLayoutService

    ''' <summary>
    ''' The highest order number of the class's enrolments; 0 for a class without enrolments.
    ''' </summary>
    Public Shared Function GetMaxNumeroOrdemTurma(pkTurma As Integer) As Integer
        Return DB.Select(Matricula.Columns.NumeroOrdemTurma).From(Matricula.Schema) _
            .Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma) _
            .ExecuteDataSet().Tables(0).AsEnumerable() _
            .Select(Function(r) If(IsDBNull(r(0)), 0, CInt(r(0)))).DefaultIfEmpty(0).Max()
    End Function

    ''' <summary>
    ''' The highest number in the class's numbering of a secondary class: its own enrolments' order
    ''' numbers and the numbers given to students of other classes who attend it
    ''' (MatriculaSecundarioExtra); 0 when there are none.
    ''' </summary>
    Public Shared Function GetMaxNumeroOrdemTurmaSecundario(pkTurma As Integer) As Integer
        Dim extras = DB.Select(MatriculaSecundarioExtra.Columns.Numeracao).From(MatriculaSecundarioExtra.Schema) _
            .Where(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma) _
            .ExecuteDataSet().Tables(0).AsEnumerable() _
            .Select(Function(r) If(IsDBNull(r(0)), 0, CInt(r(0)))).DefaultIfEmpty(0).Max()
        Return Math.Max(GetMaxNumeroOrdemTurma(pkTurma), extras)
    End Function

End Class
End Namespace
