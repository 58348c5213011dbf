' Builds, per discipline of a class, the list of students whose absences have reached at least
' half of the allowed maximum, and flags those that reached the full maximum. The first function
' reads the class's curricular offers and counts absences per student in a date range, across the
' classes returned by TurmaService. It can subtract recovered absences, and it runs one pass
' against the limit from CursoService and one against the offer's own unjustified-absence limit.
' The second function handles disciplines split into modules, taking per-module limits from
' CursoService and per-student totals from GetAssiduidadeMatriculaModulos. Both return a
' dictionary keyed by discipline id.
Imports SubSonic
Imports BriteRix.DALDTOs
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace DAL
    Partial Public Class FaltasService

        ''' <summary>
        ''' Lista de alunos que atingiram o limite de faltas, e se tiveram apenas justificadas.
        ''' </summary>
        Public Function DaListaAlunosAtingiramLimiteFaltas(ByVal IDEscola As Integer,
                                                           ByVal IDTurma As Integer,
                                                           ByVal DataInicio As String,
                                                           ByVal DataFim As String,
                                                           ByVal TotalFaltasPeloCurso As Boolean,
                                                           Optional ByVal FKMatrizCurricular As Integer = 0) _
                                                           As Dictionary(Of Integer, List(Of DTOAlunoDisciplinasLimiteFaltas))
            ' Loads the school's configuration row by its Fk_Escola column. Its
            ' FaltasRecupParaLimiteFaltas flag decides whether recovered absences are subtracted
            ' from each student's count in both passes below.
            Dim Escola As New Configuracao(Configuracao.Columns.Fk_Escola, IDEscola)
            Dim consistencia_TotalFaltas As Boolean = Escola.FaltasRecupParaLimiteFaltas

            Dim CursoService As New CursoService
            Dim objTurma As Turma = New Turma(IDTurma)
            ' Holds the limits per curricular offer for the class's school year. Only the first
            ' entry whose PK_OfertaCurricular matches a row is read, and its Maximo_Faltas drives
            ' the first pass.
            Dim ListadtoMaximoFaltas As List(Of DTOCargaHorariaTurmaCurso) = CursoService.GetMaximoFaltasMXTurma(IDTurma, objTurma.AnoLectivo, TotalFaltasPeloCurso)

            Dim ListaAlunos As New Dictionary(Of Integer, List(Of DTOAlunoDisciplinasLimiteFaltas))

            ' Holds the SQL text for both passes of every discipline row; each pass overwrites it
            ' before running.
            Dim str As String = ""
            ' Returns one row per curricular offer of IDTurma, with its discipline, matrix,
            ' workload and unjustified-absence limit. A discipline appears once per matrix row,
            ' which matters when results are stored at the end of the loop.
            Dim dsDistCurri As DataSet = DB.Select(MatrizCurricular.Columns.Fk_Disciplina,
                                                   OfertaCurricular.CargaHorariaColumn.QualifiedName,
                                                   OfertaCurricular.Columns.NumMaxFaltInjustificadas,
                                                   OfertaCurricular.Columns.Pk_OfertaCurricular, MatrizCurricular.Columns.Pk_MatrizCurricular).From(DistribuicaoCurricular.Schema).
                                                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).
                                                InnerJoin(OfertaCurricular.Fk_DistribuicaoCurricularColumn,
                                                          DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn).
                                                Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).ExecuteDataSet

            ' Starts the IN list with -1 so the text stays valid SQL, "(-1)", even when no classes
            ' come back. For example, classes 12 and 15 give "(-1, 12, 15)".
            Dim IDsTurmas2S As String = "(-1"
            Dim TurmaService As New TurmaService

            ' These are the classes whose absences are counted together. The same list feeds both
            ' the IN clause and the recovered-absences table.
            Dim Turmas2S As List(Of Integer) = TurmaService.DaLista3TurmasCurso(IDTurma, IDEscola)

            For i As Integer = 0 To Turmas2S.Count - 1
                IDsTurmas2S += ", " & Turmas2S(i)
            Next
            IDsTurmas2S += ")"

            ' Looked up per student by its IDMatricula and IDMatriz columns. The first pass sums
            ' its TotalFaltas column and the second its TotalFI column.
            Dim tabela_TotalFaltasRecuperadas As DataTable = GetDataTableTotalFaltasRecuperadas(Turmas2S)

            For Each row As DataRow In dsDistCurri.Tables(0).Rows
                ' A zero FKMatrizCurricular keeps every row; otherwise only the row with that
                ' matrix id is processed.
                If FKMatrizCurricular = 0 OrElse FKMatrizCurricular = DataRows.Try(row, "Pk_MatrizCurricular", 0) Then
                    Dim maxFalta As Integer = 0
                    Dim maxFaltaj As Integer = 0
                    Dim maxFaltaOriginal As Integer = 0
                    Dim maxFaltaOriginalj As Integer = 0

                    Dim IDOferta As Integer = DataRows.Try(row, "Pk_OfertaCurricular", 0)

                    Dim CargaHoraria As Double = DataRows.Try(Of Double)(row, "CargaHoraria", 0)

                    ' Offers without workload are skipped entirely, so neither pass runs for them
                    ' and their discipline is not added from that row.
                    If CargaHoraria = 0 Then
                        Continue For
                    End If

                    If row("NumMaxFaltInjustificadas") IsNot DBNull.Value Then
                        ' Assigning the Double to an Integer rounds half to even, so a limit of 5
                        ' gives 2, 7 gives 4 and 1 gives 0. A zero result disables the second
                        ' pass.
                        maxFalta = DataRows.Try(Of Double)(row, "NumMaxFaltInjustificadas", 0) / 2
                        maxFaltaOriginal = DataRows.Try(row, "NumMaxFaltInjustificadas", 0)
                    End If

                    Dim tmpLstCargaHorariaTurmaCursoModulos =
                            From dto In ListadtoMaximoFaltas
                            Where dto.PK_OfertaCurricular = IDOferta

                    ' The query is never Nothing, and only its first matching entry is read, so
                    ' further entries for the same offer have no effect.
                    If tmpLstCargaHorariaTurmaCursoModulos IsNot Nothing AndAlso tmpLstCargaHorariaTurmaCursoModulos.Count <> 0 Then
                        ' Uses the same half-to-even rounding: a Maximo_Faltas of 1 yields 0 and
                        ' skips the first pass.
                        maxFaltaj = tmpLstCargaHorariaTurmaCursoModulos(0).Maximo_Faltas / 2
                        maxFaltaOriginalj = tmpLstCargaHorariaTurmaCursoModulos(0).Maximo_Faltas
                    End If

                    Dim ListaAlunoDisciplina As New List(Of DTOAlunoDisciplinasLimiteFaltas)

                    If maxFaltaj <> 0 Then
                        ' Counts absence-time rows of types 1, 3 and 4 per student and matrix, in
                        ' the date range, for enrolment lines in situation 1 of this discipline
                        ' across all listed classes. MAX keeps one enrolment id per group for the
                        ' recovered lookup. Dates go through SQL Server style 105, so they must
                        ' arrive as dd-mm-yyyy, and single quotes are doubled before insertion.
                        str = "SELECT " & Matricula.Columns.Fk_Aluno & " AS FKAluno, MAX(" & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Fk_Matricula & ") AS FK_Matricula, " &
                              "COUNT(" & Tables.TempoTipoFaltum & "." & TempoTipoFaltum.Columns.Pk_TempoTipoFalta & ") AS TotalFaltas, " & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Pk_MatrizCurricular & " " &
                              "FROM M_LinhaMatriculaFalta INNER JOIN M_TempoTipoFalta ON M_LinhaMatriculaFalta.PK_LinhaMatriculaFalta = M_TempoTipoFalta.FK_LinhaMatriculaFalta " &
                              "INNER JOIN M_LinhaMatricula ON M_LinhaMatriculaFalta.FK_LinhaMatricula = M_LinhaMatricula.PK_LinhaMatricula" &
                              " INNER JOIN M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno" &
                              " INNER JOIN M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular" &
                              " INNER JOIN M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula" &
                              " INNER JOIN C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular" &
                              " INNER JOIN C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular " &
                              "WHERE (" & Tables.LinhaMatriculaFaltum & "." & LinhaMatriculaFaltum.Columns.DataFalta & " BETWEEN" &
                              " CONVERT(DATETIME, '" & Replace(DataInicio, "'", "''") & "', 105) AND CONVERT(DATETIME, '" & Replace(DataFim, "'", "''") & "', 105)) AND (" & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Fk_Turma & " IN " & IDsTurmas2S & ") AND (" & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Fk_SituacaoMatricula & " = 1) AND (" & Tables.TempoTipoFaltum & "." & TempoTipoFaltum.Columns.Fk_TipoFalta & " IN (1, 3, 4)) AND (" & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Fk_Disciplina & " = " & CInt(row("FK_Disciplina")) & ") "
                        str += "GROUP BY " & Matricula.Columns.Fk_Aluno & ", " & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Pk_MatrizCurricular & " "
                        ' Runs the text on the SubSonic provider's default connection string
                        ' instead of through the query builder.
                        Dim ds As DataSet = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, str)


                        For Each reader As DataRow In ds.Tables(0).Rows
                            Dim _FkAluno As Integer = DataRows.Try(reader, "FKAluno", 0)
                            Dim _FkMatricula As Integer = DataRows.Try(reader, "Fk_Matricula", 0)
                            Dim _FKMatriz As Integer = DataRows.Try(reader, "PK_MatrizCurricular", 0)
                            Dim TotalFaltasRecup As Integer = 0
                            'Parte do codigo que calcula as faltas recuperadas
                            If consistencia_TotalFaltas Then

                                ' The filter matches the enrolment and matrix returned by the
                                ' grouped query; no match leaves TotalFaltasRecup at 0.
                                Dim vFiltro As String = "IDMatricula = " & _FkMatricula & " AND IDMatriz = " & _FKMatriz & ""

                                Dim arrRows() As DataRow = Nothing

                                arrRows = tabela_TotalFaltasRecuperadas.Select(vFiltro)

                                For Each linha As DataRow In arrRows
                                    TotalFaltasRecup += DataRows.Try(linha, "TotalFaltas", 0)
                                Next

                            End If
                            Dim TotalFaltas As Integer = 0
                            Dim FaltaJusticada As Boolean = False

                            ' Takes the net count. For example, 9 counted minus 2 recovered gives
                            ' 7, which against a limit of 8 (half 4) is listed but not flagged.
                            TotalFaltas = DataRows.Try(reader, "TotalFaltas", 0) - TotalFaltasRecup

                            ' The flag needs the full limit, while the listing below needs only
                            ' half of it.
                            If TotalFaltas >= maxFaltaOriginalj Then
                                FaltaJusticada = True
                            End If

                            If TotalFaltas >= maxFaltaj Then
                                ' In this pass the flag goes in the second constructor argument
                                ' and the third is False; the second pass does the reverse. A
                                ' student can be added once by each pass into the same list.
                                ListaAlunoDisciplina.Add(New DTOAlunoDisciplinasLimiteFaltas(_FkAluno, FaltaJusticada, False))
                            End If

                        Next
                    End If

                    If maxFalta <> 0 Then
                        ' Runs the same query as the first pass but counts only absence type 1,
                        ' measured against the offer's NumMaxFaltInjustificadas.
                        str = "SELECT " & Matricula.Columns.Fk_Aluno & " AS FKAluno, MAX(" & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Fk_Matricula & ") AS FK_Matricula, " &
                              "COUNT(" & Tables.TempoTipoFaltum & "." & TempoTipoFaltum.Columns.Pk_TempoTipoFalta & ") AS TotalFaltas, " & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Pk_MatrizCurricular & " " &
                              "FROM M_LinhaMatriculaFalta INNER JOIN M_TempoTipoFalta ON M_LinhaMatriculaFalta.PK_LinhaMatriculaFalta = M_TempoTipoFalta.FK_LinhaMatriculaFalta " &
                              "INNER JOIN M_LinhaMatricula ON M_LinhaMatriculaFalta.FK_LinhaMatricula = M_LinhaMatricula.PK_LinhaMatricula" &
                              " INNER JOIN M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno" &
                              " INNER JOIN M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular" &
                              " INNER JOIN M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula" &
                              " INNER JOIN C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular" &
                              " INNER JOIN C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular " &
                              "WHERE (" & Tables.LinhaMatriculaFaltum & "." & LinhaMatriculaFaltum.Columns.DataFalta & " BETWEEN" &
                              " CONVERT(DATETIME, '" & Replace(DataInicio, "'", "''") & "', 105) AND CONVERT(DATETIME, '" & Replace(DataFim, "'", "''") & "', 105)) AND (" & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Fk_Turma & " IN " & IDsTurmas2S & ") AND (" & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Fk_SituacaoMatricula & " = 1) AND (" & Tables.TempoTipoFaltum & "." & TempoTipoFaltum.Columns.Fk_TipoFalta & " = 1) AND (" & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Fk_Disciplina & " = " & CInt(row("FK_Disciplina")) & ") "
                        str += "GROUP BY " & Matricula.Columns.Fk_Aluno & ", " & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Pk_MatrizCurricular & " "
                        Dim dr_aluno As DataSet = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, str)

                        For Each reader As DataRow In dr_aluno.Tables(0).Rows
                            Dim _FkAluno As Integer = DataRows.Try(reader, "FKAluno", 0)
                            Dim _FkMatricula As Integer = DataRows.Try(reader, "Fk_Matricula", 0)
                            Dim _FKMatriz As Integer = DataRows.Try(reader, "PK_MatrizCurricular", 0)
                            Dim TotalFaltasRecup As Integer = 0
                            'Parte do codigo que calcula as faltas recuperadas
                            If consistencia_TotalFaltas Then

                                Dim vFiltro As String = "IDMatricula = " & _FkMatricula & " AND IDMatriz = " & _FKMatriz & ""

                                Dim arrRows() As DataRow = Nothing

                                arrRows = tabela_TotalFaltasRecuperadas.Select(vFiltro)

                                For Each linha As DataRow In arrRows
                                    ' This pass subtracts the TotalFI column instead of
                                    ' TotalFaltas.
                                    TotalFaltasRecup += DataRows.Try(linha, "TotalFI", 0)
                                Next

                            End If
                            Dim TotalFaltas As Integer = 0
                            Dim FaltaJusticada As Boolean = False

                            TotalFaltas = DataRows.Try(reader, "TotalFaltas", 0) - TotalFaltasRecup

                            ' For example, a limit of 6 gives maxFalta 3: a net count of 4 is
                            ' listed with the flag False, and 6 or more with it True.
                            If TotalFaltas >= maxFaltaOriginal Then
                                FaltaJusticada = True
                            End If

                            If TotalFaltas >= maxFalta Then
                                ListaAlunoDisciplina.Add(New DTOAlunoDisciplinasLimiteFaltas(_FkAluno, False, FaltaJusticada))
                            End If
                        Next

                    End If

                    ' Stores only the first row for a given discipline. A later matrix row for the
                    ' same discipline neither replaces nor extends that list, and disciplines with
                    ' no listed students get no key.
                    If ListaAlunoDisciplina.Count > 0 AndAlso Not ListaAlunos.ContainsKey(CInt(row("Fk_Disciplina"))) Then
                        ListaAlunos.Add(CInt(row("Fk_Disciplina")), ListaAlunoDisciplina)
                    End If
                End If
            Next
            Return ListaAlunos
        End Function

        ''' <summary>
        ''' Lista de alunos que atingiram o limite de faltas nas disciplinas com modulos.
        ''' </summary>
        Public Function DaListaAlunosAtingiramLimiteFaltasComModulos(ByVal IDEscola As Integer, ByVal IDTurma As Integer, ByVal AnoLetivo As Integer, ByVal DataInicio As String, ByVal DataFim As String, ByVal TotalFaltasPeloCurso As Boolean, ByVal OrdemNaturalModulos As Boolean, ByVal FKMatrizCurricularParaFiltrar As Integer) As Dictionary(Of Integer, List(Of DTOAlunoDisciplinasLimiteFaltas))
            'alunos que atingiram o limite de faltas 
            Dim ListaAlunosParaRetornar As New Dictionary(Of Integer, List(Of DTOAlunoDisciplinasLimiteFaltas))
            Dim CursoService As New CursoService
            Dim FaltasService As New FaltasService
            Dim TurmaService As New TurmaService

            ' Fetches the per-module limits for the class and year. Rows with Pk_Modulo 0 are kept
            ' out of the discipline keys and out of the offer list used in the SQL filter.
            Dim ListadtoMaximoFaltas As List(Of DTOCargaHorariaTurmaCursoModulos) = CursoService.GetMaximoFaltasMXTurmaModulos(IDTurma, AnoLetivo, True, 0)

            ' Collects the distinct offer ids of module rows, used as the IN list of the module
            ' query.
            Dim LstOfertaCurricular As List(Of Integer) = ListadtoMaximoFaltas.Where(Function(p) p.Pk_Modulo <> 0).Distinct(Function(x) x.PK_OfertaCurricular).ToList()

            Dim lsDiscPOrNome As New List(Of String)

            'precisar ter alunos de uma turma com a matricula nela na situacao cursando, nao concluida, com carga horaria maior do que 0 e nota igual a 0.

            For Each dtoMaximoFaltas As DTOCargaHorariaTurmaCursoModulos In ListadtoMaximoFaltas.Where(Function(p) p.Pk_Modulo <> 0)
                If FKMatrizCurricularParaFiltrar = 0 OrElse dtoMaximoFaltas.PK_MatrizCurricular = FKMatrizCurricularParaFiltrar Then
                    ' Packs the offer, matrix, discipline and formation-component ids plus the
                    ' name into one string, so each combination is kept once. Only the first four
                    ' parts are parsed back, so a '#' inside the name does not shift them.
                    Dim chaveDisciplina As String = dtoMaximoFaltas.PK_OfertaCurricular & "#" &
                                                    dtoMaximoFaltas.PK_MatrizCurricular & "#" &
                                                    dtoMaximoFaltas.PK_Disciplina & "#" &
                                                    dtoMaximoFaltas.PK_ComponenteFormacao & "#" &
                                                    dtoMaximoFaltas.Nome_Disciplina
                    If Not lsDiscPOrNome.Contains(chaveDisciplina) Then
                        lsDiscPOrNome.Add(chaveDisciplina)
                    End If
                End If
            Next

            ' With no module disciplines left after the matrix filter, returns the empty
            ' dictionary before the module query is built.
            If lsDiscPOrNome.Count = 0 Then
                Return ListaAlunosParaRetornar
            End If

            'listadiscpornome possui o PK_OfertaCurricular e o nome da disciplina, quando as disciplinas possuirem modulo.


            Dim dsDistCurri As DataSet = DB.Select(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo,
                                                   DistribuicaoModulo.Columns.Fk_OfertaCurricular,
                                                       DistribuicaoModulo.Columns.Pk_DistribuicaoModulo).From(LinhaMatriculaModulo.Schema).
                                                InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn).
                                                InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaModulo.Fk_LinhaMatriculaColumn).
                                                Where(DistribuicaoModulo.Columns.Fk_OfertaCurricular).In(LstOfertaCurricular).
                                                And(DistribuicaoModulo.Columns.CargaHoraria).IsGreaterThan(0).
                                                And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsEqualTo(1).
                                                And(LinhaMatriculaModulo.Columns.Nota).IsEqualTo(0).ExecuteDataSet()

            For index = 0 To lsDiscPOrNome.Count - 1

                ' Split returns strings; the assignments below convert them back to Integer
                ' implicitly.
                Dim separadores() As String = Split(lsDiscPOrNome(index), "#")
                Dim pk_ofertacurricular As Integer = separadores(0)

                Dim pkmatriz As Integer = separadores(1)
                Dim pk_disciplina As Integer = separadores(2)
                Dim pk_cf As Integer = separadores(3)


                ' Selects the module enrolment lines of this offer. With none, the offer
                ' contributes nothing and the assiduity call is skipped.
                Dim rowsOfertas As DataRow() = dsDistCurri.Tables(0).Select("Fk_OfertaCurricular = " & pk_ofertacurricular & "")

                If rowsOfertas.Length = 0 Then
                    Continue For
                End If

                ' Collects the distinct module enrolment line ids of this offer and passes them to
                ' GetAssiduidadeMatriculaModulos, so only these lines are measured.
                Dim ListDistribuicoes As List(Of Integer) = DataTables.Distinct(dsDistCurri.Tables(0).Select("Fk_OfertaCurricular = " & pk_ofertacurricular & ""), "Pk_LinhaMatriculaModulo").ToList()

                Dim lstalunos_tudo As List(Of DTOAlunoDisciplinasLimiteFaltas) = New List(Of DTOAlunoDisciplinasLimiteFaltas)

                Dim lstDTOAssiduidadeMatriculaModuloAlunos As List(Of DTOAssiduidadeMatriculaModulo) = New List(Of DTOAssiduidadeMatriculaModulo)


                ' Gets per-student, per-module totals for the discipline, formation component and
                ' matrix. Entries with PK_Modulo 0 are dropped so they cannot match a limit row.
                lstDTOAssiduidadeMatriculaModuloAlunos = FaltasService.GetAssiduidadeMatriculaModulos(IDEscola, IDTurma, pk_disciplina, 0, 0, OrdemNaturalModulos, ListDistribuicoes, pk_cf, pkmatriz).Where(Function(a) a.PK_Modulo <> 0).ToList()

                ' Takes all limit rows of this offer, including any with module 0. Those match no
                ' assiduity entry, since module 0 entries were removed above.
                Dim lstDTOCargaHorariaTurmaCursoModulos As List(Of DTOCargaHorariaTurmaCursoModulos) = ListadtoMaximoFaltas.Where(Function(v) v.PK_OfertaCurricular = pk_ofertacurricular).ToList()

                For Each dtoCarga As DTOCargaHorariaTurmaCursoModulos In lstDTOCargaHorariaTurmaCursoModulos

                    Dim maxFalta As Integer = 0
                    Dim FaltaJustificada As Boolean = False

                    ' Takes half the module's limit, rounded half to even on assignment: 6 gives 3
                    ' and 5 gives 2. A limit of 0 or 1 gives 0, so every entry of that module with
                    ' a total of 0 or more is listed.
                    maxFalta = dtoCarga.Maximo_Faltas / 2

                    For Each dto_alunomf_modulo As DTOAssiduidadeMatriculaModulo In lstDTOAssiduidadeMatriculaModuloAlunos.Where(Function(v) v.PK_Modulo = dtoCarga.PK_Modulo)

                        ' Students are listed from half the module's limit on. The flag is set once
                        ' Total_Faltas reaches the module's full Maximo_Faltas, e.g. 6 of 6.
                        FaltaJustificada = If(dto_alunomf_modulo.Total_Faltas >= dtoCarga.Maximo_Faltas, True, False)
                        If dto_alunomf_modulo.Total_Faltas >= maxFalta Then
                            ' A student is added once per module that reaches the threshold, so
                            ' the same student can appear several times for one discipline.
                            lstalunos_tudo.Add(New DTOAlunoDisciplinasLimiteFaltas(dto_alunomf_modulo.PK_Aluno, FaltaJustificada, False))
                        End If

                    Next
                Next

                ' Several offers or matrices can share one discipline id: the first creates the
                ' entry and later ones append to it. An empty list never creates a key, and
                ' AddRange runs only when the key already exists.
                If Not ListaAlunosParaRetornar.ContainsKey(pk_disciplina) AndAlso lstalunos_tudo.Count > 0 Then
                    ListaAlunosParaRetornar.Add(pk_disciplina, lstalunos_tudo)
                Else
                    If lstalunos_tudo.Count > 0 Then
                        ListaAlunosParaRetornar(pk_disciplina).AddRange(lstalunos_tudo)
                    End If
                End If
            Next index

            Return ListaAlunosParaRetornar

        End Function

    End Class
End Namespace
