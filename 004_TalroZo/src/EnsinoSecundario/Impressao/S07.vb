' Builds a per-class grid as a DataTable for printing: identity columns, then a pair of columns
' per discipline, then flags and keys. S07.Listar loads the class's students and renumbers them.
' It fetches situation data for every enrolment and curricular offer in one call, then fills one
' row per student, settling each discipline cell through a chain of overrides. The finished table
' is sorted by a column chosen from the ordering flags. S07A and S07B forward the same arguments
' unchanged, S07B through S07A, so all three return the same table.
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions

Namespace EnsinoSecundario.Impressao

    Public Class S07

        ''' <summary>
        ''' Rows are added as positional arrays, so the order of the columns built below must match
        ''' the order in which values are pushed into alvo; moving or adding a column needs the same
        ''' change in the row loop.
        ''' </summary>
        Public Function Listar(pkTurma As Integer,
                                       lDisciplinas As List(Of DTODisciplinasTurmaSecundario),
                                        anoLectivo As Integer,
                                       ordemProcesso As Boolean,
                                       ordemAlfabetica As Boolean,
                                       mostraProcesso As Boolean,
                                       mostraIdade As Boolean,
                                       mostraTurnos As Boolean,
                                       nomeAbreviado As Boolean) As DataTable

            Dim ts As New EnsinoBasico.TurmaService
            Dim tns As New EnsinoBasico.TurmaServiceNovoLayout
            Dim ms As New MatriculasService
            Dim mns As New EnsinoBasico.MatriculasNovoLayoutService
            Dim moService As New ImpressoesService
            Dim MapaTurma As New DataTable

            Dim hashAnosNoCurso As Dictionary(Of EnsinoBasico.NivelEnsino, Boolean) = tns.VerificaAnoTurmaPelaTurma(pkTurma)

            'INICIALIZAR COM AS COLUNAS NECESSÁRIAS PARA MOSTRAR AS DISCIPLINAS RESPETIVAS CONFORME OS AnosEPoca
            MapaTurma.Columns.Add("Num_Matric", GetType(String))
            MapaTurma.Columns.Add("Nome", GetType(String))
            MapaTurma.Columns.Add("DataNascimento", GetType(String))
            MapaTurma.Columns.Add("Idade", GetType(String))


            Dim qtdDisciplinas As Integer = lDisciplinas.Count

            ' Discipline columns are numbered from 1 in list order, for example three disciplines
            ' give Disc1, Situacao1 through Disc3, Situacao3, so 4 + 6 + 6 = 16 columns; an empty
            ' list adds none.
            For i As Integer = 1 To qtdDisciplinas

                MapaTurma.Columns.Add("Disc" & i, GetType(String))

                MapaTurma.Columns.Add("Situacao" & i, GetType(String))

            Next

            MapaTurma.Columns.Add("Repetente", GetType(String))
            MapaTurma.Columns.Add("ASE", GetType(String))
            MapaTurma.Columns.Add("NEE", GetType(String))

            MapaTurma.Columns.Add("Num_Proc", GetType(String))
            MapaTurma.Columns.Add("FK_Aluno", GetType(Int32))
            MapaTurma.Columns.Add("FK_Matricula", GetType(Int32))

            MapaTurma.AcceptChanges()

            Dim lAlunos As List(Of DTOAlunosTurma) = ts.DaListaAlunosTurma(pkTurma)

            ' The list returned here replaces the loaded one, and both the enrolment keys and the
            ' printed rows come from it.
            lAlunos = (New MatriculasService).AcertaNumeracaoDaTurma(lAlunos, pkTurma)
            Dim lMatriculas As List(Of Integer) = lAlunos.Select(Function(x) x.FK_Matricula).ToList()
            Dim lOfertasCurricularesTurmas As List(Of Integer) = lDisciplinas.Select(Function(x) x.FK_OfertaCurricular).ToList()
            ' Looked up below with the key "matrícula#oferta"; item 2 of a value is read as the
            ' situation code and item 3 as the shift.
            Dim hashSituacoesOfertasMatriculas = mns.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lMatriculas, lOfertasCurricularesTurmas, 5)

            Dim lPkDisciplinas = From x In lDisciplinas Select x.PK_Disciplina

            Dim hashSituacaoTurnoDisciplina As New Dictionary(Of Integer, Boolean)

            ' Filled only when shifts are shown; otherwise it stays empty and the shift branch
            ' below is never entered.
            If mostraTurnos Then
                hashSituacaoTurnoDisciplina = tns.HashOfertaCurricularComTurnos(pkTurma, lPkDisciplinas)
            End If

            Dim util As New UtilService

            For Each row As DTOAlunosTurma In lAlunos

                Dim alvo As New List(Of String)

                ' Queried once per student, giving the disciplines added to that enrolment's
                ' curriculum.
                Dim SubDisciplinasDoAluno = New AdicaoCurriculoAlunoCollection().Where(AdicaoCurriculoAluno.Columns.Fk_Matricula, row.FK_Matricula).Load().GetList()

                Dim numero As Integer = row.NumeroOrdemTurma

                ' The Num_Matric column receives the process number instead of the class order
                ' number when ordemProcesso is set.
                If ordemProcesso Then

                    numero = row.NumeroProcesso

                End If

                alvo.Add(numero)

                If nomeAbreviado Then

                    alvo.Add(util.ReduzPara4NomesEColocaPriLetraMaiuscula(row.NomeAluno))

                Else

                    alvo.Add(row.NomeAluno)

                End If

                If mostraIdade Then

                    alvo.Add(row.DataNascimento.To_ddmmyyyy_ZeroPadded())

                    alvo.Add(row.Idade(1))

                Else

                    ' Placeholders keep the following values in their column positions when age is
                    ' hidden.
                    alvo.Add("--")

                    alvo.Add("--")

                End If

                For Each disciplina As DTODisciplinasTurmaSecundario In lDisciplinas

                    ' Entries with no discipline still fill their Disc/Situacao pair with blanks,
                    ' so later columns stay aligned.
                    If disciplina.PK_Disciplina = 0 Then

                        alvo.Add("")

                        alvo.Add("")

                        Continue For

                    End If

                    ' The situation is settled in order and each later step overwrites the earlier
                    ' ones: the stored code, then "X" for a curriculum addition on an entry with
                    ' no offer, then "C" when that "X" is in CC, and finally "TR" for enrolment
                    ' situation 3, whatever came before.
                    Dim situacao As String = ""

                    Dim keyDisciplinaAluno As String = row.FK_Matricula & "#" & disciplina.FK_OfertaCurricular

                    If hashSituacoesOfertasMatriculas.ContainsKey(keyDisciplinaAluno) Then

                        situacao = hashSituacoesOfertasMatriculas(keyDisciplinaAluno).Item(2)

                    End If

                    Dim AdicaoCurriculo As AdicaoCurriculoAluno = SubDisciplinasDoAluno.Find(Function(x) x.Fk_Disciplina = disciplina.PK_Disciplina)

                    If disciplina.FK_OfertaCurricular = 0 And Not AdicaoCurriculo Is Nothing Then

                        situacao = "X"

                    End If

                    If moService.VerificaSeAlunoEmCC(disciplina.FK_OfertaCurricular, row.FK_Matricula) And situacao = "X" Then

                        situacao = "C"

                    End If

                    If row.FK_SituacaoMatricula = 3 Then

                        situacao = "TR"

                    End If

                    ' Snapshot taken before the shift and parameter replacements, so the Situacao
                    ' column keeps the bare code while the Disc column may show something else.
                    Dim situacaoAluno As String = situacao

                    If mostraTurnos Then

                        ' The comparison is case-insensitive, so "x" also qualifies; with a shift
                        ' value of 2 in item 3 the cell becomes "T2".
                        If {"X", "M"}.Contains(situacao.ToUpper) Then

                            If hashSituacaoTurnoDisciplina.ContainsKey(disciplina.FK_OfertaCurricular) Then

                                situacao = "T" & hashSituacoesOfertasMatriculas(keyDisciplinaAluno).Item(3)

                            End If

                        End If

                    End If

                    ' For this discipline an "X" is replaced by the parameter text stored for the
                    ' student's enrolment line.
                    If disciplina.PK_Disciplina = 379 Then

                        If situacao = "X" Then

                            Dim IdLinhaMatrícula As Integer = (New EnsinoBasico.MatriculaService).DaIDLinhaMatriculaAlunoPelaMatriculaDisciplina(row.FK_Matricula, disciplina.PK_Disciplina, disciplina.FK_GrupoOpcaoDisciplinar)

                            Dim lParam = DataAcessFactorys.ParametroMegaFactory.GetListaParametros(MilaLia.Core.[Shared].AppItem.EB, {IdLinhaMatrícula}.ToList())

                            Dim Parametro = lParam.FirstOrDefault(Function(x) x.IdLinhaMatricula = IdLinhaMatrícula)

                            ' An empty or missing parameter leaves the "X" in place.
                            If Parametro IsNot Nothing AndAlso Parametro.Parametro.Length >= 1 Then situacao = Parametro.Parametro

                        End If

                    End If

                    alvo.Add(situacao)

                    alvo.Add(situacaoAluno)

                Next

                Dim nee As String = ""

                If row.NEE = True Then

                    nee = "X"

                End If

                Dim repetente As String = ""

                ' Repeat status is checked against the student's year in the class and the given
                ' school year, and is shown as "R".
                If ms.VerificaSeAlunoERepetente(row.FK_Aluno, row.FK_AnoNaTurma, anoLectivo) = True Then

                    repetente = "R"

                End If

                alvo.Add(repetente)


                alvo.Add(row.Ase)
                alvo.Add(nee)


                ' Num_Proc holds the process number only when it is to be shown, otherwise "--".
                alvo.Add(If(mostraProcesso = True, CStr(row.NumeroProcesso), "--"))

                ' The student and enrolment keys go last, matching the last two columns.
                alvo.Add(row.FK_Aluno)

                alvo.Add(row.FK_Matricula)

                MapaTurma.Rows.Add(alvo.ToArray())

            Next

            MapaTurma.AcceptChanges()

            Dim ordenaPor As String

            ' Alphabetical order wins; otherwise Num_Proc is used only when both ordemProcesso and
            ' mostraProcesso are set. For example, ordemProcesso alone sorts by Num_Matric, which
            ' then already holds process numbers.
            If ordemAlfabetica = False Then ordenaPor = If(ordemProcesso = True AndAlso mostraProcesso = True, "Num_Proc", "Num_Matric") Else ordenaPor = "Nome"

            Return UtilService.SortDT(Of Int32)(MapaTurma, ordenaPor, True)


        End Function

    End Class

    ''' <summary>
    ''' Forwards to S07 with the same arguments, so it returns the same table.
    ''' </summary>
    Public Class S07A

        Public Function Listar(pkTurma As Integer,
                               lDisciplinas As List(Of DTODisciplinasTurmaSecundario),
                                anoLectivo As Integer,
                               ordemProcesso As Boolean,
                               ordemAlfabetica As Boolean,
                               mostraProcesso As Boolean,
                               mostraIdade As Boolean,
                               mostraTurnos As Boolean,
                               nomeAbreviado As Boolean) As DataTable

            Return New S07().Listar(pkTurma, lDisciplinas, anoLectivo, ordemProcesso, ordemAlfabetica, mostraProcesso, mostraIdade, mostraTurnos, nomeAbreviado)

        End Function

    End Class

    ''' <summary>
    ''' Forwards to S07A, which in turn calls S07.
    ''' </summary>
    Public Class S07B

        Public Function Listar(pkTurma As Integer,
                               lDisciplinas As List(Of DTODisciplinasTurmaSecundario),
                                anoLectivo As Integer,
                               ordemProcesso As Boolean,
                               ordemAlfabetica As Boolean,
                               mostraProcesso As Boolean,
                               mostraIdade As Boolean,
                               mostraTurnos As Boolean,
                               nomeAbreviado As Boolean) As DataTable

            Return New S07A().Listar(pkTurma, lDisciplinas, anoLectivo, ordemProcesso, ordemAlfabetica, mostraProcesso, mostraIdade, mostraTurnos, nomeAbreviado)

        End Function

    End Class

End Namespace
