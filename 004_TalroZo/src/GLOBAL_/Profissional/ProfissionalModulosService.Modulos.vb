Imports BriteRix.DAL
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_.Profissional
    Partial Public Class ProfissionalModulosService

        ''' <summary>
        ''' The curricular modules (ModuloCurricular, the module ids the instruments keep, as
        ''' CriteriosV2 lists them) with those ids: id, designation, number and code.
        ''' </summary>
        Public Shared Function GetModulos(idsModulos As IEnumerable(Of Integer)) As List(Of Global.TalroZo.DALDTOs.ModuloSimples)
            ' Returned empty when no usable id is given, without querying.
            Dim lista As New List(Of Global.TalroZo.DALDTOs.ModuloSimples)
            ' A Nothing argument becomes empty. Ids of 0 or less are dropped and duplicates
            ' removed, so the IN list holds distinct positive keys only.
            Dim ids = If(idsModulos, Enumerable.Empty(Of Integer)()).Where(Function(x) x > 0).Distinct().ToList()
            If Not ids.Any() Then Return lista

            ' One query for all ids. An id with no module gives no row, so the result can be
            ' shorter than the input. With no ORDER BY the order is the database's.
            Dim dt = DB.Select(ModuloCurricular.Columns.Pk_ModuloCurricular, ModuloCurricular.Columns.Designacao, ModuloCurricular.Columns.Numero, ModuloCurricular.Columns.Codigo) _
                .From(ModuloCurricular.Schema) _
                .Where(ModuloCurricular.Columns.Pk_ModuloCurricular).In(ids) _
                .ExecuteDataSet().Tables(0)

            For Each r As DataRow In dt.Rows
                ' Null columns become 0 or an empty string through Try's defaults.
                lista.Add(New Global.TalroZo.DALDTOs.ModuloSimples(r.Try(ModuloCurricular.Columns.Pk_ModuloCurricular, 0),
                                                                  r.Try(Of String)(ModuloCurricular.Columns.Designacao, ""),
                                                                  r.Try(ModuloCurricular.Columns.Numero, 0),
                                                                  r.Try(Of String)(ModuloCurricular.Columns.Codigo, "")))
            Next
            Return lista
        End Function

    End Class
End Namespace
