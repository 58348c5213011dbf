Imports BriteRix.DALDTOs
Imports MilaLia.Core.Extensions.Data

Namespace DAL
    ''' <summary>
    ''' The curricular modules of the vocational subjects: how they are spread over a course's
    ''' classes (M_DistribuicaoModulo), their loads, the year a student took them, the hours he
    ''' attended and the grades of a class in one module.
    ''' </summary>
    Public Class ModuloService

        ''' <summary>
        ''' Connection string of the same "SubSonicProvider" provider the record classes use, so the
        ''' raw SQL here and the SubSonic queries reach one database. It is read again on every
        ''' access.
        ''' </summary>
        Private Shared ReadOnly Property Cnn As String
            Get
                Return DataService.GetInstance("SubSonicProvider").DefaultConnectionString
            End Get
        End Property

        ''' <summary>The distribution of a module in a curricular offer (0 when the offer does not have it).</summary>
        Public Function DaIDDistribuicaoModulo(ByVal IDOfertaCurricular As Integer, ByVal IDModuloCurricular As Integer) As Integer
            ' Reads the distribution keys that match both the offer and the module. If the offer
            ' has the module more than once, the first id in the list is returned.
            Dim ids As List(Of Integer) = DB.Select(DistribuicaoModulo.Columns.Pk_DistribuicaoModulo).From(DistribuicaoModulo.Schema) _
                .Where(DistribuicaoModulo.Columns.Fk_OfertaCurricular).IsEqualTo(IDOfertaCurricular) _
                .And(DistribuicaoModulo.Columns.Fk_ModuloCurricular).IsEqualTo(IDModuloCurricular).ExecuteDataSet.Tables(0).Distinct(DistribuicaoModulo.Columns.Pk_DistribuicaoModulo)
            ' An empty result gives 0. Callers can treat 0 as "this offer has no distribution of
            ' the module".
            Return If(ids.Count = 0, 0, ids(0))
        End Function

        ''' <summary>
        ''' Shared lookup behind DaIDAnoDoModulo and DaAnoDoModulo. It follows the module line
        ''' through its distribution, offer and curricular distribution to the class, and returns
        ''' the class's AnoLectivo together with the distribution's Ano. It returns Nothing when no
        ''' row matches, for example for id 0. When several rows match, the first is used.
        ''' </summary>
        Private Shared Function DadosDoModuloMatriculado(ByVal IDLinhaMatriculaModulo As Integer) As DataRow
            Dim dt As DataTable = MilaLia.Core.SQL.Q(Cnn,
                "SELECT M_Turma.AnoLectivo, C_DistribuicaoCurricular.Ano FROM M_LinhaMatriculaModulo " &
                "INNER JOIN M_DistribuicaoModulo ON M_LinhaMatriculaModulo.FK_DistribuicaoModulo = M_DistribuicaoModulo.PK_DistribuicaoModulo " &
                "INNER JOIN M_OfertaCurricular ON M_DistribuicaoModulo.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular " &
                "INNER JOIN C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular " &
                "INNER JOIN M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma WHERE M_LinhaMatriculaModulo.PK_LinhaMatriculaModulo = @LMM",
                MilaLia.Core.SQL.Parameter("@LMM", IDLinhaMatriculaModulo))
            Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0))
        End Function

        ''' <summary>The school year in which a student's module enrolment was made (0 when unknown).</summary>
        Public Shared Function DaIDAnoDoModulo(ByVal IDLinhaMatriculaModulo As Integer) As Integer
            ' Each of the two public helpers runs this query on its own, so asking for both values
            ' costs two round trips.
            Dim r As DataRow = DadosDoModuloMatriculado(IDLinhaMatriculaModulo)
            Return If(r Is Nothing, 0, r.Try(Of Integer)("AnoLectivo", 0))
        End Function

        ''' <summary>The course year (1, 2 or 3) of a student's module enrolment, as text ("" when unknown).</summary>
        Public Shared Function DaAnoDoModulo(ByVal IDLinhaMatriculaModulo As Integer) As String
            Dim r As DataRow = DadosDoModuloMatriculado(IDLinhaMatriculaModulo)
            ' If a row exists but Ano reads as 0, the text is "0". The empty string comes only
            ' when no row is found.
            Return If(r Is Nothing, "", CStr(r.Try(Of Integer)("Ano", 0)))
        End Function

        ''' <summary>
        ''' True when the student also has the module (same code) in a later school year of the
        ''' same course offer (NumeroOfertaCurso), in the same subject and training component.
        ''' </summary>
        Public Shared Function VerificaMatriculaModuloNosAnosPosteriores(ByVal IDAluno As Integer, ByVal IDDisciplina As Integer, ByVal IDComponenteFormacao As Integer,
                                                                         ByVal CodigoModulo As String, ByVal IDLinhaMatriculaModulo As Integer, ByVal NumeroOfertaCurso As Integer) As Boolean
            ' This is the school year of the given enrolment. If the line has no row, it is 0, and
            ' then "AnoLectivo > 0" below counts the code in any year.
            Dim ano As Integer = DaIDAnoDoModulo(IDLinhaMatriculaModulo)
            ' Counts the student's module lines through the joins from enrolment to class,
            ' filtered by subject, training component, module code, course-offer number and a
            ' school year after @Ano. The given line itself never matches, because its own year is
            ' not greater. Concatenating "" turns a Nothing code into an empty string, so the
            ' parameter is never null.
            Dim n As Integer = MilaLia.Core.SQL.S(Of Integer)(Cnn,
                "SELECT COUNT(*) FROM M_LinhaMatriculaModulo " &
                "INNER JOIN M_LinhaMatricula ON M_LinhaMatriculaModulo.FK_LinhaMatricula = M_LinhaMatricula.PK_LinhaMatricula " &
                "INNER JOIN M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula " &
                "INNER JOIN M_DistribuicaoModulo ON M_LinhaMatriculaModulo.FK_DistribuicaoModulo = M_DistribuicaoModulo.PK_DistribuicaoModulo " &
                "INNER JOIN C_ModuloCurricular ON M_DistribuicaoModulo.FK_ModuloCurricular = C_ModuloCurricular.PK_ModuloCurricular " &
                "INNER JOIN M_OfertaCurricular ON M_DistribuicaoModulo.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular " &
                "INNER JOIN C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular " &
                "INNER JOIN C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular " &
                "INNER JOIN M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma " &
                "WHERE M_Matricula.FK_Aluno = @Aluno AND C_MatrizCurricular.FK_Disciplina = @Disciplina AND C_MatrizCurricular.FK_ComponenteFormacao = @Componente " &
                "AND C_ModuloCurricular.Codigo = @Codigo AND M_Turma.NumeroOfertaCurso = @Oferta AND M_Turma.AnoLectivo > @Ano",
                MilaLia.Core.SQL.Parameter("@Aluno", IDAluno), MilaLia.Core.SQL.Parameter("@Disciplina", IDDisciplina), MilaLia.Core.SQL.Parameter("@Componente", IDComponenteFormacao),
                MilaLia.Core.SQL.Parameter("@Codigo", CodigoModulo & ""), MilaLia.Core.SQL.Parameter("@Oferta", NumeroOfertaCurso), MilaLia.Core.SQL.Parameter("@Ano", ano))
            ' A single match in any later year is enough to return True.
            Return n > 0
        End Function

#Region "Cargas horárias"
        ''' <summary>The module's load in a class: {hours, lesson times} (zeros when the class does not have it).</summary>
        Public Function GetCargaHorariaModulo(ByVal IDTurma As Integer, ByVal IDModulo As Integer, ByVal IDDisciplina As Integer, ByVal IDComponenteFormacao As Integer) As List(Of Double)
            ' The filter fixes the class, module, subject and component. When several
            ' distributions match, their loads are summed: for example, rows with 30 and 20 hours
            ' give 50 hours.
            Dim dt As DataTable = CargasModulos("M_OfertaCurricular.FK_Turma = @Turma AND M_DistribuicaoModulo.FK_ModuloCurricular = @Modulo AND C_MatrizCurricular.FK_Disciplina = @Disciplina AND C_MatrizCurricular.FK_ComponenteFormacao = @Componente",
                MilaLia.Core.SQL.Parameter("@Turma", IDTurma), MilaLia.Core.SQL.Parameter("@Modulo", IDModulo),
                MilaLia.Core.SQL.Parameter("@Disciplina", IDDisciplina), MilaLia.Core.SQL.Parameter("@Componente", IDComponenteFormacao))
            ' Index 0 holds the hours and index 1 the lesson times. When no rows match, the result
            ' is {0, 0}.
            Return New List(Of Double) From {dt.Rows.Cast(Of DataRow).Sum(Function(r) r.Try(Of Double)("CargaHoraria", 0)),
                                             dt.Rows.Cast(Of DataRow).Sum(Function(r) r.Try(Of Double)("CargaHorariaTempos", 0))}
        End Function

        ''' <summary>
        ''' Each module of a matrix over all classes of a course offer (NumeroOfertaCurso): its
        ''' hours and lesson times added up, by module.
        ''' </summary>
        Public Function GetCargaHorariaModuloTotal(ByVal NumeroOfertaCurso As Integer, ByVal IDMatrizCurricular As Integer) As Dictionary(Of Integer, List(Of Double))
            ' Reads every class that shares the NumeroOfertaCurso, for example the classes of
            ' years 1 to 3 of one course intake, limited to one matrix.
            Dim dt As DataTable = CargasModulos("M_Turma.NumeroOfertaCurso = @Oferta AND C_MatrizCurricular.PK_MatrizCurricular = @Matriz",
                MilaLia.Core.SQL.Parameter("@Oferta", NumeroOfertaCurso), MilaLia.Core.SQL.Parameter("@Matriz", IDMatrizCurricular))
            Dim cargas As New Dictionary(Of Integer, List(Of Double))
            For Each r As DataRow In dt.Rows
                Dim idModulo As Integer = r.Try(Of Integer)("FK_ModuloCurricular", 0)
                ' The first row of a module creates {0, 0}, and later rows for the same module add
                ' to it. For example, 25 hours in the year-1 class and 25 in the year-2 class give
                ' 50.
                If Not cargas.ContainsKey(idModulo) Then cargas.Add(idModulo, New List(Of Double) From {0, 0})
                cargas(idModulo)(0) += r.Try(Of Double)("CargaHoraria", 0)
                cargas(idModulo)(1) += r.Try(Of Double)("CargaHorariaTempos", 0)
            Next
            Return cargas
        End Function

        ''' <summary>
        ''' Filtro is appended to the SQL text after WHERE. It may only name columns of the joined
        ''' tables (M_DistribuicaoModulo, M_OfertaCurricular, C_DistribuicaoCurricular,
        ''' C_MatrizCurricular and M_Turma), and it takes its values through Parametros.
        ''' </summary>
        Private Shared Function CargasModulos(ByVal Filtro As String, ByVal ParamArray Parametros() As SqlClient.SqlParameter) As DataTable
            Return MilaLia.Core.SQL.Q(Cnn,
                "SELECT M_DistribuicaoModulo.FK_ModuloCurricular, M_DistribuicaoModulo.CargaHoraria, M_DistribuicaoModulo.CargaHorariaTempos FROM M_DistribuicaoModulo " &
                "INNER JOIN M_OfertaCurricular ON M_DistribuicaoModulo.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular " &
                "INNER JOIN C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular " &
                "INNER JOIN C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular " &
                "INNER JOIN M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma WHERE " & Filtro, Parametros)
        End Function
#End Region

#Region "Módulos de uma disciplina num curso"
        ''' <summary>The modules a subject has over the classes of a course (one per year).</summary>
        Public Function DaListaModulos3AnosCursoPelaDisciplina(ByVal Turmas As List(Of Integer), ByVal IDDisciplina As Integer, ByVal IDOfertaCurricular As Integer) As List(Of Integer)
            Dim modulos As New List(Of Integer)
            ' Passing matrix 0 leaves the query unfiltered by matrix. Passing True selects the
            ' natural order, so the list follows module Numero. Only the first three class ids are
            ' read, and ids of 0 are skipped.
            For Each m In ModulosDisciplina(Turmas, IDDisciplina, 0, True)
                If Not modulos.Contains(m.FK_ModuloCurricular) Then modulos.Add(m.FK_ModuloCurricular)
            Next
            Return modulos
        End Function

        ''' <summary>
        ''' The modules of a subject (of a matrix, when one is given) over a course's three classes,
        ''' with the hours of each in each year and in total; in the natural order (by number) or
        ''' in the order of the distribution.
        ''' </summary>
        Public Function DaListaModulosDisciplinaDisponivel(ByVal IDTurma1 As Integer, ByVal IDTurma2 As Integer, ByVal IDTurma3 As Integer, ByVal IDDisciplina As Integer, ByVal IDMatrizCurricular As Integer, ByVal OrdemNatural As Boolean) As List(Of DTOModulosDisciplina)
            ' The list position of each class id becomes its year. A 0 for a missing year leaves
            ' that year's hours at 0.
            Return ModulosDisciplina(New List(Of Integer) From {IDTurma1, IDTurma2, IDTurma3}, IDDisciplina, IDMatrizCurricular, OrdemNatural)
        End Function

        ''' <summary>Same as DaListaModulosDisciplinaDisponivel as a table, with each year's order and the module each one requires (Precedencias).</summary>
        Public Function DaListaModulosDisciplinaDisponivelDataTable(ByVal IDTurma1 As Integer, ByVal IDTurma2 As Integer, ByVal IDTurma3 As Integer, ByVal IDDisciplina As Integer, ByVal IDMatrizCurricular As Integer, ByVal OrdemNatural As Boolean) As DataTable
            ' The row values added further down are passed in exactly this column order. Adding or
            ' moving a column here means changing the Rows.Add call to match.
            Dim dt As New DataTable
            dt.Columns.Add("FK_ModuloCurricular", GetType(Integer))
            dt.Columns.Add("Codigo", GetType(String))
            dt.Columns.Add("Designacao", GetType(String))
            dt.Columns.Add("Precedencias", GetType(Integer))
            dt.Columns.Add("CargaHoraria", GetType(Double))
            For Each c In {"1", "2", "3"}
                dt.Columns.Add("Horas" & c & "Ano", GetType(Double))
                dt.Columns.Add("Ordem" & c & "Ano", GetType(Integer))
            Next
            dt.Columns.Add("HorasTotal", GetType(Double))
            ' For each module, ordens holds its distribution Ordem in years 1 to 3, with 0 where
            ' the module is absent. precedencias holds the first non-zero Precedencia found, with
            ' year 1 scanned first.
            Dim ordens As New Dictionary(Of Integer, Integer())
            Dim precedencias As New Dictionary(Of Integer, Object)
            Dim turmas() As Integer = {IDTurma1, IDTurma2, IDTurma3}
            For ano As Integer = 0 To 2
                ' Unlike ModulosDisciplina, this loop does not skip a class id of 0.
                For Each r As DataRow In LinhasModulos(turmas(ano), IDDisciplina, IDMatrizCurricular).Rows
                    Dim idModulo As Integer = r.Try(Of Integer)("FK_ModuloCurricular", 0)
                    If Not ordens.ContainsKey(idModulo) Then ordens.Add(idModulo, New Integer(2) {})
                    ordens(idModulo)(ano) = r.Try(Of Integer)("Ordem", 0)
                    ' A Precedencia of 0 counts as none, so such modules get DBNull in the table
                    ' rather than 0.
                    If Not precedencias.ContainsKey(idModulo) AndAlso r.Try(Of Integer)("Precedencia", 0) <> 0 Then precedencias.Add(idModulo, r.Try(Of Integer)("Precedencia", 0))
                Next
            Next
            ' The row order comes from DaListaModulosDisciplinaDisponivel, so OrdemNatural decides
            ' the order of the table as well.
            For Each m In DaListaModulosDisciplinaDisponivel(IDTurma1, IDTurma2, IDTurma3, IDDisciplina, IDMatrizCurricular, OrdemNatural)
                Dim o() As Integer = If(ordens.ContainsKey(m.FK_ModuloCurricular), ordens(m.FK_ModuloCurricular), New Integer(2) {})
                ' Values go in column order: key, code, name, precedence, total hours, then hours
                ' and order for years 1, 2 and 3, then the total.
                dt.Rows.Add(m.FK_ModuloCurricular, m.Codigo, m.Designacao, If(precedencias.ContainsKey(m.FK_ModuloCurricular), precedencias(m.FK_ModuloCurricular), DBNull.Value),
                            m.CargaHoraria, m.Horas1Ano, o(0), m.Horas2Ano, o(1), m.Horas3Ano, o(2), m.HorasTotal)
            Next
            Return dt
        End Function

        ''' <summary>
        ''' Merges the distribution rows of up to three classes, where list index = year, into one
        ''' DTO per module. Each row adds its hours to the matching year.
        ''' </summary>
        Private Function ModulosDisciplina(ByVal Turmas As List(Of Integer), ByVal IDDisciplina As Integer, ByVal IDMatrizCurricular As Integer, ByVal OrdemNatural As Boolean) As List(Of DTOModulosDisciplina)
            Dim porModulo As New Dictionary(Of Integer, DTOModulosDisciplina)
            Dim ordem As New Dictionary(Of Integer, Integer)
            ' Math.Min ignores any class past the third: a list of four ids reads only three. A 0
            ' id skips that year entirely.
            For ano As Integer = 0 To Math.Min(Turmas.Count, 3) - 1
                If Turmas(ano) = 0 Then Continue For
                For Each r As DataRow In LinhasModulos(Turmas(ano), IDDisciplina, IDMatrizCurricular).Rows
                    Dim idModulo As Integer = r.Try(Of Integer)("FK_ModuloCurricular", 0)
                    Dim m As DTOModulosDisciplina = Nothing
                    ' The first row seen for a module sets its number, code, name and sort key.
                    ' Rows from later years only add hours.
                    If Not porModulo.TryGetValue(idModulo, m) Then
                        m = New DTOModulosDisciplina With {.FK_ModuloCurricular = idModulo, .Numero = r.Try(Of Integer)("Numero", 0),
                                                           .Codigo = r.Try(Of String)("Codigo", ""), .Designacao = r.Try(Of String)("Designacao", "")}
                        porModulo.Add(idModulo, m)
                        ' The sort key puts the year first and the Ordem second. For example, a
                        ' module first seen in year 2 (index 1) with Ordem 3 gets 1003, which
                        ' sorts after year-1 modules whose Ordem is below 1000.
                        ordem.Add(idModulo, ano * 1000 + r.Try(Of Integer)("Ordem", 0))
                    End If
                    Dim horas As Double = r.Try(Of Double)("CargaHoraria", 0)
                    Select Case ano
                        Case 0 : m.Horas1Ano += horas
                        Case 1 : m.Horas2Ano += horas
                        Case 2 : m.Horas3Ano += horas
                    End Select
                    ' The total is recomputed after every row. CargaHoraria is set equal to the
                    ' total hours across all years.
                    m.HorasTotal = m.Horas1Ano + m.Horas2Ano + m.Horas3Ano
                    m.CargaHoraria = m.HorasTotal
                Next
            Next
            ' With OrdemNatural, modules are sorted by their Numero. Otherwise they are sorted by
            ' the year-and-Ordem key built above.
            If OrdemNatural Then Return porModulo.Values.OrderBy(Function(m) m.Numero).ToList
            Return porModulo.Values.OrderBy(Function(m) ordem(m.FK_ModuloCurricular)).ToList
        End Function

        ''' <summary>
        ''' Reads one class's distribution rows for a subject, sorted by Ordem. A non-zero
        ''' IDMatrizCurricular adds a filter on that matrix.
        ''' </summary>
        Private Shared Function LinhasModulos(ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, ByVal IDMatrizCurricular As Integer) As DataTable
            Dim sql As String = "SELECT M_DistribuicaoModulo.FK_ModuloCurricular, M_DistribuicaoModulo.Ordem, M_DistribuicaoModulo.Precedencia, M_DistribuicaoModulo.CargaHoraria, " &
                "C_ModuloCurricular.Numero, C_ModuloCurricular.Codigo, C_ModuloCurricular.Designacao FROM M_DistribuicaoModulo " &
                "INNER JOIN C_ModuloCurricular ON M_DistribuicaoModulo.FK_ModuloCurricular = C_ModuloCurricular.PK_ModuloCurricular " &
                "INNER JOIN M_OfertaCurricular ON M_DistribuicaoModulo.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular " &
                "INNER JOIN C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular " &
                "INNER JOIN C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular " &
                "WHERE M_OfertaCurricular.FK_Turma = @Turma AND C_MatrizCurricular.FK_Disciplina = @Disciplina" &
                If(IDMatrizCurricular <> 0, " AND C_MatrizCurricular.PK_MatrizCurricular = @Matriz", "") &
                " ORDER BY M_DistribuicaoModulo.Ordem"
            ' @Matriz is always sent, even when matrix 0 leaves the SQL without a placeholder for
            ' it.
            Return MilaLia.Core.SQL.Q(Cnn, sql, MilaLia.Core.SQL.Parameter("@Turma", IDTurma), MilaLia.Core.SQL.Parameter("@Disciplina", IDDisciplina), MilaLia.Core.SQL.Parameter("@Matriz", IDMatrizCurricular))
        End Function
