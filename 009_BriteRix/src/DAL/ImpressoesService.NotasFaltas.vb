' Builds the descriptor lists that lay out the grade and absence columns of a periodic assessment
' sheet. Each function takes discipline entries of the form "code#name#component" and a list of
' turma ids. It runs one grouped SQL query for the curricular modules that have a grade date
' inside the period. It then appends '#'-delimited descriptors for each discipline/component pair
' to the caller's ListaNotas and returns that same list. The second variant differs in its date
' filter, in an optional equivalence filter and in how absence entries are emitted.
Imports System.Data
Imports System.Data.Common

Imports System.Collections.Generic

Imports SubSonic
Imports System.Web

Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace DAL

    Partial Public Class ImpressoesService

#Region " Fields "

#End Region

#Region " Propedêutico "

#Region " Declarações "

        'ImprimirPautaAvaliacaoPeriodicaListaNotas_014d
        Public Function ImprimirPautaAvaliacaoPeriodicaListaNotas_014d(ByVal ListaDisciplinas As List(Of String), ByVal ListaNotas As List(Of String), ByVal ListaT As List(Of Integer), ByVal DataInicioPeriodo As Date, ByVal DataFimPeriodo As Date, ByVal ColocaFalta As Boolean, ByVal OrdemNaturalNosModulos As Boolean) As List(Of String)

            Dim i, j, k, a, tt, Disc, Comp As Integer
            ' The IN list is seeded with 0 so it is never empty; with ListaT = {5, 7} it becomes
            ' "(0 , 5, 7)", and with an empty ListaT it becomes "(0 )".
            Dim Lista As String = "(0 "
            ' Seeded with -1 for the same reason; entries "12#Math#3" and "15#Art#1" give "(-1,
            ' 12, 15)".
            Dim ListaDisc As String = "(-1"
            Dim CodDisc As String()
            Dim NomeDisc As String

            '*****************************
            'Montando lista de disciplina
            '*****************************
            For j = 0 To ListaT.Count - 1
                Lista = Lista + ", " + CStr(ListaT.Item(j))
            Next
            Lista = Lista + ")"

            For j = 0 To ListaDisciplinas.Count - 1
                ' The first '#' field must parse as an integer, otherwise CInt throws before any
                ' query runs; the CInt also keeps non-numeric text out of the SQL.
                CodDisc = Split(ListaDisciplinas.Item(j), "#")
                ListaDisc = ListaDisc + ", " + CStr(CInt(CodDisc(0)))
            Next
            ListaDisc = ListaDisc + ")"

            '****************************
            'Identificando todos os módulos
            '****************************
            Dim ds As New DataSet
            Dim Sql As String = ""
            Dim dr As DataRow

            ' Both branches return the same columns, but with the flag set, Codigo is the module's
            ' own code and rows are ordered by module Numero. Otherwise the distribution's Ordem
            ' is returned under the alias Codigo and used for ordering, so the output loop can
            ' read dr("Codigo") either way.
            If OrdemNaturalNosModulos Then
                ' The inner joins link each offer to its module distributions, the enrolment lines
                ' graded on them, the curricular distribution, its matrix and the module; MAX(Ano)
                ' collapses the many enrolment lines into one row per module, discipline and
                ' component.
                Sql = DB.Select(ModuloCurricular.Columns.Pk_ModuloCurricular, ModuloCurricular.Columns.Codigo, MatrizCurricular.Columns.Fk_ComponenteFormacao, MatrizCurricular.Columns.Fk_Disciplina, "MAX(" + DistribuicaoCurricular.AnoColumn.QualifiedName + ") AS Ano ").From(OfertaCurricular.Schema).InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn).BuildSqlStatement
                ' Dates are written as dd-MM-yyyy and parsed by CONVERT style 105, so the text
                ' format and the style must change together; modules with zero workload and grades
                ' given by equivalence are excluded.
                Sql = Sql & "WHERE (" & _
                    "" & LinhaMatriculaModulo.Columns.DataNota & " BETWEEN CONVERT(DATETIME,'" & DataInicioPeriodo.ToString("dd-MM-yyyy") & "',105) AND CONVERT(DATETIME,'" & DataFimPeriodo.ToString("dd-MM-yyyy") & "',105)) AND (" & _
                    "" & MatrizCurricular.Columns.Fk_Disciplina & " IN " & ListaDisc & ") AND (" & _
                    "" & OfertaCurricular.Columns.Fk_Turma & " IN " & Lista & ") AND (" & _
                    "" & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.CargaHoraria & " > 0) AND (" & _
                    "ISNULL(" & LinhaMatriculaModulo.Columns.NotaPorEquivalencia & ",0) = 0) "
                ' Numero is grouped on even though it is not selected, so that it can be used in
                ' ORDER BY.
                Sql = Sql & "GROUP BY " & ModuloCurricular.Columns.Pk_ModuloCurricular & ", " & _
                    "" & ModuloCurricular.Columns.Codigo & ", " & Tables.ModuloCurricular & "." & ModuloCurricular.Columns.Numero & ", " & _
                    "" & MatrizCurricular.Columns.Fk_Disciplina & ", " & MatrizCurricular.Columns.Fk_ComponenteFormacao & " "
                Sql = Sql & "ORDER BY " & Tables.ModuloCurricular & "." & ModuloCurricular.Columns.Numero & " "
            Else
                ' Ordem is aliased as Codigo so the later row reading is the same as in the other
                ' branch.
                Sql = DB.Select(ModuloCurricular.Columns.Pk_ModuloCurricular, Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & " AS Codigo", MatrizCurricular.Columns.Fk_ComponenteFormacao, MatrizCurricular.Columns.Fk_Disciplina, "MAX(" + DistribuicaoCurricular.AnoColumn.QualifiedName + ") AS Ano ").From(OfertaCurricular.Schema).InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn).BuildSqlStatement
                Sql = Sql & "WHERE (" & _
                "" & LinhaMatriculaModulo.Columns.DataNota & " BETWEEN CONVERT(DATETIME,'" & DataInicioPeriodo.ToString("dd-MM-yyyy") & "',105) AND CONVERT(DATETIME,'" & DataFimPeriodo.ToString("dd-MM-yyyy") & "',105)) AND (" & _
                     "" & MatrizCurricular.Columns.Fk_Disciplina & " IN " & ListaDisc & ") AND (" & _
                     "" & OfertaCurricular.Columns.Fk_Turma & " IN " & Lista & ") AND (" & _
                     "" & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.CargaHoraria & " > 0) AND (" & _
                     "ISNULL(" & LinhaMatriculaModulo.Columns.NotaPorEquivalencia & ",0) = 0) "
                ' Both Codigo and Ordem are grouped on, because Ordem is selected and ordered by
                ' and Codigo remains a grouping key.
                Sql = Sql & "GROUP BY " & ModuloCurricular.Columns.Pk_ModuloCurricular & ", " & _
                    "" & ModuloCurricular.Columns.Codigo & ", " & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & ", " & _
                    "" & MatrizCurricular.Columns.Fk_Disciplina & ", " & MatrizCurricular.Columns.Fk_ComponenteFormacao & " "
                Sql = Sql & "ORDER BY " & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & " "
            End If

            ' All matching modules for every requested discipline come back in one table; the loop
            ' below partitions it in memory instead of querying per discipline.
            ds = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Sql)

            '****************************
            'Fornecendo as notas para a lista
            '****************************
            For i = 0 To ListaDisciplinas.Count - 1
                ' Each entry needs at least three '#' fields; Disc and Comp are converted
                ' implicitly to Integer, so non-numeric values throw here.
                CodDisc = Split(ListaDisciplinas.Item(i), "#")
                Disc = CodDisc(0)
                NomeDisc = CodDisc(1)
                Comp = CodDisc(2)

                ' DataTable.Select keeps only this discipline/component pair, in the order the
                ' query returned.
                For Each dr In ds.Tables(0).Select("FK_Disciplina = " & Disc & " AND Fk_ComponenteFormacao = " & Comp & "")
                    ' Grade descriptor layout is Disc#Name#ModuleId#Codigo#Nt#Comp#Ano, with 0
                    ' given to DataRows.Try as the fallback for Ano; for example
                    ' "12#Math#40#M2#Nt#3#2".
                    ListaNotas.Add(CStr(Disc) & "#" & NomeDisc & "#" & CStr(dr("Pk_ModuloCurricular")) & "#" & CStr(dr.Item("Codigo")) & "#Nt#" & CStr(Comp) & "#" & CStr(MilaLia.Core.Extensions.Data.DataRows.Try(dr, "Ano", 0)))
                    ' Without ColocaFalta, each module gets its own justified (FJ) and unjustified
                    ' (FI) absence entries, with an empty Codigo and -1 in the year slot.
                    If Not ColocaFalta Then
                        ListaNotas.Add(CStr(Disc) & "#" & NomeDisc & "#" & CStr(dr("Pk_ModuloCurricular")) & "##FJ#" & CStr(Comp) & "#-1")
                        ListaNotas.Add(CStr(Disc) & "#" & NomeDisc & "#" & CStr(dr("Pk_ModuloCurricular")) & "##FI#" & CStr(Comp) & "#-1")
                    End If
                Next

                ' With ColocaFalta, a single FJ/FI pair per discipline uses module id 0 in place
                ' of the per-module pairs, and it is added even when no module row matched.
                If ColocaFalta Then
                    ListaNotas.Add(CStr(Disc) & "#" & NomeDisc & "#0##FJ#" & CStr(Comp) & "#-1")
                    ListaNotas.Add(CStr(Disc) & "#" & NomeDisc & "#0##FI#" & CStr(Comp) & "#-1")
                End If

            Next

            ' The caller's list is mutated in place and the same instance is returned, so any
            ' entries already in it stay ahead of the new ones.
            Return ListaNotas

        End Function

        'ImprimirPautaAvaliacaoPeriodicaListaNotas_014f
        Public Function ImprimirPautaAvaliacaoPeriodicaListaNotas_014f(ByVal ListaDisciplinas As List(Of String), ByVal ListaNotas As List(Of String), ByVal ListaT As List(Of Integer), ByVal DataInicioPeriodo As Date, ByVal DataFimPeriodo As Date, ByVal ColocaFalta As Boolean, ByVal OrdemNaturalNosModulos As Boolean, ByVal IncluirNotasPorEquivalencia As Boolean) As List(Of String)

            Dim i, j, k, a, tt, Disc, Comp As Integer
            ' The IN-list seeds work as in the first variant: 0 for turmas and -1 for disciplines
            ' keep the lists syntactically valid when the inputs are empty.
            Dim Lista As String = "(0 "
            Dim ListaDisc As String = "(-1"
            Dim CodDisc As String()
            Dim NomeDisc As String

            '*****************************
            'Montando lista de disciplina
            '*****************************
            For j = 0 To ListaT.Count - 1
                Lista = Lista + ", " + CStr(ListaT.Item(j))
            Next
            Lista = Lista + ")"

            For j = 0 To ListaDisciplinas.Count - 1
                CodDisc = Split(ListaDisciplinas.Item(j), "#")
                ListaDisc = ListaDisc + ", " + CStr(CInt(CodDisc(0)))
            Next
            ListaDisc = ListaDisc + ")"

            '****************************
            'Identificando todos os módulos
            '****************************
            Dim ds As New DataSet
            Dim Sql As String = ""
            Dim dr As DataRow

            ' The query is the same as in the first variant, except that the date range comes from
            ' UtilService.SQLIsBetween and the equivalence exclusion is optional.
            If OrdemNaturalNosModulos Then
                Sql = DB.Select(ModuloCurricular.Columns.Pk_ModuloCurricular, ModuloCurricular.Columns.Codigo, MatrizCurricular.Columns.Fk_ComponenteFormacao, MatrizCurricular.Columns.Fk_Disciplina, "MAX(" + DistribuicaoCurricular.AnoColumn.QualifiedName + ") AS Ano ").From(OfertaCurricular.Schema).InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn).BuildSqlStatement
                Sql = Sql & "WHERE (" & _
                    "" & UtilService.SQLIsBetween(LinhaMatriculaModulo.Columns.DataNota, DataInicioPeriodo, DataFimPeriodo) & ") AND (" & _
                    "" & MatrizCurricular.Columns.Fk_Disciplina & " IN " & ListaDisc & ") AND (" & _
                    "" & OfertaCurricular.Columns.Fk_Turma & " IN " & Lista & ") AND (" & _
                    "" & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.CargaHoraria & " > 0) "
                ' The WHERE clause already ends after the workload condition, so this optional
                ' clause starts with AND; when IncluirNotasPorEquivalencia is true, grades given
                ' by equivalence also count.
                If Not IncluirNotasPorEquivalencia Then Sql = Sql & "AND (ISNULL(" & LinhaMatriculaModulo.Columns.NotaPorEquivalencia & ",0) = 0) "
                Sql = Sql & "GROUP BY " & ModuloCurricular.Columns.Pk_ModuloCurricular & ", " & _
                    "" & ModuloCurricular.Columns.Codigo & ", " & Tables.ModuloCurricular & "." & ModuloCurricular.Columns.Numero & ", " & _
                    "" & MatrizCurricular.Columns.Fk_Disciplina & ", " & MatrizCurricular.Columns.Fk_ComponenteFormacao & " "
                Sql = Sql & "ORDER BY " & Tables.ModuloCurricular & "." & ModuloCurricular.Columns.Numero & " "
            Else
                ' As in the first variant, Ordem is returned under the alias Codigo so the output
                ' loop does not depend on the branch.
                Sql = DB.Select(ModuloCurricular.Columns.Pk_ModuloCurricular, Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & " AS Codigo", MatrizCurricular.Columns.Fk_ComponenteFormacao, MatrizCurricular.Columns.Fk_Disciplina, "MAX(" + DistribuicaoCurricular.AnoColumn.QualifiedName + ") AS Ano ").From(OfertaCurricular.Schema).InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn).BuildSqlStatement
                Sql = Sql & "WHERE (" & _
                    "" & UtilService.SQLIsBetween(LinhaMatriculaModulo.Columns.DataNota, DataInicioPeriodo, DataFimPeriodo) & ") AND (" & _
                    "" & MatrizCurricular.Columns.Fk_Disciplina & " IN " & ListaDisc & ") AND (" & _
                    "" & OfertaCurricular.Columns.Fk_Turma & " IN " & Lista & ") AND (" & _
                    "" & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.CargaHoraria & " > 0) "
                ' This is the same optional equivalence filter as in the other branch; it must
                ' come before GROUP BY.
                If Not IncluirNotasPorEquivalencia Then Sql = Sql & "AND (ISNULL(" & LinhaMatriculaModulo.Columns.NotaPorEquivalencia & ",0) = 0) "
                Sql = Sql & "GROUP BY " & ModuloCurricular.Columns.Pk_ModuloCurricular & ", " & _
                    "" & ModuloCurricular.Columns.Codigo & ", " & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & ", " & _
                    "" & MatrizCurricular.Columns.Fk_Disciplina & ", " & MatrizCurricular.Columns.Fk_ComponenteFormacao & " "
                Sql = Sql & "ORDER BY " & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & " "
            End If

            ' A single result table is fetched for all disciplines and is partitioned below.
            ds = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Sql)

            ' Achei records whether the current discipline/component pair matched at least one
            ' module, and it is reset for each pair.
            Dim Achei As Boolean

            '****************************
            'Fornecendo as notas para a lista
            '****************************
            For i = 0 To ListaDisciplinas.Count - 1
                CodDisc = Split(ListaDisciplinas.Item(i), "#")
                Disc = CodDisc(0)
                NomeDisc = CodDisc(1)
                Comp = CodDisc(2)
                Achei = False

                For Each dr In ds.Tables(0).Select("FK_Disciplina = " & Disc & " AND Fk_ComponenteFormacao = " & Comp & "")
                    ' The descriptor layout matches the first variant, but no per-module absence
                    ' entries are ever emitted here.
                    ListaNotas.Add(CStr(Disc) & "#" & NomeDisc & "#" & CStr(dr("Pk_ModuloCurricular")) & "#" & CStr(dr.Item("Codigo")) & "#Nt#" & CStr(Comp) & "#" & CStr(MilaLia.Core.Extensions.Data.DataRows.Try(dr, "Ano", 0)))
                    Achei = True
                Next

                ' Only one combined absence entry (Flts, module id 0) is added, and only when
                ' ColocaFalta is set and the pair had at least one module. A discipline with no
                ' graded modules in the period therefore gets no columns at all.
                If ColocaFalta Then
                    If Achei Then
                        ListaNotas.Add(CStr(Disc) & "#" & NomeDisc & "#0##Flts#" & CStr(Comp) & "#-1")
                    End If
                End If

            Next

            ' As in the first variant, the list passed in is returned with the new entries
            ' appended.
            Return ListaNotas

        End Function
#End Region

#End Region

    End Class

End Namespace
