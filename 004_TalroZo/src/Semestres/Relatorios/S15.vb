' Builds the rows of a student's end-of-year report for one class, one group of rows per subject
' the student is evaluated in. It takes the class's last evaluation moment and uses it to load the
' subject syntheses, the evaluated parameters and the absence totals. Each subject gets its mark
' text, attendance counts, the CIF and a situation code, then either one row per parameter or one
' plain row. A legend of grade scale items builds up across all subjects and is written once, into
' a new "Alinea" column on the first row, after the loop.
Imports InovarDal.DALENSINOBASICO
Imports SubSonic
Imports MilaLia.Core
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Extensions.Data
Imports IDENT = InovarDal.DALIDENT

Namespace Semestres.Relatorios
    Public Class S15

        ''' <summary>
        ''' Returns a table with one row per parameter of each subject that has parameters, and one
        ''' row for each other subject. Only pkTurma, pkMatricula and comAlineas affect the result
        ''' in this body.
        ''' </summary>
        Public Function Imprimir(pkTurma As Integer, pkMatricula As Integer, usaSumarios As Boolean, _
                                 comAlineas As Boolean, todasDisciplinasTurma As Boolean) As DataTable
            'Código comum a todas as turmas
            Dim alineas As New List(Of Integer)
            ' Legend text built from "; valor » descricao" pairs. Every pair starts with "; ", so
            ' Substring(2) at the end removes only the first separator.
            Dim strAlia As String = ""

            Dim util As New UtilService
            ' Rows are added by position further down, so the order of these 16 columns must match
            ' the argument order of both Rows.Add calls.
            Dim dtNotas As New DataTable
            dtNotas.Columns.Add("Disciplina", GetType(String))
            dtNotas.Columns.Add("Avaliacao_Qualitativa", GetType(String))
            dtNotas.Columns.Add("Dominio", GetType(String))
            dtNotas.Columns.Add("Parametro", GetType(String))
            dtNotas.Columns.Add("Classificacao", GetType(String))
            dtNotas.Columns.Add("SinteseDescritiva", GetType(String))
            dtNotas.Columns.Add("A_Previstas", GetType(String))
            dtNotas.Columns.Add("A_Dadas", GetType(String))
            dtNotas.Columns.Add("A_Assistidas", GetType(String))
            dtNotas.Columns.Add("F_Justificadas", GetType(String))
            dtNotas.Columns.Add("F_InJustificadas", GetType(String))
            dtNotas.Columns.Add("F_Total", GetType(String))
            dtNotas.Columns.Add("Nota3P", GetType(String))
            dtNotas.Columns.Add("CIF", GetType(String))
            dtNotas.Columns.Add("SIT", GetType(String))
            dtNotas.Columns.Add("Class_Dominio", GetType(String))
            dtNotas.AcceptChanges()

            'Só impressão no final do ano
            Dim m As InovarDal.IdentOrmModel.OrganizacaoPeriodo = MomentosAvaliacaoHelper.GetLastMomento(pkTurma)
            ' Moment that drives the syntheses, the parameters and the absences. Its
            ' PeriodoClassico is also used when a mark has to be read from
            ' FaltasENotasMTController.
            Dim oMatricula As New Matricula(pkMatricula)

            Dim disciplinas As List(Of DTODisciplina) = ImpressoesService.DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, True)
            Dim sinteses As List(Of DALDTOs.DTONotaAlineaSinteseAlunoDisciplina) = ImpressaoAvaliacoesHelper.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkTurma, pkMatricula, oMatricula.Fk_Aluno, disciplinas, m, True)

            ' Keys of the synthesis lines. The parameters are loaded for all of them at once, and
            ' each subject later picks its own parameters by the same PK_LinhaMatriculaNota.
            Dim sinteseList As New List(Of Integer)
            For Each oSinteseTmp As DALDTOs.DTONotaAlineaSinteseAlunoDisciplina In sinteses
                sinteseList.Add(oSinteseTmp.PK_LinhaMatriculaNota)
            Next

            'Adicionar os parâmetros aos níveis das disciplinas
            Dim lstParametros As List(Of DALDTOs.DTOParametroCurriculoDisciplinaAvaliacao) = New EnsinoSecundario.ProfessorService().DaListaParametrosParaRelatoriosSecundario(sinteseList, m.Id)

            Dim objTurma As New Turma(oMatricula.Fk_Turma)
            ' Evaluation type of this enrolment in this class. The value 5 is the only one
            ' checked, when the situation for evaluation code 2 is worked out.
            Dim oTpAvaliacao As Integer = DB.Select(AvaliacaoMatriculaTurma.Columns.Fk_AvaliacaoMatricula).From(AvaliacaoMatriculaTurma.Schema).Where(AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(pkMatricula).And(AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteScalar(Of Integer)

            ' Active secondary qualifications record of the student. It may be Nothing, and then
            ' the 10th/11th year mark checks are skipped.
            Dim oHabilitacoes As IDENT.HabilitacoesSecundario = IDENT.DB.Select().From(IDENT.HabilitacoesSecundario.Schema).Where(IDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(oMatricula.Fk_Aluno).And(IDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteSingle(Of IDENT.HabilitacoesSecundario)

            Dim srvPda As New TalroZo.EnsinoBasico.PDAsService

            ' Read only when a subject has no usable mark in its synthesis.
            Dim oFaltasET As New FaltasENotasMTController(pkMatricula, objTurma.AnoLectivo, pkTurma)

            'Lista das PDAs e faltas do Aluno
            Dim aListaFaltasPDA As List(Of DALDTOs.DTOPDAFaltasAluno) = New PDAService().DaPDAsEFaltasMatricula_Comum(pkMatricula, pkTurma, m, True, True, False)

            'MEC obriga a mostrar disciplinas que o aluno trocou de turma.
            Dim dtLinhasMatricula As DataTable = SQL.Q(MilaLia.Core.[Shared].BdItem.EnsinoBasico, "select distinct pk_linhamatricula, fk_disciplina, fk_grupoopcaodisciplinar from m_matricula join m_linhamatricula on pk_matricula = fk_matricula join m_ofertaturno on fk_ofertaturno  = pk_ofertaturno join m_ofertacurricular on fk_ofertacurricular = pk_ofertacurricular join c_matrizcurricular on fk_matrizcurricular = pk_matrizcurricular where pk_matricula = @pkMatricula", SQL.Parameter("pkMatricula", pkMatricula))

            For Each oDisc As DTODisciplina In disciplinas
                'Nota final apresentada
                Dim oDiscip As New Disciplina(oDisc.IdDisciplina)

                Dim aDisciplina As Integer = oDisc.IdDisciplina
                Dim aGrupoOpcaoDisciplinar As Integer = oDisc.IdGrupo

                ' When the student has no absence record for this subject and group, an empty DTO
                ' is used instead, so the attendance columns take the DTO's default values.
                Dim aFaltasPDA As DALDTOs.DTOPDAFaltasAluno = aListaFaltasPDA.Find(Function(x) x.PK_Matricula = pkMatricula AndAlso x.PK_Disciplina = aDisciplina AndAlso x.PK_GrupoOpcaoDisciplinar = aGrupoOpcaoDisciplinar)
                If aFaltasPDA Is Nothing Then
                    aFaltasPDA = New DALDTOs.DTOPDAFaltasAluno
                End If

                ' Synthesis matched on both subject and option group, because the same subject can
                ' appear in different groups.
                Dim sinteseAtual As DALDTOs.DTONotaAlineaSinteseAlunoDisciplina = sinteses.Find(Function(x) x.PK_Disciplina = aDisciplina AndAlso x.PK_GrupoOpcaoDisciplinar = aGrupoOpcaoDisciplinar)
                Dim notaStr As String = ""
                ' When the synthesis value is "-", the description is shown in its place. A
                ' non-mark alinea goes into the legend only the first time it appears. A mark
                ' alinea is added on every match and is also appended to the mark: Valor "14" with
                ' alinea value "Bom" gives "14 Bom".
                If comAlineas Then
                    'Se o tipo de avaliação na turma for quantitativa, devem ser mostrados os valores das notas se as há
                    notaStr = If(sinteseAtual.Valor = "-", sinteseAtual.Descricao, sinteseAtual.Valor)
                    If Not sinteseAtual.IsNota And sinteseAtual.FK_Alinea <> 0 And Not alineas.Contains(sinteseAtual.FK_Alinea) Then

                        alineas.Add(sinteseAtual.FK_Alinea)
                        strAlia &= "; " & sinteseAtual.Valor & " » " & sinteseAtual.Descricao
                    ElseIf sinteseAtual.IsNota And sinteseAtual.FK_Alinea <> 0 Then
                        'Adicionar à variável global para futura impressão 
                        'Esta parte do IF trata apenas de notas tipo M, I, S, Bom, Muito Bom,... 
                        alineas.Add(sinteseAtual.FK_Alinea)
                        Dim lstAlineas As List(Of Integer) = New List(Of Integer)
                        lstAlineas.Add(sinteseAtual.FK_Alinea)
                        ' The dictionary is built from a single id, so First is that alinea's
                        ' entry.
                        Dim _tela As Dictionary(Of Integer, TabelaAvaliacaoAlinea) = TalroZo.EnsinoBasico.UtilService.HashAvaliacaoAlineas(lstAlineas)

                        strAlia &= ("; " & _tela.First.Value.Valor & " » " & _tela.First.Value.Descricao)

                        'considerar o valor da alinea que corresponde ao valor da nota no ciclo avaliativo atual (1º, 2º Período...). O ID e não o valor. O valor sim
                        'aparece associado ao momento de avaliação
                        notaStr &= (Convert.ToString(" ") & _tela.First.Value.Valor)
                    End If
                Else
                    ' Without alineas, mark alineas add nothing to the legend or the mark text.
                    ' Non-mark alineas still go into the legend once each.
                    notaStr = If(sinteseAtual.Valor = "-", sinteseAtual.Descricao, sinteseAtual.Valor)
                    If Not sinteseAtual.IsNota And sinteseAtual.FK_Alinea <> 0 And Not alineas.Contains(sinteseAtual.FK_Alinea) Then
                        alineas.Add(sinteseAtual.FK_Alinea)
                        strAlia &= "; " & sinteseAtual.Valor & " » " & sinteseAtual.Descricao
                    End If
                End If

                ' Fallback for an empty or "-" mark: the mark stored for the moment's classic
                ' period, if there is one. Otherwise the mark stays as it was.
                If String.IsNullOrEmpty(notaStr) OrElse notaStr = "-" Then
                    Dim oDadosDisciplina = oFaltasET.GetDadosDisciplina(aDisciplina, aGrupoOpcaoDisciplinar, oDisc.IdTipo)
                    If oDadosDisciplina.Notas.HasNota(m.PeriodoClassico) Then
                        notaStr = oDadosDisciplina.Notas.GetNota(m.PeriodoClassico)
                    End If
                End If

                Dim temParametros As Boolean = False



                Dim aFaltasJustificadas As Integer = aFaltasPDA.FaltasJustificadas
                Dim aFaltasInjustificadas As Integer = aFaltasPDA.FaltasInjustificadasEDisciplinares
                Dim aFaltasTotal As Integer = aFaltasPDA.FaltasTotais
                Dim aulasPrevistas As Integer = aFaltasPDA.AulasPrevistas
                Dim aulasDadas As Integer = aFaltasPDA.AulasDadas
                Dim aulasAssistidas As Integer = aFaltasPDA.AulasAssistidas

                ' "--" stays in both fields when no secondary mark record exists for this
                ' synthesis line.
                Dim strCIF As String = "--"
                Dim strSIT As String = "--"

                ' Enrolment line of this synthesis. Its enrolment situation can override the
                ' situation code worked out below.
                Dim lnNota As New LinhaMatriculaNota(sinteseAtual.PK_LinhaMatriculaNota)
                Dim objLM As New LinhaMatricula(lnNota.Fk_LinhaMatricula)

                'Situação Final
                Dim sinteseSec As LinhaMatriculaNotasSecundario = New LinhaMatriculaNotasSecundario(LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas, sinteseAtual.PK_LinhaMatriculaNota)
                ' The record is looked up by its foreign key. IsLoaded is false when no row
                ' matched.
                If sinteseSec IsNot Nothing AndAlso sinteseSec.IsLoaded() Then
                    strCIF = sinteseSec.Nota_Cif.ToString
                    ' Evaluation codes 1 and 2 hide the CIF, and code 4 hides it only when it is
                    ' above 9.
                    Select Case sinteseSec.Fk_Avaliacao
                        Case 1
                            strSIT = "P"
                            strCIF = "-"
                        Case 2

                            ' A non-numeric mark counts as 0, so it can never give "SP".
                            Dim notaAux As Double = If(IsNumeric(notaStr), util.CDouble(notaStr), 0)

                            'Se o aluno está na primeira retenção (16º ano) ou segunda (17 ano) então termia a opção de estar avaliado pela autonomia e desenvolvimento curricular
                            strSIT = If(oTpAvaliacao = 5 And notaAux > 7, "SP", "NP")
                            If oHabilitacoes IsNot Nothing Then
                                Dim hsNota As IDENT.HabilitacoesSecundarioNota = IDENT.DB.Select().From(IDENT.HabilitacoesSecundarioNota.Schema).Where(IDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario).IsEqualTo(oHabilitacoes.Pk_HabilitacoesSecundario).And(IDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina).IsEqualTo(aDisciplina).And(IDENT.HabilitacoesSecundarioNota.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(aGrupoOpcaoDisciplinar).ExecuteSingle(Of IDENT.HabilitacoesSecundarioNota)
                                If hsNota IsNot Nothing Then
                                    Dim anosNaoTem As List(Of Integer) = New TalroZo.EnsinoSecundario.SecundarioService().DaListaAnosQueDisciplinaNaoTem(oHabilitacoes.Fk_Curriculo, hsNota.Fk_Disciplina, hsNota.Fk_TipoDisciplina)
                                    ' Applies only when the curriculum has this subject in every
                                    ' year, that is, when the list of years without it is empty.
                                    If anosNaoTem.Count = 0 Then
                                        ' In year 15 the 10th year mark is checked, in year 16 the
                                        ' 11th year mark. Both it and the current mark must be
                                        ' below 10: 10th year 9 and current 8 turn "SP" into "NP",
                                        ' while a current 10 leaves it alone.
                                        If objTurma.Fk_Ano = 15 Then
                                            'Altera a situação se a nota do 10º ano for negativa. Necessário apenas em anos de retenção
                                            If util.CDouble(hsNota.Nota10Ano) < 10 And notaAux < 10 Then
                                                strSIT = "NP"
                                            End If
                                        ElseIf objTurma.Fk_Ano = 16 Then
                                            'Altera a situação se a nota do 11º ano for negativa. Necessário apenas em anos de retenção
                                            If util.CDouble(hsNota.Nota11Ano) < 10 And notaAux < 10 Then
                                                strSIT = "NP"
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            strCIF = "-"
                        Case 3
                            strSIT = "A"
                        Case 4
                            strSIT = "NA"
                            ' Example: a CIF of 12 becomes "-", and a CIF of 8 is kept.
                            If IsNumeric(strCIF) AndAlso util.CDouble(strCIF) > 9 Then
                                strCIF = "-"
                            End If
                        Case 5
                            strSIT = "AE"
                    End Select
                End If

                'Confirmar aqui se o aluno está matriculado ou não
                Select Case objLM.Fk_SituacaoMatricula
                    ' Enrolment situations 2, 3 and 4 replace whatever situation was set above
                    ' with "AM", "TR" or "EF".
                    Case 2
                        strSIT = "AM"
                    Case 3
                        strSIT = "TR"
                    Case 4
                        strSIT = "EF"
                End Select

                ' The Nota3P column repeats the mark text. A numeric CIF is re-formatted through
                ' util.CDouble, and any other CIF is kept as text.
                For Each parametro As DALDTOs.DTOParametroCurriculoDisciplinaAvaliacao In lstParametros.FindAll(Function(x) x.PK_LinhaMatriculaNota = sinteseAtual.PK_LinhaMatriculaNota)
                    dtNotas.Rows.Add(oDiscip.NomeExtenso, notaStr, parametro.Area, parametro.Parametro, parametro.Nota, sinteseAtual.Sintese, aulasPrevistas, aulasDadas, aulasAssistidas, aFaltasJustificadas, aFaltasInjustificadas, aFaltasTotal, notaStr, If(IsNumeric(strCIF), util.CDouble(strCIF).ToString(), strCIF), strSIT, parametro.NotaArea)
                    temParametros = True
                Next

                ' A subject with at least one parameter row gets no plain row.
                If temParametros Then
                    Continue For
                End If

                ' The filter is built by concatenating two integers. If several enrolment lines
                ' match, only the first one is checked.
                Dim linhaMatriculaDisciplina As DataRow() = dtLinhasMatricula.Select("fk_disciplina = " & aDisciplina & " and fk_grupoopcaodisciplinar = " & aGrupoOpcaoDisciplinar)
                If linhaMatriculaDisciplina.Length > 0 Then
                    ' Falls back to key 0 when the row has no pk_linhamatricula value.
                    Dim objLMTmp As New LinhaMatricula(DataRows.Try(linhaMatriculaDisciplina(0), "pk_linhamatricula", 0))

                    'Confirmar aqui se o aluno está matriculado ou não
                    Select Case objLMTmp.Fk_SituacaoMatricula
                        ' This check covers only subjects without parameters, and only situation
                        ' 2. It can set "AM" from an enrolment line other than the synthesis line.
                        Case 2
                            strSIT = "AM"
                    End Select
                End If

                ' Plain row: domain, parameter, classification and domain classification are left
                ' empty.
                dtNotas.Rows.Add(oDiscip.NomeExtenso, notaStr, "", "", "", sinteseAtual.Sintese, aulasPrevistas, aulasDadas, aulasAssistidas, aFaltasJustificadas, aFaltasInjustificadas, aFaltasTotal, notaStr, If(IsNumeric(strCIF), util.CDouble(strCIF).ToString(), strCIF), strSIT, "")
            Next

            dtNotas.AcceptChanges()

            ' With no rows the table is returned without the "Alinea" column, so callers cannot
            ' rely on that column being there.
            If dtNotas.Rows.Count = 0 Then
                Return dtNotas
            End If

            ' The column is added after the rows exist, so only the first row gets a legend value,
            ' and the rest hold no value.
            dtNotas.Columns.Add("Alinea", GetType(String))
            dtNotas.AcceptChanges()
            Dim drRowTmp As DataRow = dtNotas.Rows(0)
            drRowTmp("Alinea") = ""
            ' A legend of "; 1 » A; 2 » B" becomes "1 » A; 2 » B". With no pairs the first row
            ' keeps an empty string.
            If strAlia.Length > 2 Then
                drRowTmp("Alinea") = Trim(strAlia.Substring(2))
            End If
            dtNotas.AcceptChanges()

            Return dtNotas
        End Function

    End Class
End Namespace
