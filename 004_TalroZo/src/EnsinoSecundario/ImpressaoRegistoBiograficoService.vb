' Builds the DataTables used to print a secondary-school biographical record for one pupil. It
' makes either blank templates, or a table with one row per subject. Blank templates come in two
' forms: placeholder rows per curricular component, or subject rows with empty year blocks. In the
' filled table, each enrolled class year adds a block holding year, class, number, term grades,
' exam grades, CIF, CFD, absences, final situation and course data. Every builder starts from
' RegistoBioSecundario_GetDefaultDataTable when no table is passed in, and rows are added
' positionally, so the order in which values are appended must match that column order. The filled
' builder also returns, through a ByRef list, a legend of the non-numeric grade codes it met.
Imports SubSonic
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace EnsinoSecundario
    Public Class ImpressaoRegistoBiograficoService

        ''' <summary>
        ''' Component labels for non-technological courses; GetComponente and the blank template
        ''' both use these same constants, so the component texts of blank and filled rows match
        ''' exactly, leading space included.
        ''' </summary>
        Const F_GERAL As String = " F. Geral"
        Const F_ESPECIFICA As String = "F. Específica/ Científica"
        Const F_ARTISTICA As String = "F. Técnica-Artística"

        ''' <summary>
        ''' Technological-course counterparts of the three labels above, chosen by GetComponente and
        ''' RegistoBioSecundarioVazioCursoTEC when cursoTecnologico is True.
        ''' </summary>
        Const F_GERAL_TEC As String = " Geral"
        Const F_ESPECIFICA_TEC As String = "Científica"
        Const F_TEC As String = "Tecnológica"

        ''' <summary>
        ''' Delegates to RegistoBioSecundarioGaiaVazio with a local legend, so whatever that method
        ''' does to the legend never reaches the caller.
        ''' </summary>
        Public Function RegistoBioSecundarioVazio_ComDisciplinas(pkAluno As Integer, nPaginas As Integer, cursoTecnologico As Boolean, Optional dt As DataTable = Nothing) As DataTable
            Dim legenda As List(Of String) = Nothing
            Return RegistoBioSecundarioGaiaVazio(pkAluno, nPaginas, cursoTecnologico, dt, legenda)
        End Function


        ''' <summary>
        ''' Technological courses are handed off before a table is created. Otherwise 5 + 5 + 7 + 2
        ''' = 19 placeholder rows are appended, to the caller's table if one is given.
        ''' </summary>
        Public Function RegistoBioSecundarioVazio(cursoTecnologico As Boolean, Optional dt As DataTable = Nothing) As DataTable
            If cursoTecnologico Then
                Return RegistoBioSecundarioVazioCursoTEC(dt)
            End If

            If dt Is Nothing Then dt = RegistoBioSecundario_GetDefaultDataTable()

            AddRows(dt, F_GERAL, 5)
            AddRows(dt, F_ESPECIFICA, 5)
            AddRows(dt, F_ARTISTICA, 7)
            AddRows(dt, String.Empty, 2)

            Return dt
        End Function

        ''' <summary>
        ''' Appends 4 + 3 + 12 + 1 = 20 placeholder rows, the last one with an empty component.
        ''' </summary>
        Public Function RegistoBioSecundarioVazioCursoTEC(Optional dt As DataTable = Nothing) As DataTable
            If dt Is Nothing Then dt = RegistoBioSecundario_GetDefaultDataTable()

            AddRows(dt, F_GERAL_TEC, 4)
            AddRows(dt, F_ESPECIFICA_TEC, 3)
            AddRows(dt, F_TEC, 12)
            AddRows(dt, String.Empty, 1)

            Return dt
        End Function

        ''' <summary>
        ''' Each added row sets only Componente and ano4_Ano (a single space); every other column
        ''' stays null. The table must therefore already contain both columns, as the default layout
        ''' does.
        ''' </summary>
        Private Sub AddRows(ByRef dt As DataTable, componente As String, totLinhas As Integer)
            For i As Integer = 1 To totLinhas
                Dim row As DataRow = dt.NewRow()

                row("Componente") = componente
                row("ano4_Ano") = " "

                dt.Rows.Add(row)
            Next
        End Sub

        ''' <summary>
        ''' Fills one row per subject; each row gets one 19-column block per class enrolment, for at
        ''' most nAnos enrolments. incluirExames only decides whether exam-matched subjects are
        ''' passed to GetListaDisciplinas; exam grades are read from the exam query either way. The
        ''' legend list is created when absent and replaced by a de-duplicated copy before
        ''' returning.
        ''' </summary>
        Public Function RegistoBioSecundario(pkAluno As Integer, nAnos As Integer, cursoTecnologico As Boolean, incluirExames As Boolean, Optional dt As DataTable = Nothing, Optional ByRef legenda As List(Of String) = Nothing) As DataTable

            Dim mService As New EnsinoBasico.MatriculasNovoLayoutService()
            Dim utilService As New GLOBAL_.UtilService()
            Dim escolaService As New GLOBAL_.EscolaService()

            If dt Is Nothing Then dt = RegistoBioSecundario_GetDefaultDataTable()
            If legenda Is Nothing Then legenda = New List(Of String)

            ' Used as the set of Turma.Fk_Ano ids allowed in the enrolment query; the same three
            ' ids are also passed literally to GetListaDisciplinas.
            Dim pksGrupoOpDisciplinar As List(Of Integer) = New List(Of Integer)({14, 15, 16}) '14,15,16
            ' Keyed by Pk_Turma. Each value is a 12-string array: year text, year name, class,
            ' number, matricula id, not-evaluated flag, Fk_Ano, course name, decree, school,
            ' PAT/PAA text, artistic flag. A class met twice keeps only the last values.
            Dim hDictTurmas As Dictionary(Of Integer, String()) = New Dictionary(Of Integer, String())

            'get disciplinas chumbadas
            Dim dtAprovadosLetivos As DataTable = DB.Select(Disciplina.Columns.Pk_Disciplina, DisciplinaENE.Columns.Fk_TipoDisciplina,
                                                                 DisciplinaENE.Columns.Fk_GrupoOpcaoDisciplinar, ExameSecundario.Columns.AnoLectivo,
                                                                 ExameSecundario.Columns.ExameValores, ExameSecundario.Columns.Fase).From(ExameSecundario.Schema) _
                                                                .InnerJoin(LigacaoExameDisciplinaENE.CodExameColumn, ExameSecundario.CodExameColumn).InnerJoin(
                                                                DisciplinaENE.Pk_DisciplinaEnesColumn, LigacaoExameDisciplinaENE.Fk_DisciplinaENESColumn).InnerJoin(
                                                                Disciplina.Pk_DisciplinaColumn, DisciplinaENE.Fk_DisciplinaColumn) _
                                                               .Where(ExameSecundario.Columns.Fk_Aluno).IsEqualTo(pkAluno).And(ExameSecundario.Columns.Interno) _
                                                               .IsEqualTo(0).And(ExameSecundario.Columns.Ingresso).IsEqualTo(0).ExecuteDataSet().Tables(0)

            ' The exam query above holds the pupil's exams that are neither internal nor for
            ' ingress, with discipline, type, option group, school year, value and phase. It feeds
            ' this list and, per year, the exam grade columns. Each tuple is (Pk_Disciplina,
            ' Fk_GrupoOpcao, Fk_TipoDiscip).
            Dim lsDisciplinasChumbadas As New List(Of Tuple(Of Integer, Integer, Integer))

            If incluirExames Then
                Dim habilitacoesNotas As List(Of DALIDENT.HabilitacoesSecundarioNota) = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundarioNota.Schema) _
                    .InnerJoin(DALIDENT.HabilitacoesSecundario.Pk_HabilitacoesSecundarioColumn, DALIDENT.HabilitacoesSecundarioNota.Fk_HabilitacoesSecundarioColumn) _
                    .Where(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
                    .And(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                    .ExecuteAsCollection(Of DALIDENT.HabilitacoesSecundarioNotaCollection)().GetList()

                ' One tuple is added per exam row, so a subject with exams in both phases appears
                ' twice.
                For Each row As DataRow In dtAprovadosLetivos.Rows
                    Dim discip As New With {.Pk_Disciplina = DataRows.Try(row, Disciplina.Columns.Pk_Disciplina, 0),
                        .Fk_GrupoOpcao = DataRows.Try(row, DisciplinaENE.Columns.Fk_GrupoOpcaoDisciplinar, 0),
                        .Fk_TipoDiscip = DataRows.Try(row, DisciplinaENE.Columns.Fk_TipoDisciplina, 0)
                    }

                    ' A subject in an option group must match an active qualification note on
                    ' discipline, group and type. Without a group (0), matching on discipline
                    ' alone is enough.
                    If discip.Fk_GrupoOpcao > 0 Then
                        Dim findNota = habilitacoesNotas.FirstOrDefault(Function(x) x.Fk_Disciplina = discip.Pk_Disciplina AndAlso x.Fk_GrupoOpcaoDisciplinar = discip.Fk_GrupoOpcao AndAlso x.Fk_TipoDisciplina = discip.Fk_TipoDiscip)
                        If findNota Is Nothing Then Continue For
                    Else
                        Dim findNota = habilitacoesNotas.FirstOrDefault(Function(x) x.Fk_Disciplina = discip.Pk_Disciplina)
                        If findNota Is Nothing Then Continue For
                    End If

                    lsDisciplinasChumbadas.Add(New Tuple(Of Integer, Integer, Integer)(discip.Pk_Disciplina, discip.Fk_GrupoOpcao, discip.Fk_TipoDiscip))
                Next
            End If

            Dim lsDisciplinas = New RegBiograficoSecundarioService().GetListaDisciplinas(pkAluno, New List(Of Integer)({14, 15, 16}), lsDisciplinasChumbadas)

            ' Key is "idDisciplina#type" with types 1 and 8 merged to "1_8" and 2 and 9 to "2_9".
            ' For example, discipline 5 with type 8 gives "5#1_8", and the same discipline with
            ' type 1 overwrites that entry instead of adding a row.
            Dim dict As Dictionary(Of String, String()) = New Dictionary(Of String, String())
            For Each disc In lsDisciplinas
                Dim idDisciplina As Integer = disc.idDisciplina
                Dim idGrupoOpcaoDisciplinar As Integer = disc.idGrupoOpcaoDisciplinar
                Dim nomeDisciplina As String = disc.disciplina
                Dim tipoDisciplina As Integer = disc.idTipo
                Dim descricao As String = tipoDisciplina.ToString
                If Lists.IsIn(descricao, "1", "8") Then descricao = "1_8" Else If Lists.IsIn(descricao, "2", "9") Then descricao = "2_9"

                Dim componente As String = GetComponente(tipoDisciplina, cursoTecnologico:=cursoTecnologico)

                ' The " d)" marker is only appended to discipline 12 for non-technological
                ' courses; the blank Gaia builder applies the same rule.
                If cursoTecnologico = False AndAlso idDisciplina = 12 Then 'EMRC
                    nomeDisciplina &= "  d)"
                End If

                dict(idDisciplina & "#" & descricao) = {nomeDisciplina, componente}
            Next

            ' Every selected column is grouped, so the join through offers, turns and enrolment
            ' lines collapses to one row per distinct class/enrolment combination. Rows are
            ' ordered by school year and then enrolment date, and this order is the order in which
            ' the year blocks are filled.
            Using dtMatriculas As DataTable = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "Pk_Turma", AggregateFunction.GroupBy),
                                                        New Aggregate(Turma.AnoLectivoColumn, "AnoLectivo", AggregateFunction.GroupBy),
                                                        New Aggregate(Turma.DesignacaoColumn, "Designacao", AggregateFunction.GroupBy),
                                                        New Aggregate(Matricula.Pk_MatriculaColumn, "Pk_Matricula", AggregateFunction.GroupBy),
                                                        New Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdemTurma", AggregateFunction.GroupBy),
                                                        New Aggregate(Turma.Fk_AnoColumn, "Fk_Ano", AggregateFunction.GroupBy),
                                                        New Aggregate(Matricula.NaoSujeitoAvaliacaoColumn, "NaoSujeitoAvaliacao", AggregateFunction.GroupBy),
                                                        New Aggregate(LinhaMatricula.Fk_MatriculaColumn, AggregateFunction.GroupBy),
                                                        New Aggregate(Matricula.Fk_TurmaColumn, "Fk_Turma", AggregateFunction.GroupBy),
                                                        New Aggregate(Matricula.DataMatriculaColumn, Matricula.Columns.DataMatricula, AggregateFunction.GroupBy),
                                                        New Aggregate(Curso.NomeColumn, "NomeCurso", AggregateFunction.GroupBy),
                                                        New Aggregate(Curso.DecretoLeiColumn, "DecretoLei", AggregateFunction.GroupBy),
                                                        New Aggregate(Curso.Codigo_InternoColumn, "Codigo_Interno", AggregateFunction.GroupBy)).From(Turma.Schema) _
                     .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                     .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                     .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                     .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                     .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                     .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                     .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                     .And(Turma.Columns.Fk_Ano).In(pksGrupoOpDisciplinar) _
                     .OrderAsc(Turma.Columns.AnoLectivo, Matricula.Columns.DataMatricula).ExecuteDataSet().Tables(0)

                For Each rowMat As DataRow In dtMatriculas.Rows
                    Dim anoLec As Integer = DataRows.Try(rowMat, "AnoLectivo", 0)
                    ' A school year N becomes the text "N/N+1". Later the first part is split off
                    ' again to get the numeric year for grade and exam lookups.
                    Dim anoLetExtenso As String = anoLec.ToString & "/" & (anoLec + 1).ToString
                    Dim designacao As String = CStr(rowMat("Designacao"))
                    Dim idMat As Integer = CInt(rowMat("Pk_Matricula"))
                    Dim numero As String = utilService.TryGetValue(Of String)(rowMat("NumeroOrdemTurma"), "0")
                    Dim idTurma As Integer = CInt(rowMat("Pk_Turma"))
                    Dim idTurmaMat As Integer = CInt(rowMat("Fk_Turma"))
                    Dim strAno As String = GLOBAL_.UtilService.GetAnoSecundario(DataRows.Try(rowMat, "Fk_Ano", 0))

                    Dim nomeEscola As String = escolaService.DaNomeEscolaPelaTurma(idTurma)

                    ' When the class reached through the curricular offer is not the enrolment's
                    ' own class, the pupil's number comes from MatriculaSecundarioExtra. The
                    ' number falls back to "0" when no such record exists.
                    If idTurma <> idTurmaMat Then
                        Dim oMatExtra As MatriculaSecundarioExtra = DB.Select().From(MatriculaSecundarioExtra.Schema).Where(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(idMat).And(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(idTurma).ExecuteSingle(Of MatriculaSecundarioExtra)()
                        numero = "0"

                        If oMatExtra IsNot Nothing Then
                            numero = oMatExtra.Numeracao.ToString()
                        End If
                    End If

                    ' Both values depend on the course's internal code: the PAT/PAA text also
                    ' needs the school year, and the artistic flag is a fixed code list.
                    Dim codCursoInterno As Integer = DataRows.Try(rowMat, "Codigo_Interno", 0)
                    Dim pat_paa As String = GetTextoPAT_PAA(anoLec, pkAluno, codCursoInterno)
                    Dim bIsArtistico As Boolean = IsCursoArtistico(codCursoInterno)

                    ' Array order must stay as listed at the dictionary declaration, because the
                    ' row builder below reads fixed indexes 0 to 11. The Boolean flags are stored
                    ' as "True"/"False" and converted back with CBool.
                    hDictTurmas(DataRows.Try(rowMat, "Pk_Turma", 0)) = {anoLetExtenso, strAno, designacao, numero, CStr(idMat), utilService.TryGetValue(Of Boolean)(rowMat("NaoSujeitoAvaliacao"), False).ToString, DataRows.Try(rowMat, "Fk_Ano", 0).ToString, CStr(rowMat("NomeCurso")), CStr(rowMat("DecretoLei")), nomeEscola, pat_paa, CStr(bIsArtistico)}
                Next
            End Using

            'POPULAR DATATABLE FINAL
            For Each disciplinaComSubSubs As String In dict.Keys
                ' Values are appended in column order: two leading columns, then exactly 19 per
                ' class block. The default layout has room for nine blocks; when the pupil has
                ' fewer classes, the remaining columns stay null.
                Dim infoLinha As New List(Of String)
                infoLinha.Add(dict(disciplinaComSubSubs)(0)) 'nomeDisciplina
                infoLinha.Add(dict(disciplinaComSubSubs)(1)) 'Componente

                'ANOS
                Dim nColuna As Integer = 0

                ' Only the first nAnos classes in enumeration order become blocks; the rest are
                ' left out of the printed row.
                For Each pkturma In hDictTurmas.Keys.Take(nAnos)
                    Dim infoTurma As String() = hDictTurmas(pkturma)
                    Dim pkMatricula As Integer = CInt(infoTurma(4))
                    Dim bNaoSujeitoAvaliacao As Boolean = CBool(infoTurma(5))

                    nColuna += 1

                    infoLinha.Add(infoTurma(0)) 'AnoLetExtenso
                    infoLinha.Add(infoTurma(1)) 'Ano (9ºAno)
                    infoLinha.Add(infoTurma(2)) 'Turma
                    infoLinha.Add(infoTurma(3)) 'Numero
                    'END ANOS

                    Dim notaP1 As String = "--"
                    Dim notaP2 As String = "--"
                    Dim notaCifFinal As String = "--"
                    Dim cfdTermo As String = "--"
                    Dim nFaltas As Integer = 0

                    ' Recovers the numeric year from the "N/N+1" text stored at index 0.
                    Dim anoLectivo As Integer = CInt(infoTurma(0).Split("/"c)(0))
                    Dim dtLinhaMats As DataRowCollection = New ImpressoesService().DaFaltasENotasAlunoRegistoBiograficoSec(pkMatricula, pkturma, disciplinaComSubSubs, anoLectivo).Rows
                    Dim notasPeriodos As String() = {"--", "--", "--"}

                    ' Every returned row overwrites nFaltas and the term grades, so with several
                    ' rows the last one decides. Exam columns, by contrast, only ever rise.
                    For Each row As DataRow In dtLinhaMats

                        nFaltas = CInt(row("FT"))

                        ' For enrolments not subject to evaluation only absences are taken. Term
                        ' grades, exams from enrolment notes and situation stay "--".
                        If bNaoSujeitoAvaliacao Then
                        Else
                            Dim idlmn As Integer = utilService.TryGetValue(Of Integer)(row("ID_LMN"), 0)

                            Dim oLinMat As LinhaMatricula = New LinhaMatricula(DataRows.Try(row, LinhaMatricula.Columns.Pk_LinhaMatricula, 0))

                            Dim textoSituacao As String = ""

                            ' Only situation codes 2, 3, 4, 5 and 9 produce a short label; any
                            ' other code leaves textoSituacao empty, which disables both uses
                            ' below.
                            Select Case oLinMat.Fk_SituacaoMatricula
                                Case 2
                                    textoSituacao = "AM"
                                Case 3
                                    textoSituacao = "TR"
                                Case 4
                                    textoSituacao = "EF"
                                Case 5
                                    textoSituacao = "NF"
                                Case 9
                                    textoSituacao = "AS"
                            End Select

                            ' This must run before the term grades are read below. The label is
                            ' written into the term column of this same row, so it then shows up
                            ' as that term's grade and in the legend.
                            If cursoTecnologico AndAlso Not String.IsNullOrEmpty(textoSituacao) Then
                                'nao escreve na coluna mas atribui o valor ao periodo respectivo
                                UpdateSituacaoPeriodo(anoLectivo, oLinMat.DataSituacao, textoSituacao, row)
                            End If

                            ' An empty or missing term grade prints as "--".
                            notasPeriodos(0) = If(DataRows.Try(Of String)(row, "Notas1P", "") = "", "--", DataRows.Try(Of String)(row, "Notas1P", ""))
                            notasPeriodos(1) = If(DataRows.Try(Of String)(row, "Notas2P", "") = "", "--", DataRows.Try(Of String)(row, "Notas2P", ""))
                            notasPeriodos(2) = If(DataRows.Try(Of String)(row, "Notas3P", "") = "", "--", DataRows.Try(Of String)(row, "Notas3P", ""))

                            ' Every non-numeric term value other than "--" is added to the legend
                            ' as "code » description". An empty code with an empty description
                            ' yields " » ", which is removed at the end.
                            If Not IsNumeric(CStr(row("Notas1P"))) Then
                                If CStr(row("Notas1P")) <> "--" Then legenda.Add(CStr(row("Notas1P")) & " » " & DataRows.Try(Of String)(row, "Descricao1P", ""))
                            End If

                            If Not IsNumeric(CStr(row("Notas2P"))) Then
                                If CStr(row("Notas2P")) <> "--" Then legenda.Add(CStr(row("Notas2P")) & " » " & DataRows.Try(Of String)(row, "Descricao2P", ""))
                            End If

                            If Not IsNumeric(CStr(row("Notas3P"))) Then
                                If CStr(row("Notas3P")) <> "--" Then legenda.Add(CStr(row("Notas3P")) & " » " & DataRows.Try(Of String)(row, "Descricao3P", ""))
                            End If

                            ' A nonzero grade-line id converts to True, so the secondary exam
                            ' grades of that line are loaded.
                            If idlmn Then
                                Dim notasMat As New LinhaMatriculaNota(idlmn)

                                Dim lnmSec As New LinhaMatriculaNotasSecundario(LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas, notasMat.Pk_LinhaMatriculaNota)

                                ' Each phase column ends as the highest of its current value and
                                ' the internal and external exam grades. A non-numeric value is
                                ' replaced only by a grade above 0. For example, "--" with nce1 12
                                ' becomes "12", and an external grade of 14 then raises it to
                                ' "14".
                                Dim nce1 As Integer = lnmSec.Nota_Ce_1_1
                                Dim nce2 As Integer = lnmSec.Nota_Ce_2
                                Dim nFinal As String = lnmSec.Nota_Cfd

                                ' A zero CIF leaves the "--" default.
                                If lnmSec.Nota_Cif Then notaCifFinal = CStr(lnmSec.Nota_Cif)
                                If IsNumeric(notaP1) Then
                                    If CInt(notaP1) < nce1 Then
                                        notaP1 = nce1.ToString
                                    End If
                                Else
                                    If Not IsNumeric(notaP1) And nce1 > 0 Then
                                        notaP1 = nce1.ToString
                                    End If
                                End If

                                If IsNumeric(notaP2) Then
                                    If CInt(notaP2) < nce2 Then
                                        notaP2 = nce2.ToString
                                    End If
                                Else
                                    If Not IsNumeric(notaP2) And nce2 > 0 Then
                                        notaP2 = nce2.ToString
                                    End If
                                End If

                                If IsNumeric(notaP1) Then
                                    If CInt(notaP1) < lnmSec.Nota_CE1_Externo Then
                                        notaP1 = lnmSec.Nota_CE1_Externo.ToString
                                    End If
                                Else
                                    If Not IsNumeric(notaP1) And lnmSec.Nota_CE1_Externo > 0 Then
                                        notaP1 = lnmSec.Nota_CE1_Externo.ToString
                                    End If
                                End If

                                If IsNumeric(notaP2) Then
                                    If CInt(notaP2) < lnmSec.Nota_CE2_Externo Then
                                        notaP2 = lnmSec.Nota_CE2_Externo.ToString
                                    End If
                                Else
                                    If Not IsNumeric(notaP2) And lnmSec.Nota_CE2_Externo > 0 Then
                                        notaP2 = lnmSec.Nota_CE2_Externo.ToString
                                    End If
                                End If

                                ' CFD is taken from the enrolment note here; a matching exam final
                                ' grade below may still replace it.
                                cfdTermo = nFinal

                            End If

                            ' For non-technological courses a situation label replaces the CIF,
                            ' even one already set from the note.
                            If cursoTecnologico = False AndAlso Not String.IsNullOrEmpty(textoSituacao) Then
                                'escreve na situação
                                notaCifFinal = textoSituacao
                            End If
                        End If
                    Next

                    ' The three term values follow the four identification values of the block.
                    infoLinha.AddRange(notasPeriodos)

                    'EXAMES
                    Dim codDisciplina As String = disciplinaComSubSubs.Split("#"c).First()
                    Dim fkOpcaoDisciplinar As String = disciplinaComSubSubs.Split("#"c).Last()

                    Dim fkTurmaCurricular As Integer = CInt(infoTurma(6))

                    ' Picks this year's exam rows for the discipline id alone, so exams of every
                    ' type and option group of that discipline count. The id comes from the key,
                    ' so the filter expression stays numeric.
                    Dim foundExames As DataRow() = dtAprovadosLetivos.Select(ExameSecundario.Columns.AnoLectivo & " = " & CStr(anoLectivo) & " AND " & Disciplina.Columns.Pk_Disciplina & " = " & codDisciplina)

                    For Each exame As DataRow In foundExames
                        Dim nFase As Integer = DataRows.Try(exame, ExameSecundario.Columns.Fase, 0)
                        Dim nota As Integer = 0
                        Dim nota1 As Integer = 0
                        Dim nota2 As Integer = 0

                        ' Phase 1 feeds nota1 and any other phase feeds nota2. Values are rounded
                        ' half away from zero, so 9.5 becomes 10 and 12.4 becomes 12.
                        If nFase = 1 Then
                            Dim tmp As String = DataRows.Try(Of String)(exame, ExameSecundario.Columns.ExameValores, "")
                            If IsNumeric(tmp) Then nota1 = CInt(Math.Round(CDec(tmp), 0, MidpointRounding.AwayFromZero))
                        Else
                            Dim tmp As String = DataRows.Try(Of String)(exame, ExameSecundario.Columns.ExameValores, "")
                            If IsNumeric(tmp) Then nota2 = CInt(Math.Round(CDec(tmp), 0, MidpointRounding.AwayFromZero))
                        End If

                        ' Each phase column is raised to the rounded exam grade when that grade is
                        ' higher.
                        If utilService.CDouble(notaP1) < nota1 Then
                            notaP1 = nota1.ToString
                        End If

                        If utilService.CDouble(notaP2) < nota2 Then
                            notaP2 = nota2.ToString
                        End If

                        ' Only one of the two is set per exam row, so nota is that row's rounded
                        ' grade.
                        nota = If(nota1 > nota2, nota1, nota2)

                        Dim idDisciplina As Integer = DataRows.Try(exame, Disciplina.Columns.Pk_Disciplina, 0)
                        Dim fkTipoDisciplina As Integer = DataRows.Try(exame, DisciplinaENE.Columns.Fk_TipoDisciplina, 0)
                        Dim fkGrupoOpDis As Integer = DataRows.Try(exame, DisciplinaENE.Columns.Fk_GrupoOpcaoDisciplinar, 0)

                        ' Looks up the pupil's final grade for this discipline and option group in
                        ' active qualification records. The type condition is only added when the
                        ' exam belongs to an option group.
                        Dim query As SqlQuery = DALIDENT.DB.Select(DALIDENT.HabilitacoesSecundarioNota.Columns.NotaFinal).From(
                            DALIDENT.HabilitacoesSecundario.Schema).InnerJoin(DALIDENT.HabilitacoesSecundarioNota.Fk_HabilitacoesSecundarioColumn,
                            DALIDENT.HabilitacoesSecundario.Pk_HabilitacoesSecundarioColumn).Where(
                            DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(pkAluno).And(
                            DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).And(
                            DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(fkGrupoOpDis)

                        If fkGrupoOpDis <> 0 Then
                            query.And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_TipoDisciplina).IsEqualTo(fkTipoDisciplina)
                        End If

                        Dim dtFinal As DataTable = query.And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteDataSet().Tables(0)

                        Dim findTxtExame As String = DataTables.FirstCell(Of String)(dtFinal, "")

                        ' CFD takes the recorded final grade only when it equals the rounded exam
                        ' grade. For example, exam 13.5 rounds to 14 and a NotaFinal of "14" sets
                        ' cfdTermo to "14".
                        If IsNumeric(findTxtExame) Then
                            If CInt(findTxtExame) = nota Then
                                cfdTermo = findTxtExame
                            End If
                        End If
                    Next

                    'FINAL
                    infoLinha.Add(notaP1)
                    infoLinha.Add(notaP2)
                    infoLinha.Add(notaCifFinal)
                    infoLinha.Add(cfdTermo)

                    ' Zero absences prints as "--", the same placeholder as missing grades.
                    infoLinha.Add(If(nFaltas = 0, "--", CStr(nFaltas)))

                    ' Final situation is chosen by precedence: the enrolment's own text, then any
                    ' evaluation linked to this enrolment and class, then "--" when empty.
                    ' Situation 7 always wins with "Mudou de Turma".
                    Dim oMat As New Matricula(pkMatricula)
                    Dim transita As String = utilService.TryGetValue(Of String)(oMat.TransitaExtenso, "")

                    Dim oAvalMat = DB.Select().From(AvaliacaoMatriculaTurma.Schema).Where(AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(pkMatricula).And(AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkturma).ExecuteSingle(Of AvaliacaoMatriculaTurma)()

                    If oAvalMat IsNot Nothing Then
                        Dim oAvaliacao As New AvaliacaoMatricula(oAvalMat.Fk_AvaliacaoMatricula)
                        If oAvaliacao IsNot Nothing Then
                            transita = oAvaliacao.Avaliacao
                        End If
                    End If

                    If transita = "" Then transita = "--"

                    Dim oMatricula As New Matricula(pkMatricula)
                    If oMatricula.Fk_SituacaoDaMatricula = 7 Then
                        transita = "Mudou de Turma"
                    End If

                    infoLinha.Add(transita)
                    ' The remaining values follow the layout order: PK_Matricula, Escola, PAT_PAA,
                    ' Curso, Portaria, and finally the artistic flag, which fills the TemPAT_PAA
                    ' column.
                    infoLinha.Add(pkMatricula.ToString) 'PK_Matricula
                    infoLinha.Add(infoTurma(9)) 'nome escola
                    infoLinha.Add(infoTurma(10)) 'PAT - PAAU
                    infoLinha.Add(infoTurma(7)) 'NomeCUso
                    infoLinha.Add(infoTurma(8)) 'DecretoLei
                    infoLinha.Add(infoTurma(11)) 'bIsArtistico
                Next

                ' DataTable converts each string to its column type, which is why PK_Matricula and
                ' the flag are text that parses as Integer and Boolean.
                dt.Rows.Add(infoLinha.ToArray)
            Next

            dt.AcceptChanges()

            ' After Distinct, " » " can occur at most once, so a single Remove is enough to drop
            ' it.
            legenda = legenda.Distinct.ToList()
            legenda.Remove(" » ")

            Return dt
        End Function

        ''' <summary>
        ''' Blank template with real subject rows. The course is taken from the pupil's most recent
        ''' enrolment by enrolment date, and each subject row gets nPaginas * 3 empty year blocks.
        ''' With the nine-block default layout this fits nPaginas up to 3. With no enrolment the
        ''' table is returned without rows.
        ''' </summary>
        Public Function RegistoBioSecundarioGaiaVazio(pkAluno As Integer, nPaginas As Integer, cursoTecnologico As Boolean, Optional dt As DataTable = Nothing, Optional ByRef legenda As List(Of String) = Nothing) As DataTable
            Dim oUltimaMatricula As Matricula = DB.Select().From(Matricula.Schema).Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno).OrderDesc(Matricula.Columns.DataMatricula).ExecuteAsCollection(Of MatriculaCollection)().FirstOrDefault()

            If dt Is Nothing Then dt = RegistoBioSecundario_GetDefaultDataTable()

            If oUltimaMatricula Is Nothing OrElse oUltimaMatricula.IsNew Then Return dt

            Dim curso As Curso = New CurriculosService().DaCursoDaMatricula(oUltimaMatricula.Pk_Matricula)
            Dim listaDisciplinas As List(Of DTODisciplinasSecundario) = New CurriculosService().DaListaDisciplinasSecundario(curso.Pk_Curso)

            Dim mService As New EnsinoBasico.MatriculasNovoLayoutService()
            Dim utilService As New GLOBAL_.UtilService()
            Dim escolaService As New GLOBAL_.EscolaService()

            If legenda Is Nothing Then legenda = New List(Of String)

            ' Loads type correspondences only for the curricular matrices used by the course's
            ' subjects, in one query.
            Dim lstIdsMtzcar As IEnumerable(Of Integer) = (listaDisciplinas.[Select](Function(X) X.Pk_MatrizCurricular)).Distinct()
            Dim lstCorrespTipoDisc As List(Of CorrespondenciaTipoDisciplinasSecundario) = New CorrespondenciaTipoDisciplinasSecundarioCollection().Where(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, Comparison.In, lstIdsMtzcar).Load().ToList()

            Dim dict As Dictionary(Of String, String()) = New Dictionary(Of String, String())

            For Each disciplina As DTODisciplinasSecundario In listaDisciplinas
                Dim nomeDisciplina As String = disciplina.NomeExtenso

                Dim idOpcaoDisciplin As Integer = disciplina.Fk_GrupoOpcaoDisciplinar

                ' Option groups 25, 26 and 43 get "(LI)", "(LII)" and "(LIII)" appended to the
                ' subject name.
                Select Case idOpcaoDisciplin
                    Case 25
                        nomeDisciplina &= "(LI)"
                    Case 26
                        nomeDisciplina &= "(LII)"
                    Case 43
                        nomeDisciplina &= "(LIII)"
                End Select

                ' The subject's type is the first correspondence found for its matrix. Without one
                ' the type is "" and 0, and GetComponente then returns an empty component.
                Dim oCorresp As CorrespondenciaTipoDisciplinasSecundario = lstCorrespTipoDisc.Find(Function(x As CorrespondenciaTipoDisciplinasSecundario) x.Fk_MatrizCurricular = disciplina.Pk_MatrizCurricular)

                Dim tipo As String = ""
                Dim nTipo As Integer = 0
                If oCorresp IsNot Nothing Then
                    tipo = oCorresp.Fk_TipoDisciplina.ToString
                    nTipo = oCorresp.Fk_TipoDisciplina
                End If

                If Lists.IsIn(tipo, "1", "8") Then tipo = "1_8" Else If Lists.IsIn(tipo, "2", "9") Then tipo = "2_9"

                Dim componente As String = GetComponente(nTipo, cursoTecnologico:=cursoTecnologico)

                If cursoTecnologico = False AndAlso disciplina.Fk_Disciplina = 12 Then 'EMRC
                    nomeDisciplina &= "  d)"
                End If

                ' Same key shape as in RegistoBioSecundario, with types 1/8 and 2/9 merged, so
                ' duplicates collapse into one row in the same way.
                dict(disciplina.Fk_Disciplina & "#" & tipo) = {nomeDisciplina, componente}
            Next

            For Each disciplinaComSubSubs As String In dict.Keys
                Dim infoLinha As New List(Of String)
                infoLinha.Add(dict(disciplinaComSubSubs)(0)) 'nomeDisciplina
                infoLinha.Add(dict(disciplinaComSubSubs)(1)) 'Componente

                ' Each pass appends exactly 19 values, one block. "0" and "False" go into the
                ' Integer PK_Matricula and Boolean TemPAT_PAA columns because an empty string
                ' would not convert to those types. The year column gets " ", as AddRows does.
                For i As Integer = 1 To nPaginas * 3
                    infoLinha.Add("") 'AnoLetExtenso
                    infoLinha.Add(" ") 'Ano (9ºAno)
                    infoLinha.Add("") 'Turma
                    infoLinha.Add("") 'Numero

                    infoLinha.Add("") 'notaP1
                    infoLinha.Add("") 'notaP2
                    infoLinha.Add("") 'notaP3

                    infoLinha.Add("")
                    infoLinha.Add("")
                    infoLinha.Add("")
                    infoLinha.Add("")
                    infoLinha.Add("")
                    infoLinha.Add("")
                    infoLinha.Add("0") 'Pk_Matricula
                    infoLinha.Add("")
                    infoLinha.Add("")
                    infoLinha.Add("")
                    infoLinha.Add("")
                    infoLinha.Add("False")
                Next

                dt.Rows.Add(infoLinha.ToArray)
            Next

            dt.AcceptChanges()

            legenda = legenda.Distinct.ToList()
            legenda.Remove(" » ")

            Return dt
        End Function

        ''' <summary>
        ''' The school year runs from 1 September of anoLectivo to 31 August of the next year,
        ''' bounds included. The first qualification record of this pupil and course whose project
        ''' date falls in that window gives, for example, "Projecto (16 valores)". The result is
        ''' empty when no record matches.
        ''' </summary>
        Private Function GetTextoPAT_PAA(anoLectivo As Integer, pkAluno As Integer, codCursoInterno As Integer) As String
            Dim texto As String = String.Empty

            Dim dtInicio As New DateTime(anoLectivo, 9, 1)
            Dim dtFim As New DateTime(anoLectivo + 1, 8, 31)

            Dim dt As DataTable = DALIDENT.DB.Select(DALIDENT.HabilitacoesSecundario.Columns.Pat, DALIDENT.HabilitacoesSecundario.Columns.Projecto, DALIDENT.HabilitacoesSecundario.Columns.DataProjecto).From(DALIDENT.HabilitacoesSecundario.Schema).Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(pkAluno).And(DALIDENT.HabilitacoesSecundario.Columns.CodigoInternoCurso).IsEqualTo(codCursoInterno).And(DALIDENT.HabilitacoesSecundario.Columns.DataProjecto).IsNotNull().And(DALIDENT.HabilitacoesSecundario.Columns.DataProjecto).IsBetweenAnd(dtInicio, dtFim).ExecuteDataSet().Tables(0)

            If dt.Rows.Count > 0 Then
                Dim row As DataRow = dt.Rows(0)
                texto = String.Format("{0} ({1} valores)", row("Projecto").ToString, row("PAt").ToString)
            End If

            Return texto
        End Function

        ''' <summary>
        ''' True only for the listed internal course codes; any other code, including 0 from a
        ''' missing value, gives False.
        ''' </summary>
        Private Function IsCursoArtistico(codCursoInterno As Integer) As Boolean
            Return Lists.IsIn(codCursoInterno, 344, 345, 346, 347, 340, 341, 342, 343, 344, 345, 346, 347, 639, 640, 641, 642, 643, 644, 645, 646, 486)
        End Function

        ''' <summary>
        ''' Two leading columns plus 19 per year for nine years, 173 in all. All are strings except
        ''' PK_Matricula{i} (Integer) and ano{i}_TemPAT_PAA (Boolean). Every builder appends values
        ''' in exactly this order.
        ''' </summary>
        Private Function RegistoBioSecundario_GetDefaultDataTable() As DataTable
            Dim dt As DataTable = New DataTable

            dt.Columns.Add("Disciplina", GetType(String))
            dt.Columns.Add("Componente", GetType(String))

            For i As Integer = 1 To 9
                dt.Columns.Add("ano" & i & "_AnoLetivo", GetType(String))
                dt.Columns.Add("ano" & i & "_Ano", GetType(String))
                dt.Columns.Add("ano" & i & "_Turma", GetType(String))
                dt.Columns.Add("ano" & i & "_Numero", GetType(String))

                dt.Columns.Add("Ano" & i & "_ClassifFreq_Periodo1", GetType(String))
                dt.Columns.Add("Ano" & i & "_ClassifFreq_Periodo2", GetType(String))
                dt.Columns.Add("Ano" & i & "_ClassifFreq_Periodo3", GetType(String))

                dt.Columns.Add("Ano" & i & "_Exame_ProvaEquivFreq_1Fase_Classificacao", GetType(String))
                dt.Columns.Add("Ano" & i & "_Exame_ProvaEquivFreq_2Fase_Classificacao", GetType(String))

                dt.Columns.Add("Ano" & i & "_CIF", GetType(String))
                dt.Columns.Add("Ano" & i & "_CFD", GetType(String))
                dt.Columns.Add("Ano" & i & "_Faltas", GetType(String))

                dt.Columns.Add("Ano" & i & "_SituacaoFinalAluno", GetType(String))
                dt.Columns.Add("PK_Matricula" & i, GetType(Integer))
                dt.Columns.Add("ano" & i & "_Escola", GetType(String))
                dt.Columns.Add("ano" & i & "_PAT_PAA", GetType(String))

                dt.Columns.Add("ano" & i & "_Curso", GetType(String))
                dt.Columns.Add("ano" & i & "_Portaria", GetType(String))
                dt.Columns.Add("ano" & i & "_TemPAT_PAA", GetType(Boolean))
            Next

            dt.AcceptChanges()

            Return dt
        End Function

        ''' <summary>
        ''' Type codes outside the three lists give an empty component. The same code lists serve
        ''' both course kinds; only the label changes.
        ''' </summary>
        Private Function GetComponente(tipoDiscip As Integer, cursoTecnologico As Boolean) As String
            Dim componente As String = String.Empty

            Select Case tipoDiscip
                Case 1, 2, 8, 9, 16, 21, 22, 29, 30
                    componente = IIf(cursoTecnologico, F_GERAL_TEC, F_GERAL)
                Case 3, 4, 5, 6, 10, 11, 12, 13, 14, 17, 19, 20, 23, 24, 31, 32, 35
                    componente = IIf(cursoTecnologico, F_ESPECIFICA_TEC, F_ESPECIFICA)
                Case 18, 25, 26, 28, 33, 34
                    componente = IIf(cursoTecnologico, F_TEC, F_ARTISTICA)
            End Select

            Return componente
        End Function

        ''' <summary>
        ''' The period comes from the school year and the situation date. Period 2 writes to
        ''' "Notas2p", which DataRow lookup resolves case-insensitively to the Notas2P column read
        ''' right after.
        ''' </summary>
        Private Sub UpdateSituacaoPeriodo(anoLectivo As Integer, dataSituacao As DateTime, situacao As String, row As DataRow)
            Dim idPeriodo As Integer = New EnsinoBasico.AnoLectivoService().DaPeriodo_SituacoesMatricula(anoLectivo, dataSituacao)

            row("Notas" & idPeriodo & "p") = situacao
        End Sub
    End Class
End Namespace
