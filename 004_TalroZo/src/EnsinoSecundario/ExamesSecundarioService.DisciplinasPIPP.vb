' Builds fixed-width text lines for an exam export from students' secondary-school records for one
' school year. Lookups are bulk-loaded first into dictionaries: internal numbers, student identity
' rows, disciplines, each student's active secondary record, its grades and the year distribution
' of each grade. Each student in the input list then gets a document field and a designation
' character chosen by document type, followed by one line per matching grade. For a student, lines
' from the 9128 course branch come first, then lines driven by a per-student enrollment query, and
' students keep input order.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoSecundario
    Partial Public Class ExamesSecundarioService


#Region "Disciplinas Inovar V"

        ''' <summary>
        ''' Returns the lines in student order, and an empty input gives an empty list. When
        ''' expAlunosTR is True, enrollment lines in situation 3 are also exported. A PK_Aluno with
        ''' no identity row makes the dictionary indexer in the loop throw.
        ''' </summary>
        Public Function ExpDisciplinaPIPP(lista As List(Of DALDTOs.DTOAlunosParaExame), ByVal anoLectivo As Integer, ByVal expAlunosTR As Boolean) As List(Of String)


            '**  GERAR  INTERFACE EXAMES PIPP
            Dim listaStrings As New List(Of String)

            ' Internal numbers for the given year, keyed by student. ToDictionary throws if one
            ' student has two numbers in that year.
            Dim dicNee = (From f In (New DALENSINOBASICO.NumeroInternoENECollection).Where(DALENSINOBASICO.NumeroInternoENE.Columns.AnoLectivo, anoLectivo).Load
                         Select f).ToDictionary(Function(x) x.Fk_Aluno, Function(f) f)

            ' These student PKs drive both IN queries below, so each table is read once rather
            ' than once per student.
            Dim listaPkAlunos = (From l In lista Select l.PK_Aluno).ToList
            Dim ListaAlunos = (New DALIDENT.IdentAlunoCollection).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, SubSonic.Comparison.In, listaPkAlunos).Load
            ' Lets the loop fetch each identity row by key instead of searching the collection.
            Dim dictListaAlunos = (From f In ListaAlunos Select f).ToDictionary(Function(x) x.Pk_IdentAluno, Function(f) f)


            ' Created empty so the lookups in the loop still work when no student has an active
            ' record.
            Dim ListaHabitSecundario As New Dictionary(Of Integer, List(Of DALIDENT.HabilitacoesSecundarioNota))
            ' Keyed by grade PK. Try on this dictionary returns Nothing for grades without a
            ' distribution row, and those grades are skipped.
            Dim ListaHabSecundarioDistribuicao As New Dictionary(Of Integer, IdentOrmModel.HabSecundarioDistribuicacao)


            ' All disciplines are loaded once and searched in memory by Pk_Disciplina in both
            ' passes.
            Dim ListaDisciplinas = (From d In (New DALENSINOBASICO.DisciplinaENECollection).Load Select d).ToList

            ' Only records with Activo nonzero for the listed students are loaded.
            ' ToDictionaryIgnoreDuplicates collapses several active records to a single record per
            ' student, so later lookups see one record.
            Dim ListaHabilitacoes = DALIDENT.DB.Select.From(DALIDENT.HabilitacoesSecundario.Schema).Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).In(listaPkAlunos).And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteAsCollection(Of DALIDENT.HabilitacoesSecundarioCollection).GetList
            Dim dictListaHabilitacoes = ListaHabilitacoes.ToDictionaryIgnoreDuplicates(Function(x) x.Fk_Aluno, Function(f) f)

            ' Without any active record both lookup dictionaries stay empty, and students without
            ' an active record are skipped before the grade lookups.
            If dictListaHabilitacoes.Any Then
                ' PKs of the chosen records only, so grades of discarded duplicates are never
                ' loaded.
                Dim listaPkHabilitacoes = (From x In dictListaHabilitacoes Select x.Value.Pk_HabilitacoesSecundario).ToList

                Dim hsnList = (New DALIDENT.HabilitacoesSecundarioNotaCollection).Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, SubSonic.Comparison.In, listaPkHabilitacoes).Load.GetList
                ' Grades are grouped per record, so a student's grade list is a single lookup by
                ' Pk_HabilitacoesSecundario.
                ListaHabitSecundario = (From x In hsnList
                                        Group By x.Fk_HabilitacoesSecundario Into g = Group
                                 Select Fk_Habilta = Fk_HabilitacoesSecundario, ListaNotas = g.ToList).ToDictionary(Function(x) x.Fk_Habilta, Function(f) f.ListaNotas)

                Dim listaHSNN = ListaHabitSecundario.Values.SelectMany(Function(x) x)
                ' The flattened grade PKs feed the distribution query. ToDictionary on
                ' IdHabilitacoesSecundarioNotas throws if one grade has two distribution rows.
                Dim listaHSNPK As List(Of Integer) = (From x In listaHSNN Select x.Pk_HabilitacoesSecundarioNotas).ToList

                Dim listasHabSecundarioDistribuicao As List(Of IdentOrmModel.HabSecundarioDistribuicacao) = DataAcessFactorys.HabSecundarioDistribuicaoFactory.GetByIdHabilitacaoSecundarioNotas(listaHSNPK)
                ListaHabSecundarioDistribuicao = listasHabSecundarioDistribuicao.ToDictionary(Function(x) x.IdHabilitacoesSecundarioNotas, Function(f) f)

            End If


            For Each al As DALDTOs.DTOAlunosParaExame In lista
                'Aluno
                Dim ai As DALIDENT.IdentAluno = dictListaAlunos(al.PK_Aluno)
                ' Defaults are a blank 9-character document field and designation "1". The Select
                ' Case below replaces them according to the document type.
                Dim docID As String = Left("", 9).PadLeft(9, " ")
                Dim cinz As String = Left("", 4).PadRight(4, " ")
                Dim desigProva As String = Left("1", 1).PadRight(1, " ")
                'identificação do aluno
                Select Case ai.Id_TipoDocIdent
                    ' For types 1 and 9, the document text with all spaces removed is cut to 8
                    ' characters and left-padded to 9. For example, "12 345 678 ZZ4" becomes "
                    ' 12345678".
                    Case 1 'Cartão de cidadão
                        'identificação do aluno
                        If ai.OutroDocIdent.Trim.Replace(" ", "") <> "" Then
                            docID = Left(ai.OutroDocIdent.Trim.Replace(" ", ""), 8).PadLeft(9, " ")
                        End If

                    ' Types 2 and 3 export no document number and a blank designation.
                    Case 2 'BI Portugal
                        docID = Left("", 8).PadLeft(9, " ")
                        desigProva = " "
                    Case 3 'Cartão Resid.UE ou Cartão Resid.UE
                        docID = Left("", 8).PadLeft(9, " ")
                        desigProva = " "
                    ' Only the passport branch tests OutroDocIdent before trimming. A value of
                    ' only spaces passes this test and yields nine spaces.
                    Case 5 'Passaporte
                        If ai.OutroDocIdent <> "" Then
                            docID = Left(ai.OutroDocIdent.Trim.Replace(" ", ""), 8).PadLeft(9, " ")
                            If ai.OutroDocIdent.Trim.Replace(" ", "").Length > 8 Then
                                cinz = Right(ai.OutroDocIdent.Trim.Replace(" ", ""), 4).PadRight(4, " ")
                            End If
                        End If
                    Case 9 'Número de Estudante
                        desigProva = Left("9", 1).PadRight(1, " ")
                        If ai.OutroDocIdent.Trim.Replace(" ", "") <> "" Then
                            docID = Left(ai.OutroDocIdent.Trim.Replace(" ", ""), 8).PadLeft(9, " ")
                        End If

                    ' Any other type keeps the blank document field and uses a blank designation.
                    Case Else   'Prec. cartao residencia,Prec. bi portugal, Estrangeiro/apátrida, NIF, 
                        desigProva = " "
                End Select
                ' For every type except passport, an internal number for the year replaces the
                ' document field and forces designation "9", overriding the Select Case result.
                If ai.Id_TipoDocIdent <> 5 Then
                    'Caso tenhamos um numero interno para o aluno, utilizamos esse
                    Dim numInt As DALENSINOBASICO.NumeroInternoENE = dicNee.Try(al.PK_Aluno, Nothing)
                    If numInt IsNot Nothing Then
                        docID = Left(numInt.Codigo, 8).PadLeft(9, " ")
                        desigProva = "9"
                    End If
                End If

                ' Selects the enrollment lines for one student and year with grade, option group,
                ' course, type, complement flag, situation and course internal code. Situation 7
                ' is always excluded. The left join keeps matrix rows that have no correspondence
                ' row.
                Dim sqlText As String = "select FK_Ano, FK_Disciplina, FK_GrupoOpcaoDisciplinar, FK_Curso, Fk_TipoDisciplina, Nota3P, ComplementoCurricular, FK_SituacaoMatricula, codigo_interno "
                sqlText += "from M_Matricula "
                sqlText += "join M_LinhaMatricula on PK_Matricula = FK_Matricula "
                sqlText += "join M_LinhaMatriculaNotas on pk_linhamatricula = fk_linhamatricula "
                sqlText += "join M_OfertaTurno on FK_OfertaTurno = PK_OfertaTurno "
                sqlText += "join M_OfertaCurricular oc on FK_OfertaCurricular = PK_OfertaCurricular "
                sqlText += "join M_Turma on oc.FK_Turma = PK_Turma "
                sqlText += "join C_MatrizCurricular on FK_MatrizCurricular = PK_MatrizCurricular "
                sqlText += "left join C_CorrespondenciaTipoDisciplinasSecundario c on PK_MatrizCurricular = c.fk_matrizcurricular "
                sqlText += "join C_Curso cc on FK_Curso = PK_Curso "
                sqlText += "where FK_Aluno = @PK_Aluno And anoLectivo = @anoLectivo and FK_SituacaoMatricula <> 7 "
                ' When expAlunosTR is False, lines in situation 3 are filtered out as well.
                If Not expAlunosTR Then
                    sqlText += " and FK_SituacaoDaMatricula <> 3"
                End If

                ' Student and year are bound as named parameters rather than concatenated into the
                ' text.
                Dim dtLinhasMatricula As List(Of TmpLinhaMatricula) = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                                                                            sqlText, SQL.Parameter("PK_Aluno", al.PK_Aluno), SQL.Parameter("anoLectivo", anoLectivo)).ToTypedList(Of TmpLinhaMatricula)()

                ' Students with no enrollment lines produce no output at all, including no 9128
                ' lines.
                If Not dtLinhasMatricula.Any Then
                    Continue For
                End If

                'Do the n'th year has priority
                Dim maxAno = (From x In dtLinhasMatricula Select x.FK_Ano).Max

                'Localizacao no caderneta dos alunos
                Dim habilDispensadas = dictListaHabilitacoes.Try(al.PK_Aluno, Nothing)
                ' Students with no active secondary record produce no output, even when they are
                ' enrolled.
                If habilDispensadas Is Nothing Then
                    Continue For
                End If

                'POE AS HABILITACOES 9128 A PARTE
                If dtLinhasMatricula.Any(Function(x) Cursos9128.IsCurso9128(x.codigo_interno)) Then
                    'Tratamento das notas do proximo ano, para o campo Nota1 e Nota 2 do ano anterior
                    Dim notasSecundario = ListaHabitSecundario(habilDispensadas.Pk_HabilitacoesSecundario).DeepClone
                    ' The cached grade list is deep-cloned before entries with type 0 are removed,
                    ' so the shared dictionary list stays intact for the second pass.
                    notasSecundario.RemoveAll(Function(k) k.Fk_TipoDisciplina = 0)

                    ' Each remaining grade yields at most one line. The discipline comes from the
                    ' option group when it is set, otherwise from the discipline type.
                    For Each habilNota In notasSecundario             'Para cada disciplina e nota do aluno
                        If habilNota.Fk_TipoDisciplina = 0 Then Continue For
                        Dim dispNota As DALENSINOBASICO.DisciplinaENE = ListaDisciplinas.FirstOrDefault(Function(i) i.Pk_Disciplina = habilNota.Fk_TipoDisciplina)
                        If habilNota.Fk_GrupoOpcaoDisciplinar > 0 Then
                            dispNota = ListaDisciplinas.FirstOrDefault(Function(i) i.Pk_Disciplina = habilNota.Fk_GrupoOpcaoDisciplinar)
                        End If

                        If dispNota Is Nothing Then Continue For
                        Dim habilSecDist = ListaHabSecundarioDistribuicao.Try(habilNota.Pk_HabilitacoesSecundarioNotas, Nothing)
                        ' Grades without a distribution row, or with an empty year list, are
                        ' skipped.
                        If habilSecDist Is Nothing Then Continue For


                        Dim listaAnosNota As List(Of Integer) = habilSecDist.GetListaIdAno

                        If Not listaAnosNota.Any Then Continue For

                        Dim nota10AnoFinal = "  "
                        Dim nota11AnoFinal = "  "
                        Dim nota12AnoFinal = "  "
                        Dim nota3P = "  "

                        ' Year ids 14, 15 and 16 select Nota10Ano, Nota11Ano and Nota12Ano. A
                        ' listed year with an empty grade exports " 0", otherwise the first two
                        ' characters right-padded, so "9" becomes "9 ". Unlisted years stay as two
                        ' spaces.
                        If listaAnosNota.Contains(14) Then
                            If String.IsNullOrEmpty(habilNota.Nota10Ano) Then
                                nota10AnoFinal = " 0"
                            Else
                                nota10AnoFinal = Left(habilNota.Nota10Ano, 2).PadRight(2, " ")
                            End If
                        End If
                        If listaAnosNota.Contains(15) Then
                            If String.IsNullOrEmpty(habilNota.Nota11Ano) Then
                                nota11AnoFinal = " 0"
                            Else
                                nota11AnoFinal = Left(habilNota.Nota11Ano, 2).PadRight(2, " ")
                            End If
                        End If
                        If listaAnosNota.Contains(16) Then
                            If String.IsNullOrEmpty(habilNota.Nota12Ano) Then
                                nota12AnoFinal = " 0"
                            Else
                                nota12AnoFinal = Left(habilNota.Nota12Ano, 2).PadRight(2, " ")
                            End If
                        End If

                        Dim nota4 = "  "
                        Dim turmaAno = "   "
                        Dim anoLetFim = "   "
                        Dim codEPr = "  "
                        Dim sitMat = "  "
                        Dim notafinal3p = "    "

                        ' The four-digit year comes from the highest enrolled year and the last
                        ' distribution year. For example, with anoLectivo 2023, maxAno 16 and last
                        ' year 14 it is 2022, and with maxAno 15 and last year 16 it is 2025. Any
                        ' other maxAno leaves four spaces.
                        If maxAno = 15 Then
                            If listaAnosNota.Max = 14 Then
                                notafinal3p = anoLectivo.ToString
                            End If
                            If listaAnosNota.Max = 15 Then
                                notafinal3p = (anoLectivo + 1).ToString
                            End If
                            If listaAnosNota.Max = 16 Then
                                notafinal3p = (anoLectivo + 2).ToString
                            End If
                        End If

                        If maxAno = 16 Then
                            If listaAnosNota.Max = 14 Then
                                notafinal3p = (anoLectivo - 1).ToString
                            End If
                            If listaAnosNota.Max = 15 Then
                                notafinal3p = anoLectivo.ToString
                            End If
                            If listaAnosNota.Max = 16 Then
                                notafinal3p = (anoLectivo + 1).ToString
                            End If
                        End If


                        ' The code is right-padded to at least 4 characters; longer codes are not
                        ' cut. The line is document 9, designation 1, code, year 4, four
                        ' 2-character grades, then blank fields of 2, 3, 3, 2 and 2, and a final
                        ' "N".
                        Dim coddisc As String = UnNullifyString(dispNota.Codigo).PadRight(4, " ")
                        listaStrings.Add(docID & desigProva & coddisc & notafinal3p &
                                         nota10AnoFinal & nota11AnoFinal & nota12AnoFinal & nota3P &
                                         nota4 & turmaAno &
                                         anoLetFim & codEPr & sitMat & "N")

                    Next
                End If

                ' The second pass runs for every student, including 9128 students. Those students
                ' can therefore get lines from both passes.
                For Each ln In dtLinhasMatricula
                    Dim anoLet As Integer = ln.FK_Ano
                    Dim coddDisc As Integer = ln.FK_Disciplina
                    Dim coddGOD As Integer = ln.FK_GrupoOpcaoDisciplinar
                    Dim coddCurso = ln.FK_Curso
                    Dim codInt = ln.codigo_interno
                    Dim tipoDisc As Integer = ln.Fk_TipoDisciplina
                    Dim notaAva = ln.Nota3P
                    Dim comp = ln.ComplementoCurricular
                    Dim situacaoMatricula = ln.FK_SituacaoMatricula
                    ' An empty third-period grade is given the same " 0" marker used for listed
                    ' years without a grade.
                    If notaAva = "" Then
                        notaAva = " 0"
                    End If

                    If {9, 11}.Contains(coddDisc) Then  'Nao guardar Turma ou Área-Escola
                        Continue For
                    End If

                    ' A fresh copy is taken for each enrollment line; lookups here only read it.
                    Dim notasSecundario = ListaHabitSecundario(habilDispensadas.Pk_HabilitacoesSecundario).DeepClone
                    ' The grade is matched first by discipline. It falls back to the discipline
                    ' type only when no option group is set, so a line with a group and no
                    ' discipline match is skipped.
                    Dim habilNota = notasSecundario.FirstOrDefault(Function(k) k.Fk_TipoDisciplina = coddDisc)
                    If habilNota Is Nothing AndAlso coddGOD = 0 Then
                        habilNota = notasSecundario.FirstOrDefault(Function(k) k.Fk_TipoDisciplina = tipoDisc)
                    End If
                    If habilNota Is Nothing Then
                        Continue For
                    End If

                    Dim habilSecDist = ListaHabSecundarioDistribuicao.Try(habilNota.Pk_HabilitacoesSecundarioNotas, Nothing)
                    If habilSecDist Is Nothing Then
                        Continue For
                    End If
                    Dim listaAnosNota As List(Of Integer) = habilSecDist.GetListaIdAno

                    ' The end year comes from GetAnoLetivoFimDisciplina using the line's year, the
                    ' school year and the distribution years, and is right-padded to 4 characters.
                    Dim anoLetFim = GetAnoLetivoFimDisciplina(anoLet, anoLectivo, listaAnosNota).PadRight(4, " ")

                    Dim nota10AnoFinal = "  "
                    Dim nota11AnoFinal = "  "
                    Dim nota12AnoFinal = "  "
                    Dim nota3P = "  "
                    Dim coddDisc12 = "   "

                    ' As in the first pass, an option group takes precedence over the discipline
                    ' when it resolves the DisciplinaENE. A line whose discipline is not found is
                    ' skipped.
                    Dim dispNota As DALENSINOBASICO.DisciplinaENE = ListaDisciplinas.FirstOrDefault(Function(i) i.Pk_Disciplina = coddDisc)
                    If coddGOD > 0 Then
                        dispNota = ListaDisciplinas.FirstOrDefault(Function(i) i.Pk_Disciplina = coddGOD)
                    End If
                    If dispNota Is Nothing Then Continue For

                    ' Discipline 12 always exports the fixed code "N046". Others export Codigo
                    ' without padding.
                    If coddDisc = 12 Then
                        coddDisc12 = "N046"
                    Else
                        coddDisc12 = dispNota.Codigo
                    End If


                    If listaAnosNota.Contains(14) Then
                        If String.IsNullOrEmpty(habilNota.Nota10Ano) Then
                            nota10AnoFinal = " 0"
                        Else
                            nota10AnoFinal = Left(habilNota.Nota10Ano, 2).PadRight(2, " ")
                        End If
                    End If
                    If listaAnosNota.Contains(15) Then
                        If String.IsNullOrEmpty(habilNota.Nota11Ano) Then
                            nota11AnoFinal = " 0"
                        Else
                            nota11AnoFinal = Left(habilNota.Nota11Ano, 2).PadRight(2, " ")
                        End If
                    End If
                    If listaAnosNota.Contains(16) Then
                        If String.IsNullOrEmpty(habilNota.Nota12Ano) Then
                            nota12AnoFinal = " 0"
                        Else
                            nota12AnoFinal = Left(habilNota.Nota12Ano, 2).PadRight(2, " ")
                        End If
                    End If


                    ' The current-year grade overrides the stored one. An 11th-year line replaces
                    ' Nota11 only when year 15 is in the distribution, while a 12th-year line
                    ' always replaces Nota12. For example, anoLet 16 with Nota3P "14" exports "14"
                    ' there even when year 16 is not listed.
                    If anoLet = 15 AndAlso listaAnosNota.Contains(15) Then
                        nota11AnoFinal = Left(notaAva, 2).PadRight(2, " ")
                    ElseIf anoLet = 16 Then
                        nota12AnoFinal = Left(notaAva, 2).PadRight(2, " ")
                    End If

                    Dim codLugExam = "   "
                    Dim codAnoHis = "   "
                    Dim ManifestouIntencao1 = "  "
                    Dim ManifestouIntencao2 = "  "

                    Dim sitMat = "  "
                    ' Situations other than 2 and 4, including 3 when it is exported, leave two
                    ' spaces.
                    If situacaoMatricula = 2 Then
                        sitMat = "AM"
                    ElseIf situacaoMatricula = 4 Then
                        sitMat = "EF"
                    End If

                    ' The last character marks curricular complement lines with "S" and every
                    ' other line with "N".
                    Dim ComplOuPlano = "N"
                    If comp Then
                        ComplOuPlano = "S"
                    End If

                    ' The line is document 9, designation 1, discipline code, end year 4, four
                    ' 2-character grades, situation 2, blank fields of 3, 3, 2 and 2, and the
                    ' complement flag.
                    listaStrings.Add(docID & desigProva & coddDisc12 & anoLetFim &
                                     nota10AnoFinal & nota11AnoFinal & nota12AnoFinal & nota3P &
                                     sitMat & codLugExam & codAnoHis &
                                     ManifestouIntencao1 & ManifestouIntencao2 & ComplOuPlano)


                Next
            Next

            ' Lines accumulate across all students in one list, in the order they were produced.
            Return listaStrings

        End Function


#End Region

    End Class
End Namespace