#End Region

#Region "Cronograma"
        ''' <summary>
        ''' The modules of each subject of a class (in the order of the curricular offer), with their
        ''' lesson times, the times given in the class's summaries from DataInicio (dd/mm/yyyy; ""
        ''' counts from the start of the school year of the school, or all when it has none) and the
        ''' times left. A summary is one lesson time, or with SumariosPorHoraInicioFim its hours
        ''' divided by ValorFormulaParaMinutosTempoLectivo (the hours of a lesson time). A module's
        ''' times are CargaHorariaTempos, or its hours in lesson times when that is unset.
        ''' OrdemNaturalModulos orders the modules by number instead of their distribution order.
        ''' </summary>
        Public Function DaCronogramaDisciplinas(ByVal IDTurma As Integer, ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, ByVal ValorFormulaParaMinutosTempoLectivo As Double,
                                                ByVal DataInicio As String, ByVal SumariosPorHoraInicioFim As Boolean, ByVal OrdemNaturalModulos As Boolean) As List(Of DTOCronogramaDisciplina)
            ' A Date.MinValue result is treated as "no start date", and the school's first-period
            ' start (P1DataInicio) for that year is used instead.
            Dim inicio As Date = UtilService.CDateMinha(DataInicio)
            If inicio = Date.MinValue Then
                inicio = MilaLia.Core.SQL.S(Of Date)(Cnn, "SELECT TOP 1 P1DataInicio FROM D_AnoLectivo WHERE FK_Escola = @Escola AND Ano = @Ano AND P1DataInicio IS NOT NULL",
                                                     MilaLia.Core.SQL.Parameter("@Escola", IDEscola), MilaLia.Core.SQL.Parameter("@Ano", AnoLectivo)).Date
            End If

            ' Groups the class's summaries by distribution. They arrive in date and start-time
            ' order, so the conclusion date set further down belongs to the summary that completes
            ' the load.
            Dim dadosPorDistribuicao As New Dictionary(Of Integer, List(Of DataRow))
            For Each r As DataRow In MilaLia.Core.SQL.Q(Cnn,
                "SELECT FK_DistribuicaoModulo, DataSumario, HoraInicio, HoraFim FROM P_ProfessorSumario WHERE FK_Turma = @Turma AND FK_DistribuicaoModulo IS NOT NULL AND DataSumario >= @Inicio ORDER BY DataSumario, HoraInicio",
                MilaLia.Core.SQL.Parameter("@Turma", IDTurma), MilaLia.Core.SQL.Parameter("@Inicio", If(inicio = Date.MinValue, New Date(1900, 1, 1), inicio))).Rows
                Dim idDistribuicao As Integer = r.Try(Of Integer)("FK_DistribuicaoModulo", 0)
                If Not dadosPorDistribuicao.ContainsKey(idDistribuicao) Then dadosPorDistribuicao.Add(idDistribuicao, New List(Of DataRow))
                dadosPorDistribuicao(idDistribuicao).Add(r)
            Next

            ' disciplinas keeps offers in first-seen order, which follows the query's ORDER BY on
            ' offer Ordem and key. porOferta finds an offer's DTO, so a subject offered twice
            ' appears twice.
            Dim disciplinas As New List(Of DTOCronogramaDisciplina)
            Dim porOferta As New Dictionary(Of Integer, DTOCronogramaDisciplina)
            Dim dt As DataTable = MilaLia.Core.SQL.Q(Cnn,
                "SELECT M_OfertaCurricular.PK_OfertaCurricular, C_Disciplina.PK_Disciplina, C_Disciplina.NomeExtenso, M_DistribuicaoModulo.PK_DistribuicaoModulo, M_DistribuicaoModulo.CargaHoraria, " &
                "M_DistribuicaoModulo.CargaHorariaTempos, C_ModuloCurricular.PK_ModuloCurricular, C_ModuloCurricular.Codigo, C_ModuloCurricular.Designacao FROM M_DistribuicaoModulo " &
                "INNER JOIN C_ModuloCurricular ON M_DistribuicaoModulo.FK_ModuloCurricular = C_ModuloCurricular.PK_ModuloCurricular " &
                "INNER JOIN M_OfertaCurricular ON M_DistribuicaoModulo.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular " &
                "INNER JOIN C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular " &
                "INNER JOIN C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular " &
                "INNER JOIN C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina " &
                "WHERE M_OfertaCurricular.FK_Turma = @Turma ORDER BY M_OfertaCurricular.Ordem, M_OfertaCurricular.PK_OfertaCurricular, " &
                If(OrdemNaturalModulos, "C_ModuloCurricular.Numero", "M_DistribuicaoModulo.Ordem"), MilaLia.Core.SQL.Parameter("@Turma", IDTurma))
            ' Each row is one module distribution. Within an offer, modules come by Numero when
            ' OrdemNaturalModulos is set, otherwise by distribution Ordem.
            For Each r As DataRow In dt.Rows
                Dim idOferta As Integer = r.Try(Of Integer)("PK_OfertaCurricular", 0)
                Dim disciplina As DTOCronogramaDisciplina = Nothing
                If Not porOferta.TryGetValue(idOferta, disciplina) Then
                    disciplina = New DTOCronogramaDisciplina With {.PK_Disiciplina = r.Try(Of Integer)("PK_Disciplina", 0), .Nome_Disciplina = r.Try(Of String)("NomeExtenso", ""), .FK_OfertaCurricular = idOferta}
                    porOferta.Add(idOferta, disciplina)
                    disciplinas.Add(disciplina)
                End If
                Dim tempos As Double = r.Try(Of Double)("CargaHorariaTempos", 0)
                ' When the lesson times are unset (0), they are derived from the hours. For
                ' example, 50 hours with a 0.75-hour lesson time gives 66.67 times. A divisor of 0
                ' or less is replaced by 1.
                If tempos = 0 Then tempos = r.Try(Of Double)("CargaHoraria", 0) / If(ValorFormulaParaMinutosTempoLectivo > 0, ValorFormulaParaMinutosTempoLectivo, 1)
                Dim modulo As New DTOCronogramaModulo With {.PK_ModuloCurricular = r.Try(Of Integer)("PK_ModuloCurricular", 0), .Codigo_Modulo = r.Try(Of String)("Codigo", ""),
                                                            .Nome_Modulo = r.Try(Of String)("Designacao", ""), .Tempos_Curriculares = Math.Round(tempos, 2)}
                Dim sumarios As List(Of DataRow) = Nothing
                If dadosPorDistribuicao.TryGetValue(r.Try(Of Integer)("PK_DistribuicaoModulo", 0), sumarios) Then
                    For Each s As DataRow In sumarios
                        ' The running sum is rounded to two decimals after every summary, so it
                        ' matches the rounded Tempos_Curriculares it is compared with.
                        modulo.Tempos_Leccionados = Math.Round(modulo.Tempos_Leccionados + TemposDoSumario(s, SumariosPorHoraInicioFim, ValorFormulaParaMinutosTempoLectivo), 2)
                        ' Set only once, from the first summary whose running total reaches the
                        ' module's times. For example, with 30 times and one-time summaries, the
                        ' date comes from the 30th. A module with 0 times never gets a date.
                        If modulo.Data_Conclusao = "" AndAlso modulo.Tempos_Curriculares > 0 AndAlso modulo.Tempos_Leccionados >= modulo.Tempos_Curriculares Then
                            modulo.Data_Conclusao = s.Try(Of Date)("DataSumario", Date.MinValue).ToString("dd/MM/yyyy")
                        End If
                    Next
                End If
                ' When more was given than planned, the remainder is 0 rather than negative: 30
                ' given against 28 gives 0.
                modulo.Tempos_Faltam = Math.Max(0, Math.Round(modulo.Tempos_Curriculares - modulo.Tempos_Leccionados, 2))
                disciplina.Lista_Modulos.Add(modulo)
                ' A subject's remaining times are the sum of its modules' remainders, rounded at
                ' each step.
                disciplina.Tempos_Faltam = Math.Round(disciplina.Tempos_Faltam + modulo.Tempos_Faltam, 2)
            Next
            Return disciplinas
        End Function

        ''' <summary>The lesson times of a summary: 1, or by its start and end time (when both are read) its hours in lesson times.</summary>
        Private Shared Function TemposDoSumario(ByVal Sumario As DataRow, ByVal SumariosPorHoraInicioFim As Boolean, ByVal ValorFormulaParaMinutosTempoLectivo As Double) As Double
            ' By-time mode computes hours from HoraInicio and HoraFim. For example, 08:30 to 10:00
            ' is 1.5 hours; with 0.75 that gives 2 lesson times.
            Dim horaInicio, horaFim As TimeSpan
            ' Falls back to one lesson time when by-time mode is off, when either time fails to
            ' parse, or when the end is not after the start.
            If Not SumariosPorHoraInicioFim OrElse Not TimeSpan.TryParse(Sumario.Try(Of String)("HoraInicio", ""), horaInicio) OrElse
               Not TimeSpan.TryParse(Sumario.Try(Of String)("HoraFim", ""), horaFim) OrElse horaFim <= horaInicio Then
                Return 1
            End If
            ' A divisor of 0 or less is replaced by 1, so the result is then the number of hours.
            Return (horaFim - horaInicio).TotalHours / If(ValorFormulaParaMinutosTempoLectivo > 0, ValorFormulaParaMinutosTempoLectivo, 1)
        End Function
