' Builds the enrolment grid for a secondary-school student joining a class in a given school year.
' The result is a list of DTOInformacaoMatricula lines, each holding a numeric mark, a text mark,
' a class id and a class name for year codes 14, 15 and 16 (the 10Ano, 11Ano and 12Ano columns).
' DaInformacaoMatricula first resolves the student's habilitação record, creating equivalents or
' an in-memory one when needed, and turns each of its grade rows into a line. It then adds lines
' for disciplines offered to the class that those rows do not already cover. Per-year class data
' comes from DaTurmaDaMatriculaDisciplina and DaOfertaTurnoDaDisciplinaTurma, and whether the
' student already has an enrolment that year decides which marking rules run.
Imports Relatorios.Alunos.EnsinoSecundario
Imports Relatorios.Common
Imports i9.relatorios.consulta

Imports MilaLia.Auxilio

Imports InovarDal.DALSECUNDARIO
Imports InovarDal.DALGERAL
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico

Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Strings

Namespace EnsinoSecundario
Partial Public Class MatriculaServiceNew

#Region "Matricula"
    ''' <summary>
    ''' idAnoTurma is compared with 14, 15 and 16 throughout. eArticulado is only a fallback: it is
    ''' overwritten from the student's existing enrolment in the school year when one is found.
    ''' Returns Nothing, not an empty list, when a required habilitação record cannot be obtained.
    ''' </summary>
    Public Function DaInformacaoMatricula(idAluno As Int32, idTurma As Int32, nomeTurma As String, idAnoTurma As Int32, anoLectivo As Int32, idCursoHab As Int32, eTecnologico As Boolean, Optional eArticulado As Boolean = False) As List(Of DTOInformacaoMatricula)

        Dim secService As New SecundarioService
        Dim util As New UtilService

        ' Filled first by the grade-row loop. The offer loop then reads it both to skip
        ' disciplines already present and to add to its per-type counts, so the two loops must run
        ' in this order.
        Dim lDTO As New List(Of DTOInformacaoMatricula)

        ' A given habilitação course may be swapped for the class's own course. This happens only
        ' when the class course's internal code is in the listed set, the given course's code is
        ' not, and the course is not technological. Example: a class course coded 613 and a given
        ' non-technological course coded 100 make idCursoHab the class course's Pk_Curso.
        If idCursoHab <> 0 Then
            'Isto para tentar acertar um Bug que existia em que as notas das disciplinas da habilitacao mexicana ficavam duplicadas
            Dim x As DTOCursoTurma = New CurriculosService().DaCursoDaTurma(idTurma)
            Dim curOrig As Curso = New Curso(x.PK_Curso)
            Dim curHabMex As Curso = New Curso(idCursoHab)
            If Not {278, 279, 280, 281, 613, 614, 615, 616, 635, 636, 637, 638, 697, 698, 699, 700}.Contains(curHabMex.Codigo_Interno) And
                {278, 279, 280, 281, 613, 614, 615, 616, 635, 636, 637, 638, 697, 698, 699, 700}.Contains(curOrig.Codigo_Interno) And eTecnologico <> True Then
                idCursoHab = curOrig.Pk_Curso
            End If
        End If

        Dim c As New Curso(idCursoHab)

        ' Maps the resolved course to the official course (CursoOficial not 0) with the same
        ' Codigo_Interno, so the habilitação lookup uses that official course's primary key. A
        ' match is needed, as cursoHab is dereferenced on the next lines.
        Dim cursoHab As Curso = DB.Select().From(Curso.Schema).Where(Curso.Columns.CursoOficial).IsNotEqualTo(0) _
    .And(Curso.Columns.Codigo_Interno).IsEqualTo(c.Codigo_Interno) _
    .ExecuteSingle(Of Curso)()

        Dim dtoHabilitacao As DTOHabilitacoesSecundario = New GLOBAL_.AlunoService().DaHabilitacoesSecundario(idAluno, cursoHab.Pk_Curso)
        ' For courses whose code is in the listed set, a missing habilitação is created through
        ' CriaHabilitacoesEquivalentes and then read again. If it still does not exist, the method
        ' returns Nothing, so callers must handle Nothing as well as a list.
        If {278, 279, 280, 281, 613, 614, 615, 616, 635, 636, 637, 638, 697, 698, 699, 700}.Contains(cursoHab.Codigo_Interno) And dtoHabilitacao Is Nothing And eTecnologico <> True Then
            CriaHabilitacoesEquivalentes(cursoHab.Pk_Curso, idAluno, cursoHab.Codigo_Interno)
            dtoHabilitacao = New GLOBAL_.AlunoService().DaHabilitacoesSecundario(idAluno, cursoHab.Pk_Curso)
            If dtoHabilitacao Is Nothing Then
                Return Nothing
            End If
        End If

        ' Common-trunk artistic courses in a class above year 14 replace the stored habilitação
        ' with one built in memory from the class's course code. They also return Nothing when it
        ' cannot be built.
        If CodigosCursoSecundario.IsArtisticoComum(cursoHab.Codigo_Interno) And idAnoTurma > 14 Then
            Dim x As DTOCursoTurma = New CurriculosService().DaCursoDaTurma(idTurma)
            dtoHabilitacao = CriaHabilitacaoEmMomoriaParaFazerMatriculaArtisticoDoTroncoComum(idAluno, x.CodigoInterno)
            If dtoHabilitacao Is Nothing Then
                Return Nothing
            End If

        End If

        Dim disciplinas As New List(Of Int32)

        If dtoHabilitacao IsNot Nothing Then
            ' Distinct discipline ids taken from the grade rows. With no habilitação the list
            ' stays empty and the In query below finds nothing.
            disciplinas = dtoHabilitacao.Lista_Notas.Distinct(Of Int32)("FK_Disciplina").ToList
        End If

        ' Loaded once so each grade row can look up its discipline in memory. Grade rows whose
        ' discipline is not found here are skipped.
        Dim listaDisciplinas As List(Of Disciplina) = DB.Select().From(Disciplina.Schema).Where(Disciplina.Columns.Pk_Disciplina).In(disciplinas).ExecuteAsCollection(Of DisciplinaCollection)().GetList()
        ' The student's enrolments in any class of the same school year, excluding those whose
        ' situation is 7 or 3.
        Dim dtMatricula As DataTable = DB.Select().From(Matricula.Schema) _
            .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
            .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
            .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
            .And(Matricula.Columns.Fk_SituacaoDaMatricula).NotIn(New Object() {7, 3}) _
            .ExecuteDataSet.Tables(0)

        Dim temMatricula As Boolean = False
        ' Any such enrolment sets temMatricula, which turns off most of the per-year rules below.
        ' It also takes the articulated flag from the first row, defaulting to False when the
        ' column cannot be read.
        If dtMatricula.Rows.Count > 0 Then
            temMatricula = True
            eArticulado = dtMatricula.Rows(0).Try(Of Boolean)(Matricula.Columns.AlunoComEnsinoArticulado, False)
        End If

        If dtoHabilitacao IsNot Nothing Then
            ' One line per grade row of the habilitação. The per-year adjustment rules only run
            ' when the student has no enrolment in this school year.
            For Each x As DTOHabilitacoesSecundarioNotasComCores In dtoHabilitacao.Lista_Notas

                Dim fkTipo As Int32 = x.Fk_TipoDisciplina
                ' For articulated students the type passed to the class lookups is 0. The original
                ' Fk_TipoDisciplina is still used for the letter, the missing-years query and the
                ' output line.
                If eArticulado Then
                    fkTipo = 0
                End If

                ' Each lookup returns a string list read by position: 0 is the class id, 1 the
                ' class name, 2 the numeric mark and 3 the text mark. These are the starting
                ' values that the rules below adjust.
                Dim dadosDisciplinaTurma10Ano As List(Of String) = DaTurmaDaMatriculaDisciplina(x.FK_Disciplina, idAluno, 14, x.Fk_GrupoOpcaoDisciplinar, fkTipo, anoLectivo)
                Dim dadosDisciplinaTurma11Ano As List(Of String) = DaTurmaDaMatriculaDisciplina(x.FK_Disciplina, idAluno, 15, x.Fk_GrupoOpcaoDisciplinar, fkTipo, anoLectivo)
                Dim dadosDisciplinaTurma12Ano As List(Of String) = DaTurmaDaMatriculaDisciplina(x.FK_Disciplina, idAluno, 16, x.Fk_GrupoOpcaoDisciplinar, fkTipo, anoLectivo)

                Dim tipoDisciplina As String = ""
                ' Letter from the discipline type: G, E, C or T for the listed type ids. Any other
                ' type, and discipline 11 whatever its type, gets an empty letter.
                If {1, 2, 21, 22, 29, 30}.Contains(x.Fk_TipoDisciplina) Then
                    tipoDisciplina = "G"
                ElseIf {3, 4, 5, 6}.Contains(x.Fk_TipoDisciplina) Then
                    tipoDisciplina = "E"
                ElseIf x.Fk_TipoDisciplina.IsIn({23, 24, 31, 32, 35}) Then
                    tipoDisciplina = "C"
                ElseIf x.Fk_TipoDisciplina.IsIn({25, 26, 33, 34}) Then
                    tipoDisciplina = "T"
                End If

                If x.FK_Disciplina = 11 Then
                    tipoDisciplina = ""
                End If

                Dim d As Disciplina = listaDisciplinas.Find(Function(y) y.Pk_Disciplina = x.FK_Disciplina)
                If d Is Nothing Then
                    Continue For
                End If

                ' Years (14, 15, 16) in which this discipline has no place in the habilitação's
                ' curriculum. Each year block below runs only when its year is not in this list.
                Dim anosQueDisciplinaNaoTem As List(Of Int32) =
                    secService.DaListaAnosQueDisciplinaNaoTem(dtoHabilitacao.FK_Curriculo, x.FK_Disciplina, x.Fk_TipoDisciplina)

                ' util.CDouble turns the looked-up mark and class-id strings into numbers. Class
                ' ids are held as Double from here on.
                Dim nota10Ano As Double = util.CDouble(dadosDisciplinaTurma10Ano(2))
                Dim nota11Ano As Double = util.CDouble(dadosDisciplinaTurma11Ano(2))
                Dim nota12Ano As Double = util.CDouble(dadosDisciplinaTurma12Ano(2))

                Dim tempNota10 As String = If(dadosDisciplinaTurma10Ano(3) = "", "", dadosDisciplinaTurma10Ano(3))
                Dim tempNota11 As String = If(dadosDisciplinaTurma11Ano(3) = "", "", dadosDisciplinaTurma11Ano(3))
                Dim tempNota12 As String = If(dadosDisciplinaTurma12Ano(3) = "", "", dadosDisciplinaTurma12Ano(3))

                Dim idTurma10Ano As Double = util.CDouble(dadosDisciplinaTurma10Ano(0))
                Dim idTurma11Ano As Double = util.CDouble(dadosDisciplinaTurma11Ano(0))
                Dim idTurma12Ano As Double = util.CDouble(dadosDisciplinaTurma12Ano(0))

                Dim nomeTurma10Ano As String = dadosDisciplinaTurma10Ano(1)
                Dim nomeTurma11Ano As String = dadosDisciplinaTurma11Ano(1)
                Dim nomeTurma12Ano As String = dadosDisciplinaTurma12Ano(1)
                Dim eDisciplinaComExame As Boolean = False
                Dim igualNotaFianl As Boolean = False
                '
                ' Vamos mudar consoante o tipo de aluno, se é Profissional ou Regular.


                If temMatricula = False Then
                    If Not anosQueDisciplinaNaoTem.Contains(14) Then
                        ' When joining a year-14 class and no year-14 class was found, the current
                        ' class is used. This requires that the class offers the discipline (a
                        ' non-zero id from DaOfertaTurnoDaDisciplinaTurma) and that there is no
                        ' final mark.
                        If idAnoTurma = 14 And idTurma10Ano = 0 And temMatricula = False Then
                            Dim idEncontrado As Int32 = DaOfertaTurnoDaDisciplinaTurma(idTurma, x.FK_Disciplina, x.Fk_GrupoOpcaoDisciplinar, fkTipo, 0)
                            If idEncontrado <> 0 And x.NotaFinal = "" Then
                                idTurma10Ano = idTurma
                                nomeTurma10Ano = nomeTurma
                            End If
                        End If

                        ' With Transita10Ano, an existing year-10 mark in a year-14 class clears
                        ' all year-10 values, and a missing year-10 mark becomes 1/"X". An
                        ' existing mark while joining another year leaves the values as looked up.
                        If dtoHabilitacao.Transita10Ano Then

                            ' se foi chumbada em 10 e transita para 11 ignorar a nota de 10 mas nao ignorar a nota de 11.

                            If x.Nota10_Ano <> "" And idAnoTurma = 14 Then
                                nota10Ano = 0
                                tempNota10 = ""
                                idTurma10Ano = 0
                                nomeTurma10Ano = ""

                            ElseIf x.Nota10_Ano = "" Then

                                nota10Ano = 1
                                tempNota10 = "X"

                            End If
                        ElseIf 14 = idAnoTurma And temMatricula = False Then
                            ' So valida 10 Ano.
                            If x.Nota10_Ano = "" And x.NotaFinal = "" Then
                                ' With no year-10 mark and no final mark, a looked-up mark is
                                ' kept; otherwise the defaults are 1 and "X".
                                nota10Ano = If(nota10Ano = 0.0, 1, nota10Ano)
                                tempNota10 = If(tempNota10 = "", "X", tempNota10)
                            Else
                                ' A final mark gives 0 and empty text. A year-10 mark without a
                                ' final mark gives 8 and "M", where 8 clears the class id and "M"
                                ' the class name. Example: Nota10_Ano "12" with NotaFinal "" ends
                                ' as 8, "M", class 0, name "".
                                nota10Ano = If(x.NotaFinal <> "", 0, 8)
                                tempNota10 = If(x.NotaFinal <> "", "", "M")
                                ' Limpar Turma
                                idTurma10Ano = If(nota10Ano = 8, 0, idTurma10Ano)
                                ' Limpar Nome Turma
                                nomeTurma10Ano = If(tempNota10 = "M", "", nomeTurma10Ano)
                            End If
                        ElseIf 14 = idAnoTurma And temMatricula = True Then
                            If x.Nota11_Ano <> "" Then
                                nota10Ano = 8
                                tempNota10 = "M"
                                idTurma10Ano = 0
                                nomeTurma10Ano = ""
                            End If

                        End If
                    End If

                    If Not anosQueDisciplinaNaoTem.Contains(15) Then
                        ' Joining a year-15 class with no year-15 class found takes the current
                        ' class and marks 1/"X" only under four conditions. The class must offer
                        ' the discipline, there must be no final mark, the discipline must have a
                        ' year-14 place, and a year-10 mark must exist.
                        If idAnoTurma = 15 And idTurma11Ano = 0 Then
                            Dim idEncontrado As Int32 = DaOfertaTurnoDaDisciplinaTurma(idTurma, x.FK_Disciplina, x.Fk_GrupoOpcaoDisciplinar, fkTipo, 0)
                            If idEncontrado <> 0 And x.NotaFinal = "" Then
                                If Not anosQueDisciplinaNaoTem.Contains(14) Then
                                    If x.Nota10_Ano <> "" Then
                                        idTurma11Ano = idTurma
                                        nomeTurma11Ano = nomeTurma
                                        nota11Ano = 1
                                        tempNota11 = "X"
                                    End If
                                End If
                            End If
                        End If

                        ' With Transita11Ano, year 11 becomes 1/"X" only when Nota11_Ano is empty.
                        ' Every other case zeroes the number and empties the text.
                        If dtoHabilitacao.Transita11Ano Then
                            If x.Nota11_Ano <> "" And idAnoTurma = 15 And dtoHabilitacao.Transita12Ano = False Then
                                nota11Ano = 0
                                tempNota11 = ""
                            ElseIf x.Nota11_Ano = "" Then
                                nota11Ano = 1
                                tempNota11 = "X"
                            Else
                                nota11Ano = 0
                                tempNota11 = ""
                            End If

                        ElseIf 15 <= idAnoTurma And temMatricula = False Then
                            If x.Nota11_Ano = "" And x.NotaFinal = "" Then
                                nota11Ano = If(nota11Ano = 0.0, 1, nota11Ano)
                                tempNota11 = If(tempNota11 = "", "X", tempNota11)
                            Else
                                nota11Ano = If(x.NotaFinal <> "", 0, 8)
                                tempNota11 = If(x.NotaFinal <> "", "", "M")
                                ' Limpar Turma
                                idTurma11Ano = If(nota11Ano = 8, 0, idTurma11Ano)
                                ' Limpar Nome Turma
                                nomeTurma11Ano = If(tempNota11 = "M", "", nomeTurma11Ano)


                            End If
                        ElseIf 15 = idAnoTurma And temMatricula = True Then

                            If x.Nota11_Ano <> "" Then
                                nota11Ano = 8
                                tempNota11 = "M"
                                idTurma11Ano = 0
                                nomeTurma11Ano = ""
                            End If

                        End If

                        ' Only the earliest pending year keeps its mark. A non-empty year-10 text
                        ' blanks year 11's text, and a non-zero year-10 number zeroes year 11's
                        ' number. Example: 10 = 1/"X" and 11 = 1/"X" become 11 = 0/"", while the
                        ' year-11 class id is left as it was.
                        If tempNota10 <> "" Then
                            tempNota11 = ""
                        End If

                        If nota10Ano <> 0 Then
                            nota11Ano = 0
                        End If
                    End If

                    If Not anosQueDisciplinaNaoTem.Contains(16) Then
                        ' Joining a year-16 class with no year-16 class found takes the current
                        ' class when it offers the discipline and there is no final mark. It also
                        ' needs either a year-15 place plus a year-11 mark, or exactly two missing
                        ' years, which inside this block means only year 16 remains.
                        If idAnoTurma = 16 And idTurma12Ano = 0 Then
                            Dim idEncontrado As Int32 = DaOfertaTurnoDaDisciplinaTurma(idTurma, x.FK_Disciplina, x.Fk_GrupoOpcaoDisciplinar, fkTipo, 0)
                            If idEncontrado <> 0 And x.NotaFinal = "" Then
                                If Not anosQueDisciplinaNaoTem.Contains(15) And x.Nota11_Ano <> "" Then
                                    idTurma12Ano = idTurma
                                    nomeTurma12Ano = nomeTurma
                                    nota12Ano = 1
                                    tempNota12 = "X"
                                ElseIf anosQueDisciplinaNaoTem.Count = 2 And Not anosQueDisciplinaNaoTem.Contains(16) Then
                                    idTurma12Ano = idTurma
                                    nomeTurma12Ano = nomeTurma
                                    nota12Ano = 1
                                    tempNota12 = "X"
                                End If
                            End If
                        End If


                        ' With Transita12Ano, an existing year-12 mark in a year-16 class keeps
                        ' the looked-up values, and a missing year-12 mark becomes 1/"X".
                        If dtoHabilitacao.Transita12Ano Then
                            If x.Nota12_Ano <> "" And idAnoTurma = 16 Then
                            ElseIf x.Nota12_Ano = "" Then
                                nota12Ano = 1
                                tempNota12 = "X"
                            End If

                        ElseIf 16 <= idAnoTurma And temMatricula = False Then
                            If x.Nota12_Ano = "" And x.NotaFinal = "" Then
                                nota12Ano = If(nota12Ano = 0.0, 1, nota12Ano)
                                tempNota12 = If(tempNota12 = "", "X", tempNota12)
                            Else
                                nota12Ano = If(x.NotaFinal <> "", 0, 8)
                                tempNota12 = If(x.NotaFinal <> "", "", "M")
                                ' Limpar Turma
                                idTurma12Ano = If(nota12Ano = 8, 0, idTurma12Ano)
                                ' Limpar Nome Turma
                                nomeTurma12Ano = If(tempNota12 = "M", "", nomeTurma12Ano)

                            End If
                        ElseIf 16 = idAnoTurma And temMatricula = True Then

                            If x.Nota12_Ano <> "" Then
                                nota12Ano = 8
                                tempNota12 = "M"
                                idTurma12Ano = 0
                                nomeTurma12Ano = ""
                            End If

                        End If

                        ' The year-12 text is blanked when either earlier year has a text, but its
                        ' number is zeroed only when both earlier numbers are non-zero. Example:
                        ' 10 = 0/"", 11 = 1/"X", 12 = 1/"X" gives year 12 as 1/"".
                        If tempNota10 <> "" Or tempNota11 <> "" Then
                            tempNota12 = ""
                        End If

                        If nota10Ano <> 0 And nota11Ano <> 0 Then
                            nota12Ano = 0
                        End If
                    End If

                    ' Comparing a Double with Nothing compares it with 0. igualNotaFianl becomes
                    ' True when any year keeps a non-zero class id equal to the id first returned
                    ' by the lookup for that year.
                    If idTurma10Ano <> Nothing Then
                        If util.CDouble(dadosDisciplinaTurma10Ano(0)) = idTurma10Ano Then
                            igualNotaFianl = True
                        End If
                    End If

                    If idTurma11Ano <> Nothing Then
                        If util.CDouble(dadosDisciplinaTurma11Ano(0)) = idTurma11Ano Then
                            igualNotaFianl = True
                        End If
                    End If

                    If idTurma12Ano <> Nothing Then
                        If util.CDouble(dadosDisciplinaTurma12Ano(0)) = idTurma12Ano Then
                            igualNotaFianl = True
                        End If
                    End If

                    ' When the habilitação has TemEA, every discipline whose type is not 1 or 2
                    ' shows "--" in all three years, with no class ids or names.
                    If dtoHabilitacao.TemEA = True And Not x.Fk_TipoDisciplina = 1 And Not x.Fk_TipoDisciplina = 2 Then
                        nota10Ano = 0
                        tempNota10 = "--"
                        nota11Ano = 0
                        tempNota11 = "--"
                        nota12Ano = 0
                        tempNota12 = "--"

                        idTurma10Ano = 0
                        idTurma11Ano = 0
                        idTurma12Ano = 0

                        nomeTurma10Ano = ""
                        nomeTurma11Ano = ""
                        nomeTurma12Ano = ""

                    End If

                    ' For the year of the class being joined, a zero number in a year the
                    ' discipline has turns the text into "--".
                    Select Case idAnoTurma
                        Case 14
                            If nota10Ano = 0 And Not anosQueDisciplinaNaoTem.Contains(14) Then tempNota10 = "--"
                        Case 15
                            If nota11Ano = 0 And Not anosQueDisciplinaNaoTem.Contains(15) Then tempNota11 = "--"
                        Case 16
                            If nota12Ano = 0 And Not anosQueDisciplinaNaoTem.Contains(16) Then tempNota12 = "--"
                    End Select


                    ' The exam flag is set when any of the three per-year exam indicators is set.
                    If x.Exame10 Then eDisciplinaComExame = True
                    If x.Exame11 Then eDisciplinaComExame = True
                    If x.Exame12 Then eDisciplinaComExame = True

                    ' Notas 8
                    If nota10Ano = 8 And temMatricula = False Then
                        idTurma10Ano = 0
                        nomeTurma10Ano = "--"
                    End If
                    If nota11Ano = 8 And temMatricula = False Then
                        idTurma11Ano = 0
                        nomeTurma11Ano = "--"
                    End If
                    If nota12Ano = 8 And temMatricula = False Then
                        idTurma12Ano = 0
                        nomeTurma12Ano = "--"
                    End If
                Else

                End If

                ' Group option 25, 26 or 43 appends (LI), (LII) or (LIII) to the discipline's full
                ' name. The offer loop repeats the same mapping.
                Dim sl_DescricaoDisciplina = d.NomeExtenso
                Select Case x.Fk_GrupoOpcaoDisciplinar
                    Case 25
                        sl_DescricaoDisciplina &= " (LI)"
                    Case 26
                        sl_DescricaoDisciplina &= " (LII)"
                    Case 43
                        sl_DescricaoDisciplina &= " (LIII)"
                End Select


                ' Discipline 1006 discards every value set above and is marked 1/"X" only in the
                ' year given by the joined class's Fk_Ano. Any other Fk_Ano leaves all three years
                ' empty. This also runs when temMatricula is True.
                If x.FK_Disciplina = 1006 Then

                    'Cursos de artes, desportivo: colocar sempre as notas no ano em que esta

                    Dim turmaArt As Turma = New Turma(idTurma)

                    nota10Ano = 0
                    tempNota10 = ""
                    nota11Ano = 0
                    tempNota11 = ""
                    nota12Ano = 0
                    tempNota12 = ""

                    idTurma10Ano = 0
                    idTurma11Ano = 0
                    idTurma12Ano = 0

                    nomeTurma10Ano = ""
                    nomeTurma11Ano = ""
                    nomeTurma12Ano = ""

                    Select Case turmaArt.Fk_Ano
                        Case 14
                            idTurma10Ano = idTurma
                            nomeTurma10Ano = nomeTurma
                            nota10Ano = 1
                            tempNota10 = "X"
                        Case 15
                            idTurma11Ano = idTurma
                            nomeTurma11Ano = nomeTurma
                            nota11Ano = 1
                            tempNota11 = "X"
                        Case 16
                            idTurma12Ano = idTurma
                            nomeTurma12Ano = nomeTurma
                            nota12Ano = 1
                            tempNota12 = "X"
                    End Select
                End If

                ' Zero-like values are shown as empty: CIF 0, an exam or final mark of "0", and
                ' the #1/1/1900# completion date. Other completion dates are formatted as
                ' zero-padded day/month/year.
                lDTO.Add(New DTOInformacaoMatricula(tipoDisciplina, x.FK_Disciplina, x.Fk_GrupoOpcaoDisciplinar,
                x.Fk_TipoDisciplina, x.PK_HabilitacaoSecundarioNotas, x.Nota10_Ano,
                x.Nota11_Ano, x.Nota12_Ano, If(x.CIF = 0, "", x.CIF.ToString()),
                If(x.Nota_Exame = "0", "", x.Nota_Exame),
                If(x.NotaFinal = "0", "", x.NotaFinal),
                If(x.DataConclusaoCurso = #1/1/1900#, "", x.DataConclusaoCurso.To_ddmmyyyy_ZeroPadded()),
                nota10Ano, tempNota10, nota11Ano, tempNota11, nota12Ano, tempNota12, idTurma10Ano, idTurma11Ano,
                idTurma12Ano, nomeTurma10Ano, nomeTurma11Ano, nomeTurma12Ano, sl_DescricaoDisciplina,
                dtoHabilitacao.FK_Curriculo, dtoHabilitacao.TemEA, dtoHabilitacao.Transita10Ano, dtoHabilitacao.Transita11Ano, dtoHabilitacao.Transita12Ano,
                igualNotaFianl, eDisciplinaComExame, x.vNota10Ano, x.vNota11Ano, x.vNota12Ano, x.vNotaExame, x.vCIF, x.vNotaFinal))

            Next
        End If

        ' Disciplines offered to the class, with their group option, their type from the
        ' correspondence table (a left join, so it may be null) and their full name.
        Dim dtDisciplinas As DataTable = DB.Select(MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, Disciplina.Columns.NomeExtenso).From(OfertaCurricular.Schema) _
.InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
.LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
.InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
.Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma) _
.ExecuteDataSet.Tables(0)

        ' The class's course is read from the first offer row. A class with no offer rows makes
        ' Rows(0) throw.
        Dim idCurso As Int32 = DB.Select(MatrizCurricular.Columns.Fk_Curso).From(OfertaCurricular.Schema) _
    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
    .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).ExecuteDataSet.Tables(0).Rows(0)(0)

        Dim cur As Curso = New Curso(idCurso)
        Dim oCurso As Int32 = 0
        ' oCurso is later compared with the habilitação's FK_Curriculo. For articulated artistic
        ' courses it holds the internal code itself; otherwise it holds the Pk_Curso of the
        ' official course with that code.
        Dim eArtisticoArticulado As Boolean = CursoArtisticoHelper.EArtisticoArticulado(cur.Codigo_Interno)
        If eArtisticoArticulado Then
            oCurso = cur.Codigo_Interno
        Else
            oCurso = DB.Select().From(Curso.Schema).Where(Curso.Columns.Codigo_Interno).IsEqualTo(cur.Codigo_Interno).And(Curso.Columns.CursoOficial).IsNotEqualTo(0).ExecuteSingle(Of Curso)().Pk_Curso
        End If


        ' Per-type counts of offered disciplines, plus the habilitação lines already in lDTO. They
        ' decide when a discipline is the only one, or one of exactly two, of its type. Example:
        ' one offered type-2 discipline and no habilitação lines give dcq1 = 1.
        Dim dcq1 As Int32 = dtDisciplinas.Select(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " = 2").Count
        Dim dc2p As Int32 = dtDisciplinas.Select(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " = 4").Count
        Dim dc3 As Int32 = dtDisciplinas.Select(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " IN (5, 6)").Count

        ' True when the class offers discipline 168. Used below to blank year 10 for three listed
        ' disciplines.
        Dim ehTurmaISouII As Boolean = dtDisciplinas.Select(MatrizCurricular.Columns.Fk_Disciplina & " = 168").Count > 0

        dcq1 = dcq1 + lDTO.FindAll(Function(x) x.Fk_TipoDisciplina = 2).Count
        dc2p = dc2p + lDTO.FindAll(Function(x) x.Fk_TipoDisciplina = 4).Count
        dc3 = dc3 + lDTO.FindAll(Function(x) x.Fk_TipoDisciplina.IsIn({5, 6})).Count

        ' Same counting for types 30, 31, 35 and 34, each checked against 1 in the closing Select
        ' Case.
        Dim dcr1_n As Int32 = dtDisciplinas.Select(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " = 30").Count
        Dim dcr2_n As Int32 = dtDisciplinas.Select(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " = 31").Count
        Dim dc2p_n As Int32 = dtDisciplinas.Select(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " = 35").Count
        Dim dc3_n As Int32 = dtDisciplinas.Select(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " = 34").Count

        dcr1_n = dcr1_n + lDTO.FindAll(Function(x) x.Fk_TipoDisciplina = 30).Count
        dcr2_n = dcr2_n + lDTO.FindAll(Function(x) x.Fk_TipoDisciplina = 31).Count
        dc2p_n = dc2p_n + lDTO.FindAll(Function(x) x.Fk_TipoDisciplina = 35).Count
        dc3_n = dc3_n + lDTO.FindAll(Function(x) x.Fk_TipoDisciplina = 34).Count

        ' Second pass, over the class's offer. It adds lines only for disciplines the habilitação
        ' lines do not already cover.
        For Each dr As DataRow In dtDisciplinas.Rows

            Dim idDisc As Int32 = dr(MatrizCurricular.Columns.Fk_Disciplina)

            ' A null group option or null type from the left join defaults to 0, and 0 still takes
            ' part in the matching below.
            Dim grOpcao As Int32 = dr.Try(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
            Dim fkTipo As Int32 = util.TryGetValue(Of Int32)(dr(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina), 0)
            Dim sl_DescricaoDisciplina As String = dr(Disciplina.Columns.NomeExtenso)

            Select Case grOpcao
                Case 25
                    sl_DescricaoDisciplina &= " (LI)"
                Case 26
                    sl_DescricaoDisciplina &= " (LII)"
                Case 43
                    sl_DescricaoDisciplina &= " (LIII)"
            End Select

            ' An offered discipline is skipped in several cases. One is when a line with the same
            ' discipline, type and group exists for the class's year or for year 14. Another is,
            ' for discipline 1006, when any line has that discipline. A third is, for articulated
            ' students, when the discipline has a year-0 line.
            Dim d As DTOInformacaoMatricula = lDTO.Find(Function(x) x.CodigoDisciplina = idDisc _
                                                                    And x.AnoLetivoDisciplina = idAnoTurma _
                                                                    And x.Fk_TipoDisciplina = fkTipo _
                                                                    And x.Fk_GrupoOpcaoDisciplinar = grOpcao)

            If d IsNot Nothing Then
                Continue For
            End If

            If idDisc = 1006 Then

                'Este é para CCA, Cursos de artes, desportivo: colocar sempre as notas no ano em que esta

                Dim dOn_art As DTOInformacaoMatricula = lDTO.Find(Function(x) x.CodigoDisciplina = idDisc)
                If dOn_art IsNot Nothing Then
                    Continue For
                End If
            End If

            d = lDTO.Find(Function(x) x.CodigoDisciplina = idDisc _
                                                                    And x.AnoLetivoDisciplina = 14 _
                                                                    And x.Fk_TipoDisciplina = fkTipo _
                                                                    And x.Fk_GrupoOpcaoDisciplinar = grOpcao)
            If d IsNot Nothing Then
                Continue For
            End If

            If eArticulado = True Then
                d = lDTO.Find(Function(x) x.CodigoDisciplina = idDisc _
                                  And x.AnoLetivoDisciplina = 0)
                If d IsNot Nothing Then
                    Continue For
                End If
            End If

            ' Same letter rule as the grade-row loop, applied to the offered type.
            Dim tipoDisciplina As String = ""
            If {1, 2, 21, 22, 29, 30}.Contains(fkTipo) Then
                tipoDisciplina = "G"
            ElseIf {3, 4, 5, 6}.Contains(fkTipo) Then
                tipoDisciplina = "E"
            ElseIf fkTipo.IsIn({23, 24, 31, 32, 35}) Then
                tipoDisciplina = "C"
            ElseIf fkTipo.IsIn({25, 26, 33, 34}) Then
                tipoDisciplina = "T"
            End If

            If idDisc = 11 Then
                tipoDisciplina = ""
            End If

            Dim dadosDisciplinaTurma10Ano As List(Of String) = DaTurmaDaMatriculaDisciplina(idDisc, idAluno, 14, grOpcao, fkTipo, anoLectivo)
            Dim dadosDisciplinaTurma11Ano As List(Of String) = DaTurmaDaMatriculaDisciplina(idDisc, idAluno, 15, grOpcao, fkTipo, anoLectivo)
            Dim dadosDisciplinaTurma12Ano As List(Of String) = DaTurmaDaMatriculaDisciplina(idDisc, idAluno, 16, grOpcao, fkTipo, anoLectivo)

            Dim nota10Ano As Double = util.CDouble(dadosDisciplinaTurma10Ano(2))
            Dim nota11Ano As Double = util.CDouble(dadosDisciplinaTurma11Ano(2))
            Dim nota12Ano As Double = util.CDouble(dadosDisciplinaTurma12Ano(2))

            ' Unlike the grade-row loop, the text marks are used exactly as returned.
            Dim tempNota10 As String = dadosDisciplinaTurma10Ano(3)
            Dim tempNota11 As String = dadosDisciplinaTurma11Ano(3)
            Dim tempNota12 As String = dadosDisciplinaTurma12Ano(3)

            Dim idTurma10Ano As Double = util.CDouble(dadosDisciplinaTurma10Ano(0))
            Dim idTurma11Ano As Double = util.CDouble(dadosDisciplinaTurma11Ano(0))
            Dim idTurma12Ano As Double = util.CDouble(dadosDisciplinaTurma12Ano(0))

            Dim nomeTurma10Ano As String = dadosDisciplinaTurma10Ano(1)
            Dim nomeTurma11Ano As String = dadosDisciplinaTurma11Ano(1)
            Dim nomeTurma12Ano As String = dadosDisciplinaTurma12Ano(1)

            ' New lines report the class's own course as their curriculum, and their transit flags
            ' stay False unless a habilitação exists.
            Dim idCursoTurma As Int32 = idCurso
            Dim transita10Ano As Boolean = False
            Dim transita11Ano As Boolean = False
            Dim transita12Ano As Boolean = False
            Dim eDisciplinaComExame As Boolean = False
            '
            ' Vamos mudar consoante o tipo de aluno, se é Profissional ou Regular.

            If Not temMatricula Then
                ' With no enrolment and no habilitação, joining a year-14 class marks year 10 as
                ' 1/"X" with the current class in three cases. These are the only type-2
                ' discipline, one of exactly two type-4 disciplines, or any type 1 or 3
                ' discipline.
                If fkTipo = 2 And dcq1 = 1 Then

                    Select Case idAnoTurma
                        Case 14
                            If dtoHabilitacao Is Nothing Then
                                idTurma10Ano = idTurma
                                nomeTurma10Ano = nomeTurma
                                tempNota10 = "X"
                                nota10Ano = 1
                            End If
                        Case Else
                    End Select

                End If
                If fkTipo = 4 And dc2p = 2 Then
                    Select Case idAnoTurma
                        Case 14
                            If dtoHabilitacao Is Nothing Then
                                idTurma10Ano = idTurma
                                nomeTurma10Ano = nomeTurma
                                tempNota10 = "X"
                                nota10Ano = 1
                            End If
                        Case Else
                    End Select

                End If
                ' Types 5 and 6, when exactly two such disciplines exist, mark year 12 in a
                ' year-16 class, with or without a habilitação.
                If {5, 6}.Contains(fkTipo) And dc3 = 2 Then
                    Select Case idAnoTurma
                        Case 16
                            idTurma12Ano = idTurma
                            nomeTurma12Ano = nomeTurma
                            tempNota12 = "X"
                            nota12Ano = 1
                        Case Else
                    End Select
                End If
                If {1, 3}.Contains(fkTipo) Then
                    Select Case idAnoTurma
                        Case 14
                            If dtoHabilitacao Is Nothing Then
                                idTurma10Ano = idTurma
                                nomeTurma10Ano = nomeTurma
                                tempNota10 = "X"
                                nota10Ano = 1
                            End If
                        Case Else
                    End Select
                End If

                ' DEV-7908
                If ehTurmaISouII = True And idDisc.IsIn({379, 1019, 1022}) Then
                    ' In a class that offers discipline 168, disciplines 379, 1019 and 1022 get
                    ' "--" in year 10 with no class. The closing Select Case can still set year 10
                    ' to the current class when there is no habilitação.
                    idTurma10Ano = 0
                    nomeTurma10Ano = "--"
                    tempNota10 = "--"
                    nota10Ano = 0
                End If


                If dtoHabilitacao IsNot Nothing Then
                    transita10Ano = dtoHabilitacao.Transita10Ano
                    transita11Ano = dtoHabilitacao.Transita11Ano
                    transita12Ano = dtoHabilitacao.Transita12Ano
                End If

                ' Here a class id matching its lookup sets eDisciplinaComExame. That flag fills
                ' the constructor position where the grade-row loop passes igualNotaFianl, and the
                ' following position is fixed to False.
                If idTurma10Ano <> Nothing Then
                    If util.CDouble(dadosDisciplinaTurma10Ano(0)) = idTurma10Ano Then eDisciplinaComExame = True
                End If

                If idTurma11Ano <> Nothing Then
                    If util.CDouble(dadosDisciplinaTurma11Ano(0)) = idTurma11Ano Then eDisciplinaComExame = True
                End If

                If idTurma12Ano <> Nothing Then
                    If util.CDouble(dadosDisciplinaTurma12Ano(0)) = idTurma12Ano Then eDisciplinaComExame = True
                End If

                ' TemEA clears disciplines of types other than 1 and 2, but leaves empty text
                ' instead of the "--" used in the grade-row loop.
                If dtoHabilitacao IsNot Nothing AndAlso dtoHabilitacao.TemEA = True AndAlso (Not fkTipo = 1 AndAlso Not fkTipo = 2) Then
                    nota10Ano = 0
                    tempNota10 = ""
                    nota11Ano = 0
                    tempNota11 = ""
                    nota12Ano = 0
                    tempNota12 = ""

                    idTurma10Ano = 0
                    idTurma11Ano = 0
                    idTurma12Ano = 0

                    nomeTurma10Ano = ""
                    nomeTurma11Ano = ""
                    nomeTurma12Ano = ""
                End If

                ' When the habilitação's curriculum differs from oCurso and no year has a number,
                ' every value is emptied, including any class name or text left by the lookups.
                If (dtoHabilitacao IsNot Nothing AndAlso Not dtoHabilitacao.FK_Curriculo = oCurso) And
                    nota10Ano = 0 And nota11Ano = 0 And nota12Ano = 0 Then
                    nota10Ano = 0
                    tempNota10 = ""
                    nota11Ano = 0
                    tempNota11 = ""
                    nota12Ano = 0
                    tempNota12 = ""
                    idTurma10Ano = 0
                    idTurma11Ano = 0
                    idTurma12Ano = 0
                    nomeTurma10Ano = ""
                    nomeTurma11Ano = ""
                    nomeTurma12Ano = ""
                End If


                ' The current year with a zero number shows "--", without the missing-years check
                ' the grade-row loop applies.
                Select Case idAnoTurma
                    Case 14
                        If nota10Ano = 0 Then tempNota10 = "--"

                    Case 15
                        If nota11Ano = 0 Then tempNota11 = "--"

                    Case 16
                        If nota12Ano = 0 Then tempNota12 = "--"
                End Select

                'Fazer isto porque temos no 11 ano so LCDH
                If {5, 6}.Contains(fkTipo) And idAnoTurma = 16 And Not nota12Ano = 0 Then
                    ' Types 5 and 6 in a year-16 class with a non-zero year-12 number always point
                    ' year 12 at the current class.
                    idTurma12Ano = idTurma
                    nomeTurma12Ano = nomeTurma

                    tempNota12 = tempNota12
                    nota12Ano = nota12Ano
                End If


            End If


            ' Runs whether or not an enrolment exists. With no habilitação, types 30, 31, 35 and
            ' 34 mark year 10 with the current class only when they are the single discipline of
            ' their type. Every other type does so only when there is also no enrolment,
            ' overwriting year-10 values set above.
            Select Case fkTipo
                Case 30
                    If dtoHabilitacao Is Nothing And dcr1_n = 1 Then
                        idTurma10Ano = idTurma
                        nomeTurma10Ano = nomeTurma
                        tempNota10 = "X"
                        nota10Ano = 1
                    End If
                Case 31
                    If dtoHabilitacao Is Nothing And dcr2_n = 1 Then
                        idTurma10Ano = idTurma
                        nomeTurma10Ano = nomeTurma
                        tempNota10 = "X"
                        nota10Ano = 1
                    End If
                Case 35
                    If dtoHabilitacao Is Nothing And dc2p_n = 1 Then
                        idTurma10Ano = idTurma
                        nomeTurma10Ano = nomeTurma
                        tempNota10 = "X"
                        nota10Ano = 1
                    End If
                Case 34
                    If dtoHabilitacao Is Nothing And dc3_n = 1 Then
                        idTurma10Ano = idTurma
                        nomeTurma10Ano = nomeTurma
                        tempNota10 = "X"
                        nota10Ano = 1
                    End If
                Case Else
                    If dtoHabilitacao Is Nothing And Not temMatricula Then
                        idTurma10Ano = idTurma
                        nomeTurma10Ano = nomeTurma
                        tempNota10 = "X"
                        nota10Ano = 1
                    End If
            End Select

            ' Offer-only lines carry no grade-row data: PK 0; empty grades, CIF, exam, final mark
            ' and date; TemEA False; and every validation Correcto.
            lDTO.Add(New DTOInformacaoMatricula(tipoDisciplina, idDisc, grOpcao, fkTipo, 0, "", "", "", "", "", "", "", nota10Ano, tempNota10, nota11Ano, tempNota11, nota12Ano, tempNota12, idTurma10Ano, idTurma11Ano,
                    idTurma12Ano, nomeTurma10Ano, nomeTurma11Ano, nomeTurma12Ano, sl_DescricaoDisciplina, idCursoTurma, False, transita10Ano, transita11Ano, transita12Ano,
                    eDisciplinaComExame, False, Validacao.Correcto, Validacao.Correcto, Validacao.Correcto, Validacao.Correcto, Validacao.Correcto, Validacao.Correcto))
        Next


        Dim T10 As Boolean = False
        Dim T11 As Boolean = False
        Dim T12 As Boolean = False

        If dtoHabilitacao IsNot Nothing Then
            T10 = dtoHabilitacao.Transita10Ano
            T11 = dtoHabilitacao.Transita11Ano
            T12 = dtoHabilitacao.Transita12Ano
        End If

        ' Habilitação lines come first, followed by the lines added for uncovered offers.
        Return lDTO

    End Function

#End Region

End Class

End Namespace
