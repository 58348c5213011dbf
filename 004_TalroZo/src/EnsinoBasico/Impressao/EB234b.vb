' Builds the DataTable behind a student's evaluation report for one class, enrolment and period,
' in a final-period variant (Listar) and an interim variant (ListarIntercalar). Both fetch the
' student's disciplines, load one grade record per discipline-and-option-group key, and load the
' parameter lines tied to each grade line. AdicionaLinhasDisciplina then writes one or more rows
' per discipline. PreencheAlineasEFaltas adds the legend and attendance columns afterwards,
' filling only the first row. CriaTabela's column order must match the positional Rows.Add calls.
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_

Namespace EnsinoBasico.Impressao


    Public Class EB234b

        Public Function Listar(ByVal anoLetivo As Integer, pkTurma As Integer, pkMatricula As Integer, periodo As Integer, usaSumarios As Boolean, mostraTodasDisciplinas As Boolean, comAlineas As Boolean) As DataTable
            Dim dt = CriaTabela() ' fica com os dados para o dataGrid
            Dim alineas As New List(Of String)

            Dim mssv As New MatriculasNovoLayoutService
            Dim disciplinasDoAluno = New TurmaServiceNovoLayout().DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, True)
            ' Disciplines are keyed by the pair (discipline, option group), so the same discipline
            ' under two groups gets separate grade records.
            Dim lstChaves = disciplinasDoAluno.Select(Function(x) System.Tuple.Create(x.Pk_Disciplina, x.Fk_GrupoOpcaoDisciplinar))
            Dim lstNotas = mssv.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkMatricula, lstChaves, periodo, True)
            ' The parameters are fetched in one call for every grade line, and
            ' AdicionaLinhasDisciplina filters them per discipline by PK_LinhaMatriculaNota.
            Dim profSinteses = mssv.DaListaParametrosParaRelatorios(lstNotas.Select(Function(x) x.PK_LinhaMatriculaNota), periodo) 'serviço que obtém os parametros de cada disciplina

            For Each disciplinaDoAluno In disciplinasDoAluno
                Dim pkDisciplina = disciplinaDoAluno.Pk_Disciplina
                Dim pkGrupo = disciplinaDoAluno.Fk_GrupoOpcaoDisciplinar

                Dim notaAlineaSintese = lstNotas.Find(Function(x) x.PK_Disciplina = pkDisciplina AndAlso x.PK_GrupoOpcaoDisciplinar = pkGrupo)
                ' Descricao wins when it is non-empty, but a record that is not a numeric grade
                ' (IsNota false) falls back to Valor. For example, Valor "B" with Descricao "Bom"
                ' shows "Bom" when IsNota is true and "B" when it is false.
                Dim classificacaoFinalOuAvaliacaoQualitativa = If(notaAlineaSintese.Descricao = "", notaAlineaSintese.Valor, notaAlineaSintese.Descricao)
                If (Not notaAlineaSintese.IsNota) Then classificacaoFinalOuAvaliacaoQualitativa = notaAlineaSintese.Valor
                ' With comAlineas, qualitative codes go into the legend. A numeric grade with an
                ' alinea has that alinea's code appended to the shown classification, and its code
                ' and description are added to the legend too.
                If (comAlineas) Then ' guardo as alineas
                    If (Not notaAlineaSintese.IsNota AndAlso Trim(notaAlineaSintese.Valor) <> "") Then
                        alineas.Add(notaAlineaSintese.Valor & " » " & notaAlineaSintese.Descricao)
                    ElseIf (notaAlineaSintese.FK_Alinea <> 0) Then ' mostra só no caso de ser avaliação qualitativa
                        Dim hash = UtilService.HashAvaliacaoAlineas(New List(Of Integer) From {notaAlineaSintese.FK_Alinea})
                        If (hash.Any) Then
                            classificacaoFinalOuAvaliacaoQualitativa += " " & hash.First.Value.Valor
                            alineas.Add(hash.First.Value.Valor & " » " & hash.First.Value.Descricao)
                        End If
                    End If
                Else
                    ' Without comAlineas, any non-blank value that IsNumeric rejects is treated as
                    ' a qualitative code and added to the legend.
                    If (Not IsNumeric(notaAlineaSintese.Valor) AndAlso Trim(notaAlineaSintese.Valor) <> "") Then
                        alineas.Add(notaAlineaSintese.Valor & " » " & notaAlineaSintese.Descricao)
                    End If
                End If
                AdicionaLinhasDisciplina(dt, disciplinaDoAluno.NomeExtenso, classificacaoFinalOuAvaliacaoQualitativa, notaAlineaSintese, profSinteses)
            Next

            dt.AcceptChanges()

            ' PreencheAlineasEFaltas writes into Rows(0), so an empty table must be returned
            ' before it runs.
            If dt.Rows.Count = 0 Then Return dt
            'ALINEAS
            PreencheAlineasEFaltas(dt, String.Join("; ", alineas.Distinct), New PDAsService().DaPDAsEFaltasAluno(anoLetivo, pkMatricula, 0, periodo, True, False, 0, pkTurma, False))

            Return dt
        End Function

        ''' <summary>
        ''' Interim counterpart of Listar. It uses the interim grade and attendance services, gets
        ''' its parameters from ParametrosIntercalaresComSintese, and builds the legend only from
        ''' non-grade records that carry an alinea.
        ''' </summary>
        Public Function ListarIntercalar(ByVal anoLetivo As Integer, pkTurma As Integer, pkMatricula As Integer, periodo As Integer) As DataTable
            Dim dt = CriaTabela() ' fica com os dados para o dataGrid
            ' The FK_Alinea values already seen, so each alinea enters alineasStr once even when
            ' several disciplines use it.
            Dim alineas As New List(Of Integer)
            Dim alineasStr As String = ""

            Dim disciplinasDoAluno = New TurmaServiceNovoLayout().DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, True)
            Dim lstChaves = disciplinasDoAluno.Select(Function(x) System.Tuple.Create(x.Pk_Disciplina, x.Fk_GrupoOpcaoDisciplinar))

            Dim lstNotas = New MatriculasNovoLayoutService().DaNotasAlineasSinteseDoAlunoEDisciplinasIntercalar(pkTurma, pkMatricula, lstChaves, periodo, True)
            Dim profSinteses = ParametrosIntercalaresComSintese(anoLetivo, pkMatricula, lstNotas.Select(Function(x) x.PK_LinhaMatriculaNota), periodo)

            For Each disciplinaDoAluno In disciplinasDoAluno
                Dim pkDisciplina = disciplinaDoAluno.Pk_Disciplina
                Dim pkGrupo = disciplinaDoAluno.Fk_GrupoOpcaoDisciplinar

                Dim notaAlineaSintese = lstNotas.Find(Function(x) x.PK_Disciplina = pkDisciplina AndAlso x.PK_GrupoOpcaoDisciplinar = pkGrupo)
                Dim classificacaoFinalOuAvaliacaoQualitativa = If(notaAlineaSintese.Descricao = "", notaAlineaSintese.Valor, notaAlineaSintese.Descricao)
                If (Not notaAlineaSintese.IsNota AndAlso notaAlineaSintese.FK_Alinea <> 0 AndAlso Not alineas.Contains(notaAlineaSintese.FK_Alinea)) Then ' mostra só no caso de ser avaliação qualitativa
                    alineas.Add(notaAlineaSintese.FK_Alinea)
                    ' Each entry is prefixed with "; ", so the string starts with a stray
                    ' separator that is cut off later.
                    alineasStr += "; " & notaAlineaSintese.Valor & " » " & notaAlineaSintese.Descricao
                End If

                AdicionaLinhasDisciplina(dt, disciplinaDoAluno.NomeExtenso, classificacaoFinalOuAvaliacaoQualitativa, notaAlineaSintese, profSinteses)
            Next

            dt.AcceptChanges()

            If dt.Rows.Count = 0 Then Return dt
            'ALINEAS
            PreencheAlineasEFaltas(dt, If(alineasStr.Length > 2, Trim(alineasStr.Substring(2)), ""), New PDAsService().DaPDAsEFaltasIntercalarAluno(pkMatricula, 0, periodo, True, 0))

            Return dt
        End Function

        ''' <summary>
        ''' The eight columns are filled by position in AdicionaLinhasDisciplina, so reordering them
        ''' here shifts every value written there.
        ''' </summary>
        Private Shared Function CriaTabela() As DataTable
            Dim dt As New DataTable
            dt.Columns.Add("Disciplina", GetType(String))
            dt.Columns.Add("Avaliacao_Qualitativa", GetType(String))
            dt.Columns.Add("Dominio", GetType(String))
            dt.Columns.Add("Parametro", GetType(String))
            dt.Columns.Add("Classificacao", GetType(String))
            dt.Columns.Add("SinteseDescritiva", GetType(String))
            dt.Columns.Add("SinteseParametro", GetType(String))
            dt.Columns.Add("Class_Dominio", GetType(String))
            dt.AcceptChanges()
            Return dt
        End Function

        ''' <summary>
        ''' Writes one row per parameter line of the discipline's grade line and repeats the
        ''' discipline name, classification and discipline synthesis on each row. A discipline with
        ''' no usable parameter lines still gets one row.
        ''' </summary>
        Private Shared Sub AdicionaLinhasDisciplina(dt As DataTable, disciplina As String, cf As String,
                                                    n As DTONotaAlineaSinteseAlunoDisciplina, profSinteses As List(Of DTOParametroCurriculoDisciplinaAvaliacao))
            Dim first As Boolean = False

            ' first records whether any parameter row was written, and decides whether the
            ' fallback row is needed.
            For Each prof In profSinteses.FindAll(Function(x) x.PK_LinhaMatriculaNota = n.PK_LinhaMatriculaNota)
                ' Parameter lines with no grade, no area grade and a blank synthesis would print
                ' an empty row, so they are skipped.
                If prof.Nota = "" AndAlso prof.NotaArea = "" AndAlso String.IsNullOrWhiteSpace(prof.Sintese) Then Continue For
                ' The "Sem Domínio" area is matched case-insensitively and shown blank, so a
                ' placeholder domain does not appear as a heading.
                If (Not String.IsNullOrWhiteSpace(prof.Area) AndAlso String.Equals(prof.Area, "Sem Domínio", StringComparison.OrdinalIgnoreCase)) Then prof.Area = ""
                ' The classification is passed through FillEmpty with "--" before it is stored.
                ' The values follow CriaTabela's column order: area into Dominio, prof.Nota into
                ' Classificacao and prof.NotaArea into Class_Dominio.
                dt.Rows.Add(disciplina, cf.FillEmpty("--"), prof.Area, prof.Parametro, prof.Nota, n.Sintese, prof.Sintese, prof.NotaArea)
                first = True
            Next
            If (Not first) Then dt.Rows.Add(disciplina, cf.FillEmpty("--"), "", "", "", n.Sintese, "", "")
        End Sub

        ''' <summary>
        ''' Adds the legend and attendance columns only after the rows exist and fills them on the
        ''' first row only, so every other row holds DBNull in these columns. The caller must ensure
        ''' the table has at least one row.
        ''' </summary>
        Private Shared Sub PreencheAlineasEFaltas(dt As DataTable, alineas As String, pda As DTOPDAFaltasAluno)
            dt.Columns.Add("Alinea", GetType(String))
            dt.Columns.Add("A_Previstas", GetType(String))
            dt.Columns.Add("A_Dadas", GetType(String))
            dt.Columns.Add("A_Assistidas", GetType(String))
            dt.Columns.Add("F_Justificadas", GetType(String))
            dt.Columns.Add("F_InJustificadas", GetType(String))
            dt.Columns.Add("F_Total", GetType(String))
            dt.AcceptChanges()

            Dim r As DataRow = dt.Rows(0)
            r("Alinea") = alineas
            r("A_Previstas") = pda.AulasPrevistas
            r("A_Dadas") = pda.AulasDadas
            r("A_Assistidas") = pda.AulasAssistidas
            r("F_Justificadas") = pda.FaltasJustificadas
            r("F_InJustificadas") = pda.FaltasInjustificadasEDisciplinares
            r("F_Total") = pda.FaltasTotais
            dt.AcceptChanges()
        End Sub

        ''' <summary>
        ''' Turns the interim parameter, domain and synthesis lines of each grade line into the DTO
        ''' list used by AdicionaLinhasDisciplina. Domain entries carry the domain name as the area
        ''' and their evaluation as a domain grade. Other entries carry the area, the parameter name
        ''' and its grade.
        ''' </summary>
        Private Function ParametrosIntercalaresComSintese(anoLetivo As Integer, pkMatricula As Integer, pksLinhasMatriculaNotasIntercalares As IEnumerable(Of Integer), periodo As Integer) As List(Of DTOParametroCurriculoDisciplinaAvaliacao)
            Dim lstRes = New List(Of DTOParametroCurriculoDisciplinaAvaliacao)
            Dim ps As New ProfessorService
            Dim ut = New UtilService
            Dim nivel = New Matricula(pkMatricula).Fk_Nivel
            ' A level below 5 from the enrolment is replaced by the level that MatriculaService
            ' works out from the student's age, and that level is passed to the parameter query.
            If nivel < 5 Then nivel = New MatriculaService().DaNivelDaMatriculaPonderandoAIdade(pkMatricula, anoLetivo)

            For Each pkNotaIntercalar In pksLinhasMatriculaNotasIntercalares
                Dim ptdas = ps.DaListaParametrosDominiosAvaliacaoSintesesIntercalres(pkNotaIntercalar, periodo, anoLetivo, nivel)

                For Each x As DTOSintesesParametrosDominiosAvaliacao In ptdas
                    Dim area As String = ""
                    Dim dom As String = ""
                    Dim parametro As String = ""
                    Dim nota As String = ""
                    If x.Tipo_E_Dominio Then
                        area = ut.TryGetValue(x.Nome_Dominio, "")
                        dom = ut.TryGetValue(x.Descricao_Avaliacao, "")
                    Else
                        area = ut.TryGetValue(x.Nome_Area, "")
                        parametro = ut.TryGetValue(x.Nome_Dominio, "")
                        nota = ut.TryGetValue(x.Descricao_Avaliacao, "")
                    End If
                    ' A "--" placeholder is blanked so that the row-skipping test in
                    ' AdicionaLinhasDisciplina can treat the entry as having no grade.
                    If (dom.Trim = "--") Then dom = ""
                    If (nota.Trim = "--") Then nota = ""
                    ' Domain entries get an empty synthesis, and a null synthesis on the other
                    ' entries becomes "".
                    lstRes.Add(New DTOParametroCurriculoDisciplinaAvaliacao(pkNotaIntercalar, area, parametro, nota, dom) With {
                               .Sintese = If(x.Tipo_E_Dominio, "", If(x.Sintese, ""))
                               })
                Next
            Next
            Return lstRes
        End Function
    End Class

End Namespace