#End Region

#Region "Classificações e assiduidade"
        ''' <summary>
        ''' The students of the first table of Alunos (IDLinhaMatricula, FK_Aluno, NumOrdem,
        ''' Situacao, NomeAluno, Processo) with their grade in the module (Nota, -99 when they are
        ''' not enrolled in it), its date and the module's situation.
        ''' </summary>
        Public Function DaListaAlunosClassificacoesModulosProfessorDataTable(ByVal Alunos As DataSet, ByVal IDModulo As Integer, ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, ByVal IDEscola As Integer, ByVal IDComponenteFormacao As Integer) As DataTable
            ' Works on a copy, so the caller's DataSet keeps its columns. The four new columns are
            ' added after the existing ones.
            Dim dt As DataTable = Alunos.Tables(0).Copy()
            dt.Columns.Add("Nota", GetType(Double))
            dt.Columns.Add("DataNota", GetType(String))
            dt.Columns.Add("FKSituacaoModulo", GetType(Integer))
            dt.Columns.Add("PK_LinhaMatriculaModulo", GetType(Integer))
            For Each r As DataRow In dt.Rows
                ' Runs one query per student. It finds the student's enrolment-line entry for the
                ' module in any of the module's distributions.
                Dim notas As DataTable = MilaLia.Core.SQL.Q(Cnn,
                    "SELECT M_LinhaMatriculaModulo.PK_LinhaMatriculaModulo, M_LinhaMatriculaModulo.Nota, M_LinhaMatriculaModulo.DataNota, M_LinhaMatriculaModulo.FK_SituacaoModulo FROM M_LinhaMatriculaModulo " &
                    "INNER JOIN M_DistribuicaoModulo ON M_LinhaMatriculaModulo.FK_DistribuicaoModulo = M_DistribuicaoModulo.PK_DistribuicaoModulo " &
                    "WHERE M_LinhaMatriculaModulo.FK_LinhaMatricula = @Linha AND M_DistribuicaoModulo.FK_ModuloCurricular = @Modulo",
                    MilaLia.Core.SQL.Parameter("@Linha", r.Try(Of Integer)("IDLinhaMatricula", 0)), MilaLia.Core.SQL.Parameter("@Modulo", IDModulo))
                ' -99 marks "not enrolled in the module" and is distinct from a real grade of 0.
                ' The ids are set to 0.
                If notas.Rows.Count = 0 Then
                    r("Nota") = -99
                    r("DataNota") = ""
                    r("FKSituacaoModulo") = 0
                    r("PK_LinhaMatriculaModulo") = 0
                Else
                    ' If the student has more than one entry for the module, only the first row is
                    ' used.
                    Dim n As DataRow = notas.Rows(0)
                    r("Nota") = n.Try(Of Double)("Nota", 0)
                    ' A stored date becomes a short date string in the current culture; NULL
                    ' becomes "".
                    r("DataNota") = If(n("DataNota") Is DBNull.Value, "", CDate(n("DataNota")).ToShortDateString())
                    r("FKSituacaoModulo") = n.Try(Of Integer)("FK_SituacaoModulo", 0)
                    r("PK_LinhaMatriculaModulo") = n.Try(Of Integer)("PK_LinhaMatriculaModulo", 0)
                End If
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The hours of a module a student attended: the module's lessons given (TemposDados)
        ''' less the lesson times he missed on days and times the class had a lesson of the module,
        ''' between both dates, times the hours of one lesson time.
        ''' </summary>
        Public Function DaHorasAssistidasAlunoModuloDisciplina(ByVal IDLinhaMatricula As Integer, ByVal IDMatricula As Integer, ByVal IDTurma As Integer, ByVal IDModulo As Integer, ByVal IDDisciplina As Integer,
                                                               ByVal TemposDados As Integer, ByVal DataInicio As DateTime, ByVal DataFim As DateTime, ByVal ValorFormulaParaMinutosTempoLectivo As Double) As Double
            ' Counts the student's missed lesson times (M_TempoTipoFalta rows) between the two
            ' dates, inclusive. Only misses whose day and lesson-time number match a summary of
            ' this class, subject and module are counted, so absences from other subjects on the
            ' same day are not subtracted.
            Dim faltas As Integer = MilaLia.Core.SQL.S(Of Integer)(Cnn,
                "SELECT COUNT(*) FROM M_LinhaMatriculaFalta INNER JOIN M_TempoTipoFalta ON M_TempoTipoFalta.FK_LinhaMatriculaFalta = M_LinhaMatriculaFalta.PK_LinhaMatriculaFalta " &
                "WHERE M_LinhaMatriculaFalta.FK_LinhaMatricula = @Linha AND CONVERT(DATE, M_LinhaMatriculaFalta.DataFalta) BETWEEN @Inicio AND @Fim AND EXISTS (" &
                "SELECT 1 FROM P_ProfessorSumario INNER JOIN M_DistribuicaoModulo ON P_ProfessorSumario.FK_DistribuicaoModulo = M_DistribuicaoModulo.PK_DistribuicaoModulo " &
                "INNER JOIN D_AnoLectivoTempoLectivo ON P_ProfessorSumario.FK_TempoLectivo = D_AnoLectivoTempoLectivo.PK_AnoLectivoTempoLectivo " &
                "WHERE P_ProfessorSumario.FK_Turma = @Turma AND P_ProfessorSumario.FK_Disciplina = @Disciplina AND M_DistribuicaoModulo.FK_ModuloCurricular = @Modulo " &
                "AND CONVERT(DATE, P_ProfessorSumario.DataSumario) = CONVERT(DATE, M_LinhaMatriculaFalta.DataFalta) AND D_AnoLectivoTempoLectivo.Tempo = M_TempoTipoFalta.Tempo)",
                MilaLia.Core.SQL.Parameter("@Linha", IDLinhaMatricula), MilaLia.Core.SQL.Parameter("@Inicio", DataInicio.Date), MilaLia.Core.SQL.Parameter("@Fim", DataFim.Date),
                MilaLia.Core.SQL.Parameter("@Turma", IDTurma), MilaLia.Core.SQL.Parameter("@Disciplina", IDDisciplina), MilaLia.Core.SQL.Parameter("@Modulo", IDModulo))
            ' The result is never negative. For example, 20 times given, 3 missed and 0.75 give
            ' 12.75 hours. With more misses than times given, the result is 0.
            Return Math.Round(Math.Max(0, TemposDados - faltas) * ValorFormulaParaMinutosTempoLectivo, 2)
        End Function
#End Region

    End Class
End Namespace
