' Reads and writes student module grades and enrolment line data through SubSonic queries and
' active-record objects. DaModulosTurmaDisciplina lists the modules of a discipline across a set
' of classes. DaDadosModuloTurmaDisciplinaAluno returns one student's grade rows for a module, and
' can switch to an earlier school year's enrolment line when the current grade is NULL or 0. The
' save methods form a chain: GravaDadosMatricula saves the enrolment line and can hand a DataSet
' to GravaDadosMatriculaModulosDataSet, which turns its rows into DTOs for
' GravaDadosMatriculaModulos. Each grade save logs the change first and then saves; for a nonzero
' grade it calls VerificaGravaNotaModuloDisciplinasAtrasadas, which copies the grade onto the
' matching module line of an earlier enrolment recorded in MatriculasRecuperadasLOG.
Imports Componentes.DAL
Imports System.Data
Imports SubSonic
Imports System.ServiceModel
Imports System.Data.SqlClient
Imports System.Transactions
Imports System.Web.Security
Imports System.Web.Mail
Imports System.Text.RegularExpressions
Imports System.Dynamic
Imports ServiceStack.Text
Imports ServiceStack.Text.Common
Imports System.Globalization

Imports MilaLia.Core.Extensions.Conversion
Imports MilaLia.Core.Extensions

