' Builds the column list for a periodic assessment grade sheet by querying which curriculum
' modules of each discipline have graded enrolment lines, then appending one '#'-delimited
' descriptor per grade column (and per absence column) to a caller-supplied list. The first method
' runs one query per discipline for a single class. The second method runs one query covering all
' disciplines and several classes, then splits the result in memory per discipline and training
' component. Both use the same descriptor layout, so callers can consume either result the same
' way.
Imports System.Data.SqlClient
Imports System.Web
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports SubSonic
Imports BriteRix.DB

Imports Constantes = BriteRix.Constantes
Imports System.Web.HttpServerUtility
Imports ServiceStack.Text
Imports BriteRix.Constantes.FichasAvaliacao

Namespace DAL
    Partial Public Class ImpressoesService

        ''' <summary>
        ''' ListaDisciplinas entries must have the form "id#name#componentId". ListaNotas is
        ''' appended to in place and the same list is returned, so any entries already in it come
        ''' first.
        ''' </summary>
        Public Function ImprimirPautaAvaliacaoPeriodicaListaNotas(ListaDisciplinas As List(Of String), ListaNotas As List(Of String), IDTurma As Integer, _
                                                                  DataInicioPeriodo As Date, DataFimPeriodo As Date, ColocaFalta As Boolean, OrdemNaturalNosModulos As Boolean, _
                                                                  ValidarNotasModulosPelasDatas As Boolean) As List(Of String)
            Dim DadoDisciplina As String()
            Dim IDComponenteFormacao As Integer
            Dim IDDisciplina As Integer
            Dim NomeDisciplina As String
            Dim DS_Modulos As DataSet
            Dim SQLModulos As String
            Dim Colunas() As String
            Dim Filtro As String
            Dim IndexAtual As Integer = 0
            Dim CargaHorariaDistribuidaModulo As Integer

            For y As Integer = 0 To ListaDisciplinas.Count - 1
                ' With "12#Matemática#3", IDDisciplina is 12, NomeDisciplina is "Matemática" and
                ' IDComponenteFormacao is 3. A missing field raises an index error, and a
                ' non-numeric id makes CInt fail.
                DadoDisciplina = Split(ListaDisciplinas(y), "#", , CompareMethod.Binary)
                IDDisciplina = CInt(DadoDisciplina(0))
                NomeDisciplina = DadoDisciplina(1)
                IDComponenteFormacao = CInt(DadoDisciplina(2))

                DS_Modulos = New DataSet
                SQLModulos = ""

                'FILTRO PARA AS LINHAS, SERÃO OS MÓDULOS DA DISCIPLINA DA TURMA SELECIONADA -----------------------------------
                If OrdemNaturalNosModulos Then
                    ' Natural order labels each module by its own code and sorts by the module
                    ' number. The other branch labels and sorts by the order stored on the module
                    ' distribution.
                    ReDim Colunas(2)
                    Colunas(0) = ModuloCurricular.Columns.Pk_ModuloCurricular
                    Colunas(1) = ModuloCurricular.Columns.Codigo
                    ' A module can be reached through several curriculum distribution rows, and
                    ' grouping by module keeps the highest year among them.
                    Colunas(2) = "MAX(" & DistribuicaoCurricular.AnoColumn.QualifiedName & ") AS Ano"
                    ' The inner join to the enrolment-line table means a module only appears if at
                    ' least one enrolment line satisfies the grade-date condition below. The GROUP
                    ' BY then collapses those many lines to one row per module.
                    SQLModulos = DB.Select(Colunas) _
                    .From(OfertaCurricular.Schema) _
                    .InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                    .InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
                    .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                    .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn).BuildSqlStatement
                    ' Restricts the query to this discipline, component and class. Distributions
                    ' with a workload of exactly zero are skipped.
                    SQLModulos &= "WHERE (" & MatrizCurricular.Columns.Fk_Disciplina & " = " & IDDisciplina & ") AND " & _
                    "(" & MatrizCurricular.Columns.Fk_ComponenteFormacao & " = " & IDComponenteFormacao & ") AND (" & OfertaCurricular.Columns.Fk_Turma & " = " & IDTurma & ") AND " & _
                    "(" & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.CargaHoraria & " <> 0) "

                    If ValidarNotasModulosPelasDatas Then
                        ' Only the date part of each bound is sent, as dd-MM-yyyy, and style 105
                        ' parses that same day-month-year layout regardless of server language
                        ' settings. BETWEEN includes both ends.
                        SQLModulos &= " AND (" & LinhaMatriculaModulo.Columns.DataNota & " BETWEEN CONVERT(DATETIME,'" & DataInicioPeriodo.ToString("dd-MM-yyyy") & "',105) AND CONVERT(DATETIME,'" & DataFimPeriodo.ToString("dd-MM-yyyy") & "',105)) "
                    Else
                        ' Without the period check, any enrolment line that has a grade date at
                        ' all qualifies the module.
                        SQLModulos &= " AND (NOT " & LinhaMatriculaModulo.Columns.DataNota & " IS NULL) "
                    End If

                    ' The module number is grouped even though it is not selected, because the
                    ' ORDER BY uses it and a grouped query may only sort on grouped or aggregated
                    ' columns.
                    SQLModulos &= "GROUP BY " & ModuloCurricular.Columns.Pk_ModuloCurricular & ", " & ModuloCurricular.Columns.Codigo & ", " & Tables.ModuloCurricular & "." & ModuloCurricular.Columns.Numero & " "
                    SQLModulos &= "ORDER BY " & Tables.ModuloCurricular & "." & ModuloCurricular.Columns.Numero & " "

                Else
                    ReDim Colunas(2)
                    Colunas(0) = ModuloCurricular.Columns.Pk_ModuloCurricular
                    ' The distribution order is aliased as Codigo so the row-reading loop below
                    ' can read either branch's result with the same column name.
                    Colunas(1) = Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & " AS Codigo"
                    Colunas(2) = "MAX(" & DistribuicaoCurricular.AnoColumn.QualifiedName & ") AS Ano"
                    SQLModulos = DB.Select(Colunas) _
                    .From(OfertaCurricular.Schema) _
                    .InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                    .InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
                    .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                    .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn).BuildSqlStatement
                    SQLModulos &= "WHERE (" & MatrizCurricular.Columns.Fk_Disciplina & " = " & IDDisciplina & ") AND " & _
                    "(" & MatrizCurricular.Columns.Fk_ComponenteFormacao & " = " & IDComponenteFormacao & ") AND (" & OfertaCurricular.Columns.Fk_Turma & " = " & IDTurma & ") AND " & _
                    "(" & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.CargaHoraria & " <> 0) "

                    If ValidarNotasModulosPelasDatas Then
                        SQLModulos &= " AND (" & LinhaMatriculaModulo.Columns.DataNota & " BETWEEN CONVERT(DATETIME,'" & DataInicioPeriodo.ToString("dd-MM-yyyy") & "',105) AND CONVERT(DATETIME,'" & DataFimPeriodo.ToString("dd-MM-yyyy") & "',105)) "
                    Else
                        SQLModulos &= " AND (NOT " & LinhaMatriculaModulo.Columns.DataNota & " IS NULL) "
                    End If

                    ' The distribution order is included in the grouping so it can be both
                    ' selected and sorted on.
                    SQLModulos &= "GROUP BY " & ModuloCurricular.Columns.Pk_ModuloCurricular & ", " & ModuloCurricular.Columns.Codigo & ", " & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & " "
                    SQLModulos &= "ORDER BY " & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & " "

                End If
                ' Debug.Print is compiled only into builds with DEBUG defined, so release builds
                ' skip this output.
                Diagnostics.Debug.Print(SQLModulos)
                ' The connection string comes from the provider registered as "SubSonicProvider",
                ' and only the first table of the returned DataSet is read.
                DS_Modulos = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLModulos)

                For Each DRW As DataRow In DS_Modulos.Tables(0).Rows
                    ' A module with primary key 45, code "M1" and year 2 yields
                    ' "12#Matemática#45#M1#Nt#3#2". The last field is read through DataRows.Try,
                    ' with 0 as its third argument.
                    ListaNotas.Add(IDDisciplina & "#" & NomeDisciplina & "#" & CStr(DRW.Item("Pk_ModuloCurricular")) & "#" & CStr(DRW.Item("Codigo")) & "#Nt#" & IDComponenteFormacao & "#" & DataRows.Try(DRW, "Ano" & "", 0))
                    ' When absences are not consolidated, each grade column is followed by its own
                    ' absence column. That entry has an empty code and -1 in the last field, e.g.
                    ' "12#Matemática#45##Flts#3#-1". With ColocaFalta set, a single entry with
                    ' module 0 is instead added after all of the discipline's modules.
                    If Not ColocaFalta Then ListaNotas.Add(IDDisciplina & "#" & NomeDisciplina & "#" & CStr(DRW.Item("Pk_ModuloCurricular")) & "##Flts#" & IDComponenteFormacao & "#" & "-1")
                Next
                'FIM FILTRO ----------------------------------------------------------------------------------------------------

                If ColocaFalta Then ListaNotas.Add(IDDisciplina & "#" & NomeDisciplina & "#0##Flts#" & IDComponenteFormacao & "#" & "-1")

            Next
            ' Entries follow the order of ListaDisciplinas, and then each discipline's module
            ' order. A discipline listed twice produces its columns twice.
            Return ListaNotas
        End Function  'Impressoes
        ''' <summary>
        ''' Same output as the method above, but for a set of classes in ListaT, with the period
        ''' filter always applied. IncluirNotasPorEquivalencia decides whether enrolment lines
        ''' flagged as graded by equivalence count towards a module appearing.
        ''' </summary>
        Public Function ImprimirPautaAvaliacaoPeriodicaListaNotas_014b(ListaDisciplinas As List(Of String), ListaNotas As List(Of String), ListaT As List(Of Integer), _
                                                                 DataInicioPeriodo As Date, DataFimPeriodo As Date, ColocaFalta As Boolean, OrdemNaturalNosModulos As Boolean, _
                                                                 IncluirNotasPorEquivalencia As Boolean) As List(Of String)
            ' Starting with 0 keeps the IN list valid when ListaT is empty. For example, {5, 7}
            ' gives "(0 , 5, 7)" and an empty list gives "(0 )".
            Dim FiltroT As String = "(0 "
            Dim DS_Modulos As DataSet
            Dim SQLModulos As String
            Dim Colunas() As String
            Dim Filtro As String
            Dim IndexAtual As Integer = 0
            Dim CargaHorariaDistribuidaModulo As Integer
            ' Starting with -1 plays the same role for disciplines. Ids 12 and 14 give "(-1, 12,
            ' 14)".
            Dim FiltroDisciplinas As String = "(-1"

            For y As Integer = 0 To ListaT.Count - 1
                FiltroT &= ", " & ListaT(y)
            Next
            FiltroT &= ")"

            ' Only the discipline id is used here. The component id is applied later when
            ' filtering rows in memory.
            For y As Integer = 0 To ListaDisciplinas.Count - 1
                Dim DadoDisciplina As String() = Split(ListaDisciplinas(y), "#", , CompareMethod.Binary)
                FiltroDisciplinas &= ", " & CInt(DadoDisciplina(0))

            Next
            FiltroDisciplinas &= ")"
            DS_Modulos = New DataSet
            SQLModulos = ""

            'FILTRO PARA AS LINHAS, SERÃO OS MÓDULOS DA DISCIPLINA DA TURMA SELECIONADA -----------------------------------
            If OrdemNaturalNosModulos Then
                ReDim Colunas(4)
                Colunas(0) = ModuloCurricular.Columns.Pk_ModuloCurricular
                Colunas(1) = ModuloCurricular.Columns.Codigo
                ' Discipline and component are selected and grouped so that the single result can
                ' be split per discipline afterwards. The same module can therefore appear once
                ' per discipline and component pair.
                Colunas(2) = MatrizCurricular.Columns.Fk_ComponenteFormacao
                Colunas(3) = MatrizCurricular.Columns.Fk_Disciplina
                Colunas(4) = "MAX(" & DistribuicaoCurricular.AnoColumn.QualifiedName & ") AS Ano "
                SQLModulos = DB.Select(Colunas) _
                .From(OfertaCurricular.Schema) _
                .InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                .InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn).BuildSqlStatement
                ' Unlike the first method, the grade-date range is always applied. Workload must
                ' be strictly positive rather than just non-zero.
                SQLModulos &= "WHERE (" & LinhaMatriculaModulo.Columns.DataNota & " BETWEEN CONVERT(DATETIME,'" & DataInicioPeriodo.ToString("dd-MM-yyyy") & "',105) AND CONVERT(DATETIME,'" & DataFimPeriodo.ToString("dd-MM-yyyy") & "',105)) "
                SQLModulos &= "AND (" & MatrizCurricular.Columns.Fk_Disciplina & " IN " & FiltroDisciplinas & ") AND (" & OfertaCurricular.Columns.Fk_Turma & " IN " & FiltroT & ") AND (" & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.CargaHoraria & " > 0) "
                ' ISNULL makes lines with no equivalence flag count the same as lines flagged 0,
                ' so only flagged lines are dropped.
                If Not IncluirNotasPorEquivalencia Then SQLModulos &= "AND (ISNULL(" & LinhaMatriculaModulo.Columns.NotaPorEquivalencia & ",0) = 0) "
                ' Sorting by module number spans all disciplines together. The per-discipline
                ' split below keeps the relative order of the rows it selects.
                SQLModulos &= "GROUP BY " & ModuloCurricular.Columns.Pk_ModuloCurricular & ", " & ModuloCurricular.Columns.Codigo & ", " & Tables.ModuloCurricular & "." & ModuloCurricular.Columns.Numero & ", " & MatrizCurricular.Columns.Fk_Disciplina & ", " & MatrizCurricular.Columns.Fk_ComponenteFormacao & " "
                SQLModulos &= "ORDER BY " & Tables.ModuloCurricular & "." & ModuloCurricular.Columns.Numero & " "

            Else
                ReDim Colunas(4)
                Colunas(0) = ModuloCurricular.Columns.Pk_ModuloCurricular
                Colunas(1) = Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & " AS Codigo"
                Colunas(2) = MatrizCurricular.Columns.Fk_ComponenteFormacao
                Colunas(3) = MatrizCurricular.Columns.Fk_Disciplina
                Colunas(4) = "MAX(" & DistribuicaoCurricular.AnoColumn.QualifiedName & ") AS Ano "
                SQLModulos = DB.Select(Colunas) _
                .From(OfertaCurricular.Schema) _
                .InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                .InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn).BuildSqlStatement
                SQLModulos &= "WHERE (" & LinhaMatriculaModulo.Columns.DataNota & " BETWEEN CONVERT(DATETIME,'" & DataInicioPeriodo.ToString("dd-MM-yyyy") & "',105) AND CONVERT(DATETIME,'" & DataFimPeriodo.ToString("dd-MM-yyyy") & "',105)) "
                SQLModulos &= "AND (" & MatrizCurricular.Columns.Fk_Disciplina & " IN " & FiltroDisciplinas & ") AND (" & OfertaCurricular.Columns.Fk_Turma & " IN " & FiltroT & ") AND " & _
                         "(" & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.CargaHoraria & " > 0) "
                If Not IncluirNotasPorEquivalencia Then SQLModulos &= "AND (ISNULL(" & LinhaMatriculaModulo.Columns.NotaPorEquivalencia & ",0) = 0) "
                SQLModulos &= "GROUP BY " & ModuloCurricular.Columns.Pk_ModuloCurricular & ", " & ModuloCurricular.Columns.Codigo & ", " & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & ", " & MatrizCurricular.Columns.Fk_Disciplina & ", " & MatrizCurricular.Columns.Fk_ComponenteFormacao & " "
                SQLModulos &= "ORDER BY " & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & " "

            End If
            ' This is the only database round trip for the whole set of disciplines and classes.
            DS_Modulos = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLModulos)

            ' The descriptor list is re-parsed here, in the caller's order. Because rows are
            ' matched on both discipline and component, a discipline listed under a component that
            ' has no matching modules gets only its consolidated absence column, and only when
            ' ColocaFalta is set.
            For x As Integer = 0 To ListaDisciplinas.Count - 1
                Dim DadoDisciplina As String() = Split(ListaDisciplinas(x), "#", , CompareMethod.Binary)
                Dim IDDisciplina As Integer = CInt(DadoDisciplina(0))
                Dim NomeDisciplina As String = DadoDisciplina(1)
                Dim IDComponenteFormacao As Integer = CInt(DadoDisciplina(2))
                ' DataTable.Select evaluates this filter expression in memory against the rows
                ' already fetched.
                For Each DRW As DataRow In DS_Modulos.Tables(0).Select("FK_Disciplina = " & IDDisciplina & " AND Fk_ComponenteFormacao = " & IDComponenteFormacao & "")
                    ' The same descriptor layout as the first method is used, so a caller can
                    ' switch between the two methods without changing how it parses the entries.
                    ListaNotas.Add(IDDisciplina & "#" & NomeDisciplina & "#" & CStr(DRW.Item("Pk_ModuloCurricular")) & "#" & CStr(DRW.Item("Codigo")) & "#Nt#" & IDComponenteFormacao & "#" & DataRows.Try(DRW, "Ano" & "", 0))
                    If Not ColocaFalta Then ListaNotas.Add(IDDisciplina & "#" & NomeDisciplina & "#" & CStr(DRW.Item("Pk_ModuloCurricular")) & "##Flts#" & IDComponenteFormacao & "#" & "-1")
                Next
                'FIM FILTRO ----------------------------------------------------------------------------------------------------

                If ColocaFalta Then ListaNotas.Add(IDDisciplina & "#" & NomeDisciplina & "#0##Flts#" & IDComponenteFormacao & "#" & "-1")

            Next
            ' The returned list is the same instance that was passed in, now extended with the new
            ' columns.
            Return ListaNotas
        End Function  'Impressoes


    End Class
End Namespace
