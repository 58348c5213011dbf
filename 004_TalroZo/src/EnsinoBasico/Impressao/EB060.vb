' Builds report tables of one student's evaluation for one period. Each table has a row per
' curriculum parameter of each subject, or a single row for a subject with none, and the subject's
' qualitative grade and synthesis text repeat on every row. Each method first loads the student's
' subjects, then the synthesis grades for those subject/group pairs, then the parameters linked to
' those grade lines, and joins the three lists in memory. Once the rows exist, extra columns for
' the alínea legend and the attendance and absence totals are added, and only the first row is
' filled. Listar uses the regular grade and attendance services, while ListarA and ListarC use
' their Intercalar counterparts.
Imports TalroZo.GLOBAL_.UtilService
Imports TalroZo.GLOBAL_.Extensions
Imports TalroZo.DALDTOs
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.TurmaServiceNovoLayout

Namespace EnsinoBasico.Impressao
    Public Class EB060

        ''' <summary>
        ''' Kept for older callers. It drops listaDatasPeriodo and forwards every other argument
        ''' unchanged to the overload below.
        ''' </summary>
        <Obsolete("Usar Listar sem listaDatasPeriodo", False)>
        Public Function Listar( _
             ByVal anoLetivo As Integer, _
             ByVal pkTurma As Integer, _
             ByVal pkMatricula As Integer, _
             ByVal periodo As Integer, _
             ByVal listaDatasPeriodo As List(Of Date), _
             ByVal usaSumarios As Boolean, _
             ByVal mostraTodasDisciplinas As Boolean, _
             ByVal comAlineas As Boolean _
         ) As DataTable
            Return Listar(anoLetivo, pkTurma, pkMatricula, periodo, usaSumarios, mostraTodasDisciplinas, comAlineas)
        End Function
        ''' <summary>
        ''' Returns one row per printed parameter, with a Class_Dominio column carrying the area
        ''' grade. When the table has rows, the first one also carries the alínea legend and the
        ''' attendance totals. If comAlineas is True, alínea codes are resolved through the alínea
        ''' lookup table and appended to the qualitative grade.
        ''' </summary>
        Public Function Listar( _
             ByVal anoLetivo As Integer, _
             ByVal pkTurma As Integer, _
             ByVal pkMatricula As Integer, _
             ByVal periodo As Integer, _
             ByVal usaSumarios As Boolean, _
             ByVal mostraTodasDisciplinas As Boolean, _
             ByVal comAlineas As Boolean _
         ) As DataTable

            Dim ds As New DataTable

            ' Legend entries are collected as text and deduplicated by text when they are written
            ' to the first row.
            Dim alineas As New List(Of String)

            Dim faltasService As New FaltasServiceNovoLayout
            Dim matriculasService As New MatriculasNovoLayoutService
            Dim turmasService As New TurmaServiceNovoLayout
            Dim servicoUtil As New TalroZo.GLOBAL_.UtilService

            ' These seven columns are positional: the ds.Rows.Add calls below pass values in
            ' exactly this order.
            ds.Columns.Add("Disciplina", GetType(String))
            ds.Columns.Add("Avaliacao_Qualitativa", GetType(String))
            ds.Columns.Add("Dominio", GetType(String))
            ds.Columns.Add("Parametro", GetType(String))
            ds.Columns.Add("Classificacao", GetType(String))
            ds.Columns.Add("SinteseDescritiva", GetType(String))
            ds.Columns.Add("Class_Dominio", GetType(String))
            ds.AcceptChanges()

            ' The subject list drives the main loop, so the order of the report rows follows the
            ' order of this list.
            Dim listaDisciplinas = turmasService.DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, True)
            ' Each subject is identified by its pair (Pk_Disciplina, Fk_GrupoOpcaoDisciplinar),
            ' because the same discipline can appear in more than one option group.
            Dim listaNotasSintese As List(Of DTONotaAlineaSinteseAlunoDisciplina) = _
                matriculasService.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkMatricula, listaDisciplinas _
                                                                           .Select(Function(x) Tuple.Create(x.Pk_Disciplina, x.Fk_GrupoOpcaoDisciplinar)), periodo, True)
            ' Parameters are fetched in one call for every grade line and are filtered per subject
            ' inside the loop by PK_LinhaMatriculaNota.
            Dim listaParametros As List(Of DTOParametroCurriculoDisciplinaAvaliacao) = _
                matriculasService.DaListaParametrosParaRelatorios( _
                    listaNotasSintese _
                    .Select(Function(x) x.PK_LinhaMatriculaNota) _
                    , periodo)

            For Each disciplina As DTODisciplinaAluno In listaDisciplinas
                Dim codDisciplina As Integer = disciplina.Pk_Disciplina
                Dim codGrupoDisciplinar As Integer = disciplina.Fk_GrupoOpcaoDisciplinar

                ' List.Find returns the first synthesis that matches both keys, so only that one
                ' is used for the subject.
                Dim notasSintese As DTONotaAlineaSinteseAlunoDisciplina = listaNotasSintese _
                    .Find(Function(x) (x.PK_Disciplina = codDisciplina AndAlso x.PK_GrupoOpcaoDisciplinar = codGrupoDisciplinar))

                ' Becomes True once at least one parameter row has been written for this subject,
                ' which decides whether the fallback row is added.
                Dim di = False
                ' Descricao wins over Valor when it is not empty. For example, Valor "4" with
                ' Descricao "Bom" gives "Bom", and Valor "4" with Descricao "" gives "4".
                Dim avQualitativa As String = If(notasSintese.Descricao = "", notasSintese.Valor, notasSintese.Descricao)

                ' For a value that is not a grade (IsNota False), the raw Valor is shown instead,
                ' whatever Descricao holds.
                If Not notasSintese.IsNota Then
                    avQualitativa = notasSintese.Valor
                End If

                If comAlineas Then
                    ' A non-grade value with text is itself the legend entry, for example "A »
                    ' Bom".
                    If Not notasSintese.IsNota AndAlso Trim(notasSintese.Valor) <> "" Then
                        alineas.Add(notasSintese.Valor & " » " & notasSintese.Descricao)
                    Else
                        ' For a grade with an alínea key, the alínea is looked up and its code is
                        ' appended to the grade text. For example, "4" with alínea code "a"
                        ' becomes "4 a", and "a » description" is added to the legend.
                        If notasSintese.FK_Alinea <> 0 Then
                            Dim lstAvaliacaoAlineas As Dictionary(Of Integer, TabelaAvaliacaoAlinea) = GLOBAL_.UtilService.HashAvaliacaoAlineas({notasSintese.FK_Alinea}.ToList())
                            If lstAvaliacaoAlineas.Any Then
                                avQualitativa = avQualitativa & " " & lstAvaliacaoAlineas.First.Value.Valor
                                alineas.Add(lstAvaliacaoAlineas.First.Value.Valor & " » " & lstAvaliacaoAlineas.First.Value.Descricao)
                            End If
                        End If
                    End If
                Else
                    ' Without comAlineas, any non-blank value that IsNumeric rejects goes into the
                    ' legend, whatever IsNota says.
                    If Not IsNumeric(notasSintese.Valor) AndAlso Trim(notasSintese.Valor) <> "" Then
                        alineas.Add(notasSintese.Valor & " » " & notasSintese.Descricao)
                    End If
                End If

                For Each parametro In listaParametros.FindAll(Function(x) x.PK_LinhaMatriculaNota = notasSintese.PK_LinhaMatriculaNota)
                    ' SE A NOTA QUE NAO VEM, passa p proximo parametro deste item
                    If parametro.Nota = "" AndAlso parametro.NotaArea = "" Then
                        ' A parameter with neither a parameter grade nor an area grade produces no
                        ' row.
                        Continue For
                    End If

                    ' The placeholder area "Sem Domínio" is blanked, ignoring case. This changes
                    ' the DTO inside listaParametros itself, not a copy.
                    If Not String.IsNullOrWhiteSpace(parametro.Area) AndAlso String.Equals(parametro.Area, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then
                        parametro.Area = ""
                    End If

                    ' The grade text passes through FillEmpty with "--", so an empty qualitative
                    ' grade prints as that placeholder.
                    ds.Rows.Add(disciplina.NomeExtenso, avQualitativa.FillEmpty("--"), parametro.Area, parametro.Parametro, parametro.Nota, notasSintese.Sintese, parametro.NotaArea)
                    di = True
                Next

                ' A subject whose parameters were all skipped, or that has none, still gets one
                ' row with its grade and synthesis and blank parameter fields.
                If Not di Then
                    ds.Rows.Add(disciplina.NomeExtenso, avQualitativa.FillEmpty("--"), "", "", "", notasSintese.Sintese, "")
                End If
            Next

            ds.AcceptChanges()
            ' With no rows the table is returned with only the first seven columns, so callers
            ' must not expect the attendance columns.
            If ds.Rows.Count = 0 Then
                Return ds
            End If

            ' These columns are added after the rows are filled. Every row except the first keeps
            ' DBNull in them.
            ds.Columns.Add("Alinea", GetType(String))
            ds.Columns.Add("A_Previstas", GetType(String))
            ds.Columns.Add("A_Dadas", GetType(String))
            ds.Columns.Add("A_Assistidas", GetType(String))
            ds.Columns.Add("F_Justificadas", GetType(String))
            ds.Columns.Add("F_InJustificadas", GetType(String))
            ds.Columns.Add("F_Total", GetType(String))
            ds.AcceptChanges()

            ' Values that apply to the whole report are written only to the first row.
            Dim dr As DataRow = ds.Rows(0)

            ' Distinct drops repeated text. For example, ["a » Bom", "a » Bom", "b » Suf"] becomes
            ' "a » Bom; b » Suf".
            dr("Alinea") = String.Join("; ", alineas.Distinct)

            ' Attendance totals are fetched once for the student and period, not per subject, and
            ' fill the first row only.
            Dim dto As DTOPDAFaltasAluno = New PDAsService().DaPDAsEFaltasAluno(anoLetivo, pkMatricula, 0, periodo, True, False, 0, pkTurma, False)


            dr("A_Previstas") = dto.AulasPrevistas
            dr("A_Dadas") = dto.AulasDadas
            dr("A_Assistidas") = dto.AulasAssistidas
            dr("F_Justificadas") = dto.FaltasJustificadas
            dr("F_InJustificadas") = dto.FaltasInjustificadasEDisciplinares
            dr("F_Total") = dto.FaltasTotais

            ds.AcceptChanges()

            Return ds
        End Function

        ''' <summary>
        ''' Kept for older callers. It drops listaDatasPeriodo and forwards the remaining arguments
        ''' to the overload below.
        ''' </summary>
        <Obsolete("Usar ListarA sem listaDatasPeriodo", False)>
        Public Function ListarA( _
             ByVal pkTurma As Integer, _
             ByVal pkMatricula As Integer, _
             ByVal idAno As Integer, _
             ByVal periodo As Integer, _
             ByVal listaDatasPeriodo As List(Of Date), _
             ByVal usaSumarios As Boolean, _
             ByVal mostraTodasDisciplinas As Boolean _
        ) As DataTable
            Return ListarA(pkTurma, pkMatricula, idAno, periodo, usaSumarios, mostraTodasDisciplinas)
        End Function
        ''' <summary>
        ''' Intercalar variant with six row columns and no Class_Dominio. Alínea legend entries are
        ''' deduplicated by alínea key rather than by text, and no parameter is skipped for lacking
        ''' a grade.
        ''' </summary>
        Public Function ListarA( _
             ByVal pkTurma As Integer, _
             ByVal pkMatricula As Integer, _
             ByVal idAno As Integer, _
             ByVal periodo As Integer, _
             ByVal usaSumarios As Boolean, _
             ByVal mostraTodasDisciplinas As Boolean _
        ) As DataTable

            Dim ds As New DataTable

            ' Holds the alínea keys already written, so each alínea enters the legend at most
            ' once.
            Dim alineas As New List(Of Integer)
            ' Every entry is added with a leading "; ", which is removed once the loop ends.
            Dim sAlineas As String = ""

            Dim faltasService As New FaltasServiceNovoLayout
            Dim matriculasService As New MatriculasNovoLayoutService
            Dim turmasService As New TurmaServiceNovoLayout
            Dim servicoUtil As New TalroZo.GLOBAL_.UtilService

            ds.Columns.Add("Disciplina", GetType(String))
            ds.Columns.Add("Avaliacao_Qualitativa", GetType(String))
            ds.Columns.Add("Dominio", GetType(String))
            ds.Columns.Add("Parametro", GetType(String))
            ds.Columns.Add("Classificacao", GetType(String))
            ds.Columns.Add("SinteseDescritiva", GetType(String))
            ds.AcceptChanges()

            Dim listaDisciplinas = turmasService.DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, True)

            ' Uses the Intercalar services, which take the class as well as the enrolment. The
            ' parameter query also takes idAno.
            Dim listaNotasSintese As List(Of DTONotaAlineaSinteseAlunoDisciplina) = _
                matriculasService.DaNotasAlineasSinteseDoAlunoEDisciplinasIntercalar(pkTurma, pkMatricula, listaDisciplinas _
                                                                                    .Select(Function(x) Tuple.Create(x.Pk_Disciplina, x.Fk_GrupoOpcaoDisciplinar)), periodo, True)
            Dim listaParametros As List(Of DTOParametroCurriculoDisciplinaAvaliacao) = _
                matriculasService.DaListaParametrosIntercalaresParaRelatorios( _
                    idAno, (listaNotasSintese _
                    .Select(Function(x) x.PK_LinhaMatriculaNota)).ToList, periodo)

            For Each disciplina As DTODisciplinaAluno In listaDisciplinas
                Dim codDisciplina As Integer = disciplina.Pk_Disciplina
                Dim codGrupoDisciplinar As Integer = disciplina.Fk_GrupoOpcaoDisciplinar

                Dim notasSintese As DTONotaAlineaSinteseAlunoDisciplina = listaNotasSintese _
                    .Find(Function(x) (x.PK_Disciplina = codDisciplina AndAlso x.PK_GrupoOpcaoDisciplinar = codGrupoDisciplinar))

                ' Descricao wins over Valor when it is not empty. Unlike Listar, a non-grade value
                ' keeps this choice.
                Dim avQualitativa As String = If(notasSintese.Descricao = "", notasSintese.Valor, notasSintese.Descricao)
                Dim di = False

                ' Only non-grade values with a non-zero alínea key reach the legend, and a key
                ' seen earlier is ignored even if its text differs.
                If Not notasSintese.IsNota AndAlso notasSintese.FK_Alinea <> 0 AndAlso Not alineas.Contains(notasSintese.FK_Alinea) Then
                    alineas.Add(notasSintese.FK_Alinea)
                    sAlineas = sAlineas & "; " & notasSintese.Valor & " » " & notasSintese.Descricao
                End If

                ' No empty-grade check here, so parameters without a grade still produce rows with
                ' a blank Classificacao.
                For Each parametro In listaParametros.FindAll(Function(x) x.PK_LinhaMatriculaNota = notasSintese.PK_LinhaMatriculaNota)
                    'SUBSTITUICAO DE AREA SEM DOMINIO POR VAZIA
                    If Not String.IsNullOrWhiteSpace(parametro.Area) AndAlso String.Equals(parametro.Area, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then
                        parametro.Area = ""
                    End If

                    ' Six values, matching the six columns added above.
                    ds.Rows.Add(disciplina.NomeExtenso, avQualitativa.FillEmpty("--"), parametro.Area, parametro.Parametro, parametro.Nota, notasSintese.Sintese)
                    di = True
                Next

                ' Fallback row for a subject that has no parameters at all.
                If Not di Then
                    ds.Rows.Add(disciplina.NomeExtenso, avQualitativa.FillEmpty("--"), "", "", "", notasSintese.Sintese)
                End If
            Next

            ds.AcceptChanges()
            ' An empty result keeps only the six base columns.
            If ds.Rows.Count = 0 Then
                Return ds
            End If

            ds.Columns.Add("Alinea", GetType(String))
            ds.Columns.Add("A_Previstas", GetType(String))
            ds.Columns.Add("A_Dadas", GetType(String))
            ds.Columns.Add("A_Assistidas", GetType(String))
            ds.Columns.Add("F_Justificadas", GetType(String))
            ds.Columns.Add("F_InJustificadas", GetType(String))
            ds.Columns.Add("F_Total", GetType(String))
            ds.AcceptChanges()

            ' Legend and attendance go on the first row only; the other rows keep DBNull in these
            ' columns.
            Dim dr As DataRow = ds.Rows(0)

            dr("Alinea") = ""
            ' Removes the leading "; " of the first entry. For example, "; a » Bom; b » Suf"
            ' becomes "a » Bom; b » Suf". An empty accumulator leaves the legend as "".
            If sAlineas.Length > 2 Then
                dr("Alinea") = Trim(sAlineas.Substring(2))
            End If

            ' Intercalar attendance totals for the enrolment and period, fetched once.
            Dim dto As DTOPDAFaltasAluno = New PDAsService().DaPDAsEFaltasIntercalarAluno( _
                                pkMatricula, 0, periodo, True, 0)


            dr("A_Previstas") = dto.AulasPrevistas
            dr("A_Dadas") = dto.AulasDadas
            dr("A_Assistidas") = dto.AulasAssistidas
            dr("F_Justificadas") = dto.FaltasJustificadas
            dr("F_InJustificadas") = dto.FaltasInjustificadasEDisciplinares
            dr("F_Total") = dto.FaltasTotais

            ds.AcceptChanges()

            Return ds
        End Function

        ''' <summary>
        ''' Kept for older callers. It drops listaDatasPeriodo and forwards the remaining arguments
        ''' to the overload below.
        ''' </summary>
        <Obsolete("Usar ListarC sem listaDatasPeriodo", False)>
        Public Function ListarC( _
             ByVal pkTurma As Integer, _
             ByVal pkMatricula As Integer, _
             ByVal idAno As Integer, _
             ByVal periodo As Integer, _
             ByVal listaDatasPeriodo As List(Of Date), _
             ByVal usaSumarios As Boolean, _
             ByVal todasDisciplinas As Boolean _
        ) As DataTable
            Return ListarC(pkTurma, pkMatricula, idAno, periodo, usaSumarios, todasDisciplinas)
        End Function
        ''' <summary>
        ''' Same as ListarA, except that parameters with neither a parameter grade nor an area grade
        ''' are skipped, as in Listar.
        ''' </summary>
        Public Function ListarC( _
             ByVal pkTurma As Integer, _
             ByVal pkMatricula As Integer, _
             ByVal idAno As Integer, _
             ByVal periodo As Integer, _
             ByVal usaSumarios As Boolean, _
             ByVal todasDisciplinas As Boolean _
        ) As DataTable

            Dim ds As New DataTable

            ' Alínea keys already written to the legend, used to keep each alínea once.
            Dim alineas As New List(Of Integer)
            Dim sAlineas As String = ""

            Dim faltasService As New FaltasServiceNovoLayout
            Dim matriculasService As New MatriculasNovoLayoutService
            Dim turmasService As New TurmaServiceNovoLayout
            Dim servicoUtil As New TalroZo.GLOBAL_.UtilService

            ds.Columns.Add("Disciplina", GetType(String))
            ds.Columns.Add("Avaliacao_Qualitativa", GetType(String))
            ds.Columns.Add("Dominio", GetType(String))
            ds.Columns.Add("Parametro", GetType(String))
            ds.Columns.Add("Classificacao", GetType(String))
            ds.Columns.Add("SinteseDescritiva", GetType(String))
            ds.AcceptChanges()

            Dim listaDisciplinas = turmasService.DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, True)

            ' Same Intercalar sources as ListarA: synthesis grades by class and enrolment, and
            ' parameters by year, grade lines and period.
            Dim listaNotasSintese As List(Of DTONotaAlineaSinteseAlunoDisciplina) = _
                matriculasService.DaNotasAlineasSinteseDoAlunoEDisciplinasIntercalar(pkTurma, pkMatricula, listaDisciplinas _
                                                                                    .Select(Function(x) Tuple.Create(x.Pk_Disciplina, x.Fk_GrupoOpcaoDisciplinar)), periodo, True)
            Dim listaParametros As List(Of DTOParametroCurriculoDisciplinaAvaliacao) = _
                matriculasService.DaListaParametrosIntercalaresParaRelatorios( _
                    idAno, (listaNotasSintese _
                    .Select(Function(x) x.PK_LinhaMatriculaNota)).ToList, periodo)


            For Each disciplina As DTODisciplinaAluno In listaDisciplinas
                Dim codDisciplina As Integer = disciplina.Pk_Disciplina
                Dim codGrupoDisciplinar As Integer = disciplina.Fk_GrupoOpcaoDisciplinar

                Dim notasSintese As DTONotaAlineaSinteseAlunoDisciplina = listaNotasSintese _
                    .Find(Function(x) (x.PK_Disciplina = codDisciplina AndAlso x.PK_GrupoOpcaoDisciplinar = codGrupoDisciplinar))

                ' Descricao is preferred over Valor when it is not empty, and a non-grade value
                ' does not override it.
                Dim avQualitativa As String = If(notasSintese.Descricao = "", notasSintese.Valor, notasSintese.Descricao)
                Dim di = False

                ' The non-short-circuit And evaluates every operand. The outcome is the same as in
                ' ListarA: a non-grade value with a new, non-zero alínea key enters the legend.
                If Not notasSintese.IsNota And notasSintese.FK_Alinea <> 0 And Not alineas.Contains(notasSintese.FK_Alinea) Then
                    alineas.Add(notasSintese.FK_Alinea)
                    sAlineas = sAlineas & "; " & notasSintese.Valor & " » " & notasSintese.Descricao
                End If

                For Each parametro In listaParametros.FindAll(Function(x) x.PK_LinhaMatriculaNota = notasSintese.PK_LinhaMatriculaNota)
                    ' SE A NOTA QUE NAO VEM, passa p proximo parametro deste item
                    If parametro.Nota = "" AndAlso parametro.NotaArea = "" Then
                        Continue For
                    End If

                    'SUBSTITUICAO DE AREA SEM DOMINIO POR VAZIA
                    If Not String.IsNullOrWhiteSpace(parametro.Area) AndAlso String.Equals(parametro.Area, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then
                        parametro.Area = ""
                    End If

                    ds.Rows.Add(disciplina.NomeExtenso, avQualitativa.FillEmpty("--"), parametro.Area, parametro.Parametro, parametro.Nota, notasSintese.Sintese)
                    di = True
                Next

                ' Ensures every subject appears at least once, with blank parameter fields.
                If Not di Then
                    ds.Rows.Add(disciplina.NomeExtenso, avQualitativa.FillEmpty("--"), "", "", "", notasSintese.Sintese)
                End If
            Next

            ds.AcceptChanges()
            ' No rows means the legend and attendance columns are never added.
            If ds.Rows.Count = 0 Then
                Return ds
            End If

            ds.Columns.Add("Alinea", GetType(String))
            ds.Columns.Add("A_Previstas", GetType(String))
            ds.Columns.Add("A_Dadas", GetType(String))
            ds.Columns.Add("A_Assistidas", GetType(String))
            ds.Columns.Add("F_Justificadas", GetType(String))
            ds.Columns.Add("F_InJustificadas", GetType(String))
            ds.Columns.Add("F_Total", GetType(String))
            ds.AcceptChanges()

            Dim dr As DataRow = ds.Rows(0)

            ' The legend defaults to empty and is replaced only when at least one entry was
            ' gathered.
            dr("Alinea") = ""
            If sAlineas.Length > 2 Then
                dr("Alinea") = Trim(sAlineas.Substring(2))
            End If

            ' One attendance lookup fills the first row's totals for the whole report.
            Dim dto As DTOPDAFaltasAluno = New PDAsService().DaPDAsEFaltasIntercalarAluno( _
                 pkMatricula, 0, periodo, True, 0)

            dr("A_Previstas") = dto.AulasPrevistas
            dr("A_Dadas") = dto.AulasDadas
            dr("A_Assistidas") = dto.AulasAssistidas
            dr("F_Justificadas") = dto.FaltasJustificadas
            dr("F_InJustificadas") = dto.FaltasInjustificadasEDisciplinares
            dr("F_Total") = dto.FaltasTotais

            ds.AcceptChanges()

            Return ds
        End Function

    End Class

End Namespace
