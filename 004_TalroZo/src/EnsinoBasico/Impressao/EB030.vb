' Builds a DataTable for a class listing, with one row per student of a class: number, name and
' age, then a situation cell and an enrolment mark for each given discipline, then closing columns
' for the repeat flag, enrolment situation and process number. Enrolment lines and the curricular
' offer with shifts are fetched once for all students and disciplines before the row loop. Each
' row's values are appended in the same order as the columns are declared. The finished table is
' sorted by a column chosen from the ordering flags.
Imports InovarDal
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Func
Namespace EnsinoBasico.Impressao
Public Class EB030


    Public Function Listar(pkTurma As Integer, lDisciplinas As List(Of DTODisciplina), anoLectivo As Integer, ordemProcesso As Boolean, ordemAlfabetica As Boolean, diaContagemDN As Integer, ase As Boolean, mostraProcesso As Boolean, mostraIdade As Boolean) As DataTable
        Dim TurmaService As New TurmaService
        Dim TurmaServiceNovoLayout As New TurmaServiceNovoLayout
        Dim MatriculasService As New EnsinoSecundario.MatriculasService
        Dim MatriculasService_NovoLayout As New MatriculasNovoLayoutService
        Dim dt As New DataTable

        dt.Columns.Add("Num_Matric", GetType(Integer))
        dt.Columns.Add("Nome", GetType(String))
        dt.Columns.Add("Idade", GetType(String))

        ' Each discipline gets a pair of columns, Disc1/Matriculado1 and so on, and each row must
        ' append exactly two values per discipline in list order to stay aligned.
        For n = 1 To lDisciplinas.Count
            dt.Columns.Add("Disc" & n, GetType(String))
            dt.Columns.Add("Matriculado" & n, GetType(String))
        Next

        ' Because & binds looser than +, three disciplines give "Disc4". This column receives the
        ' Ase value appended after the discipline loop.
        dt.Columns.Add("Disc" & lDisciplinas.Count + 1, GetType(String))
        dt.Columns.Add("Situacao", GetType(String))
        dt.Columns.Add("Repetente", GetType(String))
        dt.Columns.Add("Num_Proc", GetType(String))
        dt.Columns.Add("NomeCompleto", GetType(String))
        dt.Columns.Add("MostraIdade", GetType(String))
        dt.AcceptChanges()

        Dim LAlumnos As List(Of DTOAlunosTurma) = TurmaService.DaListaAlunosTurma(pkTurma)

        Dim lstLinhasMatricula = MatriculasService_NovoLayout.DaListaSituacoesLinhaMatricula( _
                LAlumnos.Select(Function(x) x.FK_Matricula), lDisciplinas.Select(Function(x) x.Pk_Disciplina), True)

        Dim hashOferta = TurmaServiceNovoLayout.HashOfertaCurricularComTurnos(pkTurma, lDisciplinas.Select(Function(x) x.Pk_Disciplina))

        Dim _UtilService As New GLOBAL_.UtilService

        Dim cfg = New GalmelioDal.DALENSINOBASICO.Configuracao(GalmelioDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1)

        For Each alunoTurma In LAlumnos
            Dim listalinha As List(Of String) = New List(Of String)

            ' The first cell is the process number or the class order number, depending on the
            ' school configuration loaded above. The configuration is read for school key 1.
            listalinha.Add(If(cfg.NumeroNaPautaProcesso = True, alunoTurma.NumeroProcesso.ToString, alunoTurma.NumeroOrdemTurma.ToString))
            listalinha.Add(_UtilService.ReduzNomeEColocaPriLetraMaiuscula(alunoTurma.NomeAluno))
            ' When age is hidden the cell holds "--", and the average step below is skipped.
            listalinha.Add(If(mostraIdade, alunoTurma.Idade(diaContagemDN).ToString, "--"))

            For Each disciplina In lDisciplinas
                ' A discipline with key 0 still fills its two cells with blanks, so the later
                ' columns keep their positions.
                If disciplina.Pk_Disciplina = 0 Then
                    listalinha.Add("")
                    listalinha.Add("")
                Else

                    Dim lin = lstLinhasMatricula.Find(Function(x) x.AmI(alunoTurma.FK_Matricula, disciplina.Pk_Disciplina, disciplina.Fk_GrupoOpcaoDisciplinar))
                    ' "NF" stays when no enrolment line matches this student and discipline.
                    ' Situation codes 2, 3, 4 and 7 override everything with "--".
                    Dim situacaoLinhaMat As String = "NF"
                    Dim Matriculado As String = ""

                    If alunoTurma.FK_SituacaoMatricula.IsIn({2, 3, 4, 7}) Then
                        situacaoLinhaMat = "--"
                    Else
                        If lin IsNot Nothing Then
                            situacaoLinhaMat = lin.Situacao
                            ' An "X" line marks the student as enrolled. If the discipline's offer
                            ' is in the shift hash, the cell shows the shift instead; for example,
                            ' shift 2 gives "T2".
                            If situacaoLinhaMat.ToUpper = "X" Then
                                If hashOferta.ContainsKey(disciplina.Pk_OfertaCurricular) Then
                                    situacaoLinhaMat = "T" & lin.NumeroTurno.ToString
                                End If
                                Matriculado = "X"
                            End If

                        End If

                        ' This runs only if the value is still exactly "X", meaning no shift
                        ' replaced it. For discipline 379 the cell then takes a stored parameter,
                        ' if that parameter is non-empty.
                        If situacaoLinhaMat = "X" AndAlso disciplina.Pk_Disciplina = 379 _
                              Then

                            Dim idLinhaMatriculaDuplicada = New MatriculaService().DaIDLinhaMatriculaAlunoPelaMatriculaDisciplina(alunoTurma.FK_Matricula, disciplina.Pk_Disciplina, disciplina.Fk_GrupoOpcaoDisciplinar)

                            Dim parametrosMega = DataAcessFactorys.ParametroMegaFactory.GetListaParametros(MilaLia.Core.Shared.AppItem.Ano_Letivo, New List(Of Integer) From {idLinhaMatriculaDuplicada})

                            Dim parametroMega = parametrosMega.FirstOrDefault(Function(x) x.IdLinhaMatricula = idLinhaMatriculaDuplicada)

                            If parametroMega IsNot Nothing AndAlso parametroMega.Parametro.Length >= 1 Then
                                situacaoLinhaMat = parametroMega.Parametro
                            End If
                        End If
                    End If

                    listalinha.Add(situacaoLinhaMat)
                    listalinha.Add(Matriculado)
                End If
            Next

            Dim repetente As String = ""
            If MatriculasService.VerificaSeAlunoERepetente(alunoTurma.FK_Aluno, alunoTurma.FK_Nivel, anoLectivo) _
              Then repetente = "X"

            ' There is one value fewer than the remaining columns, so MostraIdade is left unset
            ' here and filled after the loop.
            listalinha.Add(If(ase, alunoTurma.Ase, ""))
            listalinha.Add(alunoTurma.SituacaoMatricula)
            listalinha.Add(repetente)
            listalinha.Add(If(mostraProcesso, alunoTurma.NumeroProcesso, "--"))
            listalinha.Add(alunoTurma.NomeAluno)

            dt.Rows.Add(listalinha.ToArray)
        Next
        ' Every row's MostraIdade gets the same class average, rounded to one decimal away from
        ' zero. For example, ages 12, 13 and 13 average 12.666…, which gives 12.7.
        If mostraIdade
            Dim lstIdades As List(Of Double) = new List(Of Double)
            For Each rowDT as DataRow In dt.Rows
                lstIdades.Add(rowDT.Try("Idade", 0))
            Next
            For Each rowDT as DataRow In dt.Rows
                rowDT("MostraIdade") = Math.Round(lstIdades.Average(), 1, MidpointRounding.AwayFromZero)
            Next
        End If
        dt.AcceptChanges()

        'Ordenar
        Dim order = "NomeCompleto"
        ' Alphabetical order wins over the other flags. Otherwise the table is sorted by process
        ' number or by the first-column number.
        If Not ordemAlfabetica Then
            order = If(ordemProcesso, "Num_Proc", "Num_Matric")
        End If

        Return UtilService.SortDT(Of Integer)(dt, order, True)

    End Function


End Class
End Namespace
