' Builds a grade sheet for a class over a date period as a DataTable with one row per student: the
' number or order number, the name, then one text cell per entry of ListaNotas. Several SQL
' queries are assembled from SubSonic builders plus hand-written WHERE clauses and loaded up
' front: absence units, enrolment situations, module grades and the list of graded modules. The
' column layout is built first from the graded modules of each discipline. Each student's cells
' are then filled in ListaNotas order from those in-memory result sets. An optional last column
' shows the enrolment's endorsement text or a situation abbreviation, and the rows are finally
' sorted by name or by number.
Imports System.Collections.Generic
Imports SubSonic
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls.HtmlControl
Imports BriteRix.Classes
Imports BriteRix.DALDTOs

Namespace DAL

Partial Public Class ImpressoesService
    
    ''' <summary>
    ''' ListaDisciplinas entries are "#"-separated, with field 0 the discipline id and field 2 the
    ''' training component id. ListaNotas entries use field 0 for the discipline, 2 for the module,
    ''' 4 for the kind ("Nt" or anything else), 5 for the component and 6 for the year. All of these
    ''' fields are read with integer conversion, except the kind, so a non-numeric field throws.
    ''' </summary>
    Public Function ImprimirPautaAvaliacaoPeriodica(ByVal ListaDisciplinas As List(Of String), ByVal ListaNotas As List(Of String), ByVal IDTurma As Integer, ByVal DataInicioPeriodo As Date, ByVal DataFimPeriodo As Date, ByVal OrdemNaturalNosModulos As Boolean, ByVal IDEscola As Integer, ByVal OrdemPautaAlfabetica As Boolean, ByVal ImpNumeroProcesso As Boolean, ByVal ValidarNotasModulosPelasDatas As Boolean, ByVal LTipoFaltas As List(Of Integer), ByVal MostraAverbamento As Boolean) As DataTable
        Dim ServicoMISI As New MISIService
        Dim dtpauta As New DataTable
        Dim sqlstr As String
        ' The leading 0 keeps the IN list syntactically valid when no class is returned; classes 5
        ' and 8 give "(0 , 5, 8)".
        Dim ColocaVirgulas As String = "(0 "
        ' Seeded with -1 for the same reason, so an empty LTipoFaltas still yields a valid "(-1 )"
        ' list.
        Dim ColocaVirgulasTipoFalta As String = "(-1 "
        Dim ColocaVirgulasDisciplina As String = "(-1"
        Dim ListaDadosMatricula As DataSet
        Dim ServicoTurma As New TurmaService
        Dim ListaTurmaCurso As New List(Of Integer)
        Dim ListaDadosModulos As DataSet
        Dim ListaValoresAverbamentoTurma As List(Of DALDTOs.DTOGenericoPK_Valor)
        Dim ListaDados As DataSet
        Dim ListaRemoverModulos As List(Of DataRow)
        Dim NumColumna As Integer

        ' The same class id list feeds both the hand-written IN clauses and the SubSonic In()
        ' filter of the enrolment query.
        ListaTurmaCurso = ServicoTurma.DaLista3TurmasCurso(IDTurma, IDEscola)
        ListaValoresAverbamentoTurma = ServicoUtil.GetListaValoresAverbamento(0)

        For j = 0 To ListaTurmaCurso.Count - 1
            ColocaVirgulas = ColocaVirgulas & ", " & ListaTurmaCurso.Item(j)
        Next
        ColocaVirgulas = ColocaVirgulas & ")"


        For j = 0 To LTipoFaltas.Count - 1
            ColocaVirgulasTipoFalta = ColocaVirgulasTipoFalta & ", " & LTipoFaltas.Item(j)
        Next
        ColocaVirgulasTipoFalta = ColocaVirgulasTipoFalta & ")"

        For j = 0 To ListaDisciplinas.Count - 1
            ' Only field 0 is used here; the component in field 2 is matched later, in memory.
            Dim subs() As String = Split(ListaDisciplinas.Item(j), "#")
            ColocaVirgulasDisciplina = ColocaVirgulasDisciplina & ", " & CInt(subs(0))
        Next
        ColocaVirgulasDisciplina = ColocaVirgulasDisciplina & ")"

        ' These two fixed columns are why NumColumna starts at 2 and the per-module columns start
        ' at Campo3.
        dtpauta.Columns.Add("NumProcesso", GetType(System.Int32))
        dtpauta.Columns.Add("Nome", GetType(System.String))
        dtpauta.AcceptChanges()

        Dim SqlStatmentNt As String
        Dim SqlStatmentFaltas As String



        ' Inner query: the ids of absence records of the listed classes whose absence type is in
        ' LTipoFaltas and whose date lies in the period.
        SqlStatmentFaltas = DB.Select(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta).From(LinhaMatriculaFaltum.Schema) _
                            .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
                            .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                            .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
                            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                            .BuildSqlStatement()
        ' ToString("dd-MM-yyyy") must stay paired with CONVERT style 105, which parses
        ' day-month-year. BETWEEN includes both end dates.
        SqlStatmentFaltas = SqlStatmentFaltas & "WHERE (" & OfertaCurricular.Columns.Fk_Turma & " IN " & ColocaVirgulas & _
                            ") AND (" & TempoTipoFaltum.Columns.Fk_TipoFalta & " IN " & ColocaVirgulasTipoFalta & ") AND (" & LinhaMatriculaFaltum.Columns.DataFalta & " BETWEEN CONVERT(DATETIME,'" + DataInicioPeriodo.ToString("dd-MM-yyyy") + "',105) AND CONVERT(DATETIME,'" + DataFimPeriodo.ToString("dd-MM-yyyy") + "',105)) "

        SqlStatmentFaltas = SqlStatmentFaltas & "GROUP BY " & LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta & " "

        ' Outer query: grouping on the TempoTipoFalta key keeps one row per absence unit, so
        ' counting rows later gives the number of absence units per student, discipline and
        ' component.
        SqlStatmentNt = DB.Select(TempoTipoFaltum.Columns.Pk_TempoTipoFalta, Matricula.Columns.Fk_Aluno, LinhaMatricula.Columns.Fk_Matricula, MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_ComponenteFormacao) _
                            .From(LinhaMatriculaFaltum.Schema) _
                            .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
                            .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                            .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
    .BuildSqlStatement()
        ' The type filter is repeated on the unit rows because an absence record selected through
        ' one listed type can also own units of unlisted types.
        SqlStatmentNt = SqlStatmentNt & "WHERE (" & TempoTipoFaltum.Columns.Fk_LinhaMatriculaFalta & " IN (" & SqlStatmentFaltas & "))" & " AND (" & TempoTipoFaltum.Columns.Fk_TipoFalta & " IN " & ColocaVirgulasTipoFalta & ") " & " "

        SqlStatmentNt = SqlStatmentNt & "GROUP BY " & TempoTipoFaltum.Columns.Pk_TempoTipoFalta & ", " & Matricula.Columns.Fk_Aluno & ", " & LinhaMatricula.Columns.Fk_Matricula & ", " & MatrizCurricular.Columns.Fk_Disciplina & ", " & MatrizCurricular.Columns.Fk_ComponenteFormacao & " "

        ListaDados = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SqlStatmentNt)


        ' Enrolment line situations with their abbreviation, date and curricular year, excluding
        ' situation 1. They are read only for "Nt" entries, to replace a missing grade.
        ListaDadosMatricula = DB.Select(LinhaMatricula.Columns.Fk_SituacaoMatricula, Matricula.Columns.Fk_Aluno, LinhaMatricula.Columns.Fk_Matricula, MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_ComponenteFormacao, LinhaMatricula.Columns.DataSituacao, SituacaoMatricula.Columns.Abreviatura, DistribuicaoCurricular.AnoColumn.QualifiedName) _
                           .From(OfertaCurricular.Schema) _
                            .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                            .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                            .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                            .InnerJoin(SituacaoMatricula.Pk_SituacaoMatriculaColumn, LinhaMatricula.Fk_SituacaoMatriculaColumn) _
                            .Where(OfertaCurricular.Columns.Fk_Turma).In(ListaTurmaCurso) _
                            .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(1) _
                            .ExecuteDataSet


        sqlstr = ""

        If OrdemNaturalNosModulos = True Then
            sqlstr = DB.Select(LinhaMatriculaModulo.Columns.Nota, DistribuicaoModulo.Columns.Fk_ModuloCurricular, OfertaCurricular.Columns.Fk_Turma, LinhaMatriculaModulo.Columns.DataNota, MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_ComponenteFormacao, LinhaMatricula.Columns.Fk_Matricula, Matricula.Columns.Fk_Aluno, DistribuicaoModulo.CargaHorariaColumn.QualifiedName, LinhaMatriculaModulo.Columns.Fk_SituacaoModulo) _
                            .From(OfertaCurricular.Schema) _
                            .InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                            .InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
                            .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaModulo.Fk_LinhaMatriculaColumn) _
                            .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                            .BuildSqlStatement()
            ' Only grades above 9, or module situations 4 and 5, are returned. Rows with a null
            ' grade and any other situation never reach the per-student loop.
            sqlstr = sqlstr & "WHERE (" & OfertaCurricular.Columns.Fk_Turma & " In " & ColocaVirgulas & ") AND ((" & LinhaMatriculaModulo.Columns.Nota & " > 9)  OR (" & LinhaMatriculaModulo.Columns.Fk_SituacaoModulo & " IN (4, 5))) "
            ' Rows come oldest grade first. The loop over dtlista later keeps the value of the
            ' last row that matches a module.
            sqlstr = sqlstr & "ORDER BY " & Classes.Tables.LinhaMatriculaModulo & "." & LinhaMatriculaModulo.Columns.DataNota & " ASC"
        Else

            sqlstr = DB.Select(LinhaMatriculaModulo.Columns.Nota, DistribuicaoModulo.Columns.Fk_ModuloCurricular, OfertaCurricular.Columns.Fk_Turma, LinhaMatriculaModulo.Columns.DataNota, MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_ComponenteFormacao, LinhaMatricula.Columns.Fk_Matricula, Matricula.Columns.Fk_Aluno, DistribuicaoModulo.CargaHorariaColumn.QualifiedName, LinhaMatriculaModulo.Columns.Fk_SituacaoModulo) _
                            .From(OfertaCurricular.Schema) _
                            .InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                            .InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
                            .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaModulo.Fk_LinhaMatriculaColumn) _
                            .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                             .BuildSqlStatement()
            sqlstr = sqlstr & "WHERE (" & OfertaCurricular.Columns.Fk_Turma & " In " & ColocaVirgulas & ") AND ((" & LinhaMatriculaModulo.Columns.Nota & " > 9) OR (" & LinhaMatriculaModulo.Columns.Fk_SituacaoModulo & " IN (4, 5))) "
            sqlstr = sqlstr & "ORDER BY " & Classes.Tables.LinhaMatriculaModulo & "." & LinhaMatriculaModulo.Columns.DataNota & " ASC"
        End If
        ListaDadosModulos = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sqlstr)


        ListaRemoverModulos = New List(Of DataRow)


        ' Select returns an array, so the matching rows are collected first and removed from the
        ' table afterwards. Modules with a workload below 1 therefore contribute no grades.
        For Each dr2 As DataRow In ListaDadosModulos.Tables(0).Select("CargaHoraria < 1")
            ListaRemoverModulos.Add(dr2)
        Next

        For j = 0 To ListaRemoverModulos.Count - 1
            ListaDadosModulos.Tables(0).Rows.Remove(ListaRemoverModulos.Item(j))
        Next
        ListaDadosModulos.AcceptChanges()
        ' NumColumna tracks the highest Campo index created; it starts at 2 to account for
        ' NumProcesso and Nome.
        NumColumna = 2
        Dim DsModulosSemNotas As New DataSet

        ' Distinct graded modules per discipline and component, used only to decide how many
        ' columns each discipline gets. The column names are positional and never carry the module
        ' code.
        sqlstr = DB.Select(ModuloCurricular.Columns.Pk_ModuloCurricular, ModuloCurricular.Columns.Codigo, MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_ComponenteFormacao) _
                            .From(OfertaCurricular.Schema) _
                            .InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                            .InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
                            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                            .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn) _
                            .BuildSqlStatement()
        ' Unlike the grade query, which covers every class from ListaTurmaCurso, the column list
        ' is restricted to IDTurma and to modules with non-zero workload.
        sqlstr = sqlstr & "WHERE (" & MatrizCurricular.Columns.Fk_Disciplina & " IN " & ColocaVirgulasDisciplina & ") AND (" & OfertaCurricular.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & Classes.Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.CargaHoraria & " <> 0) "
        ' With date validation on, only modules graded inside the period produce columns.
        ' Otherwise any module with a grade date does.
        If ValidarNotasModulosPelasDatas = True Then
            sqlstr = sqlstr & " AND (" & LinhaMatriculaModulo.Columns.DataNota & " BETWEEN CONVERT(DATETIME,'" + DataInicioPeriodo.ToString("dd-MM-yyyy") + "',105) AND CONVERT(DATETIME,'" + DataFimPeriodo.ToString("dd-MM-yyyy") + "',105)) "
        Else
            sqlstr = sqlstr & " AND (NOT " & LinhaMatriculaModulo.Columns.DataNota & " IS NULL) "
        End If

        ' Grouping yields one row per module, discipline and component, and the ordering by Ordem
        ' fixes the module order within each discipline.
        sqlstr = sqlstr & "GROUP BY " & ModuloCurricular.Columns.Pk_ModuloCurricular & ", " & ModuloCurricular.Columns.Codigo & ", " & Classes.Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & ", " & MatrizCurricular.Columns.Fk_Disciplina & ", " & MatrizCurricular.Columns.Fk_ComponenteFormacao & " "
        sqlstr = sqlstr & "ORDER BY " & Classes.Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & " "
        DsModulosSemNotas = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sqlstr)


        ' Example: discipline A with two graded modules and B with one gives Campo3 and Campo4 for
        ' A, Campo5 as A's extra column, Campo6 for B and Campo7 as B's extra column.
        For j = 0 To ListaDisciplinas.Count - 1

            Dim subs() As String = Split(ListaDisciplinas(j), "#")
            Dim iddisc As Integer = subs(0)
            Dim idComp As Integer = subs(2)

            For Each drModulos As DataRow In DsModulosSemNotas.Tables(0).Select("FK_Disciplina = " & iddisc & " AND FK_ComponenteFormacao = " & idComp & "")
                NumColumna = NumColumna + 1
                dtpauta.Columns.Add("Campo" & NumColumna & "", GetType(System.String))
                dtpauta.AcceptChanges()
            Next

            ' Each discipline always gets one column after its modules, even when it has no graded
            ' module.
            NumColumna = NumColumna + 1
            dtpauta.Columns.Add("Campo" & NumColumna & "", GetType(System.String))
            dtpauta.AcceptChanges()

        Next

        If MostraAverbamento = True Then
            ' Removes the highest-numbered Campo columns until the data columns equal
            ' ListaNotas.Count. For example, Campo3 to Campo7 with four entries removes only
            ' Campo7.
            If dtpauta.Columns.Count - 2 > ListaNotas.Count Then  ''se Entrar tens de eliminar as colunas inuteis
                Dim coluna As Integer = NumColumna
                For k As Integer = 1 To (dtpauta.Columns.Count - 2) - (ListaNotas.Count)
                    dtpauta.Columns.Remove("Campo" & coluna)
                    coluna = coluna - 1
                    dtpauta.AcceptChanges()
                Next
            End If
            ' Campo1 is added after all other columns, so it receives the endorsement value
            ' appended last to each row. Its name cannot clash because numbering starts at 3.
            dtpauta.Columns.Add("Campo1" & "", GetType(System.String))
            dtpauta.AcceptChanges()
        End If
        Dim MediaGeral As String
        Dim NotafotFaltas As String

        ' Each pass builds one row whose values match the columns by position.
        For Each DTA As DTOListaAlunosDirectorTurma In ServicoTurma.DaListaAlunosTurma(IDTurma)
            ' Reset per student but kept across that student's ListaNotas entries, so the last
            ' situation abbreviation recorded wins.
            NotafotFaltas = ""
            Dim listacampos As New List(Of String)
            ' The value goes into the Int32 NumProcesso column and is converted when the row is
            ' added.
            If ImpNumeroProcesso = True Then
                listacampos.Add(DTA.Processo)
            Else
                listacampos.Add(DTA.NumOrdem)
            End If

            listacampos.Add(DTA.NomeAluno)
            ' Per-student working table of module results for the requested disciplines, filled in
            ' the grade query's ascending date order.
            Dim dtlista As New DataTable
            dtlista.Columns.Add("IDDisciplina", GetType(System.Int32))
            dtlista.Columns.Add("IDModulo", GetType(System.Int32))
            dtlista.Columns.Add("Nota", GetType(System.Double))
            dtlista.Columns.Add("IDComponenteFormacao", GetType(System.Int32))
            dtlista.AcceptChanges()

            For w As Integer = 0 To ListaDisciplinas.Count - 1
                Dim subs() As String = Split(ListaDisciplinas(w), "#")

                ' Filters on IDTurma alone, so grades returned for the other classes in
                ' ListaTurmaCurso are not used here.
                For Each drModulos As DataRow In ListaDadosModulos.Tables(0).Select("FK_Turma = " & IDTurma & " AND FK_Disciplina = " & CInt(subs(0)) & " AND FK_ComponenteFormacao = " & CInt(subs(2)) & " AND FK_Aluno = " & DTA.FK_Aluno & "")
                    If drModulos("DataNota") IsNot DBNull.Value Then
                        ' The module grade query has no date filter, so the period check for
                        ' grades is done here in memory.
                        If ValidarNotasModulosPelasDatas Then
                            Dim DataModulto As Date = Nothing

                            DataModulto = UtilService.CDateMinha(drModulos("DataNota"))
                            If DataModulto >= DataInicioPeriodo And DataModulto <= DataFimPeriodo Then
                                dtlista.Rows.Add(subs(0), drModulos("Fk_ModuloCurricular"), drModulos("Nota"), CInt(subs(2)))
                            End If
                        Else
                            dtlista.Rows.Add(subs(0), drModulos("Fk_ModuloCurricular"), drModulos("Nota"), CInt(subs(2)))
                        End If
                    Else
                        ' A module without a grade date is kept only for situation 4, stored as
                        ' -99, or situation 5, stored as -999. Those sentinels are turned into
                        ' text when the cell is built.
                        Select Case MilaLia.Core.Extensions.Data.DataRows.Try(drModulos, "FK_SituacaoModulo", 0)
                            Case 4
                                dtlista.Rows.Add(subs(0), drModulos("Fk_ModuloCurricular"), -99, CInt(subs(2)))
                            Case 5
                                dtlista.Rows.Add(subs(0), drModulos("Fk_ModuloCurricular"), -999, CInt(subs(2)))

                        End Select
                    End If
                Next

                dtlista.AcceptChanges()
            Next

            ' Each ListaNotas entry appends exactly one value, so a row carries 2 +
            ' ListaNotas.Count values, plus one when the endorsement column is shown.
            For w As Integer = 0 To ListaNotas.Count - 1

                Dim subsNt() As String = Split(ListaNotas(w), "#")
                Dim disIDnt As Integer
                Dim idModulont As Integer
                Dim TipoNt As String
                Dim IDCompNt As Integer
                Dim Ano As Integer
                disIDnt = subsNt(0)
                idModulont = subsNt(2)
                TipoNt = subsNt(4)
                IDCompNt = subsNt(5)
                Ano = subsNt(6)
                MediaGeral = "--"

                ' "Nt" entries show a module grade; every other kind shows the student's absence
                ' unit count for the discipline and component.
                If TipoNt = "Nt" Then

                    Dim PrimeiraNonota As Boolean = False

                    ' Every matching row overwrites MediaGeral, so the latest-dated result wins.
                    ' For example, grades 11 and then 14 for the same module give "14", the Double
                    ' rendered as text.
                    For Each DR As DataRow In dtlista.Select("IDDisciplina = " & disIDnt & " AND IDComponenteFormacao = " & IDCompNt & " AND IDModulo = " & idModulont & "")
                        MediaGeral = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(DR, "Nota", "--")

                        ' Maps the sentinels stored above back to their abbreviations.
                        If MediaGeral = "-99" Then
                            MediaGeral = "EF"
                        End If

                        If MediaGeral = "-999" Then
                            MediaGeral = "NF"
                        End If
                        PrimeiraNonota = True
                    Next

                    ' Exit For sits outside the If, so only the first matching situation row is
                    ' ever examined, whatever its situation.
                    For Each DRSit As DataRow In ListaDadosMatricula.Tables(0).Select("Ano = " & Ano & " AND FK_Aluno = " & DTA.FK_Aluno & " AND FK_Disciplina = " & disIDnt & " AND FK_ComponenteFormacao = " & IDCompNt & "")
                        If CInt(DRSit("Fk_SituacaoMatricula")) > 1 Then
                            If PrimeiraNonota = False Then
                                If MediaGeral = "--" Then
                                    ' The abbreviation replaces only a missing grade. "NF" is not
                                    ' kept for the endorsement column, while every other
                                    ' abbreviation is.
                                    MediaGeral = DRSit("Abreviatura")
                                    If MediaGeral = "NF" Then
                                        NotafotFaltas = ""
                                    Else
                                        NotafotFaltas = MediaGeral
                                    End If
                                End If
                            Else
                                ' When a grade was found, the situation is considered only if it
                                ' is dated on or after the period start, and it still applies only
                                ' if the cell is "--".
                                If CDate(UtilService.CDateMinha(DRSit("DataSituacao"))).Date >= DataInicioPeriodo.Date Then
                                    If MediaGeral = "--" Then
                                        MediaGeral = DRSit("Abreviatura")
                                        If MediaGeral = "NF" Then
                                            NotafotFaltas = ""
                                        Else
                                            NotafotFaltas = MediaGeral
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        Exit For
                    Next


                Else

                    ' The Integer row count is converted to text implicitly; three absence units
                    ' give "3". The module id of the entry is ignored here.
                    MediaGeral = ListaDados.Tables(0).Select("FK_Aluno = " & DTA.FK_Aluno & " AND FK_Disciplina = " & disIDnt & " AND FK_ComponenteFormacao = " & IDCompNt & "").Length
                    If MediaGeral = "0" Then
                        MediaGeral = "--"
                    End If
                End If

                listacampos.Add(MediaGeral)
            Next

            ' The endorsement column shows either the recorded situation abbreviation or the
            ' endorsement value of the enrolment.
            If MostraAverbamento = True Then
                Dim MostraAvarbamento As Boolean = True

                ''Averbamento do aluno??
                If NotafotFaltas = "EF" Then
                    ' An "EF" abbreviation is shown only when
                    ' VerificaAlunoExcluidoFaltasTodasDisciplinas returns True for the enrolment;
                    ' otherwise the endorsement value is used.
                    MostraAvarbamento = ServicoMISI.VerificaAlunoExcluidoFaltasTodasDisciplinas(DTA.IDMatricula)
                End If

                If NotafotFaltas <> "" And MostraAvarbamento = True Then
                    listacampos.Add(NotafotFaltas)
                Else
                    Dim averb As String = ""
                    ' The enrolment's endorsement code is wrapped in a one-item list and matched
                    ' against Codigo_Campo. The first match's Valor_Registo is shown, and no match
                    ' leaves the cell empty.
                    Dim ListaAverbamentoAluno As List(Of String) = New List(Of String) From {CStr(ServicoMatricula.GetAverbamentoMatricula(DTA.IDMatricula))}
                    Dim ListaAverbamentoFiltrada As List(Of DALDTOs.DTOGenericoPK_Valor)

                    ListaAverbamentoFiltrada = ListaValoresAverbamentoTurma.Where(Function(DesignacaoTurma) ListaAverbamentoAluno.Contains(DesignacaoTurma.Codigo_Campo)).ToList
                    If ListaAverbamentoFiltrada IsNot Nothing AndAlso ListaAverbamentoFiltrada.Count <> 0 Then
                        averb = ListaAverbamentoFiltrada(0).Valor_Registo
                    End If

                    listacampos.Add(averb)
                End If
            End If

            ' Rows.Add fills columns in order. An array longer than the column count raises an
            ' exception, and a shorter one leaves the trailing columns empty.
            dtpauta.Rows.Add(listacampos.ToArray)
            dtpauta.AcceptChanges()
        Next
        ' The Integer count is used as a condition, so any non-zero number of rows triggers the
        ' sort.
        If dtpauta.Rows.Count Then
            Dim dv As DataView = dtpauta.DefaultView
            If OrdemPautaAlfabetica Then
                dv.Sort = "Nome"
            Else
                ' When ImpNumeroProcesso is False this column holds the order number. Being Int32,
                ' it sorts numerically.
                dv.Sort = "NumProcesso"
            End If

            dtpauta = New DataTable
            ' ToTable copies the rows in the view's sorted order into a new table with the same
            ' columns.
            dtpauta = dv.ToTable

        End If

        Return dtpauta
    End Function
    

End Class

End Namespace
