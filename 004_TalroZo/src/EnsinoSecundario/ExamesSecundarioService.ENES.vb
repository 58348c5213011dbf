Namespace EnsinoSecundario
    Partial Public Class ExamesSecundarioService

        ''' <summary>
        ''' The course's ENES code (D_CursosENES, by course key, as 009's update fills it); "" when the
        ''' course has none. Profissional reads the professional database's table, else the regular one.
        ''' </summary>
        Public Shared Function GetCodigoENESCurso(FKCurso As Integer, Profissional As Boolean) As String
            ' The flag rests on its name: the only caller passes False for the regular courses.
            Dim bd As MilaLia.Core.Shared.BdItem = If(Profissional, MilaLia.Core.Shared.BdItem.INOVAR_PROFISSIONAL, MilaLia.Core.Shared.BdItem.INOVAR)
            Dim sql As String = "SELECT CodigoENES FROM D_CursosENES WHERE (FK_Curso = @FKCurso)"
            Dim dt As DataTable = MilaLia.Core.SQL.Q(bd, sql, MilaLia.Core.SQL.Parameter("FKCurso", FKCurso))
            For Each r As DataRow In dt.Rows
                If Not IsDBNull(r(0)) AndAlso Trim(CStr(r(0))) <> "" Then Return Trim(CStr(r(0)))
            Next
            Return ""
        End Function

    End Class
End Namespace
