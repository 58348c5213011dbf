' Fills a two-column string table with each evaluation parameter and its grade description for one
' enrolment and period, starting from the empty layout that GetDataSourceStructure returns.
Imports TalroZo.EnsinoBasico.ParametroAvaliacao

Namespace EnsinoBasico.Impressao
Public Class Sub_ParametroAvaliacao


    Public Function Listar(ByVal pkMatricula As Integer, ByVal periodo As Integer) As DataTable

        Dim dt As DataTable = GetDataSourceStructure()

        'Listar parametros avaliacao
        Dim paramDao = New ParametroAvaliacaoService()
        Dim lstParam = paramDao.DaListaParametrosPossiveisMatricula(pkMatricula, 0, 0, TipoParametro.G, periodo)

        For Each param As DTOParametroAvaliacaoNota In lstParam
            ' Values are added by position, so their order must match the column order in
            ' GetDataSourceStructure.
            dt.Rows.Add(param.Parametro, param.NotaDescricao)
        Next
        ' Marks the new rows as Unchanged, so none are left pending as Added.
        dt.AcceptChanges()

        'Devolver um datatable com resultado referente ao parametro
        Return dt
    End Function

    Public Function GetDataSourceStructure() As DataTable
        Dim dt As DataTable = New DataTable

        dt.Columns.Add("Parametro", GetType(String))
        dt.Columns.Add("Nota", GetType(String))
        dt.AcceptChanges()
        Return dt
    End Function

End Class
End Namespace
