' Builds a report table for one enrolment in a class, at a given moment or at the class's last
' one. Each subject gets one row per assessment parameter, or one row if it has none. A row holds
' lesson and absence counts, the synthesis, the parameter and domain grades, the subject grade,
' the CIF and the situation code. The comAlinea flag decides how alinea codes are added to the
' grade text and to a shared legend. When a subject's grade text is empty or "--", it is taken
' from the term grade held by FaltasENotasMTController. The legend is stored in an "Alinea" column
' added to the first row after the loop.
Imports InovarDal
Imports TalroZo.DALDTOs
Imports System.Transactions
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT

Imports TalroZo.EnsinoBasico

Namespace Semestres.Relatorios

    Public Class S16

        'filtro de alineas global e por disciplina
        Function Imprimir(ByVal pkMatricula As Integer, ByVal pkTurma As Integer, ByVal usaSumarios As Boolean, ByVal mostraTodasDisciplinas As Boolean, ByVal comAlinea As Boolean, Optional momento As IdentOrmModel.OrganizacaoPeriodo = Nothing) As DataTable

            Dim dt As New DataTable

            ' Holds FK_Alinea keys already added to the legend, not subject ids.
            Dim disciplinasComAlinea As New List(Of Integer)
            Dim AlineasGlobais As String = ""


            Dim serv As New GLOBAL_.UtilService

            ' The count columns and CIF are typed Integer, so a CIF of "-" is stored as DBNull.
            ' Rows are added by position, so this order must match the arrays below.
            dt.Columns.Add("APrevistas", GetType(Integer))
            dt.Columns.Add("ADadas", GetType(Integer))
            dt.Columns.Add("AAssistidas", GetType(Integer))
            dt.Columns.Add("FJustificadas", GetType(Integer))
            dt.Columns.Add("FInjustificadas", GetType(Integer))
            dt.Columns.Add("Total", GetType(Integer))
            dt.Columns.Add("Disc1", GetType(String))
            dt.Columns.Add("SD1", GetType(String))
            dt.Columns.Add("Dominio", GetType(String))
            dt.Columns.Add("Parametro", GetType(String))
            dt.Columns.Add("Classif_Disc", GetType(String))
            dt.Columns.Add("Classificacao", GetType(String))
            dt.Columns.Add("Nota3P", GetType(String))
            dt.Columns.Add("CIF", GetType(Integer))
            dt.Columns.Add("SIT", GetType(String))
            dt.Columns.Add("Classif_Dominio", GetType(String))
            dt.AcceptChanges()

            If momento Is Nothing Then momento = MomentosAvaliacaoHelper.GetLastMomento(pkTurma)

            Dim objMat = New Matricula(pkMatricula)
            ' The third argument is fixed to True here.
            Dim disciplinasAluno As List(Of DTODisciplina) = ImpressoesService.DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, True)
            Dim notasAlineasSinteseAluno As List(Of DTONotaAlineaSinteseAlunoDisciplina) = ImpressaoAvaliacoesHelper.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkTurma, pkMatricula, objMat.Fk_Aluno, disciplinasAluno, momento, True)
            Dim pkNotas As List(Of Integer) = notasAlineasSinteseAluno.Select(Function(x) x.PK_LinhaMatriculaNota).ToList
            Dim resParamAval = New EnsinoSecundario.ProfessorService().DaListaParametrosParaRelatoriosSecundario(pkNotas, momento.Id)

            Dim objTurma = New Turma(objMat.Fk_Turma)
            Dim tipoAval As Integer = DALENSINOBASICO.DB.Select(AvaliacaoMatriculaTurma.Columns.Fk_AvaliacaoMatricula).From(AvaliacaoMatriculaTurma.Schema).Where(AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(pkMatricula).And(AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteScalar(Of Integer)
            Dim hab_sec As HabilitacoesSecundario = DALIDENT.DB.Select().From(HabilitacoesSecundario.Schema).Where(HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(objMat.Fk_Aluno).And(HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteSingle(Of HabilitacoesSecundario)

            Dim servPDAs = New PDAsService
            ' Built once for the enrolment, school year and class. It is queried only for subjects
            ' whose grade text ends up empty or "--".
            Dim pdaController = New FaltasENotasMTController(pkMatricula, objTurma.AnoLectivo, pkTurma)
            Dim listaPdas = (New PDAService).DaPDAsEFaltasMatricula_Comum(pkMatricula, pkTurma, momento, True, True, False)
            For Each d In disciplinasAluno

                Dim objDisc As New DALENSINOBASICO.Disciplina(d.IdDisciplina)
                Dim idDisc As Integer = d.IdDisciplina
                Dim idgrupo = d.IdGrupo

                Dim pdaDisc As DTOPDAFaltasAluno = listaPdas.Find(Function(x) x.PK_Matricula = pkMatricula AndAlso x.PK_Disciplina = idDisc AndAlso x.PK_GrupoOpcaoDisciplinar = idgrupo)
                If pdaDisc Is Nothing Then
                    pdaDisc = New DTOPDAFaltasAluno()
                End If

                ' Each subject takes its grade line by discipline and option group. Its key is
                ' also used to filter parameters and to load the secondary row.
                Dim AvaliacaoQual As DTONotaAlineaSinteseAlunoDisciplina = notasAlineasSinteseAluno.Find(Function(x) x.PK_Disciplina = idDisc AndAlso x.PK_GrupoOpcaoDisciplinar = idgrupo)
                Dim strAvalQualitativa = ""
                ' With comAlinea set, a first-seen alinea on a non-numeric grade is handled as in
                ' the else branch. Any other alinea is looked up in the alinea table, added to the
                ' legend, and appended to the grade text. For example, grade "14" with alinea
                ' value "a" becomes "14 a".
                If comAlinea Then
                    strAvalQualitativa = If(AvaliacaoQual.Valor = "-", AvaliacaoQual.Descricao, AvaliacaoQual.Valor)
                    If Not AvaliacaoQual.IsNota And AvaliacaoQual.FK_Alinea <> 0 And Not disciplinasComAlinea.Contains(AvaliacaoQual.FK_Alinea) Then
                        disciplinasComAlinea.Add(AvaliacaoQual.FK_Alinea)
                        AlineasGlobais = AlineasGlobais & "; " & AvaliacaoQual.Valor & " » " & AvaliacaoQual.Descricao
                    ElseIf AvaliacaoQual.FK_Alinea <> 0 Then
                        disciplinasComAlinea.Add(AvaliacaoQual.FK_Alinea)
                        ' The lookup is for a single key, so First is that alinea's entry.
                        Dim hsh As Dictionary(Of Integer, TabelaAvaliacaoAlinea) = UtilService.HashAvaliacaoAlineas(New List(Of Integer) From {AvaliacaoQual.FK_Alinea})
                        AlineasGlobais = AlineasGlobais & "; " & hsh.First.Value.Valor & " » " & hsh.First.Value.Descricao
                        strAvalQualitativa = strAvalQualitativa & " " & hsh.First.Value.Valor
                    End If
                Else
                    strAvalQualitativa = If(AvaliacaoQual.Valor = "-", AvaliacaoQual.Descricao, AvaliacaoQual.Valor)
                    ' AndAlso short-circuits here, so later tests run only when the earlier ones
                    ' pass.
                    If Not AvaliacaoQual.IsNota AndAlso AvaliacaoQual.FK_Alinea <> 0 AndAlso Not disciplinasComAlinea.Contains(AvaliacaoQual.FK_Alinea) Then
                        disciplinasComAlinea.Add(AvaliacaoQual.FK_Alinea)
                        AlineasGlobais = AlineasGlobais & "; " & AvaliacaoQual.Valor & " » " & AvaliacaoQual.Descricao
                    End If
                End If


                ' Fallback for an empty or "--" grade: the controller's grade for the moment's
                ' classic period is used if one exists; otherwise the text stays as it was.
                If String.IsNullOrEmpty(strAvalQualitativa) OrElse strAvalQualitativa = "--" Then
                    Dim discData As FaltasENotasMTController.Disciplina = pdaController.GetDadosDisciplina(idDisc, idgrupo, d.IdTipo)
                    If discData.Notas.HasNota(momento.PeriodoClassico) Then
                        strAvalQualitativa = discData.Notas.GetNota(momento.PeriodoClassico)
                    End If
                End If

                Dim disciplinaComAlinea As Boolean = False

                Dim FJ As Integer
                Dim FI As Integer
                Dim FT As Integer
                Dim APrev As Integer
                Dim ADad As Integer
                Dim AAssist As Integer

                FI = pdaDisc.FaltasInjustificadasEDisciplinares
                FJ = pdaDisc.FaltasJustificadas
                FT = pdaDisc.FaltasTotais
                APrev = pdaDisc.AulasPrevistas
                ADad = pdaDisc.AulasDadas
                AAssist = pdaDisc.AulasAssistidas


                ' These "-" defaults stay when no secondary grade row exists. A "-" CIF becomes
                ' DBNull when rows are written.
                Dim csif As String = "-"
                Dim csit As String = "-"
                ' Loaded by its foreign-key column; IsLoaded tells whether a matching row was
                ' found.
                Dim notassec = New LinhaMatriculaNotasSecundario(LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas, AvaliacaoQual.PK_LinhaMatriculaNota)
                If notassec IsNot Nothing AndAlso notassec.IsLoaded() Then

                    csif = notassec.Nota_Cif.ToString()

                    Select Case notassec.Fk_Avaliacao
                        Case 1
                            csit = "P"
                            csif = "-"
                        Case 2
                            ' This sees any grade taken from the controller fallback above.
                            ' Non-numeric text counts as 0, so "SP" needs tipoAval 5 and a grade
                            ' above 7.
                            Dim notsingeral As Double = If(IsNumeric(strAvalQualitativa), serv.CDouble(strAvalQualitativa), 0)
                            csit = If(tipoAval = 5 And notsingeral > 7, "SP", "NP")

                            'caso a disciplina fique retida no último ano de escolaridade ==> a média de 3 períodos é numérica
                            If hab_sec IsNot Nothing Then
                                ' Forces "NP" only when the subject has no missing years and both
                                ' grades are below 10. Class-year 15 compares Nota10Ano and 16
                                ' compares Nota11Ano.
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
                                ' Type 4 blanks a CIF above 9, so "12" becomes "-" and "9" stays.
                                If serv.CDouble(csif) > 9 Then csif = "-"
                            End If
                        Case 5
                            csit = "AE"
                    End Select
                End If

                For Each objParamAval In resParamAval.FindAll(Function(x) x.PK_LinhaMatriculaNota = AvaliacaoQual.PK_LinhaMatriculaNota)
                    ' The grade text fills both Classif_Disc and Nota3P. Classificacao takes the
                    ' parameter grade and Classif_Dominio the area grade. A numeric CIF is parsed
                    ' to Double and converted into the Integer column.
                    dt.Rows.Add({APrev, ADad, AAssist, FJ, FI, FT, objDisc.NomeExtenso, AvaliacaoQual.Sintese, objParamAval.Area, objParamAval.Parametro, strAvalQualitativa, objParamAval.Nota, strAvalQualitativa, If(csif = "-", DBNull.Value, CObj(serv.CDouble(csif))), csit, objParamAval.NotaArea})
                    disciplinaComAlinea = True
                Next
                ' The flag means parameter rows were written; otherwise one row is added with
                ' blank parameter and domain fields.
                If disciplinaComAlinea Then Continue For
                dt.Rows.Add({APrev, ADad, AAssist, FJ, FI, FT, objDisc.NomeExtenso, AvaliacaoQual.Sintese, "", "", strAvalQualitativa, "", strAvalQualitativa, If(csif = "-", DBNull.Value, CObj(serv.CDouble(csif))), csit, ""})
            Next
            dt.AcceptChanges()

            ' An empty table is returned without the Alinea column.
            If dt.Rows.Count = 0 Then Return dt

            dt.Columns.Add("Alinea", GetType(String))

            dt.AcceptChanges()
            Dim dr = dt.Rows(0)
            dr.Item("Alinea") = ""
            ' Only the first row carries the legend; Substring(2) removes the leading "; "
            ' separator.
            If AlineasGlobais.Length > 2 Then dr.Item("Alinea") = Trim(AlineasGlobais.Substring(2))
            dt.AcceptChanges()
            Return dt

        End Function

    End Class

End Namespace
