' Builds the report table for one student's enrolment in one class, with one set of rows per
' discipline. Each row holds attendance counts, the synthesis grade, the evaluation parameters,
' and the secondary-school grades (CIF, CFD, the higher exam grade) with an exam-status code.
' Imprimir first loads the last assessment moment, the disciplines with records, their synthesis
' notes and parameters, the enrolment's evaluation id, the student's active
' secondary-qualifications record and the absence totals. It then writes one row per parameter of
' each discipline, or one bare row when there is none. The collected alínea legends go into an
' extra Alinea column, filled only on the first row.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.IdentOrmModel
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoSecundario
Imports TalroZo.GLOBAL_.UtilService

Namespace Semestres.Relatorios
Public Class S16ex

    ''' <summary>
    ''' comAnulacoes is passed negated to the discipline lookup. The returned table has no Alinea
    ''' column when no discipline produced a row.
    ''' </summary>
    Public Function Imprimir(pkMatricula As Integer, pkTurma As Integer, usaSumarios As Boolean, comAnulacoes As Boolean, mostraTodasDisciplinas As Boolean) As DataTable

        ' alineas keeps each FK_Alinea already written, so every legend appears once in pAlineas;
        ' pAlineas builds with a leading "; " that is stripped at the end.
        Dim alineas As New List(Of Integer)
        Dim pAlineas As String = ""
        Dim helper As New TalroZo.GLOBAL_.UtilService

        ' The column order here must match the Object arrays passed to Rows.Add below, since
        ' values are placed by position.
        Dim dtImp As New DataTable
        dtImp.Columns.Add("APrevistas", GetType(Integer))
        dtImp.Columns.Add("ADadas", GetType(Integer))
        dtImp.Columns.Add("AAssistidas", GetType(Integer))
        dtImp.Columns.Add("FJustificadas", GetType(Integer))
        dtImp.Columns.Add("FInJustificadas", GetType(Integer))
        dtImp.Columns.Add("Total", GetType(Integer))
        dtImp.Columns.Add("Disc1", GetType(String))
        dtImp.Columns.Add("SD1", GetType(String))
        dtImp.Columns.Add("Dominio", GetType(String))
        dtImp.Columns.Add("Parametro", GetType(String))
        dtImp.Columns.Add("Classif_Disc", GetType(String))
        dtImp.Columns.Add("Classificacao", GetType(String))
        dtImp.Columns.Add("Nota3P", GetType(String))
        dtImp.Columns.Add("CIF", GetType(Integer))
        dtImp.Columns.Add("SIT", GetType(String))
        dtImp.Columns.Add("CFD", GetType(String))
        dtImp.Columns.Add("EX", GetType(String))
        dtImp.AcceptChanges()
        'ELEMENTOS BASE
        Dim momento As OrganizacaoPeriodo = MomentosAvaliacaoHelper.GetLastMomento(pkTurma)
        Dim matricula As New DALENSINOBASICO.Matricula(pkMatricula)

        'Quais as disciplinas que o Aluno tem registo?
        Dim disciplinas As List(Of DTODisciplina) = ImpressoesService.DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, Not comAnulacoes)

        '   Quais são as alíneas com que os alunos transitaram?
        Dim alineasSinteses As List(Of DTONotaAlineaSinteseAlunoDisciplina) =
            ImpressaoAvaliacoesHelper.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkTurma, pkMatricula, matricula.Fk_Aluno, disciplinas, momento, True)
        ' Only the note lines found for this student are used to fetch parameters for the current
        ' moment.
        Dim pksLMN As List(Of Integer) = (From x In alineasSinteses Select x.PK_LinhaMatriculaNota).ToList

        Dim parametrosDaTurma As List(Of DTOParametroCurriculoDisciplinaAvaliacao) = New ProfessorService().DaListaParametrosParaRelatoriosSecundario(pksLMN, momento.Id)
        Dim turma As New DALENSINOBASICO.Turma(matricula.Fk_Turma)
        ' The evaluation id read here is compared with 5 when deciding between SP and NP.
        Dim avaliacao As Integer = DALENSINOBASICO.DB.Select(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_AvaliacaoMatricula).From(DALENSINOBASICO.AvaliacaoMatriculaTurma.Schema).
            Where(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
            And(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma).
            ExecuteScalar(Of Integer)
        ' Only an active qualifications record is taken; hS may be Nothing and is checked before
        ' use.
        Dim hS As DALIDENT.HabilitacoesSecundario = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundario.Schema).
               Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(matricula.Fk_Aluno).
                And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteSingle(Of DALIDENT.HabilitacoesSecundario)
        Dim lPDAs As List(Of DTOPDAFaltasAluno) = New PDAService().DaPDAsEFaltasMatricula_Comum(pkMatricula, pkTurma, momento, True, True, False)
        '   Para cada disciplina(ao longo de todas as disciplinas registadas para o aluno)
        For Each disciplina As DTODisciplina In disciplinas
            Dim disc As New DALENSINOBASICO.Disciplina(disciplina.IdDisciplina)
            Dim curriculoDisciplina As Integer = disciplina.IdDisciplina
            Dim grupoDisciplinar As Integer = disciplina.IdGrupo

            ' Absences are matched on enrolment, discipline and option group; a fresh DTO stands
            ' in when none is found, so the row is still written.
            Dim pdaF As DTOPDAFaltasAluno = lPDAs.Find(Function(x) x.PK_Matricula = pkMatricula AndAlso x.PK_Disciplina = curriculoDisciplina AndAlso x.PK_GrupoOpcaoDisciplinar = grupoDisciplinar)
            If pdaF Is Nothing Then pdaF = New DTOPDAFaltasAluno

            Dim nota As DTONotaAlineaSinteseAlunoDisciplina

            nota = alineasSinteses.Find(Function(x) x.PK_Disciplina = curriculoDisciplina AndAlso x.PK_GrupoOpcaoDisciplinar = grupoDisciplinar)
            'si é uma negativa....se tiver dada por asis
            Dim son As String = If(nota.Valor = "-", nota.Descricao, nota.Valor)
            Dim flagTemParametro As Boolean = False
            ' A non-grade note linked to an alínea adds "; Valor » Descricao"; for example alíneas
            ' A and B build "; A » x; B » y".
            If nota.IsNota = False AndAlso nota.FK_Alinea <> 0 Then
                'alineas
                If (alineas.Contains(nota.FK_Alinea) = False) Then
                    alineas.Add(nota.FK_Alinea)
                    pAlineas = pAlineas & "; " & nota.Valor & " » " & nota.Descricao
                End If
            End If

            Dim fin As Integer = pdaF.FaltasInjustificadasEDisciplinares
            Dim fj As Integer = pdaF.FaltasJustificadas
            Dim ft As Integer = pdaF.FaltasTotais
            Dim ap As Integer = pdaF.AulasPrevistas
            Dim ad As Integer = pdaF.AulasDadas
            Dim aa As Integer = pdaF.AulasAssistidas
            ' These "-" defaults stay in the row when no secondary grade record is loaded for the
            ' note line.
            Dim cif As String = "-"
            Dim cfd As String = "-"
            Dim iefp As String = "-"
            Dim ex As String = "-"
            'VERIFICAR SE TEM A DUPLA DE NOTAS PARA OS EFP OBRIGATORIAMENTE...
            Dim hnc As New LinhaMatriculaNota(nota.PK_LinhaMatriculaNota)
            Dim lm As New LinhaMatricula(hnc.Fk_LinhaMatricula)
            ' The secondary grade row is looked up by its foreign key to the note line; iefp ends
            ' up as the higher of the two exam grades.
            Dim ht As New LinhaMatriculaNotasSecundario(DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas, nota.PK_LinhaMatriculaNota)
            If ht IsNot Nothing AndAlso ht.IsLoaded() Then
                cif = ht.Nota_Cif.ToString
                cfd = If(ht.Nota_Cfd Is Nothing, "", ht.Nota_Cfd.ToString)
                iefp = ht.Nota_Ce_1_1.ToString
                If (ht.Nota_Ce_2 > ht.Nota_Ce_1_1) Then
                    iefp = ht.Nota_Ce_2.ToString
                End If
                ' Fk_Avaliacao selects the exam-status code. For cases 1 and 2, cif is then shown
                ' as "-".
                Select Case ht.Fk_Avaliacao
                    Case 1 'pauta
                        ex = "P"
                        cif = "-"
                    Case 2 'Nao Propostos PASSA
                        'caso contrário tenho que ver o desempenho/comportamento na tabela de habilitações secundário para a disciplina obtida
                        Dim d2 As Double = If(IsNumeric(son), helper.CDouble(son), 0)
                        ex = If(avaliacao = 5 And d2 > 7, "SP", "NP")

                        'se passou vamos ver se atingiu os 20% necessários...
                        If hS IsNot Nothing Then
                            'mesmo que não esteja ao abrigo do "relatório 1.3", 
                            'eles querem os detalhes desta disciplina
                            Dim f As DALIDENT.HabilitacoesSecundarioNota = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundarioNota.Schema).
                                         Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario).IsEqualTo(hS.Pk_HabilitacoesSecundario).
                                          And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina).IsEqualTo(curriculoDisciplina).
                                          And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(grupoDisciplinar).
                                          ExecuteSingle(Of DALIDENT.HabilitacoesSecundarioNota)

                            If f IsNot Nothing Then
                                ' When the service returns no years, a year-15 class checks
                                ' Nota10Ano and a year-16 class checks Nota11Ano. For example,
                                ' Nota10Ano 8 with d2 9 forces NP, while Nota10Ano 12 keeps SP.
                                Dim l As List(Of Integer) = New SecundarioService().DaListaAnosQueDisciplinaNaoTem(hS.Fk_Curriculo, f.Fk_Disciplina, f.Fk_TipoDisciplina)
                                If l.Count = 0 Then
                                    If turma.Fk_Ano = 15 Then
                                        If helper.CDouble(f.Nota10Ano) < 10 And d2 < 10 Then ex = "NP"
                                    ElseIf turma.Fk_Ano = 16 Then

                                        If helper.CDouble(f.Nota11Ano) < 10 And d2 < 10 Then ex = "NP"
                                    End If
                                End If
                            End If
                        End If
                        cif = "-"
                    Case 3 'Anuladas
                        ex = "A"
                    Case 4 'Nao Admitidas
                        ex = "NA"
                        ' For not-admitted students, a CIF above 9 is hidden: "12" becomes "-",
                        ' while "8" is kept.
                        If IsNumeric(cif) Then
                            If helper.CDouble(cif) > 9 Then cif = "-"
                        End If
                    Case 5 'AE
                        ex = "AE"
                End Select
            End If
            ' Enrolment situations 2, 3 and 4 override son with AM, TR and EF. The override runs
            ' after the exam decision, so it only changes the two classification columns.
            Select Case lm.Fk_SituacaoMatricula
                Case 2
                    son = "AM"
                Case 3
                    son = "TR"
                Case 4
                    son = "EF"
            End Select
            'caso a disp. não tenha um parametro atribuido no curriculo_disicplina_avaliação
            'entao nao cria a linha
            For Each par In parametrosDaTurma.FindAll(Function(x) x.PK_LinhaMatriculaNota = nota.PK_LinhaMatriculaNota)
                ' son fills both Classif_Disc and Classificacao; CIF is written as a number when
                ' numeric and as DBNull when it is "-" or other text.
                dtImp.Rows.Add(New Object() {ap, ad, aa, fj, fin, ft, disc.NomeExtenso, nota.Sintese, par.Area, par.Parametro, son, par.Nota, son, If(IsNumeric(cif), CObj(helper.CDouble(cif)), DBNull.Value), ex, cfd, iefp})
                flagTemParametro = True
            Next
            If flagTemParametro = False Then
                dtImp.Rows.Add(New Object() {ap, ad, aa, fj, fin, ft, disc.NomeExtenso, nota.Sintese, "", "", son, "", son, If(IsNumeric(cif), CObj(helper.CDouble(cif)), DBNull.Value), ex, cfd, iefp})
            End If

        Next

        dtImp.AcceptChanges()

        ' Returning here skips adding the Alinea column, because the legend needs a first row to
        ' hold it.
        If dtImp.Rows.Count = 0 Then Return dtImp
        dtImp.Columns.Add("Alinea", GetType(String))
        dtImp.AcceptChanges()
        Dim drRegisto As DataRow = dtImp.Rows(0)
        drRegisto("Alinea") = ""
        ' The length check and Substring(2) drop the leading "; "; with no alínea collected the
        ' cell stays an empty string.
        If pAlineas.Length > 2 Then drRegisto("Alinea") = Trim(pAlineas.Substring(2))
        dtImp.AcceptChanges()
        Return dtImp
    End Function

End Class
End Namespace
