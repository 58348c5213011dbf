' Builds the data for a student's evaluation report for one period. It loads the enrolment, photo,
' pedagogical team summaries and the student's subjects, then the grades and alíneas for those
' subjects, using the interim or the regular sources according to the intercalar flag. A DataTable
' with one row per subject pairs each grade with lesson and absence counts, and an optional list
' of domain and parameter profile entries is built from the same grades. Both feed a
' Relatorios.Alunos.EB234 object whose legend joins a fixed header with HTML-encoded legends for
' descriptive grades and alíneas. CarregaAlineas must run before Listar and DaLegendaAlineas,
' because both index its dictionary by every nonzero FK_Alinea.
Imports System.Drawing
Imports System.IO
Imports System.Net
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIMAGENS
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs

Namespace EnsinoBasico.Impressao
    Public Class EB234

        ''' <summary>
        ''' Writes one row per entry of lDisciplinasAluno, in that order. Each subject is matched to
        ''' its grade by the pair of subject key and option group, and the PDA service is called
        ''' once per subject for the lesson and absence columns.
        ''' </summary>
        Private Function Listar(pkMatricula As Integer, periodo As Integer, pkTurma As Integer,
                                anoLetivo As Integer, lDisciplinasAluno As List(Of DTODisciplinaAluno), lNotasAlineas As List(Of DTONotaAlineaSinteseAlunoDisciplina), alineas As Dictionary(Of Integer, TabelaAvaliacaoAlinea)) As DataTable

            Dim result As DataTable = New DataTable()
            result.Columns.Add("Disc1", GetType(String))
            result.Columns.Add("Classif_Disc", GetType(String))
            result.Columns.Add("Alinea", GetType(String))
            result.Columns.Add("APrevistas", GetType(Integer))
            result.Columns.Add("ADadas", GetType(Integer))
            result.Columns.Add("AAssistidas", GetType(Integer))
            result.Columns.Add("FInjustificadas", GetType(Integer))
            result.Columns.Add("FJustificadas", GetType(Integer))
            result.Columns.Add("FMaterial", GetType(Integer))
            result.AcceptChanges()

            Dim pdaService As PDAsService = New PDAsService()
            For Each disciplinaAluno As DTODisciplinaAluno In lDisciplinasAluno
                ' Find returns the first match, and both keys must agree, so a grade for the same
                ' subject under a different option group is not used.
                Dim nota = lNotasAlineas.Find(Function(x) x.PK_Disciplina = disciplinaAluno.Pk_Disciplina AndAlso x.PK_GrupoOpcaoDisciplinar = disciplinaAluno.Fk_GrupoOpcaoDisciplinar)
                ' A subject with no grade still gets a row, through a placeholder built from
                ' zeros, empty strings and False flags and keyed to the subject and option group.
                If nota Is Nothing Then nota = New DTONotaAlineaSinteseAlunoDisciplina(disciplinaAluno.Pk_Disciplina, 0, "", "", False, "", 0, False, disciplinaAluno.Fk_GrupoOpcaoDisciplinar, False)
                ' The description wins only for a grade flagged IsNota whose Descricao is not
                ' empty. For example, IsNota True, Valor "5" and Descricao "Bom" shows "Bom",
                ' while IsNota False shows Valor.
                Dim notaValor As String = If(nota.IsNota AndAlso Not nota.Descricao = "", nota.Descricao, nota.Valor)
                ' A nonzero FK_Alinea missing from the dictionary would throw
                ' KeyNotFoundException. The dictionary is built by CarregaAlineas from this same
                ' list, so it holds every such key.
                Dim alineaValor As String = If(nota.FK_Alinea <> 0, alineas(nota.FK_Alinea).Valor, "") 'já deverá vir hash

                Dim pdasAluno As DTOPDAFaltasAluno = pdaService.DaPDAsEFaltasAluno(anoLetivo, pkMatricula, disciplinaAluno.Pk_Disciplina,
                                                                                   periodo, True, False, disciplinaAluno.Fk_GrupoOpcaoDisciplinar,
                                                                                   pkTurma, False)

                result.Rows.Add(disciplinaAluno.NomeExtenso, notaValor, alineaValor,
                                pdasAluno.AulasPrevistas, pdasAluno.AulasDadas, pdasAluno.AulasAssistidas,
                                pdasAluno.FaltasInjustificadas, pdasAluno.FaltasJustificadas, pdasAluno.FaltasMaterial)
            Next

            ' Marks every added row as Unchanged, so the table leaves here with no pending row
            ' state.
            result.AcceptChanges()
            Return result
        End Function

        ''' <summary>
        ''' One flat entry per parameter grade in the profile section: subject name, domain and
        ''' parameter with their sort orders, the grade code, its description and the synthesis
        ''' text. NotaDescricao feeds only the legend and is not copied into PerfilDominioRaw.
        ''' </summary>
        Public Class PerfilDominioParametro
            Public Property Disc1 As String
            Public Property Dominio As String
            Public Property OrdemDominio As Integer
            Public Property Parametro As String
            Public Property OrdemParametro As Integer
            Public Property Nota As String
            Public Property NotaDescricao As String
            Public Property SinteseParametro As String
        End Class

        ''' <summary>
        ''' Entries are skipped when the code or description is blank, or when the description
        ''' equals the code apart from case and outer spaces. Entries are then grouped by trimmed
        ''' code and each group takes its first description, in order of first appearance. For
        ''' example, ("5","Bons resultados"), ("5","Outro"), ("3","3") gives "5 - Bons resultados".
        ''' </summary>
        Public Shared Function DaLegendaNotasPerfil(lPerfil As List(Of PerfilDominioParametro)) As String

            'Adicionar notas descritas na legenda de acordo com as notas escolhidas no Perfil, por disciplina.

            'exemplo: "5 - Acima das expectativas"
            'Disciplina 1: 5 - Bons resultados
            'Disciplina 2: 5 - Bons resultados, 3 - Espectável
            'Disciplina 3: 5 - Bons resultados, 4 - Dentro do espectável

            'legenda: 
            '- Notas diferentes que coincidem em código-nota células Disc 1 a X
            '- Uma entrada por código-nota, i.e. não deve repetir legenda se Disc 1, 2 e 3 tiverem mesmo código-nota
            '- Exemplo: "5 - Bons resultados, 3 - Espectável, 4 - Dentro do espectável"

            Dim lNotasUnicas As List(Of String) =
                (From p In lPerfil
                 Where Not String.IsNullOrWhiteSpace(p.Nota) AndAlso Not String.IsNullOrWhiteSpace(p.NotaDescricao) AndAlso Not String.Equals(p.Nota.Trim(), p.NotaDescricao.Trim(), StringComparison.OrdinalIgnoreCase)
                 Group By Nota = p.Nota.Trim()
                Into Group
                Select Nota & " - " & Group.First().NotaDescricao.Trim()).ToList()

            ' An empty string when no entry qualifies; CriaRelatorio then adds no legend line for
            ' it.
            Return String.Join(", ", lNotasUnicas)
        End Function

        ''' <summary>
        ''' Steps depend on each other in order: the subjects give the keys, the keys give the
        ''' grades, and the grades give the alíneas, the table and the profile. With incluirSinteses
        ''' False, the profile is skipped and the global observations and support measures are
        ''' blanked, although the summaries are still loaded.
        ''' </summary>
        Public Function CriaRelatorio(pkMatricula As Integer, pkTurma As Integer, periodo As Integer, intercalar As Boolean, idRelatorio As String, anoLetivo As Integer, anoLetivoTexto As String, nomePeriodo As String, impressaoContinua As Boolean, Optional incluirSinteses As Boolean = True) As Relatorios.Alunos.EB234

            Dim turmaService As TurmaServiceNovoLayout = New TurmaServiceNovoLayout()

            Dim matricula As Matricula = New Matricula(pkMatricula)
            Dim linhaMatricula As LinhaMatricula = New LinhaMatricula(LinhaMatricula.Columns.Fk_Matricula, pkMatricula)

            Dim fotoAluno As Image = DaFotoAluno(matricula.Fk_Aluno)

            Dim obsGlobal As String
            Dim medidasApoio As String
            ' Interim and regular summaries come from different service calls, but both supply the
            ' same two texts.
            If intercalar Then
                Dim sintese As EquipaPedagogicaSintesesIntercalare = New ProfessorService().DaEquipaPedagogicaSintesesIntercalar(matricula.Pk_Matricula, periodo)
                obsGlobal = sintese.ApreciacaoGlobal
                medidasApoio = sintese.MedidasApoio
            Else
                Dim sintese As EquipaPedagogicaSintese = New ProfessorService().DaEquipaPedagogicaSinteses(matricula.Pk_Matricula, periodo)
                obsGlobal = sintese.ApreciacaoGlobal
                medidasApoio = sintese.MedidasApoio
            End If

            ' The pass or fail text is always computed, but it is shown only in the regular report
            ' of period 3.
            Dim mostraTransita = Not intercalar AndAlso periodo = 3
            Dim transita = If(linhaMatricula.TransitaAno, "Aprovado", "Não Aprovado")

            Dim lDisciplinasAluno As List(Of DTODisciplinaAluno) = turmaService.DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, True)

            ' A deferred LINQ query of subject and option group pairs. It is enumerated by
            ' whichever service call below consumes it.
            Dim lKeysDisciplinas = From x In lDisciplinasAluno Select Tuple.Create(x.Pk_Disciplina, x.Fk_GrupoOpcaoDisciplinar)

            Dim matriculasNovoLayoutService As MatriculasNovoLayoutService = New MatriculasNovoLayoutService()
            ' Only the interim source also needs the class key.
            Dim lNotasAlineas As List(Of DTONotaAlineaSinteseAlunoDisciplina) = If(intercalar,
                matriculasNovoLayoutService.DaNotasAlineasSinteseDoAlunoEDisciplinasIntercalar(pkTurma, pkMatricula, lKeysDisciplinas, periodo, True),
                matriculasNovoLayoutService.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkMatricula, lKeysDisciplinas, periodo, True)
                )

            Dim alineas As Dictionary(Of Integer, TabelaAvaliacaoAlinea) = CarregaAlineas(lNotasAlineas)

            Dim dt As DataTable = Listar(pkMatricula, periodo, pkTurma, anoLetivo, lDisciplinasAluno, lNotasAlineas, alineas)

            ' With syntheses excluded, an empty list is passed on, so the notes legend below ends
            ' up empty and no profile source is added.
            Dim perfilDominios As List(Of PerfilDominioParametro) = If(incluirSinteses, ListarPerfilDominios(pkMatricula, periodo, intercalar, lDisciplinasAluno, lNotasAlineas), New List(Of PerfilDominioParametro))

            ' Legend parts are joined with "<br/>". Only the appended descriptions are
            ' HTML-encoded, so characters such as & or < in them cannot break the markup.
            Dim legenda As String = "Informação ; Aulas e Faltas até ao fim do " + nomePeriodo

            Dim legendaNotas = DaLegendaNotasPerfil(perfilDominios)
            If Not String.IsNullOrWhiteSpace(legendaNotas) Then
                legenda += "<br/>" & WebUtility.HtmlEncode(legendaNotas)
            End If

            Dim legendaAlineas As String = DaLegendaAlineas(lNotasAlineas, alineas)
            If Not String.IsNullOrWhiteSpace(legendaAlineas) Then
                legenda += "<br/>" & WebUtility.HtmlEncode(legendaAlineas)
            End If

            ' DisciplinaNaMesmaPagina is the inverse of impressaoContinua, and
            ' MostraAvaliacaoGlobal is always False here.
            Dim dataSource As Relatorios.Alunos.EB234 = New Relatorios.Alunos.EB234(
                New Relatorios.Alunos.EB234.Construtor() With {
                    .IDRelatorio = idRelatorio,
                    .CicloEnsino = turmaService.DaNivelEnsinoTurma(pkTurma),
                    .Ano = EB061.DaAnoAluno(matricula),
                    .Turma = New TurmaService().DaDesignacaoTurma(pkTurma),
                    .AnoLetivo = anoLetivoTexto,
                    .Periodo = nomePeriodo,
                    .NomeAluno = AlunoService.GetNomeAluno(matricula.Fk_Aluno),
                    .NumeroAluno = CStr(matricula.NumeroOrdemTurma),
                    .FotoAluno = fotoAluno,
                    .ObservacoesGlobais = If(incluirSinteses, obsGlobal, ""),
                    .MedidasApoio = If(incluirSinteses, medidasApoio, ""),
                    .Transita = transita,
                    .Alineas = legenda,
                    .TituloDocente = UtilService.GetDirectorDesignation(matricula.Fk_Nivel),
                    .NomeDocente = (turmaService.DaDirectorTurma(pkTurma))
                    },
                New Relatorios.Alunos.EB234.Configuracao() With {
                    .Intercalar = intercalar,
                    .MostraTransita = mostraTransita,
                    .MostraAvaliacaoGlobal = False,
                    .DisciplinaNaMesmaPagina = Not impressaoContinua
                    })

            dataSource.AddSource(dt)
            dt.Dispose()

            ' The profile source is attached only when at least one profile entry was built.
            If perfilDominios.Any() Then
                dataSource.AddSourceToPerfilDominios(
                perfilDominios.Select(Function(p) New Relatorios.Alunos.EB234.PerfilDominioRaw() With {
                    .Disc1 = p.Disc1,
                    .Dominio = p.Dominio,
                    .OrdemDominio = p.OrdemDominio,
                    .Parametro = p.Parametro,
                    .OrdemParametro = p.OrdemParametro,
                    .Nota = p.Nota,
                    .SinteseParametro = p.SinteseParametro
                    }))
            End If

            Return dataSource
        End Function

        ''' <summary>
        ''' Looks up the image row by student key and resizes it with 200 as the size argument. An
        ''' empty or missing result returns Nothing, so the report has no photo instead of failing.
        ''' </summary>
        Public Shared Function DaFotoAluno(ByVal fkAluno As Integer) As Image
            'Request 81293 Mudança para obter fotografias diretamente da BD
            Dim img As Imagem = New Imagem(Imagem.Columns.Fk_Aluno, fkAluno)

            Dim imagemRedimensionada As Byte() = TalroZoExtensions.TryResizeImage(img.ImagemX, 200)

            If imagemRedimensionada Is Nothing OrElse imagemRedimensionada.Length = 0 Then
                Return Nothing
            End If

            ' The MemoryStream is left open on purpose, because an Image created with
            ' Image.FromStream needs its stream for as long as the image is used.
            Return Image.FromStream(New MemoryStream(imagemRedimensionada))
        End Function

        ''' <summary>
        ''' Collects the distinct nonzero alínea keys. With none, an empty dictionary is returned
        ''' without calling UtilService.
        ''' </summary>
        Private Shared Function CarregaAlineas(lNotasAlineas As List(Of DTONotaAlineaSinteseAlunoDisciplina)) As Dictionary(Of Integer, TabelaAvaliacaoAlinea)
            Dim lAlineasId As List(Of Integer) = (
                From n In lNotasAlineas
                Where n.FK_Alinea <> 0
                Select n.FK_Alinea).Distinct().ToList()

            If Not lAlineasId.Any() Then Return New Dictionary(Of Integer, TabelaAvaliacaoAlinea)()

            Return UtilService.HashAvaliacaoAlineas(lAlineasId)
        End Function

        ''' <summary>
        ''' Overload for callers that hold only the grade list; it loads the alínea dictionary
        ''' itself.
        ''' </summary>
        Public Shared Function DaLegendaAlineas(lNotasAlineas As List(Of DTONotaAlineaSinteseAlunoDisciplina)) As String
            Return DaLegendaAlineas(lNotasAlineas, CarregaAlineas(lNotasAlineas))
        End Function

        ''' <summary>
        ''' Gathers two kinds of entries: non-grade descriptive values with both a value and a
        ''' description, and the alínea of each grade that has one. Distinct drops exact repeats and
        ''' keeps first-seen order, so an alínea "a - X" used by three subjects appears once.
        ''' </summary>
        Private Shared Function DaLegendaAlineas(lNotasAlineas As List(Of DTONotaAlineaSinteseAlunoDisciplina), alineas As Dictionary(Of Integer, TabelaAvaliacaoAlinea)) As String
            Dim legenda As List(Of String) = New List(Of String)

            For Each nota As DTONotaAlineaSinteseAlunoDisciplina In lNotasAlineas
                If Not nota.IsNota AndAlso Not String.IsNullOrWhiteSpace(nota.Valor) AndAlso Not String.IsNullOrWhiteSpace(nota.Descricao) Then
                    legenda.Add(nota.Valor.Trim() & " - " & nota.Descricao.Trim())
                End If
                If nota.FK_Alinea <> 0 Then
                    ' Unlike the descriptive entries, these texts are not trimmed before being
                    ' compared for duplicates.
                    legenda.Add(alineas(nota.FK_Alinea).Valor & " - " & alineas(nota.FK_Alinea).Descricao)
                End If
            Next

            Return String.Join(", ", legenda.Distinct())
        End Function

        ''' <summary>
        ''' Joins the synthesis rows of the student's grade lines with their curriculum parameters,
        ''' the parameter areas (the domains) and the subject names. Rows that cannot be resolved
        ''' are dropped silently, so the result may be shorter than the synthesis list.
        ''' </summary>
        Public Function ListarPerfilDominios(pkMatricula As Integer, periodo As Integer, intercalar As Boolean, lDisciplinasAluno As List(Of DTODisciplinaAluno), lNotasAlineas As List(Of DTONotaAlineaSinteseAlunoDisciplina)) As List(Of PerfilDominioParametro)
            'Alterar relatório para suportar impressão de Perfil de Avaliação mesmo antes das Sínteses estarem finalizadas.
            Dim result As List(Of PerfilDominioParametro) = New List(Of PerfilDominioParametro)()

            ' Only grade lines with a positive key are queried. Placeholder grades with no line
            ' are therefore left out, and with none left an empty list is returned.
            Dim lIdLinhasMatricula As List(Of Integer) = (From n In lNotasAlineas Select n.PK_LinhaMatriculaNota).Where(Function(id) id > 0).Distinct().ToList()
            If Not lIdLinhasMatricula.Any() Then Return result

            ' The interim and regular sources use different line key columns but are projected
            ' into the same tuple shape, so the loop below serves both.
            Dim lSinteses As List(Of Tuple(Of Integer, Integer, String, String, String)) 'fk_linha notas trimestrais|fk_parametro|nota|sintese|nota descricao
            If intercalar Then
                lSinteses = (From n In DominiosEParametros.GetParametrosMatriculaIntercalar(lIdLinhasMatricula, periodo, MilaLia.Core.Shared.AppItem.EnsinoBasico)
                             Select Tuple.Create(n.Fk_LinhaMatriculaNotasIntercalares, n.Fk_ParametroCurriculoDisciplina, n.Nota, n.Sintese, n.NotaDescricao)).ToList()
            Else
                lSinteses = (From n In DominiosEParametros.GetParametrosMatricula(lIdLinhasMatricula, periodo, MilaLia.Core.Shared.AppItem.EnsinoBasico)
                             Select Tuple.Create(n.Fk_LinhaMatriculaNota, n.Fk_ParametroCurriculoDisciplina, n.Nota, n.Sintese, n.NotaDescricao)).ToList()
            End If

            If Not lSinteses.Any() Then Return result

            Dim lIdParam As List(Of Integer) = (From n In lSinteses Select n.Item2).Distinct().ToList()

            ' All needed parameters are fetched in one IN query instead of one query per
            ' synthesis.
            Dim lParams = DB.Select().From(ParametroCurriculoDisciplina.Schema).Where(
                              ParametroCurriculoDisciplina.Columns.Pk_ParametroCurriculoDisciplina).In(lIdParam).ExecuteAsCollection(Of ParametroCurriculoDisciplinaCollection)().GetList()

            Dim lIdAreas As List(Of Integer) = (
                From p In lParams
                Select p.Fk_AreaParametroCurriculoDisciplina).Distinct().ToList()

            ' All needed areas are fetched in one IN query.
            Dim lAreas As List(Of AreaParametroCurriculoDisciplina) = DB.Select().From(AreaParametroCurriculoDisciplina.Schema).Where(
                              AreaParametroCurriculoDisciplina.Columns.Pk_AreaParametroCurriculoDisciplina).In(lIdAreas).ExecuteAsCollection(Of AreaParametroCurriculoDisciplinaCollection)().GetList()

            Dim dicionarioAreas As Dictionary(Of Integer, AreaParametroCurriculoDisciplina) = (
                From d In lAreas
                Select d).ToDictionary(Function(d) d.Pk_AreaParametroCurriculoDisciplina)

            Dim dicionarioParams As Dictionary(Of Integer, ParametroCurriculoDisciplina) = (
                From p In lParams
                Select p).ToDictionary(Function(p) p.Pk_ParametroCurriculoDisciplina)

            ' Maps each grade line to its subject, taking the first subject when a line appears
            ' more than once.
            Dim dicionarioNAlinea As Dictionary(Of Integer, Integer) = (
                From n In lNotasAlineas
                Where n.PK_LinhaMatriculaNota > 0
                Group By n.PK_LinhaMatriculaNota
                Into Group
                Select PK_LinhaMatriculaNota, PK_Disciplina = Group.First().PK_Disciplina
                ).ToDictionary(Function(g) g.PK_LinhaMatriculaNota, Function(g) g.PK_Disciplina)

            ' Maps each subject to its name, taking the first name when a subject appears under
            ' several option groups.
            Dim dicionarioDisciplina As Dictionary(Of Integer, String) = (
                From d In lDisciplinasAluno
                Group By d.Pk_Disciplina
                Into Group
                Select Pk_Disciplina, Disciplina = Group.First().NomeExtenso
                ).ToDictionary(Function(g) g.Pk_Disciplina, Function(g) g.Disciplina)


            For Each sintese In lSinteses
                Dim fk_linha = sintese.Item1
                Dim fk_parametro = sintese.Item2
                Dim nota = sintese.Item3
                Dim sintese_nota = sintese.Item4

                ' A synthesis is skipped when its grade line is not among this student's grades or
                ' its parameter was not found.
                If Not dicionarioNAlinea.ContainsKey(fk_linha) Then Continue For
                If Not dicionarioParams.ContainsKey(fk_parametro) Then Continue For

                Dim parametro As ParametroCurriculoDisciplina = dicionarioParams(fk_parametro)

                Dim dominio As String = ""
                ' A parameter without a known area keeps an empty domain and Integer.MaxValue as
                ' its order, so it sorts after every real domain.
                Dim ordemDominio As Integer = Integer.MaxValue
                If dicionarioAreas.ContainsKey(parametro.Fk_AreaParametroCurriculoDisciplina) Then
                    Dim area = dicionarioAreas(parametro.Fk_AreaParametroCurriculoDisciplina)
                    dominio = area.DescricaoArea
                    ordemDominio = area.OrdemArea
                End If

                Dim idDisciplina As Integer = dicionarioNAlinea(fk_linha)
                ' A subject absent from lDisciplinasAluno produces no entry, even when its grade
                ' line exists.
                If Not dicionarioDisciplina.ContainsKey(idDisciplina) Then Continue For

                result.Add(New PerfilDominioParametro() With {
                    .Disc1 = dicionarioDisciplina(idDisciplina),
                    .Dominio = dominio,
                    .OrdemDominio = ordemDominio,
                    .Parametro = parametro.Parametro,
                    .OrdemParametro = parametro.OrdemParametro,
                    .Nota = nota,
                    .NotaDescricao = sintese.Item5,
                    .SinteseParametro = sintese_nota
                    })
            Next

            Return result
        End Function

    End Class
End Namespace
