' Maintains a course's curricular matrix. Each MatrizCurricular row links the course to a
' discipline and option group, and each has DistribuicaoCurricular rows per school year that hold
' workload and assessment type. The service updates existing rows from edited DTOs, creates matrix
' rows for disciplines not yet in the course with one distribution per year of the course's level,
' and lists the disciplines that can still be added. The user string built by the constructors is
' passed to every Save and to LogService. Adding disciplines reads the current matrix pairs and
' the highest Ordem first, so new rows continue the existing order.
Imports TalroZo.EnsinoBasico.MatrizCurricularCurso.DTO
Imports TalroZo.GLOBAL_.MISI
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports InovarDal
Imports InovarDal.DALMISI
Imports TalroZo.EnsinoBasico.Vocacional
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.GLOBAL_

Namespace EnsinoBasico.MatrizCurricularCurso
    Public Class Service


        ''' <summary>
        ''' Set once by either constructor and passed to every Save and to LogService, so saved rows
        ''' and log entries carry the same user string.
        ''' </summary>
        Private _USER As String

        ''' <summary>
        ''' Minimal input for GravarDistribuicoesCurriculares: the primary key of an existing
        ''' distribution row and the assessment type id to write into it.
        ''' </summary>
        Public Class DistribuicaoCurricular
            Public Property Id() As Integer
            Public Property TipoAvaliacaoId() As Integer
        End Class

        ''' <summary>
        ''' Without an IP, an empty string is passed in its place when the user string is built.
        ''' </summary>
        Sub New(user As String)
            _USER = UtilService.BuildBySubSonic(user, "", 50)
        End Sub

        Sub New(user As String, ip As String)
            _USER = UtilService.BuildBySubSonic(user, ip, 50)
        End Sub

        ''' <summary>
        ''' For each DTO, loads its matrix row by primary key and skips keys with no existing row.
        ''' It logs the row, writes the display flags, order and option group, and saves. Then it
        ''' updates that row's year distributions from DistribuicaoDisciplinar, whose tuples carry
        ''' the distribution primary key in Item1 and the workload in Item2.
        ''' </summary>
        Public Sub GravarDetalhesDaMatrizDoCurso(disciplinas As IEnumerable(Of MatrizDetalhadaCurso), pkCurso As Integer, anoLectivo As Integer)
            Dim legislacao As New Laws
            Dim log As New LogService(_USER, "")
            Dim curso As New DALENSINOBASICO.Curso(pkCurso)
            For Each disciplina In disciplinas
                Dim matriz = New DALENSINOBASICO.MatrizCurricular(disciplina.PK_MatrizCurricular)
                If (matriz.IsNew) Then
                    Continue For
                End If
                log.SetLog("DF53D6D4-AB37-443D-922E-1FFE50640737", matriz)

                matriz.Fk_GrupoOpcaoDisciplinar = disciplina.PK_GrupoOpcaoDisciplinar
                matriz.MostraDisciplinaNaPauta = disciplina.MostraDisciplinaNaPauta
                matriz.MostraEmRegistosAvaliacao = disciplina.MostraEmRegistosAvaliacao
                matriz.Ordem = disciplina.Ordem
                matriz.Fk_GrupoOpcaoDisciplinar = disciplina.PK_GrupoOpcaoDisciplinar
                matriz.Save(_USER)

                ' Only for first-cycle courses, the distribution of this matrix row whose Fk_Ano
                ' equals 4 takes the DTO's assessment type. Only the first match is changed, and
                ' nothing happens if none exists.
                If curso.Fk_NivelEnsino = NivelEnsino.PriCiclo Then
                    Dim distribuicoes = DALENSINOBASICO.DB.Select() _
                                 .From(DALENSINOBASICO.DistribuicaoCurricular.Schema) _
                                 .Where(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_Ano).IsEqualTo(4) _
                                 .And(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_MatrizCurricular).IsEqualTo(matriz.Pk_MatrizCurricular) _
                                 .ExecuteAsCollection(Of DALENSINOBASICO.DistribuicaoCurricularCollection)()

                    If (distribuicoes.Any) Then
                        Dim distribuicao = distribuicoes.FirstOrDefault
                        distribuicao.Fk_TipoAvaliacao = disciplina.TipoAvaliacao
                        distribuicao.Save(_USER)
                    End If
                End If

                For Each distribuicaoValores In disciplina.DistribuicaoDisciplinar
                    Dim distribuicao As New DALENSINOBASICO.DistribuicaoCurricular(distribuicaoValores.Item1)
                    ' An unknown distribution id is skipped unless the course's internal code
                    ' marks it as a free course. In that case a new distribution is created and
                    ' attached to this matrix row.
                    If (distribuicao.IsNew) Then
                        If (CursoLivreService.IsCursoLivre(curso.Codigo_Interno)) Then
                            distribuicao.Fk_MatrizCurricular = matriz.Pk_MatrizCurricular
                        Else
                            Continue For
                        End If
                    End If
                    log.SetLog("0E24C363-00B1-4298-AF63-48137531720C", distribuicao)
                    distribuicao.Fk_TipoAvaliacao = disciplina.TipoAvaliacao
                    distribuicao.CargaHoraria = distribuicaoValores.Item2

                    ' Qualitative distributions are saved as set. Any other type first passes
                    ' through Laws.AlterarTipoAvaliacaoNaDistribuicao for the given school year,
                    ' before the single Save below.
                    If (disciplina.TipoAvaliacao <> TipoAvaliacao.Qualitativa) Then

                        legislacao.AlterarTipoAvaliacaoNaDistribuicao(distribuicao, anoLectivo)

                    End If
                    distribuicao.Save(_USER)

                Next

            Next
        End Sub

        ''' <summary>
        ''' Picks the assessment type, category and subcategory from the course's education level
        ''' and delegates to the five-argument overload. The branches are tested in order, so the
        ''' first matching level wins, and a course matching none saves nothing. For example, a
        ''' second-cycle course yields Niveis, category "Educação para a Cidadania" and an empty
        ''' subcategory.
        ''' </summary>
        Public Sub GravarNovasDisciplinasNoCurso(disciplinas As IEnumerable(Of MatrizCurso), pkCurso As Integer, anoLectivo As Integer)
            Dim turmaService = New TurmaServiceNovoLayout
            Dim curso As New DALENSINOBASICO.Curso(pkCurso)
            Dim niveis = turmaService.VerificaNivel(curso.Fk_NivelEnsino)
            If (niveis(NivelEnsino.Creche)) Then
                GravarNovasDisciplinasNoCurso(disciplinas, pkCurso, TipoAvaliacao.Qualitativa, "", "")
            ElseIf (niveis(NivelEnsino.Pre)) Then
                GravarNovasDisciplinasNoCurso(disciplinas, pkCurso, TipoAvaliacao.Qualitativa, "Pré-Escolar", "Pré-Escolar")
            ElseIf (niveis(NivelEnsino.PriCiclo)) Then
                GravarNovasDisciplinasNoCurso(disciplinas, pkCurso, TipoAvaliacao.Qualitativa, "Educação para a Cidadania", "")
            ElseIf (niveis(NivelEnsino.SegCiclo)) Then
                GravarNovasDisciplinasNoCurso(disciplinas, pkCurso, TipoAvaliacao.Niveis, "Educação para a Cidadania", "")
            ElseIf (niveis(NivelEnsino.TerCiclo)) Then
                GravarNovasDisciplinasNoCurso(disciplinas, pkCurso, TipoAvaliacao.Niveis, "", "")
            ElseIf (niveis(NivelEnsino.Oportunidade) OrElse niveis(NivelEnsino.Cidadania)) Then
                GravarNovasDisciplinasNoCurso(disciplinas, pkCurso, TipoAvaliacao.Qualitativa, "", "")
            ElseIf niveis(NivelEnsino.CEF) Then
                Dim avaliacao As TipoAvaliacao = TipoAvaliacao.Niveis
                ' CEF courses default to Niveis but switch to Valores when the level id falls in
                ' the Between(23, 25) range.
                If (curso.Fk_NivelEnsino.Between(23, 25)) Then
                    avaliacao = TipoAvaliacao.Valores
                End If

                GravarNovasDisciplinasNoCurso(disciplinas, pkCurso, avaliacao, "", "")
            ElseIf (niveis(NivelEnsino.Voc_Basico)) Then
                ' Category comes from the vocational component's description. The subcategory
                ' comes from its first sub-component, or stays empty if there is none.
                Dim componente = Vocacional.Enums.GetComponenteVocacional(curso.CurriculoAcores, anoLectivo, curso.Fk_NivelEnsino)
                Dim primeiroSubComponente = componente.Subs.FirstOrDefault
                Dim desc As String = ""
                If (primeiroSubComponente IsNot Nothing) Then
                    desc = primeiroSubComponente.Description
                End If
                GravarNovasDisciplinasNoCurso(disciplinas, pkCurso, TipoAvaliacao.Valores, componente.Description, desc)
            ElseIf (niveis(NivelEnsino.Voc_Sec)) Then
                Dim componente = Vocacional.Enums.GetComponenteVocacional(curso.CurriculoAcores, anoLectivo, curso.Fk_NivelEnsino)
                GravarNovasDisciplinasNoCurso(disciplinas, pkCurso, TipoAvaliacao.Valores, componente.Description, "")
            ElseIf (niveis(NivelEnsino.Profij)) Then
                GravarNovasDisciplinasNoCurso(disciplinas, pkCurso, TipoAvaliacao.Valores, "", "")
            ElseIf (niveis(NivelEnsino.CursoLivre)) Then
                GravarNovasDisciplinasNoCurso(disciplinas, pkCurso, TipoAvaliacao.Niveis, "", "")
            End If
        End Sub

        ''' <summary>
        ''' Creates matrix rows only for (discipline, option group) pairs the course lacks. Each new
        ''' row gets zero workload, the next free Ordem, and true active and visibility flags. Each
        ''' then gets one distribution per year of the course's level. Second- and third-cycle
        ''' courses also record an ENEB code when the code table has one for the pair.
        ''' </summary>
        Public Sub GravarNovasDisciplinasNoCurso(disciplinas As IEnumerable(Of MatrizCurso), pkCurso As Integer, tipoAvaliacao As TipoAvaliacao, categoria As String, subcatoria As String)
            Dim serviceCurriculoNovoLayout = New CurriculosServiceNovoLayout
            Dim curso = New DALENSINOBASICO.Curso(pkCurso)
            Dim disciplinasJaAdicionadas = ListarMatrizCurso(pkCurso)
            ' Next free order value: if the course's highest Ordem is 7, the first new row gets 8
            ' and the next 9.
            Dim maxOrdem = ListarNumeroOrdemDisponivel(pkCurso)
            Dim anos = serviceCurriculoNovoLayout.DaListaAnosNivelEnsino(curso.Fk_NivelEnsino, 0)
            Dim codigosENEB As DataTable = Nothing
            Dim escolaService As New EscolaService()
            ' The region flag, with the course's starting school year, selects the ENEB code
            ' table. Only second and third cycles load one; other levels leave codigosENEB as
            ' Nothing and skip the ENEB step.
            Dim isAcores As Boolean = escolaService.VerificaEscolaAcores(1)
            Select Case curso.Fk_NivelEnsino
                Case NivelEnsino.SegCiclo
                    codigosENEB = New ENEBCodigosSegCiclo(curso.AnoLectivoInicio, isAcores).GetDisciplineCode()

                Case NivelEnsino.TerCiclo
                    codigosENEB = New ENEBCodigosTerCiclo(curso.AnoLectivoInicio, isAcores).GetDisciplineCode()
            End Select

            ' The filter checks input only against pairs loaded before the loop. A pair that
            ' appears twice in disciplinas is not matched against itself, so both copies pass
            ' through the filter and are saved.
            For Each disciplina In (From x In disciplinas Where Not (disciplinasJaAdicionadas.Exists(Function(z) x.PK_Disciplina = z.PK_Disciplina AndAlso x.PK_GrupoOpcaoDisciplinar = z.PK_GrupoOpcaoDisciplinar)))


                Dim matriz As New DALENSINOBASICO.MatrizCurricular

                matriz.CargaHorariaTotal = 0
                matriz.Categoria = categoria

                matriz.Fk_Curso = pkCurso
                matriz.Fk_Disciplina = disciplina.PK_Disciplina
                matriz.Fk_GrupoOpcaoDisciplinar = disciplina.PK_GrupoOpcaoDisciplinar
                matriz.Ordem = maxOrdem
                matriz.SubCategoria = subcatoria
                matriz.MostraDisciplinaNaPauta = True
                matriz.DisciplinaActiva = True
                matriz.MostraEmRegistosAvaliacao = True
                ' Saved before the distributions and ENEB row are built, because both reference
                ' its Pk_MatrizCurricular.
                matriz.Save(_USER)

                maxOrdem += 1
                Dim ordem As Integer = 1
                ' Ordem restarts at 1 for each discipline, so a level with three years gives
                ' distributions ordered 1, 2 and 3.
                For Each item In anos

                    Dim distCurriculo As New DALENSINOBASICO.DistribuicaoCurricular()
                    distCurriculo.CargaHoraria = 0
                    distCurriculo.Fk_Ano = item.PK_NomeAnoEscolar
                    distCurriculo.Fk_Escola = 1
                    distCurriculo.Fk_MatrizCurricular = matriz.Pk_MatrizCurricular
                    ' MesmoQueOCurso means "use the course's own assessment type", so each year takes
                    ' curso.Fk_TipoAvaliacao instead of the type passed in.
                    distCurriculo.Fk_TipoAvaliacao = If(tipoAvaliacao = TipoAvaliacao.MesmoQueOCurso, CType(curso.Fk_TipoAvaliacao, TipoAvaliacao), tipoAvaliacao)
                    distCurriculo.Ordem = ordem
                    distCurriculo.Save(_USER)
                    ordem += 1
                Next
                If (codigosENEB IsNot Nothing) Then
                    ' Filters the code table on both discipline and option group. The first
                    ' matching row's Codigo is stored, and no ENEB row is written when nothing
                    ' matches.
                    Dim foundDisciplines = codigosENEB.Select("FK_Disciplina = " & matriz.Fk_Disciplina & " AND FK_GrupoOpcaoDisciplinar = " & matriz.Fk_GrupoOpcaoDisciplinar)
                    If (foundDisciplines.Length > 0) Then
                        Dim disciplinasENEB As New DALENSINOBASICO.DisciplinasENEB()

                        disciplinasENEB.Codigo = foundDisciplines(0).Try("Codigo")
                        disciplinasENEB.Fk_MatrizCurricular = matriz.Pk_MatrizCurricular
                        disciplinasENEB.Save(_USER)
                    End If
                End If

            Next
        End Sub

        ''' <summary>
        ''' Changes only the assessment type of existing distributions. Ids with no row are skipped,
        ''' and each found row is logged before it is changed.
        ''' </summary>
        Public Sub GravarDistribuicoesCurriculares(dc As IEnumerable(Of DistribuicaoCurricular))
            Dim log As New LogService(_USER, "")
            For Each dca In dc
                Dim dibdc = New DALENSINOBASICO.DistribuicaoCurricular(dca.Id)
                If dibdc.IsNew Then
                    Continue For
                End If

                log.SetLog("D2DB2C89-F726-4F17-88E3-375504DD3EFF", dibdc)
                dibdc.Fk_TipoAvaliacao = dca.TipoAvaliacaoId
                dibdc.Save(_USER)
            Next
        End Sub

        ''' <summary>
        ''' Returns the option groups with ids 21, 22, 24 and 43 as id-to-abbreviation pairs. These
        ''' are the groups offered for the restricted disciplines in
        ''' ListarDisciplinasPossiveisAdicionarAoCurso.
        ''' </summary>
        Private Function ListarGruposOpcoesDisciplinares() As Dictionary(Of Integer, String)


            Dim temp As New GLOBAL_.MISI.GrupoOpcaoDisciplinar


            Dim colGOD = temp.Load
            Return (From x In colGOD Where {21, 22, 24, 43}.Contains(x.Pk_GrupoOpcaoDisciplinar)).ToDictionary(Function(x) x.Pk_GrupoOpcaoDisciplinar, Function(x) x.Abreviatura)

        End Function

        ''' <summary>
        ''' Returns the distinct (discipline, option group) pairs already in the course. The columns
        ''' are aliased to MatrizCurso property names so ExecuteTypedList can fill them, and other
        ''' properties keep their defaults.
        ''' </summary>
        Public Function ListarMatrizCurso(pkCurso As Integer) As List(Of MatrizCurso)
            Dim lista = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " PK_Disciplina",
                                   DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " PK_GrupoOpcaoDisciplinar") _
                .From(DALENSINOBASICO.MatrizCurricular.Schema) _
                .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(pkCurso) _
                .ExecuteTypedList(Of MatrizCurso)()

            Return lista
        End Function

        ''' <summary>
        ''' Returns the course's highest matrix Ordem plus one; a maximum of 5 yields 6.
        ''' </summary>
        Private Function ListarNumeroOrdemDisponivel(pkCurso As Integer) As Integer
            Using dt = DALENSINOBASICO.DB.Select(SubsonicExtensions.Max(DALENSINOBASICO.MatrizCurricular.OrdemColumn, "Ordem")) _
                .From(DALENSINOBASICO.MatrizCurricular.Schema) _
                .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(pkCurso) _
                .ExecuteDataSet().Tables(0)

                Return dt.FirstCell(Of Integer)(0) + 1
            End Using
        End Function


        ''' <summary>
        ''' Disciplines already in the course are left out, except 13 to 16. Each of those is
        ''' offered once per option group from ListarGruposOpcoesDisciplinares that it is not yet
        ''' paired with. Every other discipline gets one entry with no option group, and the result
        ''' is sorted by full name.
        ''' </summary>
        Public Function ListarDisciplinasPossiveisAdicionarAoCurso(pkCurso As Integer) As IEnumerable(Of MatrizCurso)
            Dim listaFinal = New List(Of MatrizCurso)

            Dim disciplinasJaAdicionadas = ListarMatrizCurso(pkCurso)

            Dim disciplinasNaoPermitidasAdicionar = {13, 14, 15, 16}

            Dim grupoOpcaoDisciplinarModificadoNaoPermitido = (From x In disciplinasJaAdicionadas Where Not disciplinasNaoPermitidasAdicionar.Contains(x.PK_Disciplina))

            Dim disciplinasTodas As DALENSINOBASICO.DisciplinaCollection = (New DALENSINOBASICO.DisciplinaCollection).Where(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, SubSonic.Comparison.NotIn, _
                (From x In grupoOpcaoDisciplinarModificadoNaoPermitido Select x.PK_Disciplina)).Load()

            Dim gruposOpcoesDisciplinaresDic = ListarGruposOpcoesDisciplinares()

            For Each disciplina In disciplinasTodas
                Dim d = disciplina
                If (disciplinasNaoPermitidasAdicionar.Contains(d.Pk_Disciplina)) Then
                    For Each k In gruposOpcoesDisciplinaresDic
                        Dim kk = k
                        ' Example: if discipline 14 is already in the course with group 22, it is
                        ' offered again with groups 21, 24 and 43.
                        If (disciplinasJaAdicionadas.Exists(Function(c) d.Pk_Disciplina = c.PK_Disciplina AndAlso kk.Key = c.PK_GrupoOpcaoDisciplinar)) Then
                            Continue For
                        End If
                        listaFinal.Add(New MatrizCurso With _
                        {.PK_Disciplina = d.Pk_Disciplina, .NomeExtenso = d.NomeExtenso, _
                         .PK_GrupoOpcaoDisciplinar = kk.Key, .GrupoOpcaoDisciplinar = kk.Value})

                    Next
                    ' Restricted disciplines never get an entry without an option group.
                    Continue For
                End If

                listaFinal.Add(New MatrizCurso With {.PK_Disciplina = disciplina.Pk_Disciplina, .NomeExtenso = disciplina.NomeExtenso})

            Next

            Return listaFinal.OrderBy(Function(x) x.NomeExtenso)
        End Function

    End Class
End Namespace
