' Builds a report table for one enrolment in one class, using the class's last assessment moment.
' Each subject gets one row per assessment parameter, or one row if it has none. A row holds the
' qualitative grade, the synthesis, lesson and absence counts, and the secondary-school CIF,
' situation, CFD and exam values. The attendance, grade-line and parameter lists are fetched once
' before the loop, and each subject then finds its own entries by discipline and option-group
' keys. Distinct alinea texts met in the loop are joined into one legend, which is written to an
' extra "Alinea" column on the first row only.
Imports System.Web.UI
Imports InovarDal
Imports System.Transactions
Imports TalroZo.AvaliacoesGlobals
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports TalroZo.EnsinoBasico
Imports TalroZo.EnsinoSecundario
Imports InovarDal.DALIDENT
Imports TalroZo.SBO


Namespace Semestres.Relatorios

    Public Class S15ex

        ''' <summary>
        ''' comAnuladas is passed negated to the subject-list query. pkTurma and pkMatricula scope
        ''' every lookup below.
        ''' </summary>
        Function Imprimir(ByVal pkTurma As Integer, ByVal pkMatricula As Integer, ByVal usaSumarios As Boolean, ByVal comAnuladas As Boolean, ByVal todasDisciplinasTurma As Boolean) As DataTable

            Dim dt As New DataTable
            ' Holds FK_Alinea keys, not subject ids, so each alinea's text enters AlineasGlobais
            ' only once.
            Dim disciplinasComAlinea As New List(Of Integer)
            Dim AlineasGlobais As String = ""

            Dim serv As New GLOBAL_.UtilService
            ' Rows are added later as positional object arrays, so this column order must match
            ' those arrays exactly. All columns are String, so the integer counts are stored as
            ' text.
            dt.Columns.Add("Disciplina", GetType(String))
            dt.Columns.Add("Avaliacao_Qualitativa", GetType(String))
            dt.Columns.Add("Dominio", GetType(String))
            dt.Columns.Add("Parametro", GetType(String))
            dt.Columns.Add("Classificacao", GetType(String))
            dt.Columns.Add("SinteseDescritiva", GetType(String))
            dt.Columns.Add("A_Previstas", GetType(String))
            dt.Columns.Add("A_Dadas", GetType(String))
            dt.Columns.Add("A_Assistidas", GetType(String))
            dt.Columns.Add("F_Justificadas", GetType(String))
            dt.Columns.Add("F_InJustificadas", GetType(String))
            dt.Columns.Add("F_Total", GetType(String))
            dt.Columns.Add("Nota3P", GetType(String))
            dt.Columns.Add("CIF", GetType(String))
            dt.Columns.Add("SIT", GetType(String))
            dt.Columns.Add("CFD", GetType(String))
            dt.Columns.Add("EX", GetType(String))

            dt.AcceptChanges()
            ' Grades, parameters and attendance below all come from this single moment, so the
            ' report reflects the class's last moment only.
            Dim ultimoMomento = MomentosAvaliacaoHelper.GetLastMomento(pkTurma)


            Dim objMat = New Matricula(pkMatricula)
            Dim disciplinasAluno As List(Of DTODisciplina) = ImpressoesService.DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, Not comAnuladas)
            Dim notasAlineasSinteseAluno As List(Of DTONotaAlineaSinteseAlunoDisciplina) = ImpressaoAvaliacoesHelper.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkTurma, pkMatricula, objMat.Fk_Aluno, disciplinasAluno, ultimoMomento, True)
            ' Collecting the grade-line keys lets every parameter be fetched in one call; each
            ' subject then filters the result by PK_LinhaMatriculaNota.
            Dim pkNotas As List(Of Integer) = notasAlineasSinteseAluno.Select(Function(x) x.PK_LinhaMatriculaNota).ToList
            Dim resParamAval = New EnsinoSecundario.ProfessorService().DaListaParametrosParaRelatoriosSecundario(pkNotas, ultimoMomento.Id)

            Dim objTurma = New Turma(objMat.Fk_Turma)
            ' Read only in the situation-2 branch, where the value 5 is the only one that allows
            ' "SP".
            Dim tipoAval As Integer = DALENSINOBASICO.DB.Select(AvaliacaoMatriculaTurma.Columns.Fk_AvaliacaoMatricula).From(AvaliacaoMatriculaTurma.Schema).Where(AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(pkMatricula).And(AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteScalar(Of Integer)
            ' Active qualification record of the student; it can be Nothing and is checked before
            ' use.
            Dim hab_sec As HabilitacoesSecundario = DALIDENT.DB.Select().From(HabilitacoesSecundario.Schema).Where(HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(objMat.Fk_Aluno).And(HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteSingle(Of HabilitacoesSecundario)

            Dim listaPdas = (New PDAService).DaPDAsEFaltasMatricula_Comum(pkMatricula, pkTurma, ultimoMomento, True, True, False)
            For Each d In disciplinasAluno
                Dim objDisc As New Disciplina(d.IdDisciplina)
                Dim idDisc As Integer = d.IdDisciplina
                Dim idgrupo = d.IdGrupo

                ' When there is no attendance entry for this subject, an empty DTO is used, so the
                ' counts come from its default values instead of failing on Nothing.
                Dim pdaDisc = listaPdas.Find(Function(x) x.PK_Matricula = pkMatricula AndAlso x.PK_Disciplina = idDisc AndAlso x.PK_GrupoOpcaoDisciplinar = idgrupo)
                If pdaDisc Is Nothing Then
                    pdaDisc = New DTOPDAFaltasAluno()
                End If

                Dim AvaliacaoQual As DTONotaAlineaSinteseAlunoDisciplina = notasAlineasSinteseAluno.Find(Function(x) x.PK_Disciplina = idDisc AndAlso x.PK_GrupoOpcaoDisciplinar = idgrupo)
                ' A value of "-" means there is no short code, so the description is shown
                ' instead.
                Dim strAvalQualitativa = If(AvaliacaoQual.Valor = "-", AvaliacaoQual.Descricao, AvaliacaoQual.Valor)

                Dim disciplinaComAlinea As Boolean = False
                ' Only a non-numeric grade carrying an alinea not seen before adds to the legend.
                ' After two alineas the legend reads "; A » x; B » y", and its leading "; " is
                ' stripped at the end.
                If Not AvaliacaoQual.IsNota And AvaliacaoQual.FK_Alinea <> 0 And Not disciplinasComAlinea.Contains(AvaliacaoQual.FK_Alinea) Then
                    disciplinasComAlinea.Add(AvaliacaoQual.FK_Alinea)
                    AlineasGlobais = AlineasGlobais & "; " & AvaliacaoQual.Valor & " » " & AvaliacaoQual.Descricao
                End If

                Dim FJ As Integer
                Dim FI As Integer
                Dim FT As Integer
                Dim APrev As Integer
                Dim ADad As Integer
                Dim AAssist As Integer

                FJ = pdaDisc.FaltasJustificadas
                FI = pdaDisc.FaltasInjustificadasEDisciplinares
                FT = pdaDisc.FaltasTotais
                APrev = pdaDisc.AulasPrevistas
                ADad = pdaDisc.AulasDadas
                AAssist = pdaDisc.AulasAssistidas


                ' These "-" defaults stay in place when the subject has no secondary grade row.
                Dim csif As String = "-"
                Dim csit As String = "-"
                Dim ccfd As String = "-"
                Dim cex As String = "-"

                Dim linha = New LinhaMatriculaNota(AvaliacaoQual.PK_LinhaMatriculaNota)
                Dim linhamat = New LinhaMatricula(linha.Fk_LinhaMatricula)

                ' Loaded by its foreign-key column; IsLoaded tells whether a matching row existed.
                Dim notassec = New LinhaMatriculaNotasSecundario(LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas, AvaliacaoQual.PK_LinhaMatriculaNota)
                If notassec IsNot Nothing AndAlso notassec.IsLoaded() Then

                    csif = notassec.Nota_Cif.ToString()
                    ccfd = If(notassec.Nota_Cfd = "", "-", notassec.Nota_Cfd)
                    ' A zero first exam grade shows "-", but a higher second grade replaces it.
                    ' For example, Ce_1_1=0 and Ce_2=12 give "12", while Ce_1_1=14 and Ce_2=12
                    ' keep "14".
                    cex = If(notassec.Nota_Ce_1_1 = 0, "-", notassec.Nota_Ce_1_1.ToString)
                    If notassec.Nota_Ce_2 > notassec.Nota_Ce_1_1 Then cex = notassec.Nota_Ce_2.ToString

                    ' Maps the secondary assessment type to a situation code. Types 1 and 2 always
                    ' blank the CIF; type 4 blanks it only when it is above 9.
                    Select Case notassec.Fk_Avaliacao
                        Case 1
                            csit = "P"
                            csif = "-"
                        Case 2
                            ' A non-numeric grade counts as 0, which rules out "SP". With tipoAval
                            ' 5, a grade of "8" gives "SP" and "7" gives "NP".
                            Dim notsingeral As Double = If(IsNumeric(strAvalQualitativa), serv.CDouble(strAvalQualitativa), 0)
                            csit = If(tipoAval = 5 And notsingeral > 7, "SP", "NP")

                            'caso a disciplina fique retida no último ano de escoloaridade ==> a média de 3 períodos é numérica
                            If hab_sec IsNot Nothing Then
                                ' Class-year 15 checks Nota10Ano and 16 checks Nota11Ano, and only
                                ' when the subject has no missing years. Both that grade and the
                                ' current one must be below 10 to force "NP"; any other year keeps
                                ' the value set above.
                                Dim disciplinasHabilitacao As HabilitacoesSecundarioNota = DALIDENT.DB.Select().From(HabilitacoesSecundarioNota.Schema).Where(HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario).IsEqualTo(hab_sec.Pk_HabilitacoesSecundario).And(HabilitacoesSecundarioNota.Columns.Fk_Disciplina).IsEqualTo(idDisc).And(HabilitacoesSecundarioNota.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(idgrupo).ExecuteSingle(Of HabilitacoesSecundarioNota)
                                If disciplinasHabilitacao IsNot Nothing Then
                                    Dim anosQueDisciplinaNaoTem = (New EnsinoSecundario.SecundarioService).DaListaAnosQueDisciplinaNaoTem(hab_sec.Fk_Curriculo, disciplinasHabilitacao.Fk_Disciplina, disciplinasHabilitacao.Fk_TipoDisciplina)
                                    If anosQueDisciplinaNaoTem.Count = 0 Then
                                        If objTurma.Fk_Ano = 15 Then
                                            If serv.CDouble(disciplinasHabilitacao.Nota10Ano) < 10 And notsingeral < 10 Then csit = "NP"
                                        ElseIf objTurma.Fk_Ano = 16 Then
                                            If serv.CDouble(disciplinasHabilitacao.Nota11Ano) < 10 And notsingeral < 10 Then csit = "NP"
                                        End If
                                    End If
                                End If
                            End If

                            csif = "-"
                        Case 3
                            csit = "A"
                        Case 4
                            csit = "NA"
                            If IsNumeric(csif) Then
                                ' For example, a CIF of "12" becomes "-", while "9" stays.
                                If serv.CDouble(csif) > 9 Then csif = "-"
                            End If
                        Case 5
                            csit = "AE"
                    End Select
                End If


                ' The enrolment situation overrides the grade text only after the situation code
                ' has used the real grade. The override also fills the Nota3P column.
                Select Case linhamat.Fk_SituacaoMatricula
                    Case 2 ' amovel
                        strAvalQualitativa = "AM"
                    Case 3 'transferencia
                        strAvalQualitativa = "TR"
                    Case 4 'abandono
                        strAvalQualitativa = "EF"
                End Select

                ' Writes one row per parameter of this grade line, with the same grade text in
                ' both Avaliacao_Qualitativa and Nota3P.
                For Each paramAval In resParamAval.FindAll(Function(x) x.PK_LinhaMatriculaNota = AvaliacaoQual.PK_LinhaMatriculaNota)
                    dt.Rows.Add({objDisc.NomeExtenso, strAvalQualitativa, paramAval.Area, paramAval.Parametro, paramAval.Nota, AvaliacaoQual.Sintese, APrev, ADad, AAssist, FJ, FI, FT, strAvalQualitativa, csif, csit, ccfd, cex})
                    disciplinaComAlinea = True
                Next
                ' Despite its name, the flag means that parameter rows were written, so the
                ' fallback row below is skipped.
                If disciplinaComAlinea Then Continue For
                dt.Rows.Add({objDisc.NomeExtenso, strAvalQualitativa, "", "", "", AvaliacaoQual.Sintese, APrev, ADad, AAssist, FJ, FI, FT, strAvalQualitativa, csif, csit, ccfd, cex})
            Next

            dt.AcceptChanges()

            ' An empty result is returned without the Alinea column.
            If dt.Rows.Count = 0 Then Return dt

            dt.Columns.Add("Alinea", GetType(String))

            dt.AcceptChanges()


            Dim dr = dt.Rows(0)

            dr.Item("Alinea") = ""

            ' Substring(2) drops the leading "; ", so "; A » x" becomes "A » x". A legend of
            ' length 2 or less leaves the cell empty.
            If AlineasGlobais.Length > 2 Then dr.Item("Alinea") = Trim(AlineasGlobais.Substring(2))

            dt.AcceptChanges()


            Return dt

        End Function

    End Class

End Namespace
