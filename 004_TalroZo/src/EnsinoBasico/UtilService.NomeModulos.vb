Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class UtilService

        ''' <summary>
        ''' Module id to "code » name" of the Profissional modules (as CriteriosV2's obsolete
        ''' GetNomeModulos writes them, which points here). Key 0 and every requested id are
        ''' present; ids with no module row keep "". Without Profissional only key 0 is returned.
        ''' </summary>
        Public Shared Function HashNomeModulosProfissional(pkModulos As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
            Dim _GlobalUtilService As New TalroZo.GLOBAL_.UtilService
            Dim _hash As New Dictionary(Of Integer, String)
            _hash(0) = ""

            If Not pkModulos.HasItems OrElse Not SubSistema.TemProfissional(False) Then Return _hash
            _hash = pkModulos.Union({0}).Distinct.ToDictionary(Function(x) x, Function(z) "")

            For Each listaPkModulos In _GlobalUtilService.GetSplittedList(pkModulos.Distinct, 2000)
                Dim dtModulos As DataTable = BriteRix.DAL.DB.Select(BriteRix.DAL.ModuloCurricular.Columns.Pk_ModuloCurricular, BriteRix.DAL.ModuloCurricular.Columns.Codigo, BriteRix.DAL.ModuloCurricular.Columns.Designacao).
                    From(BriteRix.DAL.ModuloCurricular.Schema).Where(BriteRix.DAL.ModuloCurricular.Columns.Pk_ModuloCurricular).In(listaPkModulos.Distinct).ExecuteDataSet.Tables(0)
                For Each row As DataRow In dtModulos.Rows
                    _hash(row.Try(BriteRix.DAL.ModuloCurricular.Columns.Pk_ModuloCurricular, 0)) =
                        row.Try(BriteRix.DAL.ModuloCurricular.Columns.Codigo, "") & " » " & row.Try(BriteRix.DAL.ModuloCurricular.Columns.Designacao, "")
                Next
            Next

            Return _hash
        End Function

    End Class
End Namespace
