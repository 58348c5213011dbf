Partial Public Class Periodos
    ' The interim (intercalar) moments by the term they fall in, as the interim grade readers
    ' (MatriculasNovoLayoutService.DaNotaAlineaIntercalarDisciplinaAnoAnteriorCEF) number them:
    ' Intercalar2 the interim grade of the 2nd term.
    Public Const Intercalar2 As Integer = 2
End Class
