' Copies an existing course's curriculum into a new course, and creates and later updates the
' three-year matrix and distribution rows of the Cresce and PRE curriculum models. CriaCurriculo
' saves the new course first to obtain its key, then copies the source MatrizCurricular rows and
' their DistribuicaoCurricular rows. Depending on the teaching level, it then sets the end year,
' attaches exam codes, and creates default CEF modules. Each
' GravaMatrizEDistribuicaoNovasDisciplinas function saves one matrix row and three zero-load
' distribution rows per discipline, and returns DTOs holding the new keys. The matching
' GravaDistribuicaoCurricular sub takes those DTOs back, reloads the rows by key, writes the
' edited values and can push the loads to classes.
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports System.Collections.Generic
Imports System.Linq
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
Partial Public Class CurriculosServiceNovoLayout

    ''' <summary>
    ''' Builds the new course from pkCursoParaCopiar and returns its new key. Rows are saved one by
    ''' one wherever a generated key is needed by a later row: course, then matrix, then
    ''' distribution.
    ''' </summary>
    Public Function CriaCurriculo(pkCursoParaCopiar As Integer, nomeCurriculo As String, anolectivo As Integer, utilizador As String, pkDirector As Integer) As Integer

        ' Audit user is clipped to its first 50 characters, so a 60-character name keeps only 50.
        ' The module step near the end still passes the full utilizador.
        Dim user As String = Left(utilizador, 50)

        Dim Curso As New DALENSINOBASICO.Curso
        Dim CursoParaCopiar As New DALENSINOBASICO.Curso(pkCursoParaCopiar)

        ' The CEF, Vocacional and Profissionalizante flags are read by direct indexing, so the
        ' dictionary must contain those keys or a KeyNotFoundException is thrown.
        Dim niveisEnsino As Dictionary(Of NivelEnsino, Boolean) = New TurmaServiceNovoLayout().VerificaNivel(CursoParaCopiar.Fk_NivelEnsino)

        Dim isCurso = niveisEnsino(NivelEnsino.CEF)

        Curso.Abreviatura = CursoParaCopiar.Abreviatura
        Curso.Codigo_Interno = CursoParaCopiar.Codigo_Interno

        ' The copy is never marked official, whatever the source says.
        Curso.CursoOficial = False



        ' For CEF, Vocacional or Profissionalizante levels, the supplied name goes into DecretoLei
        ' and Nome keeps the source name. For every other level, DecretoLei is copied and Nome
        ' takes the supplied name.
        Curso.DecretoLei = If(Not isCurso AndAlso Not niveisEnsino(NivelEnsino.Vocacional) AndAlso Not niveisEnsino(NivelEnsino.Profissionalizante),
                                CursoParaCopiar.DecretoLei,
                                nomeCurriculo)
        Curso.Fk_CEFAreaFormacao = CursoParaCopiar.Fk_CEFAreaFormacao

        Curso.Fk_Escola = CursoParaCopiar.Fk_Escola
        Curso.Fk_NivelEnsino = CursoParaCopiar.Fk_NivelEnsino
        Curso.Fk_TipoAvaliacao = CursoParaCopiar.Fk_TipoAvaliacao
        Curso.Nome = If(Not isCurso AndAlso Not niveisEnsino(NivelEnsino.Vocacional) AndAlso Not niveisEnsino(NivelEnsino.Profissionalizante),
                        nomeCurriculo,
                        CursoParaCopiar.Nome)
        Curso.SaidaProfissional = CursoParaCopiar.SaidaProfissional
        Curso.CurriculoAcores = CursoParaCopiar.CurriculoAcores
        Curso.CursoComUC = CursoParaCopiar.CursoComUC
        Curso.AnoLectivoInicio = anolectivo
        ' End year stays 0 unless UsaAnoLectivoTermoCurso recalculates it after the distributions
        ' are saved.
        Curso.AnoLectivoFim = 0
        Curso.Fk_ProfessorDirectorCurso = pkDirector
        ' Saving here produces Curso.Pk_Curso, which the MISI row and every new matrix row use as
        ' their foreign key.
        curso.Save(user)

        ' All matrix rows of the source course.
        Dim matrizCopiar = InovarDal.DALENSINOBASICO.DB.Select() _
                                          .From(InovarDal.DALENSINOBASICO.MatrizCurricular.Schema) _
                                          .Where(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso) _
                                          .IsEqualTo(pkCursoParaCopiar) _
                                          .ExecuteAsCollection(Of InovarDal.DALENSINOBASICO.MatrizCurricularCollection)()


        ' One query loads the distribution rows of every source matrix row. The loop below splits
        ' them per matrix row in memory.
        Dim distribuicaoCopiar As DALENSINOBASICO.DistribuicaoCurricularCollection = InovarDal.DALENSINOBASICO.DB.Select() _
                                          .From(InovarDal.DALENSINOBASICO.DistribuicaoCurricular.Schema) _
                                          .Where(InovarDal.DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_MatrizCurricular) _
                                          .In((From x In matrizCopiar Select x.Pk_MatrizCurricular)) _
                                          .ExecuteAsCollection(Of InovarDal.DALENSINOBASICO.DistribuicaoCurricularCollection)()

        Dim distribuicaoNovaList As New DistribuicaoCurricularCollection

        Dim matrizNovaList As New MatrizCurricularCollection

        If isCurso Then

            'espaco para criar curso na misi
            Dim cursoMisi = New InovarDal.DALMISI.CursosCEF_CodigoMISI
            ' Loads the source course's MISI row through its Fk_Curso column, so its code can be
            ' carried over to a row pointing at the new course.
            Dim cursoCopiarCodigoMisi = New InovarDal.DALMISI.CursosCEF_CodigoMISI(InovarDal.DALMISI.CursosCEF_CodigoMISI.Columns.Fk_Curso, pkCursoParaCopiar)
            cursoMisi.CodigoCursoMISI = cursoCopiarCodigoMisi.CodigoCursoMISI
            cursoMisi.Fk_Curso = Curso.Pk_Curso
            cursoMisi.Save(user)
            'espaco para criar curso na misi

        End If

        ' Each copied matrix row is saved immediately rather than batched, because its new
        ' Pk_MatrizCurricular is needed for its distribution rows.
        For Each matriz In matrizCopiar

            ' Holds the source row's own key, which is used to pick out the distribution rows that
            ' belong to it.
            Dim fkDisciplina = matriz.Pk_MatrizCurricular

            Dim matrizNova As New MatrizCurricular()
            matrizNova.CargaHorariaTotal = matriz.CargaHorariaTotal
            matrizNova.Categoria = matriz.Categoria
            matrizNova.Fk_Curso = Curso.Pk_Curso
            matrizNova.Fk_Disciplina = matriz.Fk_Disciplina
            matrizNova.Fk_GrupoOpcaoDisciplinar = matriz.Fk_GrupoOpcaoDisciplinar
            matrizNova.Ordem = matriz.Ordem
            matrizNova.SubCategoria = matriz.SubCategoria
            matrizNova.MostraDisciplinaNaPauta = matriz.MostraDisciplinaNaPauta
            matrizNova.DisciplinaActiva = matriz.DisciplinaActiva
            matrizNova.MostraEmRegistosAvaliacao = matriz.MostraEmRegistosAvaliacao
            matrizNova.Save(user)
            matrizNovaList.Add(matrizNova)
            Dim distribuicaoCopiarDisciplina = distribuicaoCopiar.Where(Function(x) x.Fk_MatrizCurricular = fkDisciplina)

            For Each distCopiar In distribuicaoCopiarDisciplina

                Dim distNova As New DistribuicaoCurricular()
                ' When the new course's level is 15 or 17, each year takes the matrix total
                ' instead of its own load. With a total of 200 and source years of 100/100, both
                ' copies get 200.
                distNova.CargaHoraria = If(New Integer() {15, 17}.Contains(Curso.Fk_NivelEnsino), matrizNova.CargaHorariaTotal, distCopiar.CargaHoraria)
                distNova.Fk_Ano = distCopiar.Fk_Ano
                distNova.Fk_Escola = distCopiar.Fk_Escola
                ' Re-points the copy to the new matrix row, not the source one.
                distNova.Fk_MatrizCurricular = matrizNova.Pk_MatrizCurricular
                distNova.Fk_TipoAvaliacao = distCopiar.Fk_TipoAvaliacao
                distNova.Ordem = distCopiar.Ordem
                distNova.Semestre = distCopiar.Semestre
                distNova.Ects = distCopiar.Ects
                distribuicaoNovaList.Add(distNova)
            Next
        Next

        ' Distribution rows are saved in one batch, after every matrix row already has its key.
        distribuicaoNovaList.BatchSave(user)


        If UsaAnoLectivoTermoCurso(niveisEnsino) Then
            ' End year is the start year plus the number of distinct years minus one. For example,
            ' a start of 2023 with rows on three distinct Fk_Ano values gives 2025.
            Curso.AnoLectivoFim = Curso.AnoLectivoInicio + (distribuicaoNovaList.Select(Function(x) x.Fk_Ano).Distinct.Count - 1)
            Curso.Save(user)
        End If

        Dim codigosProvas As DataTable = Nothing
        Dim escolaService As New GLOBAL_.EscolaService
        ' The returned flag is passed, with the school year, to the exam code providers.
        Dim acores = escolaService.VerificaEscolaAcores(1)

        ' Only levels 3 and 4 get an exam code table. Any other level leaves codigosProvas as
        ' Nothing, which skips the block below.
        Select Case Curso.Fk_NivelEnsino

            Case 3
                codigosProvas = New ENEBCodigosSegCiclo(anolectivo, acores).GetDisciplineCode

            Case 4
                codigosProvas = New ENEBCodigosTerCiclo(anolectivo, acores).GetDisciplineCode

        End Select

        If codigosProvas IsNot Nothing Then

            Dim Collection = New DALENSINOBASICO.DisciplinasENEBCollection()

            For Each r In matrizNovaList

                Dim ENEB = New DALENSINOBASICO.DisciplinasENEB

                ' Matches by discipline and option group. Only the first matching row is used, and
                ' matrix rows with no match get no code.
                Dim Row As DataRow() = codigosProvas.Select("FK_Disciplina = " + CStr(r.Fk_Disciplina) + " AND FK_GrupoOpcaoDisciplinar = " + CStr(r.Fk_GrupoOpcaoDisciplinar))

                If Row.Length = 0 Then
                    Continue For

                End If

                ENEB.Codigo = Row(0).Try("Codigo")
                ENEB.Fk_MatrizCurricular = r.Pk_MatrizCurricular

                Collection.Add(ENEB)

            Next

            ' All exam codes are written in a single batch after the loop.
            Collection.BatchSave(user)

        End If


        If isCurso Then

            Dim defaultHelper As New CEFModulosDefaultHelper()
            Dim service As New Vocacional.CursoService()

            Dim newDTOModulo As Vocacional.DTOModulo

            ' The year group for modules defaults to 2 and is chosen from the source course's
            ' level: 17 gives 3, 27 gives 4, 23 gives 5. It drives both the module list and the
            ' year rows below.
            Dim fkAno As Integer = 2

            Select Case CursoParaCopiar.Fk_NivelEnsino

                Case 17
                    fkAno = 3
                Case 27
                    fkAno = 4
                Case 23
                    fkAno = 5

            End Select

            For Each m In matrizNovaList

                ' True only when Categoria is exactly "Sociocultural", using case-sensitive string
                ' equality.
                Dim isSociocultural = New String() {"Sociocultural"}.Contains(m.Categoria)

                Dim listaModulos = defaultHelper.GetListaModulos(m.Fk_Disciplina, fkAno, isSociocultural)

                'from the list of mandatory modules get the total sum
                Dim distribuicao = New DALENSINOBASICO.DistribuicaoCurricularCollection() _
                                    .Where(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_MatrizCurricular, m.Pk_MatrizCurricular) _
                                    .Load().FirstOrDefault()

                'For the CEFs the default curricular distribution doesn't represent real values
                If distribuicao IsNot Nothing Then

                    ' Only the first distribution row found for this matrix row receives the sum.
                    ' For example, modules of 25, 50 and 25 give 100; any other rows keep their
                    ' copied loads.
                    distribuicao.CargaHoraria = listaModulos.Sum(Function(x) x.Carga)
                    distribuicao.Save(user)

                End If

                ' Module order starts at 1 and follows the order returned by GetListaModulos.
                Dim count As Integer = 1

                For Each mandatoryModule In listaModulos

                    newDTOModulo = New Vocacional.DTOModulo
                    newDTOModulo.Fk_MatrizCurricular = m.Pk_MatrizCurricular
                    newDTOModulo.Cod = mandatoryModule.Codigo
                    newDTOModulo.Descricao = mandatoryModule.Nome
                    newDTOModulo.OrdemModulo = count

                    ' The module's full load always goes to the first year row. Year group 3 gets
                    ' one row (Fk_Ano 23); group 5 gets 42 with the load and 43 with 0; groups 2
                    ' and 4 get 21 with the load and 22 with 0.
                    Select Case fkAno

                        Case 3

                            newDTOModulo.Distribuicao.Add(New Vocacional.DTODistribuicaoModulo With {.Fk_Ano = 23, .Ano = "1", .CargaHoraria = mandatoryModule.Carga})

                        Case 5

                            newDTOModulo.Distribuicao.Add(New Vocacional.DTODistribuicaoModulo With {.Fk_Ano = 42, .Ano = "1", .CargaHoraria = mandatoryModule.Carga})
                            newDTOModulo.Distribuicao.Add(New Vocacional.DTODistribuicaoModulo With {.Fk_Ano = 43, .Ano = "2", .CargaHoraria = 0})
                        Case Else

                            newDTOModulo.Distribuicao.Add(New Vocacional.DTODistribuicaoModulo With {.Fk_Ano = 21, .Ano = "1", .CargaHoraria = mandatoryModule.Carga})
                            newDTOModulo.Distribuicao.Add(New Vocacional.DTODistribuicaoModulo With {.Fk_Ano = 22, .Ano = "2", .CargaHoraria = 0})

                    End Select

                    ' Each module is saved on its own call, with the untruncated user name and an
                    ' empty third argument.
                    service.GravarModuloNaMatriz(newDTOModulo, utilizador, "")
                    count += 1

                Next

            Next


        End If

        ' New course key, identical to the one written on every copied row.
        Return Curso.Pk_Curso

    End Function

    ''' <summary>
    ''' Each DTO names one matrix row and its three distribution rows by key. Those rows are
    ''' reloaded, given the DTO's loads and evaluation type, and the matrix row gets its visibility
    ''' and order. The keys must already exist, as returned by
    ''' GravaMatrizEDistribuicaoNovasDisciplinasCresce.
    ''' </summary>
    Public Sub GravaDistribuicaoCurricularCresce(distribuicao As List(Of DTODisciplinasTurmasCresce), anoLectivo As Integer, alteraTempos As Boolean)

        ' VER tb o metodo gravaMatrizEDistribuicaoNovasDisciplinas(disciplinas, curso, pkEscola, ordem, anoLectivo)
        ' inserir na BD o total da carga horária apresentada
        Dim distribuicaoList As New DALENSINOBASICO.DistribuicaoCurricularCollection
        Dim matrizList As New DALENSINOBASICO.MatrizCurricularCollection

        Dim listaCargaHorariaTurmas As New Dictionary(Of String, Double)

        For Each dtoCargaHorarioCurriculo In distribuicao

            ' C0, C1 and C2 follow the same order as the rows created for years 39, 40 and 41.
            Dim distC0 = New DistribuicaoCurricular(dtoCargaHorarioCurriculo.Pk_DistribuicaoCurricularC0)
            Dim distC1 = New DistribuicaoCurricular(dtoCargaHorarioCurriculo.Pk_DistribuicaoCurricularC1)
            Dim distC2 = New DistribuicaoCurricular(dtoCargaHorarioCurriculo.Pk_DistribuicaoCurricularC2)

            distC0.CargaHoraria = dtoCargaHorarioCurriculo.CargaHorariaC0
            distC1.CargaHoraria = dtoCargaHorarioCurriculo.CargaHorariaC1
            distC2.CargaHoraria = dtoCargaHorarioCurriculo.CargaHorariaC2

            distC0.Fk_TipoAvaliacao = dtoCargaHorarioCurriculo.FK_TipoAvaliacao
            distC1.Fk_TipoAvaliacao = dtoCargaHorarioCurriculo.FK_TipoAvaliacao
            distC2.Fk_TipoAvaliacao = dtoCargaHorarioCurriculo.FK_TipoAvaliacao

            Dim matrizCopiarDisciplina As New DALENSINOBASICO.MatrizCurricular(dtoCargaHorarioCurriculo.Pk_MatrizCurricular)
            matrizCopiarDisciplina.MostraDisciplinaNaPauta = dtoCargaHorarioCurriculo.MostraDisciplinaNaPauta
            matrizCopiarDisciplina.Ordem = dtoCargaHorarioCurriculo.Ordem

            matrizList.Add(matrizCopiarDisciplina)

            distribuicaoList.Add(distC0)
            distribuicaoList.Add(distC1)
            distribuicaoList.Add(distC2)


            ' Key is matrix key and year, so matrix 812 in year 39 gives "812#39". A repeated pair
            ' overwrites the earlier load, so the last one wins.
            listaCargaHorariaTurmas(distC0.Fk_MatrizCurricular & "#" & distC0.Fk_Ano) = dtoCargaHorarioCurriculo.CargaHorariaC0
            listaCargaHorariaTurmas(distC1.Fk_MatrizCurricular & "#" & distC1.Fk_Ano) = dtoCargaHorarioCurriculo.CargaHorariaC1
            listaCargaHorariaTurmas(distC2.Fk_MatrizCurricular & "#" & distC2.Fk_Ano) = dtoCargaHorarioCurriculo.CargaHorariaC2

        Next

        ' Distributions are saved before matrix rows, both without a user argument. The class
        ' update runs only after both saves.
        distribuicaoList.BatchSave()
        matrizList.BatchSave()

        If alteraTempos Then
            ' anoLectivo is used only here, to limit which classes receive the new loads.
            ActualizaCargaHorariaNasTurmas(listaCargaHorariaTurmas, anoLectivo)
        End If

    End Sub

    ''' <summary>
    ''' For each discipline key in lista, saves one matrix row (total 0, empty category, option
    ''' group 0, shown and active) and three zero-load rows for years 39 to 41. It returns DTOs
    ''' carrying every new key, ready to be edited and passed to GravaDistribuicaoCurricularCresce.
    ''' </summary>
    Public Function GravaMatrizEDistribuicaoNovasDisciplinasCresce(lista As Dictionary(Of Integer, String), pkCurso As Integer, fkEscola As Integer, ordem As Integer, anoLectivo As Integer, user As String, ip As String) As List(Of DTODisciplinasTurmasCresce)

        Dim distribuicao As List(Of DTODisciplinasTurmasCresce) = New List(Of DTODisciplinasTurmasCresce)

        ' Single evaluation type applied to every created row and copied into each returned DTO.
        Dim av As Integer = 5

        For Each objectoCurriculo In lista

            Dim __matrizCurricular = New MatrizCurricular

            __matrizCurricular.CargaHorariaTotal = 0
            __matrizCurricular.Categoria = ""
            __matrizCurricular.Fk_Curso = pkCurso
            __matrizCurricular.Fk_Disciplina = objectoCurriculo.Key
            __matrizCurricular.Fk_GrupoOpcaoDisciplinar = 0 ' Não há opção de grupo neste modelo de currículo
            __matrizCurricular.Ordem = ordem
            __matrizCurricular.SubCategoria = ""
            __matrizCurricular.MostraDisciplinaNaPauta = True
            __matrizCurricular.DisciplinaActiva = True
            __matrizCurricular.MostraEmRegistosAvaliacao = True

            ' Saved immediately because the distribution rows below need Pk_MatrizCurricular.
            __matrizCurricular.Save(UtilService.BuildBySubSonic(user, ip, 50))

            Dim distC0 As Integer = 0
            Dim distC1 As Integer = 0
            Dim distC2 As Integer = 0

            For i = 39 To 41
                Dim distCurricular = New DistribuicaoCurricular
                distCurricular.CargaHoraria = 0
                distCurricular.Fk_Ano = i
                distCurricular.Fk_Escola = fkEscola
                distCurricular.Fk_MatrizCurricular = __matrizCurricular.Pk_MatrizCurricular
                distCurricular.Fk_TipoAvaliacao = av
                ' Maps years 39, 40, 41 to order 1, 2, 3.
                distCurricular.Ordem = i - 38
                distCurricular.Save(UtilService.BuildBySubSonic(user, ip, 50))
                ' Captures each new key by year, so the DTO's C0, C1 and C2 keys line up with
                ' years 39, 40 and 41.
                If i = 39 Then distC0 = distCurricular.Pk_DistribuicaoCurricular
                If i = 40 Then distC1 = distCurricular.Pk_DistribuicaoCurricular
                If i = 41 Then distC2 = distCurricular.Pk_DistribuicaoCurricular
            Next

            distribuicao.Add(New DTODisciplinasTurmasCresce(pkCurso, objectoCurriculo.Key, objectoCurriculo.Value,
                                             __matrizCurricular.Fk_GrupoOpcaoDisciplinar, __matrizCurricular.Pk_MatrizCurricular, 0,
                                            distC0, 0, distC1, 0, distC2, ordem, av, __matrizCurricular.MostraDisciplinaNaPauta, __matrizCurricular.MostraEmRegistosAvaliacao))

            ' Consecutive order per discipline: starting at 7 with three disciplines gives 7, 8
            ' and 9.
            ordem += 1

        Next

        Return distribuicao

    End Function

    ''' <summary>
    ''' Same flow as GravaDistribuicaoCurricularCresce, except that the DTO's P3, P4 and P5 fields
    ''' feed the three rows, which are the ones created for years 1, 2 and 3.
    ''' </summary>
    Public Sub GravaDistribuicaoCurricularPRE(distribuicao As List(Of DTODisciplinasTurmasPre), anoLectivo As Integer, alteraTempos As Boolean)

        ' VER tb o metodo gravaMatrizEDistribuicaoNovasDisciplinas(disciplinas, curso, pkEscola, ordem, anoLectivo)
        ' inserir na BD o total da carga horária apresentada
        Dim distribuicaoList As New DALENSINOBASICO.DistribuicaoCurricularCollection
        Dim matrizList As New DALENSINOBASICO.MatrizCurricularCollection

        Dim listaCargaHorariaTurmas As New Dictionary(Of String, Double)

        For Each dtoCargaHorarioCurriculo In distribuicao

            Dim distC0 = New DistribuicaoCurricular(dtoCargaHorarioCurriculo.Pk_DistribuicaoCurricularP3)
            Dim distC1 = New DistribuicaoCurricular(dtoCargaHorarioCurriculo.Pk_DistribuicaoCurricularP4)
            Dim distC2 = New DistribuicaoCurricular(dtoCargaHorarioCurriculo.Pk_DistribuicaoCurricularP5)

            distC0.CargaHoraria = dtoCargaHorarioCurriculo.CargaHorariaP3
            distC1.CargaHoraria = dtoCargaHorarioCurriculo.CargaHorariaP4
            distC2.CargaHoraria = dtoCargaHorarioCurriculo.CargaHorariaP5

            distC0.Fk_TipoAvaliacao = dtoCargaHorarioCurriculo.FK_TipoAvaliacao
            distC1.Fk_TipoAvaliacao = dtoCargaHorarioCurriculo.FK_TipoAvaliacao
            distC2.Fk_TipoAvaliacao = dtoCargaHorarioCurriculo.FK_TipoAvaliacao

            Dim matrizCopiarDisciplina As New DALENSINOBASICO.MatrizCurricular(dtoCargaHorarioCurriculo.Pk_MatrizCurricular)
            matrizCopiarDisciplina.MostraDisciplinaNaPauta = dtoCargaHorarioCurriculo.MostraDisciplinaNaPauta
            matrizCopiarDisciplina.Ordem = dtoCargaHorarioCurriculo.Ordem

            matrizList.Add(matrizCopiarDisciplina)

            distribuicaoList.Add(distC0)
            distribuicaoList.Add(distC1)
            distribuicaoList.Add(distC2)


            ' Same "matrix#year" key scheme as the Cresce variant, so a repeated pair keeps the
            ' last load.
            listaCargaHorariaTurmas(distC0.Fk_MatrizCurricular & "#" & distC0.Fk_Ano) = dtoCargaHorarioCurriculo.CargaHorariaP3
            listaCargaHorariaTurmas(distC1.Fk_MatrizCurricular & "#" & distC1.Fk_Ano) = dtoCargaHorarioCurriculo.CargaHorariaP4
            listaCargaHorariaTurmas(distC2.Fk_MatrizCurricular & "#" & distC2.Fk_Ano) = dtoCargaHorarioCurriculo.CargaHorariaP5

        Next

        distribuicaoList.BatchSave()
        matrizList.BatchSave()

        If alteraTempos Then
            ActualizaCargaHorariaNasTurmas(listaCargaHorariaTurmas, anoLectivo)
        End If

    End Sub

    ''' <summary>
    ''' Works like the Cresce creator, but sets Categoria and SubCategoria to "Pré-Escolar" and
    ''' creates distribution rows for years 1 to 3, each with order equal to its year.
    ''' </summary>
    Public Function GravaMatrizEDistribuicaoNovasDisciplinasPRE(lista As Dictionary(Of Integer, String), pkCurso As Integer, fkEscola As Integer, ordem As Integer, anoLectivo As Integer, user As String, ip As String) As List(Of DTODisciplinasTurmasPre)

        Dim distribuicao As List(Of DTODisciplinasTurmasPre) = New List(Of DTODisciplinasTurmasPre)

        Dim av As Integer = 5

        For Each objectoCurriculo In lista

            Dim __matrizCurricular = New MatrizCurricular

            __matrizCurricular.CargaHorariaTotal = 0
            __matrizCurricular.Categoria = "Pré-Escolar"
            __matrizCurricular.Fk_Curso = pkCurso
            __matrizCurricular.Fk_Disciplina = objectoCurriculo.Key
            __matrizCurricular.Fk_GrupoOpcaoDisciplinar = 0 ' Não há opção de grupo neste modelo de currículo
            __matrizCurricular.Ordem = ordem
            __matrizCurricular.SubCategoria = "Pré-Escolar"
            __matrizCurricular.MostraDisciplinaNaPauta = True
            __matrizCurricular.DisciplinaActiva = True
            __matrizCurricular.MostraEmRegistosAvaliacao = True

            __matrizCurricular.Save(UtilService.BuildBySubSonic(user, ip, 50))

            Dim distP3 As Integer = 0
            Dim distP4 As Integer = 0
            Dim distP5 As Integer = 0

            For i = 1 To 3
                Dim distCurricular = New DistribuicaoCurricular
                distCurricular.CargaHoraria = 0
                distCurricular.Fk_Ano = i
                distCurricular.Fk_Escola = fkEscola
                distCurricular.Fk_MatrizCurricular = __matrizCurricular.Pk_MatrizCurricular
                distCurricular.Fk_TipoAvaliacao = av
                distCurricular.Ordem = i
                distCurricular.Save(UtilService.BuildBySubSonic(user, ip, 50))
                ' Years 1, 2 and 3 supply the P3, P4 and P5 keys expected by
                ' GravaDistribuicaoCurricularPRE.
                If i = 1 Then distP3 = distCurricular.Pk_DistribuicaoCurricular
                If i = 2 Then distP4 = distCurricular.Pk_DistribuicaoCurricular
                If i = 3 Then distP5 = distCurricular.Pk_DistribuicaoCurricular
            Next

            distribuicao.Add(New DTODisciplinasTurmasPre(pkCurso, objectoCurriculo.Key, objectoCurriculo.Value,
                                             __matrizCurricular.Fk_GrupoOpcaoDisciplinar, __matrizCurricular.Pk_MatrizCurricular, 0,
                                            distP3, 0, distP4, 0, distP5, ordem, av, __matrizCurricular.MostraDisciplinaNaPauta, __matrizCurricular.MostraEmRegistosAvaliacao))

            ' Each following discipline takes the next order value.
            ordem += 1

        Next

        Return distribuicao

    End Function


End Class
End Namespace
