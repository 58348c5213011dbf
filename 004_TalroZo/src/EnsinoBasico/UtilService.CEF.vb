Imports InovarDal

Namespace EnsinoBasico
Partial Public Class UtilService

    ''' <summary>
    ''' The CEF code of a subject, read where the CEF codes are held: the CEF grade records of the
    ''' students' qualifications (2nd and 3rd cycle, types 5 and 6), by the subject's id, else by
    ''' its name; "" when no record names it.
    ''' </summary>
    Public Function GetDisciplinaCEF(disciplina As DALENSINOBASICO.Disciplina) As String
        If disciplina Is Nothing OrElse disciplina.IsNew Then Return ""
        Dim nome = If(disciplina.NomeExtenso, "").Trim()
        ' Each lookup is wrapped in a function so that its query runs only when every earlier one
        ' found no code. The order is the 2nd cycle, 3rd cycle and types 5/6 tables by id, then
        ' the same three by trimmed name. The name lookups return "" without querying when the
        ' subject has no name.
        Dim consultas As New List(Of Func(Of String)) From {
            Function() Codigo(DALIDENT.DB.Select(DALIDENT.Habilitacoes2CicloNotasCEF.Columns.CodigoDisciplina).From(DALIDENT.Habilitacoes2CicloNotasCEF.Schema).
                Where(DALIDENT.Habilitacoes2CicloNotasCEF.Columns.Fk_Disciplina).IsEqualTo(disciplina.Pk_Disciplina).ExecuteDataSet().Tables(0)),
            Function() Codigo(DALIDENT.DB.Select(DALIDENT.Habilitacoes3CicloNotasCEF.Columns.CodigoDisciplina).From(DALIDENT.Habilitacoes3CicloNotasCEF.Schema).
                Where(DALIDENT.Habilitacoes3CicloNotasCEF.Columns.Fk_Disciplina).IsEqualTo(disciplina.Pk_Disciplina).ExecuteDataSet().Tables(0)),
            Function() Codigo(DALIDENT.DB.Select(DALIDENT.HabilitacoesCEFTipo5e6Nota.Columns.Codigo_Disciplina).From(DALIDENT.HabilitacoesCEFTipo5e6Nota.Schema).
                Where(DALIDENT.HabilitacoesCEFTipo5e6Nota.Columns.Fk_Disciplina).IsEqualTo(disciplina.Pk_Disciplina).ExecuteDataSet().Tables(0)),
            Function() If(nome = "", "", Codigo(DALIDENT.DB.Select(DALIDENT.Habilitacoes2CicloNotasCEF.Columns.CodigoDisciplina).From(DALIDENT.Habilitacoes2CicloNotasCEF.Schema).
                Where(DALIDENT.Habilitacoes2CicloNotasCEF.Columns.NomeDisciplina).IsEqualTo(nome).ExecuteDataSet().Tables(0))),
            Function() If(nome = "", "", Codigo(DALIDENT.DB.Select(DALIDENT.Habilitacoes3CicloNotasCEF.Columns.CodigoDisciplina).From(DALIDENT.Habilitacoes3CicloNotasCEF.Schema).
                Where(DALIDENT.Habilitacoes3CicloNotasCEF.Columns.NomeDisciplina).IsEqualTo(nome).ExecuteDataSet().Tables(0))),
            Function() If(nome = "", "", Codigo(DALIDENT.DB.Select(DALIDENT.HabilitacoesCEFTipo5e6Nota.Columns.Codigo_Disciplina).From(DALIDENT.HabilitacoesCEFTipo5e6Nota.Schema).
                Where(DALIDENT.HabilitacoesCEFTipo5e6Nota.Columns.NomeDisciplina).IsEqualTo(nome).ExecuteDataSet().Tables(0)))}
        ' The list order sets precedence: a code found by id in any table beats any match by name.
        ' For example, if no id matches but the name matches in the 3rd cycle table, that code is
        ' returned and the types 5/6 name lookup never runs.
        For Each leitura In consultas
            Dim c = leitura()
            If c <> "" Then Return c
        Next
        Return ""
    End Function

    ''' <summary>The first non-empty code of the first column.</summary>
    Private Shared Function Codigo(dt As DataTable) As String
        ' Rows are taken in the order the query returns them, and the first usable code wins over
        ' any later, different one.
        For Each r As DataRow In dt.Rows
            If r.IsNull(0) Then Continue For
            ' Trimming makes a code of only spaces count as empty, so the search goes on to the
            ' next row.
            Dim c = CStr(r(0)).Trim()
            If c <> "" Then Return c
        Next
        ' An empty table, or one with only null or blank codes, gives "". That empty result makes
        ' GetDisciplinaCEF move on to its next lookup.
        Return ""
    End Function

End Class
End Namespace