Namespace DAL
    Partial Public Class MatriculaService

        ''' <summary>
        ''' Returns one table of modules (key, Codigo, designation) for the discipline in the
        ''' classes that DaLista3TurmasCurso gives for IDTurma and IDEscola. The SQL is built as
        ''' text: the SubSonic builder supplies SELECT, FROM and the joins, and WHERE, GROUP BY and
        ''' ORDER BY are appended by concatenation in that order. The text then runs through
        ''' ServicoUtil.GetDataSet on the SubSonicProvider default connection.
        ''' </summary>
        Public Function DaModulosTurmaDisciplina(ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, _
                                                 ByVal OrdemNaturalModulos As Boolean, ByVal IDEscola As Integer) As System.Data.DataSet
            Dim Query As String = ""
            Dim ListaPkTurmas As New List(Of Integer)
            Dim LstPkTurmas As TurmaService
            Dim ComandoSqlTurmas As String = ""

            Dim myModulos As New System.Data.DataSet

            LstPkTurmas = New TurmaService
            ' The IN list is seeded with 0 so it stays valid SQL even when no classes come back.
            ' For classes 12 and 15 it becomes "(0, 12, 15)", and for no classes it is "(0)".
            ComandoSqlTurmas = "(0"

            ListaPkTurmas = LstPkTurmas.DaLista3TurmasCurso(IDTurma, IDEscola)

            For i = 0 To ListaPkTurmas.Count - 1
                ComandoSqlTurmas = ComandoSqlTurmas & ", " & ListaPkTurmas(i)
            Next
            ComandoSqlTurmas = ComandoSqlTurmas & ")"

            ' In natural order, modules are sorted by ModuloCurricular.Numero. Numero is also in
            ' the GROUP BY so that the ORDER BY can use it on grouped rows.
            If OrdemNaturalModulos = True Then
                Query = DB.Select(ModuloCurricular.Columns.Pk_ModuloCurricular, ModuloCurricular.Columns.Codigo, ModuloCurricular.Columns.Designacao).From(OfertaCurricular.Schema) _
                        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                        .InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                        .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn) _
                        .BuildSqlStatement

                ' Distributions with CargaHoraria 0 are excluded here, so a module appears only if
                ' at least one of its distributions in these classes has nonzero hours. Grouping
                ' collapses a module repeated across classes into one row.
                Query = Query & "Where (" & MatrizCurricular.Columns.Fk_Disciplina & " = " & IDDisciplina & ") AND " _
                & "(" & OfertaCurricular.Columns.Fk_Turma & " IN " & ComandoSqlTurmas & ") AND (" _
                      & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.CargaHoraria & " <> 0) "

                Query = Query & "GROUP BY " & ModuloCurricular.Columns.Pk_ModuloCurricular & ", " _
                & ModuloCurricular.Columns.Codigo & ", " & ModuloCurricular.Columns.Designacao & ", " & Tables.ModuloCurricular & "." & ModuloCurricular.Columns.Numero & " "

                Query = Query & "ORDER BY " & Tables.ModuloCurricular & "." & ModuloCurricular.Columns.Numero & " "

                myModulos = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Query)

            Else

                ' In the other order, the Codigo column holds the highest DistribuicaoModulo.Ordem
                ' of the module across the classes. Callers reading Codigo therefore get that
                ' order number, not the module code.
                Query = DB.Select(ModuloCurricular.Columns.Pk_ModuloCurricular, "MAX (" & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & ") AS Codigo", ModuloCurricular.Columns.Designacao) _
                        .From(OfertaCurricular.Schema) _
                        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                        .InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                        .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn) _
                        .BuildSqlStatement

                Query = Query & "WHERE (C_MatrizCurricular.FK_Disciplina = " & IDDisciplina & ") " & _
                            "AND (M_OfertaCurricular.FK_Turma IN " & ComandoSqlTurmas & ")  "

                Query = Query & "GROUP BY " & ModuloCurricular.Columns.Pk_ModuloCurricular & ", " & ModuloCurricular.Columns.Designacao & " "

                ' Here exclusion is by order instead of hours: a module whose largest Ordem is 0
                ' is dropped, and the rest are sorted by that largest Ordem. For example, Ordem
                ' values 3 and 5 in two classes give Codigo 5.
                Query = Query + "HAVING (MAX(M_DistribuicaoModulo.Ordem) <> 0)"

                Query = Query + "ORDER BY MAX(M_DistribuicaoModulo.Ordem) "

                myModulos = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Query)

            End If

            DaModulosTurmaDisciplina = myModulos

        End Function
        ''' <summary>
        ''' Builds a one-table DataSet of the grade rows (key, grade, date text, recovery flag) for
        ''' one enrolment line and curricular module, sorted by DistribuicaoModulo.Ordem. The line
        ''' that is read can be swapped for the same student's line from an earlier school year when
        ''' the current grade is empty.
        ''' </summary>
        Public Function DaDadosModuloTurmaDisciplinaAluno(ByVal IDLinhaMatricula As Integer, ByVal IDModulo As Integer) As System.Data.DataSet
            Dim QueryDSNotasModulosAno As DataSet
            Dim QueryDSmedia As DataSet
            Dim QueryDSmediaAnterior As DataSet
            Dim DSTabelaModulos As New System.Data.DataTable
            DSTabelaModulos.Columns.Add("Pk_LinhaMatriculaModulo", GetType(Integer))
            DSTabelaModulos.Columns.Add("Nota", GetType(Double))
            DSTabelaModulos.Columns.Add("DataNota", GetType(String))
            DSTabelaModulos.Columns.Add("ProvaRecuperacao", GetType(Boolean))
            DSTabelaModulos.AcceptChanges()
            ' FKLinhaMatricula starts as the requested line and is the only value the search below
            ' can change. The final query always reads from whatever it holds.
            Dim FKLinhaMatricula As Integer = IDLinhaMatricula
            Dim Ano As Integer
            Dim NumOferta As Integer
            Dim Escola As Integer
            Dim FK_Aluno As Integer
            Dim FK_Ano As Integer
            Dim DataNota As String
            Dim ProvaRecuperacao As Boolean

            QueryDSmedia = New DataSet
            QueryDSmediaAnterior = New DataSet

            ' Gathers what is needed to look back in time: the line's school year, offer number,
            ' year level, school and student, plus the current grade of the module.
            QueryDSmedia = DB.Select(Turma.Columns.AnoLectivo, Turma.Columns.NumeroOfertaCurso, Turma.Columns.Fk_Ano, OfertaCurricular.Columns.Fk_Escola, Matricula.Columns.Fk_Aluno, LinhaMatriculaModulo.Columns.Nota) _
                                 .From(Matricula.Schema) _
                                 .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                                 .InnerJoin(LinhaMatriculaModulo.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
                                 .InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn) _
                                 .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, DistribuicaoModulo.Fk_OfertaCurricularColumn) _
                                 .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                                     .Where(LinhaMatricula.Columns.Pk_LinhaMatricula).IsEqualTo(FKLinhaMatricula).And(DistribuicaoModulo.Columns.Fk_ModuloCurricular).IsEqualTo(IDModulo).ExecuteDataSet

            'Se a nota do aluno a transitar para o ano lectivo actual estiver vazia, temos de a ir buscar
            If QueryDSmedia.Tables(0).Rows.Count <> 0 Then
                ' A grade of 0 counts as empty and starts the search in earlier school years. Only
                ' the first row is checked, and a NULL grade counts as empty too.
                If QueryDSmedia.Tables(0).Rows(0).Item("Nota") Is DBNull.Value OrElse CDbl(QueryDSmedia.Tables(0).Rows(0).Item("Nota")) = 0 Then
                    ' These five values become the filters of the earlier-year queries. They come
                    ' from the first row only, so if the line has several distributions of the
                    ' module, the others are ignored.
                    Ano = QueryDSmedia.Tables(0).Rows(0).Item("AnoLectivo")
                    NumOferta = QueryDSmedia.Tables(0).Rows(0).Item("NumeroOfertaCurso")
                    Escola = QueryDSmedia.Tables(0).Rows(0).Item("FK_Escola")
                    FK_Aluno = QueryDSmedia.Tables(0).Rows(0).Item("FK_Aluno")
                    FK_Ano = QueryDSmedia.Tables(0).Rows(0).Item("FK_Ano")
                    'procuramos nota no ano lectivo anterior ao que está em transição
                    'só 10º, 11º e 12º anos podem transitar entre ofertas e portanto é só nestes anos que faz sentido procurar por nota do modulo de um ano anterior

                    Select Case FK_Ano
                        ' FK_Ano 14 does no search and keeps the requested line. Any FK_Ano other
                        ' than 14, 15 or 16 also falls through with no search, since there is no
                        ' Case Else.
                        Case 14 '10º ano

                        Case 15 '11º
                            'procuramos nota no ano anterior
                            QueryDSmediaAnterior = DB.Select(LinhaMatricula.Columns.Pk_LinhaMatricula, LinhaMatriculaModulo.Columns.Nota) _
                                 .From(Matricula.Schema) _
                                 .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                                 .InnerJoin(LinhaMatriculaModulo.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
                                 .InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn) _
                                 .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, DistribuicaoModulo.Fk_OfertaCurricularColumn) _
                                 .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                                     .Where(Turma.Columns.AnoLectivo).IsEqualTo(Ano - 1) _
                                     .And(Turma.Columns.NumeroOfertaCurso).IsEqualTo(NumOferta) _
                                     .And(OfertaCurricular.Columns.Fk_Escola).IsEqualTo(Escola) _
                                     .And(Matricula.Columns.Fk_Aluno).IsEqualTo(FK_Aluno) _
                                     .And(DistribuicaoModulo.Columns.Fk_ModuloCurricular).IsEqualTo(IDModulo).ExecuteDataSet

                            ' The earlier line is taken only when its first row has a non-NULL,
                            ' nonzero grade; otherwise the requested line stays. With Ano 10, the
                            ' query above looked in school year 9.
                            If QueryDSmediaAnterior.Tables(0).Rows.Count > 0 AndAlso QueryDSmediaAnterior.Tables(0).Rows(0).Item("Nota") IsNot DBNull.Value AndAlso CDbl(QueryDSmediaAnterior.Tables(0).Rows(0).Item("Nota")) <> 0 Then
                                FKLinhaMatricula = QueryDSmediaAnterior.Tables(0).Rows(0).Item("Pk_LinhaMatricula")
                            End If

                        Case 16 '12º
                            'procuramos nota no ano anterior
                            QueryDSmediaAnterior = DB.Select(LinhaMatricula.Columns.Pk_LinhaMatricula, LinhaMatriculaModulo.Columns.Nota) _
                                 .From(Matricula.Schema) _
                                 .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                                 .InnerJoin(LinhaMatriculaModulo.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
                                 .InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn) _
                                 .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, DistribuicaoModulo.Fk_OfertaCurricularColumn) _
                                 .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                                     .Where(Turma.Columns.AnoLectivo).IsEqualTo(Ano - 1) _
                                     .And(Turma.Columns.NumeroOfertaCurso).IsEqualTo(NumOferta) _
                                     .And(OfertaCurricular.Columns.Fk_Escola).IsEqualTo(Escola) _
                                     .And(Matricula.Columns.Fk_Aluno).IsEqualTo(FK_Aluno) _
                                     .And(DistribuicaoModulo.Columns.Fk_ModuloCurricular).IsEqualTo(IDModulo).ExecuteDataSet

                            ' For FK_Ano 16 the search goes up to two years back. With Ano 10 it
                            ' tries year 9 first, and only if that gives no row or a NULL or 0
                            ' grade does it try year 8, with the same offer number, school and
                            ' student.
                            If QueryDSmediaAnterior.Tables(0).Rows.Count = 0 OrElse QueryDSmediaAnterior.Tables(0).Rows(0).Item("Nota") Is DBNull.Value OrElse CDbl(QueryDSmediaAnterior.Tables(0).Rows(0).Item("Nota")) = 0 Then
                                'se não encontrou nota para o 12º ano então procuramos a nota do anterior
                                'mas como no 12ª ano pode também transitar com duas disciplinas em atraso então é possível a nota corresponder ao 3ºano no 12º ano ( o número da matricula e o mesmo do 1º ano, ano corrente menos 2 anos )

                                QueryDSmediaAnterior = DB.Select(LinhaMatricula.Columns.Pk_LinhaMatricula, LinhaMatriculaModulo.Columns.Nota) _
                                     .From(Matricula.Schema) _
                                     .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                                     .InnerJoin(LinhaMatriculaModulo.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
                                     .InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn) _
                                     .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, DistribuicaoModulo.Fk_OfertaCurricularColumn) _
                                     .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                                         .Where(Turma.Columns.AnoLectivo).IsEqualTo(Ano - 2) _
                                         .And(Turma.Columns.NumeroOfertaCurso).IsEqualTo(NumOferta) _
                                         .And(OfertaCurricular.Columns.Fk_Escola).IsEqualTo(Escola) _
                                         .And(Matricula.Columns.Fk_Aluno).IsEqualTo(FK_Aluno) _
                                         .And(DistribuicaoModulo.Columns.Fk_ModuloCurricular).IsEqualTo(IDModulo).ExecuteDataSet

                                If QueryDSmediaAnterior.Tables(0).Rows.Count > 0 AndAlso QueryDSmediaAnterior.Tables(0).Rows(0).Item("Nota") IsNot DBNull.Value AndAlso CDbl(QueryDSmediaAnterior.Tables(0).Rows(0).Item("Nota")) <> 0 Then
                                    FKLinhaMatricula = QueryDSmediaAnterior.Tables(0).Rows(0).Item("Pk_LinhaMatricula")
                                End If

                            Else
                                ' Year Ano - 1 had a usable grade, so its line is used and year
                                ' Ano - 2 is not queried.
                                FKLinhaMatricula = QueryDSmediaAnterior.Tables(0).Rows(0).Item("Pk_LinhaMatricula")
                            End If

                    End Select
                End If
            End If

            ' Reads every distribution of the module on the chosen line. More than one row can
            ' come back, and OrderAsc on Ordem fixes their order in the result.
            QueryDSNotasModulosAno = DB.Select(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo, LinhaMatriculaModulo.Columns.Nota, LinhaMatriculaModulo.Columns.DataNota, LinhaMatriculaModulo.Columns.ProvaRecuperacao) _
                                 .From(LinhaMatriculaModulo.Schema) _
                                 .InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn) _
                                 .Where(LinhaMatriculaModulo.Columns.Fk_LinhaMatricula).IsEqualTo(FKLinhaMatricula).And(DistribuicaoModulo.Columns.Fk_ModuloCurricular).IsEqualTo(IDModulo) _
                                .OrderAsc(DistribuicaoModulo.Columns.Ordem).ExecuteDataSet

            For Each Registo As System.Data.DataRow In QueryDSNotasModulosAno.Tables(0).Rows
                If Registo.Item("DataNota") Is DBNull.Value Then
                    DataNota = ""
                Else
                    ' Only the text before the first space is parsed, so a trailing time part is
                    ' dropped. The date part must match dd-MM-yyyy exactly or ParseExact throws a
                    ' FormatException. Assigning the parsed Date to the String variable formats it
                    ' with the current culture.
                    Dim DataNotaComHoras() As String = Split(Registo.Item("DataNota"), " ")
                    DataNota = CDate(Date.ParseExact(DataNotaComHoras(0), "dd-MM-yyyy", System.Globalization.DateTimeFormatInfo.InvariantInfo))
                End If

                ProvaRecuperacao = False
                ' A NULL recovery flag is returned as False.
                If Registo.Item("ProvaRecuperacao") IsNot DBNull.Value Then ProvaRecuperacao = Registo.Item("ProvaRecuperacao")
                DSTabelaModulos.Rows.Add(Registo.Item("Pk_LinhaMatriculaModulo"), Registo.Item("Nota"), DataNota, ProvaRecuperacao)
                DSTabelaModulos.AcceptChanges()
            Next

            Dim myDADados As New DataSet

            ' The table goes into a new DataSet, so callers always get exactly one table, which is
            ' empty when no rows matched.
            myDADados.Tables.Add(DSTabelaModulos)

            DaDadosModuloTurmaDisciplinaAluno = myDADados

        End Function

        ''' <summary>
        ''' Verifica a existencia de disciplinas em atraso e atribui nota e data ao modulo correspondente
        ''' </summary>
        Private Sub VerificaGravaNotaModuloDisciplinasAtrasadas(PKlinhaMatricula As Integer, PKLinhaMatriculaModulo As Integer,
                                            Nota As Double, DataNota As String)

            Dim LinhaMatric As New LinhaMatricula(PKlinhaMatricula)

            Dim FKMat As Integer = LinhaMatric.Fk_Matricula
            ' For an Integer, = Nothing is the same as = 0, so an enrolment key of 0 ends the
            ' method without changes.
            If FKMat = Nothing Then
                Exit Sub
            End If

            'Pesquisamos se a matricula em causa foi matriculada como repetente ou com disciplinas em atraso
            Dim Query As DataSet = DB.Select(MatriculasRecuperadasLOG.Columns.Fk_Matricula1Antiga, MatriculasRecuperadasLOG.Columns.Fk_Matricula2Antiga, MatriculasRecuperadasLOG.Columns.Fk_Matricula3Antiga) _
                .From(MatriculasRecuperadasLOG.Schema) _
                .Where(MatriculasRecuperadasLOG.Columns.Fk_Matricula1Nova).IsEqualTo(FKMat) _
                                                                    .Or(MatriculasRecuperadasLOG.Columns.Fk_Matricula2Nova).IsEqualTo(FKMat) _
                                                                    .Or(MatriculasRecuperadasLOG.Columns.Fk_Matricula3Nova).IsEqualTo(FKMat) _
                                                                    .ExecuteDataSet

            ' Collects the old enrolment keys from every log row in which this enrolment is the
            ' first, second or third new one. Zero and NULL entries are skipped and duplicates are
            ' kept out, so log rows (7, 9, NULL) and (9, 0, 11) give [7, 9, 11].
            Dim PKMatAntigas As New List(Of Integer)


            For Each Registo As DataRow In Query.Tables(0).Rows
                Dim PKMatricula1 As Integer = 0
                Dim PKMatricula2 As Integer = 0
                Dim PKMatricula3 As Integer = 0
                If Not Registo("Fk_Matricula1Antiga") Is DBNull.Value Then PKMatricula1 = Registo("Fk_Matricula1Antiga")
                If Not Registo("Fk_Matricula2Antiga") Is DBNull.Value Then PKMatricula2 = Registo("Fk_Matricula2Antiga")
                If Not Registo("Fk_Matricula3Antiga") Is DBNull.Value Then PKMatricula3 = Registo("Fk_Matricula3Antiga")

                If PKMatricula1 <> 0 Then
                    If Not PKMatAntigas.Contains(PKMatricula1) Then PKMatAntigas.Add(PKMatricula1)
                End If
                If PKMatricula2 <> 0 Then
                    If Not PKMatAntigas.Contains(PKMatricula2) Then PKMatAntigas.Add(PKMatricula2)
                End If
                If PKMatricula3 <> 0 Then
                    If Not PKMatAntigas.Contains(PKMatricula3) Then PKMatAntigas.Add(PKMatricula3)
                End If
            Next

            ' With no old enrolment there is no earlier module line to update.
            If PKMatAntigas.Count = 0 Then Exit Sub

            Dim FKDisciplina As Integer = 0
            Dim FKCompFormacao As Integer = 0
            Dim FKModulo As Integer = 0

            ' Identifies the graded module line by module, discipline and training component.
            ' These are the keys used to find its counterpart in the old enrolments.
            Query = DB.Select(DistribuicaoModulo.Columns.Fk_ModuloCurricular, MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_ComponenteFormacao) _
                       .From(LinhaMatriculaModulo.Schema) _
                       .InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn) _
                       .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, DistribuicaoModulo.Fk_OfertaCurricularColumn) _
                       .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                       .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                           .Where(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo).IsEqualTo(PKLinhaMatriculaModulo) _
                       .ExecuteDataSet

            ' If several rows came back, the last non-NULL value of each column would win, since
            ' each row overwrites the variables.
            For Each Registo As DataRow In Query.Tables(0).Rows
                If Not Registo("FK_ModuloCurricular") Is DBNull.Value Then FKModulo = Registo("FK_ModuloCurricular")
                If Not Registo("Fk_Disciplina") Is DBNull.Value Then FKDisciplina = Registo("Fk_Disciplina")
                If Not Registo("Fk_ComponenteFormacao") Is DBNull.Value Then FKCompFormacao = Registo("Fk_ComponenteFormacao")
            Next

            ' If any of the three is still 0, because no row came back or a column was NULL, the
            ' method stops.
            If FKModulo = 0 Or FKDisciplina = 0 Or FKCompFormacao = 0 Then Exit Sub


            ' Finds the module lines of the old enrolments for the same module, discipline and
            ' component, with their hours. The query has no ORDER BY, so the row order below is
            ' whatever the database returns.
            Query = DB.Select(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo, DistribuicaoModulo.CargaHorariaColumn.QualifiedName) _
                        .From(LinhaMatriculaModulo.Schema) _
                        .InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn) _
                        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, DistribuicaoModulo.Fk_OfertaCurricularColumn) _
                        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                        .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaModulo.Fk_LinhaMatriculaColumn) _
                            .Where(LinhaMatricula.Columns.Fk_Matricula).In(PKMatAntigas) _
                                .And(DistribuicaoModulo.Columns.Fk_ModuloCurricular).IsEqualTo(FKModulo) _
                                .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(FKDisciplina) _
                                .And(MatrizCurricular.Columns.Fk_ComponenteFormacao).IsEqualTo(FKCompFormacao) _
                        .ExecuteDataSet

            ' Only the first row with CargaHoraria greater than 1 is touched; NULL hours and
            ' values up to 1 are skipped. Every path that handles a qualifying row ends with Exit
            ' Sub, so at most one old line is written per call.
            For Each Registo As DataRow In Query.Tables(0).Rows
                If Registo.Item("CargaHoraria") Is DBNull.Value Then
                    'se não houver CargaHoraria definida significa o modulo não é para dar 
                ElseIf CDbl(Registo.Item("CargaHoraria")) > 1 Then
                    Dim LinhaMatricModuloAtraso As New LinhaMatriculaModulo(CInt(Registo.Item("Pk_LinhaMatriculaModulo")))
                    'Se nota igual ao valor existente no BD então não necessita de ser actualizada
                    If LinhaMatricModuloAtraso.NotaHasValue Then
                        ' An unchanged grade ends the method without saving or writing the date,
                        ' and later rows are not checked.
                        If LinhaMatricModuloAtraso.Nota = Nota Then Exit Sub
                    End If

                    LinhaMatricModuloAtraso.Nota = Nota

                    ' An empty date text clears the stored date instead of being parsed.
                    If DataNota = "" Then
                        LinhaMatricModuloAtraso.DataNotaHasValue = False
                    Else
                        LinhaMatricModuloAtraso.DataNota = UtilService.CDateMinha(DataNota)
                    End If
                    ' The fixed text passed to Save tags these writes as grades copied from a
                    ' later enrolment.
                    LinhaMatricModuloAtraso.Save("NOTA POR MODULO ATRASADO")
                    Exit Sub
                End If
            Next
        End Sub

        ''' <summary>
        ''' Saves one module grade and its date, logging the change first. The log call runs before
        ''' the fields are set, so LogService receives the entity still holding its stored values
        ''' along with the new ones.
        ''' </summary>
        Public Sub GravaNotaLinhaMatriculaModulo(ByVal PK_LinhaMatriculaModulo As Integer, ByVal MenuDeOrigem As String,
                                                ByVal Nota As Double, ByVal DataNota As String, ByVal EnderecoIP As String, ByVal Utilizador As String)

            Dim LinhaMatModEmcausa As New LinhaMatriculaModulo(PK_LinhaMatriculaModulo)
            Dim LogService As New LogService

            LogService.SaveLogAlteracaoNotas(LinhaMatModEmcausa, Nota, DataNota, "ALTEROU REGISTO NOTA MODULO - " & MenuDeOrigem, EnderecoIP, Utilizador)

            LinhaMatModEmcausa.Nota = Nota
            ' An empty DataNota clears the date; any other text is parsed by
            ' UtilService.CDateMinha.
            If DataNota = "" Then
                LinhaMatModEmcausa.DataNotaHasValue = False
            Else
                LinhaMatModEmcausa.DataNota = UtilService.CDateMinha(DataNota)
            End If

            ' The save tag is the IP and user joined by "»" and cut to 50 characters. For example,
            ' a 15-character IP and a 40-character user give 56 characters, so the last 6
            ' characters of the user name are lost.
            LinhaMatModEmcausa.Save(Mid(EnderecoIP & "»" & Utilizador, 1, 50))

            'Se foi atribuida nota então pode haver disciplinas em çatraso para actualizar a nota
            If Nota <> 0 Then VerificaGravaNotaModuloDisciplinasAtrasadas(LinhaMatModEmcausa.Fk_LinhaMatricula, PK_LinhaMatriculaModulo, Nota, DataNota)

        End Sub

        ''' <summary>
        ''' Saves a batch of module grades, one module line per DTO. Items are processed in list
        ''' order, and each is loaded, logged, changed and saved before the next one is loaded.
        ''' </summary>
        Public Sub GravaDadosMatriculaModulos(ByVal Lista As List(Of BriteRix.DALDTOs.DTOMatriculaDeAlunoEmModulo), ByVal AnoLectivoActivo As Integer,
            ByVal IDEscola As Integer, ByVal MenudeOrigem As String, ByVal EnderecoIP As String, ByVal Utilizador As String)

            Dim LogService As New LogService

            For Each item In Lista
                Dim LinhaMatModEmcausa As New LinhaMatriculaModulo(item.Pk_LinhaMatriculaModulo)
                ' A DBNull date is logged as an empty string. As in GravaNotaLinhaMatriculaModulo,
                ' the entity is logged before any of its fields change.
                LogService.SaveLogAlteracaoNotas(LinhaMatModEmcausa, item.Nota,
                                                 If(item.DataNota Is DBNull.Value, "", item.DataNota),
                                                 "ALTEROU REGISTO NOTA MODULO - " & MenudeOrigem, EnderecoIP, Utilizador)

                LinhaMatModEmcausa.Nota = item.Nota

                If item.DataNota Is DBNull.Value Then
                    LinhaMatModEmcausa.DataNotaHasValue = False
                Else
                    ' The literal "  -  -" is treated like an empty date and clears the stored
                    ' value rather than being parsed.
                    If item.DataNota = "  -  -" Or item.DataNota = "" Then
                        LinhaMatModEmcausa.DataNotaHasValue = False
                    Else
                        LinhaMatModEmcausa.DataNota = UtilService.CDateMinha(item.DataNota)
                    End If
                End If

                ' A nonzero grade always stores the recovery-exam flag as False; only a grade of 0
                ' keeps the flag sent in the DTO.
                If item.Nota <> 0 Then
                    LinhaMatModEmcausa.ProvaRecuperacao = False
                Else
                    LinhaMatModEmcausa.ProvaRecuperacao = item.ProvaRecuperacao
                End If

                LinhaMatModEmcausa.NotaPorEquivalencia = item.Nota_PorEquivalencia

                LinhaMatModEmcausa.Save(Mid(EnderecoIP & "»" & Utilizador, 1, 50))
                ' InsereAlunoProvaRecuperacao runs after the save and is driven by the DTO's flag
                ' as sent, not by the value just stored.
                If item.ProvaRecuperacao = True Then
                    InsereAlunoProvaRecuperacao(LinhaMatModEmcausa.Pk_LinhaMatriculaModulo, AnoLectivoActivo, IDEscola)

                End If

                'Se foi atribuida nota então pode haver disciplinas em çatraso para actualizar a nota
                If item.Nota <> 0 Then VerificaGravaNotaModuloDisciplinasAtrasadas(LinhaMatModEmcausa.Fk_LinhaMatricula,
                                                                                   item.Pk_LinhaMatriculaModulo, item.Nota,
                                                                                   If(item.DataNota Is DBNull.Value OrElse item.DataNota = "  -  -", "", item.DataNota))

            Next
        End Sub
        ''' <summary>
        ''' Sets the module situation and its date on an existing module line. IsNew means no stored
        ''' row was loaded for the key, and the method returns rather than create one. A blank or
        ''' whitespace-only date clears the stored date; otherwise only the date part of the parsed
        ''' value is kept, dropping any time.
        ''' </summary>
        Public Sub SaveSituacaoMatriculaModulo(ByVal PKLinhaMatricModulo As Integer, ByVal FKSituacao As Integer,
                                         ByVal DataSituacao As String, ByVal LogUtilizadorIP As String)

            Dim LinhaModulo As New LinhaMatriculaModulo(PKLinhaMatricModulo)

            If LinhaModulo.IsNew Then Exit Sub

            LinhaModulo.Fk_SituacaoModulo = FKSituacao
            If Trim(DataSituacao) = "" Then
                LinhaModulo.DataSituacaoModuloHasValue = False
            Else
                LinhaModulo.DataSituacaoModulo = UtilService.CDateMinha(DataSituacao).Date
            End If

            LinhaModulo.Save(LogUtilizadorIP)
        End Sub
        ''' <summary>
        ''' Converts the rows of the DataSet's first table into DTOs and hands the whole list to
        ''' GravaDadosMatriculaModulos, so logging, recovery-exam handling and the earlier-enrolment
        ''' copy all happen there. Each row needs Pk_LinhaMatriculaModulo and DataNota columns.
        ''' </summary>
        Public Sub GravaDadosMatriculaModulosDataSet(ByVal DSModulos As System.Data.DataSet, ByVal AnoLectivoActivo As Integer,
            ByVal IDEscola As Integer, ByVal MenuOrigem As String, ByVal EnderecoIP As String, ByVal Utilizador As String)
            Dim ListaModulos = New List(Of BriteRix.DALDTOs.DTOMatriculaDeAlunoEmModulo)
            Dim dataNota As String
            For Each row As System.Data.DataRow In DSModulos.Tables(0).Rows
                dataNota = ""
                ' A NULL date becomes "", which the batch save treats as no date.
                If row("DataNota") IsNot DBNull.Value Then dataNota = CStr(row("DataNota"))
                ' Grade, recovery flag and NotaPorEquivalencia are read with DataRows.Try, passing
                ' 0.0, False and False. The remaining constructor arguments are fixed empty or
                ' zero values.
                ListaModulos.Add(New BriteRix.DALDTOs.DTOMatriculaDeAlunoEmModulo(
                                CInt(row(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo)),
                                "",
                                MilaLia.Core.Extensions.Data.DataRows.Try(row, "Nota", 0.0),
                                dataNota,
                                0,
                                MilaLia.Core.Extensions.Data.DataRows.Try(row, "ProvaRecuperacao", False),
                                MilaLia.Core.Extensions.Data.DataRows.Try(row, LinhaMatriculaModulo.Columns.NotaPorEquivalencia, False),
                                "",
                                0.0,
                                0,
                                ""
                                ))

            Next
            GravaDadosMatriculaModulos(ListaModulos, AnoLectivoActivo, IDEscola, MenuOrigem, EnderecoIP, Utilizador)

        End Sub


        ''' <summary>
        ''' Creates or updates an enrolment line and, when GravarModulos is True, then saves its
        ''' module grades from DSModulos. The line is saved before the modules. Its Save tag is the
        ''' user name alone, unlike the module saves, which use IP and user.
        ''' </summary>
        Public Sub GravaDadosMatricula(ByVal IDMatricula As Integer, ByVal IDLinhaMatricula As Integer,
            ByVal IDOfertaCurricular As Integer, ByVal Turno As Integer, ByVal Situacao As Integer, ByVal DataSituacao As String,
            ByVal DSModulos As System.Data.DataSet, ByVal AnoLectivoActivo As Integer, ByVal GravarModulos As Boolean,
            ByVal IDEscola As Integer, ByVal MenuOrigem As String, ByVal EnderecoIP As String, ByVal Utilizador As String)

            Dim myLigacao As New LinhaMatricula(IDLinhaMatricula)
            Dim IDOFERTATURNO As Integer

            ' Offer and shift are resolved to one key by DaIdOfertaTurno and stored as
            ' Fk_OfertaTurno.
            IDOFERTATURNO = DaIdOfertaTurno(IDOfertaCurricular, Turno)

            ' The parent enrolment is set only when IDLinhaMatricula is 0; an existing line keeps
            ' its Fk_Matricula.
            If IDLinhaMatricula = 0 Then myLigacao.Fk_Matricula = IDMatricula
            myLigacao.Fk_OfertaTurno = IDOFERTATURNO
            myLigacao.Fk_SituacaoMatricula = Situacao
            If DataSituacao = "" Then
                myLigacao.DataSituacaoHasValue = False
            Else
                myLigacao.DataSituacao = UtilService.CDateMinha(DataSituacao)
            End If

            myLigacao.Save(Utilizador)

            ' When GravarModulos is False, DSModulos is never read.
            If GravarModulos Then GravaDadosMatriculaModulosDataSet(DSModulos, AnoLectivoActivo, IDEscola, MenuOrigem, EnderecoIP, Utilizador)


        End Sub

    End Class
End Namespace
