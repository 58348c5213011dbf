' Business operations for vocational curricula: cloning a course into a new curriculum, saving
' edited yearly hour loads, opening or closing courses, and adding or removing UFCD-based modules.
' The data runs from a course to its curricular or modular matrix rows, then to per-year
' distribution rows, then to the class offers built from them. Parents are always saved one at a
' time before their children, because each child needs the parent's new primary key. The children
' are then written in one BatchSave. GravaDistribuicaoCurricularProfij can pass its collected
' loads to ActualizaCargaHorariaNasTurmas. The list from DaUfcdDaAreaQueOcursoAindaNaoTem is meant
' to feed AdicionaUFCDsAoCurso.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.SubSonicHelper.ConnString
Imports SubSonic
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs

Namespace InovarProfij
Public Class CurriculosBll

    ''' <summary>
    ''' Renames a course and records the change with the user and IP passed in. A blank name is
    ''' ignored, and so is a key that loads no existing row.
    ''' </summary>
    Public Sub AtualizaNomeCurso(pkCurso As Integer, nome As String, user As String, ip As String)
        If String.IsNullOrWhiteSpace(nome) Then Exit Sub

        Dim curso As New DALENSINOBASICO.Curso(pkCurso)
        ' IsNew stays true when the key matched no row, so saving here would insert a new course
        ' instead of renaming one.
        If curso.IsNew Then Exit Sub

        curso.Nome = nome

        'guardar
        curso.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

    ''' <summary>
    ''' Builds a new unofficial course from an existing one and returns the new course key. It
    ''' copies the active disciplines and their year distributions, copies the modules and their
    ''' distributions, and then adds one module for each UFCD whose CodigoReferencia equals
    ''' CodigoReferenciaUFCD.
    ''' </summary>
    Public Function CriaCurriculo(pkCursoParaCopiar As Integer, nomeCurriculo As String, CodigoReferenciaUFCD As Integer) As Integer
        Dim nCurrriculo = New DALENSINOBASICO.Curso()
        Dim original = New Curso(pkCursoParaCopiar)

        '1 criar copia do curso
        'que com curriculo 
        nCurrriculo.Abreviatura = original.Abreviatura
        nCurrriculo.Codigo_Interno = original.Codigo_Interno
        nCurrriculo.CursoOficial = False
        nCurrriculo.DecretoLei = original.DecretoLei
        nCurrriculo.Fk_CEFAreaFormacao = original.Fk_CEFAreaFormacao
        nCurrriculo.Fk_Escola = original.Fk_Escola
        nCurrriculo.Fk_NivelEnsino = original.Fk_NivelEnsino
        nCurrriculo.Fk_TipoAvaliacao = original.Fk_TipoAvaliacao
        nCurrriculo.Nome = nomeCurriculo
        nCurrriculo.SaidaProfissional = original.SaidaProfissional
        nCurrriculo.CurriculoAcores = original.CurriculoAcores
        ' The course must be saved first, so that Pk_Curso exists for every matrix row created
        ' below.
        nCurrriculo.Save()

        Dim ufcds As DALMISI.Cursos_UfcdCollection = New DALMISI.Cursos_UfcdCollection().Where(DALMISI.Cursos_Ufcd.Columns.CodigoReferencia, CodigoReferenciaUFCD).Load()

        ' These are the school years of the copy's teaching level; each UFCD module added later
        ' gets one distribution row per year.
        Dim anos = DALIDENT.DB.Select.From(DALIDENT.NomeAnoEscolar.Schema).Where(DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino).IsEqualTo(nCurrriculo.Fk_NivelEnsino).ExecuteAsCollection(Of DALIDENT.NomeAnoEscolarCollection)()

        ' Only disciplines whose DisciplinaActiva is non-zero are cloned, so inactive ones are
        ' left out of the new curriculum.
        Dim discCurricular = DB.Select.From(MatrizCurricular.Schema).
            Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(pkCursoParaCopiar).And(MatrizCurricular.Columns.DisciplinaActiva).IsNotEqualTo(0).
            ExecuteAsCollection(Of MatrizCurricularCollection)()

        ' All distributions of the copied disciplines are fetched in one query with an IN over
        ' their keys, and are then filtered per discipline in memory.
        Dim distribCurricular = DB.Select.From(DistribuicaoCurricular.Schema).
            Where(DistribuicaoCurricular.Columns.Fk_MatrizCurricular).
            In(discCurricular.ToDataTable.Distinct(Of Integer)(MatrizCurricular.Columns.Pk_MatrizCurricular)).
            ExecuteDataSet().Tables(0)

        Dim oModulos = DB.Select.From(MatrizModular.Schema).
                Where(MatrizModular.Columns.Fk_Curso).IsEqualTo(pkCursoParaCopiar).
                ExecuteAsCollection(Of MatrizModularCollection)()

        Dim distribModular As DataTable = Nothing
        ' The IN query is skipped when the course has no modules. distribModular stays Nothing
        ' then, which is harmless because the module loop below has nothing to iterate.
        If oModulos.Count > 0 Then
            distribModular = DB.Select.From(DistribuicaoModular.Schema).
                Where(DistribuicaoModular.Columns.Fk_MatrizModular).
                In(oModulos.ToDataTable.Distinct(Of Integer)(MatrizModular.Columns.Pk_MatrizModular)).
                ExecuteDataSet().Tables(0)
        End If


        Dim nDistribuicaoCurricular = New DistribuicaoCurricularCollection()
        Dim nMatrizCurricular = New MatrizCurricularCollection()

        Dim nDistribuicaoModular = New DistribuicaoModularCollection()
        Dim nMatrizModular = New MatrizModularCollection()

        '2 copiar as discs
        For Each dc In discCurricular
            Dim nDC = New MatrizCurricular()
            nDC.CargaHorariaTotal = dc.CargaHorariaTotal
            nDC.Categoria = dc.Categoria
            nDC.Fk_Curso = nCurrriculo.Pk_Curso
            nDC.Fk_Disciplina = dc.Fk_Disciplina
            nDC.Fk_GrupoOpcaoDisciplinar = dc.Fk_GrupoOpcaoDisciplinar
            nDC.Ordem = dc.Ordem
            ' The copy always marks the discipline active and shown in assessment records,
            ' whatever the source had.
            nDC.DisciplinaActiva = True
            nDC.SubCategoria = dc.SubCategoria
            nDC.MostraDisciplinaNaPauta = dc.MostraDisciplinaNaPauta
            nDC.MostraEmRegistosAvaliacao = True
            ' The row is saved on its own so that Pk_MatrizCurricular is known before its
            ' distributions point to it.
            nDC.Save()
            nMatrizCurricular.Add(nDC)

            '3 copiar as distribuicoes das discs
            Dim distribs = distribCurricular.Select(DistribuicaoCurricular.Columns.Fk_MatrizCurricular & " = " & dc.Pk_MatrizCurricular)
            For Each dstr In distribs

                Dim nDstr = New DistribuicaoCurricular
                nDstr.CargaHoraria = dstr(DistribuicaoCurricular.Columns.CargaHoraria)
                nDstr.Fk_Ano = dstr(DistribuicaoCurricular.Columns.Fk_Ano)
                nDstr.Fk_Escola = dstr(DistribuicaoCurricular.Columns.Fk_Escola)
                nDstr.Fk_MatrizCurricular = nDC.Pk_MatrizCurricular
                nDstr.Fk_TipoAvaliacao = dstr(DistribuicaoCurricular.Columns.Fk_TipoAvaliacao)
                nDstr.Ordem = dstr(DistribuicaoCurricular.Columns.Ordem)

                nDistribuicaoCurricular.Add(nDstr)
            Next
        Next
        ' All discipline distributions are inserted in one batch, after every parent matrix row
        ' has its key.
        nDistribuicaoCurricular.BatchSave()

        'modulares
        For Each mo In oModulos

            Dim nMo = New MatrizModular()
            nMo.CargaHorariaTotal = mo.CargaHorariaTotal
            nMo.Categoria = mo.Categoria
            nMo.Fk_Curso = nCurrriculo.Pk_Curso
            nMo.Fk_Modulo = mo.Fk_Modulo
            nMo.Fk_GrupoOpcaoModular = mo.Fk_GrupoOpcaoModular
            nMo.Ordem = mo.Ordem
            nMo.SubCategoria = mo.SubCategoria
            nMo.MostraModuloNaPauta = mo.MostraModuloNaPauta
            nMo.Save()
            nMatrizModular.Add(nMo)

            '3 copiar as distribuicoes dos modulos
            Dim distribs = distribModular.Select(DistribuicaoModular.Columns.Fk_MatrizModular & " = " & mo.Pk_MatrizModular)
            For Each dstr In distribs

                Dim nDstr = New DistribuicaoModular
                nDstr.CargaHoraria = dstr(DistribuicaoCurricular.Columns.CargaHoraria)
                nDstr.Fk_Ano = dstr(DistribuicaoCurricular.Columns.Fk_Ano)
                nDstr.Fk_Escola = dstr(DistribuicaoCurricular.Columns.Fk_Escola)
                nDstr.Fk_MatrizModular = nMo.Pk_MatrizModular
                nDstr.Fk_TipoAvaliacao = dstr(DistribuicaoCurricular.Columns.Fk_TipoAvaliacao)
                nDstr.Ordem = dstr(DistribuicaoCurricular.Columns.Ordem)

                nDistribuicaoModular.Add(nDstr)
            Next

        Next


        'TUDO cpiado... agora os modulos:( 
        '1 copiar as discs
        For Each cft In ufcds
            ' Each catalogue UFCD becomes a module. Its Fk_Modulo holds the UFCD key, its
            ' CargaHorariaTotal holds the unit's hours, and its SubCategoria holds the UFCD text.
            Dim nMo = New MatrizModular(0)
            nMo.Fk_Modulo = cft.Pk_Curso_Ufcd
            nMo.Fk_Curso = nCurrriculo.Pk_Curso
            nMo.CargaHorariaTotal = cft.CargaHorariaUnidade
            nMo.SubCategoria = cft.Ufcd
            nMo.Categoria = "Tecnológica"
            nMo.Save()
            nMatrizModular.Add(nMo)

            '3 copiar distribui
            For Each ano In anos
                ' Each new module gets one zero-hour row per school year, with Ordem equal to the
                ' year key. School and evaluation type come from the source course.
                Dim nDstr As New DistribuicaoModular
                nDstr.CargaHoraria = 0
                nDstr.Fk_Ano = ano.Pk_NomeAnoEscolar
                nDstr.Fk_Escola = original.Fk_Escola
                nDstr.Fk_MatrizModular = nMo.Pk_MatrizModular
                nDstr.Fk_TipoAvaliacao = original.Fk_TipoAvaliacao
                nDstr.Ordem = ano.Pk_NomeAnoEscolar

                nDistribuicaoModular.Add(nDstr)
            Next
        Next


        ' A single batch writes the distributions for both the copied modules and the new UFCD
        ' modules.
        nDistribuicaoModular.BatchSave()


        Return nCurrriculo.Pk_Curso
    End Function

    ''' <summary>
    ''' Saves edited hour loads and display settings for an existing curriculum from grid rows. For
    ''' modules, the row's Pk_MatrizCurricular is used as the modular matrix key. When alteraTempos
    ''' is set, the new loads are pushed into the classes of anoLectivo.
    ''' </summary>
    Public Sub GravaDistribuicaoCurricularProfij(distribuicao As List(Of DTODisciplinasTurmasCargasHorariasProfij), anoLectivo As Int32, alteraTempos As Boolean)


        Dim listaPreliminar As New DistribuicaoCurricularCollection
        Dim nlistaPreliminarModular As New DistribuicaoModularCollection

        'matrizes disciplinas que precisam de Updates
        Dim listaMatrizDiscUpdate As New MatrizCurricularCollection
        Dim listaMatrizModUpdate As New MatrizModularCollection

        'cargas  das discs que precisam de Update
        Dim cargasDiscUpdate As New Dictionary(Of String, Int32)
        ' Both dictionaries are keyed "matrixKey#yearKey", for example "12#3", and map to the new
        ' hours. Assigning to an existing key overwrites it, so the last row for a matrix and year
        ' wins.
        Dim cargasModUpdate As New Dictionary(Of String, Int32)

        'processa as listas 
        'ciclo para saber dados 
        For Each drPreLoad In distribuicao
            'disciplina
            If Not drPreLoad.EUmModulo Then 'disc
                ' Rows with no matrix key have nothing stored to update and are skipped.
                If drPreLoad.Pk_MatrizCurricular = 0 Then Continue For
                'cria a matriz.. para update
                Dim matrizUpdate As New MatrizCurricular(drPreLoad.Pk_MatrizCurricular)
                matrizUpdate.MostraDisciplinaNaPauta = drPreLoad.MostraDisciplinaNaPauta
                matrizUpdate.Ordem = drPreLoad.Ordem
                listaMatrizDiscUpdate.Add(matrizUpdate)
                '1 ano
                Dim DistribuicaoUpdate As DistribuicaoCurricular = Nothing
                If drPreLoad.Pk_DistribuicaoCurricular1Ano <> 0 Then
                    DistribuicaoUpdate = New DistribuicaoCurricular(drPreLoad.Pk_DistribuicaoCurricular1Ano)
                    DistribuicaoUpdate.CargaHoraria = drPreLoad.CargaHoraria1Ano
                    listaPreliminar.Add(DistribuicaoUpdate)
                    ' The key is built from the loaded distribution record, not from the grid row,
                    ' so it matches the matrix and year actually stored.
                    cargasDiscUpdate(DistribuicaoUpdate.Fk_MatrizCurricular & "#" & DistribuicaoUpdate.Fk_Ano) = drPreLoad.CargaHoraria1Ano
                End If
                '2 ano
                If drPreLoad.Pk_DistribuicaoCurricular2Ano = 0 Then
                    'nao existia onte... cria agora...
                    If Not listaMatrizDiscUpdate.Contains(matrizUpdate) Then
                        listaMatrizDiscUpdate.Add(matrizUpdate)
                    End If
                    ' A row with no year-2 distribution stops here, so year 3 is never read for
                    ' it.
                    Continue For
                End If

                Dim DistribuicaoUpdate2 As New DistribuicaoCurricular(drPreLoad.Pk_DistribuicaoCurricular2Ano)
                DistribuicaoUpdate2.CargaHoraria = drPreLoad.CargaHoraria2Ano
                listaPreliminar.Add(DistribuicaoUpdate2)
                cargasDiscUpdate(DistribuicaoUpdate2.Fk_MatrizCurricular & "#" & DistribuicaoUpdate2.Fk_Ano) = drPreLoad.CargaHoraria2Ano
                '3 ano
                If drPreLoad.Pk_DistribuicaoCurricular3Ano = 0 Then
                    'nao existia onte... cria agora...
                    listaMatrizDiscUpdate.Add(matrizUpdate)
                    Continue For
                End If

                Dim DistribuicaoUpdate3 As New DistribuicaoCurricular(drPreLoad.Pk_DistribuicaoCurricular3Ano)
                DistribuicaoUpdate3.CargaHoraria = drPreLoad.CargaHoraria3Ano
                listaPreliminar.Add(DistribuicaoUpdate3)
                cargasDiscUpdate(DistribuicaoUpdate3.Fk_MatrizCurricular & "#" & DistribuicaoUpdate3.Fk_Ano) = drPreLoad.CargaHoraria3Ano
                'Agora actualizar tb a da 1 aqui
                If DistribuicaoUpdate IsNot Nothing Then cargasDiscUpdate(DistribuicaoUpdate.Fk_MatrizCurricular & "#" & DistribuicaoUpdate.Fk_Ano) = drPreLoad.CargaHoraria1Ano

            Else 'Modulo
                'ja so existe modulos que nao existem
                If drPreLoad.Pk_MatrizCurricular = 0 Then
                    ' For modules, a missing matrix key skips the row in the same way as for
                    ' disciplines.
                    Continue For
                End If

                'cria a matriz.. para update
                Dim matrizUpdate As New MatrizModular(drPreLoad.Pk_MatrizCurricular)
                matrizUpdate.MostraModuloNaPauta = drPreLoad.MostraDisciplinaNaPauta
                matrizUpdate.Ordem = drPreLoad.Ordem
                listaMatrizModUpdate.Add(matrizUpdate)
                '1 ano
                If drPreLoad.Pk_DistribuicaoCurricular1Ano = 0 Then

                    ' A module with no year-1 distribution is left with only its matrix changes,
                    ' and years 2 and 3 are not examined.
                    Continue For
                End If
                Dim DistribuicaoUpdate = New DistribuicaoModular(drPreLoad.Pk_DistribuicaoCurricular1Ano)
                DistribuicaoUpdate.CargaHoraria = drPreLoad.CargaHoraria1Ano
                nlistaPreliminarModular.Add(DistribuicaoUpdate)

                cargasModUpdate(DistribuicaoUpdate.Fk_MatrizModular & "#" & DistribuicaoUpdate.Fk_Ano) = drPreLoad.CargaHoraria1Ano

                '2 ano
                If drPreLoad.Pk_DistribuicaoCurricular2Ano = 0 Then

                    'nao existia onte... cria agora...
                    If Not listaMatrizModUpdate.Contains(matrizUpdate) Then
                        listaMatrizModUpdate.Add(matrizUpdate)
                    End If

                    Continue For
                End If
                Dim DistribuicaoUpdate2 = New DistribuicaoModular(drPreLoad.Pk_DistribuicaoCurricular2Ano)
                DistribuicaoUpdate2.CargaHoraria = drPreLoad.CargaHoraria2Ano
                nlistaPreliminarModular.Add(DistribuicaoUpdate2)

                cargasModUpdate(DistribuicaoUpdate2.Fk_MatrizModular & "#" & DistribuicaoUpdate2.Fk_Ano) = drPreLoad.CargaHoraria2Ano

                '3 ano
                If drPreLoad.Pk_DistribuicaoCurricular3Ano = 0 Then

                    'nao existia onte... cria agora...
                    listaMatrizModUpdate.Add(matrizUpdate)
                    Continue For
                End If

                Dim DistribuicaoUpdate3 = New DistribuicaoModular(drPreLoad.Pk_DistribuicaoCurricular3Ano)
                DistribuicaoUpdate3.CargaHoraria = drPreLoad.CargaHoraria3Ano
                nlistaPreliminarModular.Add(DistribuicaoUpdate3)

                cargasModUpdate(DistribuicaoUpdate3.Fk_MatrizModular & "#" & DistribuicaoUpdate3.Fk_Ano) = drPreLoad.CargaHoraria3Ano

            End If

        Next

        ' Distribution rows are saved before the matrix rows, and disciplines before modules.
        ' Every loaded row is updated in place rather than inserted.
        listaPreliminar.BatchSave()

        listaMatrizDiscUpdate.BatchSave()

        nlistaPreliminarModular.BatchSave()

        listaMatrizModUpdate.BatchSave()

        '19.02.2020
        'pressupoe q se houve alteracoes na dist curricular isto passou a ser um metodo que actualizava as turmas 
        'correntes para o novo layout
        If alteraTempos Then


            ' Discipline loads update OfertaCurricular and module loads update OfertaModular. An
            ' empty dictionary returns at once inside the call.
            ActualizaCargaHorariaNasTurmas(cargasDiscUpdate, anoLectivo, False)
            ActualizaCargaHorariaNasTurmas(cargasModUpdate, anoLectivo, True)

        End If

    End Sub

    ''' <summary>
    ''' Opens (True) or closes (False) each course in its school's active year, as
    ''' AlteraEstadoCursos does for a given year: an open course starts no later than that year and
    ''' has no end; a closed one ends the year before.
    ''' </summary>
    Public Sub ChangeStateCursos(dCursos As Dictionary(Of Integer, Boolean))
        Dim dados = New CursoCollection
        For Each kvp In dCursos
            Dim c = New DALENSINOBASICO.Curso(kvp.Key)
            Dim anoLectivo = New EnsinoBasico.AnoLectivoService().GetAnoLectivoActivo(c.Fk_Escola)
            ' Opening only moves the start back to the active year when it begins later; it never
            ' moves a start forward.
            If kvp.Value AndAlso c.AnoLectivoInicio > anoLectivo Then c.AnoLectivoInicio = anoLectivo
            c.AnoLectivoFim = If(kvp.Value, 0, anoLectivo - 1)
            dados.Add(c)
        Next

        dados.BatchSave()

    End Sub

    ''' <summary>
    ''' Sets the weekly hours of existing class offers. Each "matrix#year" key, for example "12#3"
    ''' mapped to 6, produces one UPDATE for every class of year 3 in anoLectivo, setting the weekly
    ''' load to 6 where the matrix is 12.
    ''' </summary>
    Public Sub ActualizaCargaHorariaNasTurmas(hashOferta As Dictionary(Of String, Integer), anoLectivo As Int32, isModulo As Boolean)

        ' Returning on an empty dictionary avoids building an IN query with no values.
        If hashOferta.Count = 0 Then Exit Sub

        Dim listAnos As New List(Of Integer)

        For Each str As String In hashOferta.Keys
            ' Only the year part of each key is kept. The string is converted to Integer
            ' implicitly, and repeated years just repeat values in the IN list.
            listAnos.Add(str.Split("#")(1))
        Next
        Dim dtTurmas As DataTable = _
            DB.Select(DALENSINOBASICO.Turma.Columns.Pk_Turma, DALENSINOBASICO.Turma.Columns.Fk_Ano).
            From(DALENSINOBASICO.Turma.Schema).
            Where(DALENSINOBASICO.Turma.Columns.Fk_Ano).
            In(listAnos).And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
            ExecuteDataSet().Tables(0)

        Dim sqls = ""

        If Not isModulo Then
            For Each kvp In hashOferta
                ' Classes are matched on the year part of the key, and the matrix part goes into
                ' the WHERE clause of each UPDATE.
                For Each dr In dtTurmas.Select(DALENSINOBASICO.Turma.Columns.Fk_Ano & " = " & kvp.Key.Split("#")(1))
                    sqls &= "UPDATE " & DALENSINOBASICO.Tables.OfertaCurricular & _
                        " SET " & DALENSINOBASICO.OfertaCurricular.Columns.CargaHorariaSemanal & " = " & kvp.Value & _
                        " WHERE " & DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & CInt(kvp.Key.Split("#")(0)) & _
                        " AND " & DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma & " = " & CInt(dr(DALENSINOBASICO.Turma.Columns.Pk_Turma)) & "; "
                Next
            Next
        Else
            For Each kvp In hashOferta
                ' These literal column names must match the names selected into dtTurmas above.
                For Each dr In dtTurmas.Select("Fk_Ano = " & kvp.Key.Split("#")(1))
                    sqls &= "UPDATE " & DALENSINOBASICO.Tables.OfertaModular & _
                        " SET " & DALENSINOBASICO.OfertaModular.Columns.CargaHorariaSemanal & " = " & kvp.Value & _
                        " WHERE " & DALENSINOBASICO.OfertaModular.Columns.Fk_MatrizModular & " = " & CInt(kvp.Key.Split("#")(0)) & _
                        " AND " & DALENSINOBASICO.OfertaModular.Columns.Fk_Turma & " = " & CInt(dr("Pk_Turma")) & "; "
                Next
            Next

        End If

        ' All UPDATE statements are joined with semicolons and sent in one call, and nothing is
        ' sent when no class matched.
        If sqls <> "" Then

            Dim utilService As New GLOBAL_.UtilService()

            SQL.X(SubsonicProviderHelpers.Basico, sqls, SQL.EmptyParam)

        End If
    End Sub

    ''' <summary>
    ''' Adds the given modular matrices, which the second list holds despite its name, to each
    ''' listed class. For every class and matrix it creates an offer, one shift, and an enrollment
    ''' line for each student of the class.
    ''' </summary>
    Public Sub AdicionaModulosNasTurmasEMatriculaAlunos(lpksTurmas As List(Of Integer), lpksMatrizCurricular As List(Of Integer))
        Dim dtMatriculas As DataTable = DB.Select(Matricula.Columns.Pk_Matricula, Matricula.Columns.Fk_Turma).
            From(Matricula.Schema).
            Where(Matricula.Columns.Fk_Turma).In(lpksTurmas).
            ExecuteDataSet().Tables(0)

        ' Maps an enrollment key to its transit flag, and overrides the per-year default used
        ' below.
        Dim estadosTransita = New EnsinoBasico.MatriculasNovoLayoutService().DaEstadoTransitaPelasMatriculas(dtMatriculas.Distinct(Of Integer)(Matricula.Columns.Pk_Matricula))

        Dim turmas = DB.Select.From(Turma.Schema).Where(Turma.Columns.Pk_Turma).In(lpksTurmas).ExecuteAsCollection(Of TurmaCollection)()

        ' Per-year hours of the requested matrices, limited to the years of the listed classes.
        Dim dtDistribuicao As DataTable = DB.Select(MatrizModular.Columns.Pk_MatrizModular, DistribuicaoModular.Columns.CargaHoraria, DistribuicaoModular.Columns.Fk_Ano).
            From(MatrizModular.Schema).
            InnerJoin(DistribuicaoModular.Fk_MatrizModularColumn, MatrizModular.Pk_MatrizModularColumn).
            Where(MatrizModular.Columns.Pk_MatrizModular).In(lpksMatrizCurricular).
            And(DistribuicaoModular.Columns.Fk_Ano).In(turmas.Select(Function(x) x.Fk_Ano)).
            ExecuteDataSet().Tables(0)

        Dim linhas As New LinhaMatriculaModuloCollection()
        ' TransitaAno defaults to True when the class year key is in this fixed set, and to False
        ' otherwise.
        Dim anosTransita As Integer() = {1, 2, 3, 4, 39, 40, 41}

        For Each tur In turmas
            For Each pkMatriz In lpksMatrizCurricular
                Dim oferta As New OfertaModular()
                Dim distribs = dtDistribuicao.Select(MatrizModular.Columns.Pk_MatrizModular & " = " & pkMatriz & " AND " & DistribuicaoModular.Columns.Fk_Ano & " = " & tur.Fk_Ano)
                Dim carga As Double = 0
                ' Takes the hours from the first matching distribution. With no match, or when the
                ' value can't be read, the offer gets 0 weekly hours.
                If distribs.Length > 0 Then carga = DataRows.[Try](distribs(0), DistribuicaoModular.Columns.CargaHoraria, 0)
                oferta.CargaHorariaSemanal = carga
                oferta.Fk_MatrizModular = pkMatriz
                oferta.Fk_Turma = tur.Pk_Turma
                ' The offer and its shift are saved one at a time, because each later row needs
                ' the key of the one before.
                oferta.Save()

                Dim turno As New OfertaTurnoModulo()
                turno.Fk_OfertaModular = oferta.Pk_OfertaModular
                ' Every new offer gets a single shift, numbered 1, and all of the class's
                ' enrollments go into it.
                turno.Numero = 1
                turno.Save()

                For Each dr In dtMatriculas.Select(Matricula.Columns.Fk_Turma & " = " & tur.Pk_Turma)
                    Dim linha As New LinhaMatriculaModulo()
                    linha.DataSituacaoHasValue = False
                    linha.Fk_Matricula = CInt(dr(Matricula.Columns.Pk_Matricula))
                    linha.Fk_OfertaTurnoModulo = turno.Pk_OfertaTurnoModulo
                    linha.Fk_SituacaoMatricula = 1
                    Dim transita As Boolean = anosTransita.Contains(tur.Fk_Ano)
                    If estadosTransita.ContainsKey(linha.Fk_Matricula) Then transita = estadosTransita(linha.Fk_Matricula)
                    linha.TransitaAno = transita
                    linhas.Add(linha)
                Next
            Next
        Next

        ' Enrollment lines are inserted in one batch after all offers and shifts exist.
        linhas.BatchSave()
    End Sub

    ''' <summary>
    ''' Removes all modules of a curriculum. Distribution rows are deleted first because they point
    ''' to the matrix rows, and the matrix rows are deleted after.
    ''' </summary>
    Public Sub ApagaModulosProfijCurriculo(pkCurriculo As Integer)
        '1 apagar as distribs

        Dim oModulos = DB.Select.From(DALENSINOBASICO.MatrizModular.Schema).
               Where(DALENSINOBASICO.MatrizModular.Columns.Fk_Curso).IsEqualTo(pkCurriculo).
               ExecuteAsCollection(Of DALENSINOBASICO.MatrizModularCollection)()

        Dim nModulos = New List(Of Integer)

        For Each modular In oModulos
            nModulos.Add(modular.Pk_MatrizModular)
        Next

        '2 apagar matriz
        If nModulos.Count > 0 Then
            DB.Delete.From(DALENSINOBASICO.DistribuicaoModular.Schema).Where(DALENSINOBASICO.DistribuicaoModular.Columns.Fk_MatrizModular).In(nModulos).Execute()
        End If


        DALENSINOBASICO.MatrizModular.Delete(DALENSINOBASICO.MatrizModular.Columns.Fk_Curso, pkCurriculo)
    End Sub

    ''' <summary>
    ''' Codigo holds the UFCD catalogue key as text and Descricao holds its UFCD text. The Codigo
    ''' values are what AdicionaUFCDsAoCurso accepts.
    ''' </summary>
    Public Class UFCDMinimal
        Public Property Codigo As String
        Public Property Descricao As String
    End Class

    'retorna a lista de ufcds q nao estao no curso
    Public Function DaUfcdDaAreaQueOcursoAindaNaoTem(idCurso As Integer) As List(Of UFCDMinimal)
        Dim listaFinal As New List(Of UFCDMinimal)

        Dim lResult As New Dictionary(Of String, String)

        '2 obter as ufcd q esta area define
        Dim curso = New DALENSINOBASICO.Curso(idCurso)
        Dim tur = DB.Select.From(DALENSINOBASICO.MatrizModular.Schema).Where(DALENSINOBASICO.MatrizModular.Columns.Fk_Curso).IsEqualTo(idCurso)
        Dim oModulos = tur.ExecuteAsCollection(Of DALENSINOBASICO.MatrizModularCollection)()

        Dim cft = New DALMISI.Cursos_UfcdCollection().Where(DALMISI.Cursos_Ufcd.Columns.CodigoReferencia, curso.Fk_CEFAreaFormacao).Load()

        ' These are the UFCD keys already linked to the course, since Fk_Modulo holds a catalogue
        ' key for modules added from UFCDs.
        Dim idsDasUFCDsQueJaTenho = oModulos.Distinct(Function(x) x.Fk_Modulo)

        '3 as q faltam
        For Each cf In cft.Where(Function(x) Not idsDasUFCDsQueJaTenho.Contains(x.Pk_Curso_Ufcd))
            ' Dictionary.Add throws if the catalogue returns the same key twice.
            lResult.Add(cf.Pk_Curso_Ufcd.ToString(), cf.Ufcd)
        Next

        '4 transferir para o result
        For Each forAsk In lResult
            Dim nInstal As New UFCDMinimal()
            nInstal.Codigo = forAsk.Key
            nInstal.Descricao = forAsk.Value
            listaFinal.Add(nInstal)
        Next


        Return listaFinal

    End Function

    ''' <summary>
    ''' Creates one module for each requested UFCD key that the course does not use yet, with
    ''' zero-hour distributions for every year of the course's teaching level. Keys already in use
    ''' are ignored, so repeating a call adds nothing twice.
    ''' </summary>
    Public Sub AdicionaUFCDsAoCurso(idCurso As Integer, idsUFCDs As IEnumerable(Of String))
        '1 obter as ufcd que ainda nao estamos a usar no curso
        Dim curso = New DALENSINOBASICO.Curso(idCurso)
        Dim tur = DB.Select.From(DALENSINOBASICO.MatrizModular.Schema).Where(DALENSINOBASICO.MatrizModular.Columns.Fk_Curso).IsEqualTo(idCurso)
        Dim oModulos = tur.ExecuteAsCollection(Of DALENSINOBASICO.MatrizModularCollection)()

        ' The catalogue rows are loaded by the keys given as strings, such as the Codigo values
        ' from DaUfcdDaAreaQueOcursoAindaNaoTem.
        Dim cft = DALMISI.DB.Select.From(DALMISI.Cursos_Ufcd.Schema).Where(DALMISI.Cursos_Ufcd.Columns.Pk_Curso_Ufcd).In(idsUFCDs).ExecuteAsCollection(Of DALMISI.Cursos_UfcdCollection)()

        Dim idsDasUFCDsQueJaTenho = oModulos.Distinct(Function(x) x.Fk_Modulo)

        '2 obter anos do curso
        Dim anos = DALIDENT.DB.Select.From(DALIDENT.NomeAnoEscolar.Schema).Where(DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino).IsEqualTo(curso.Fk_NivelEnsino).ExecuteAsCollection(Of DALIDENT.NomeAnoEscolarCollection)()

        Dim nDistriumc As New DistribuicaoModularCollection()

        'se não se encontram já no curso
        For Each cf In cft.Where(Function(x) Not idsDasUFCDsQueJaTenho.Contains(x.Pk_Curso_Ufcd))
            Dim nMo = New MatrizModular(0)
            nMo.Fk_Modulo = cf.Pk_Curso_Ufcd
            nMo.Fk_Curso = idCurso
            nMo.CargaHorariaTotal = cf.CargaHorariaUnidade
            nMo.SubCategoria = cf.Ufcd
            nMo.Categoria = "Tecnológica"
            ' Saving here gives Pk_MatrizModular, which the year rows below use.
            nMo.Save()

            'criar a distribuicao... nao tem nada
            Dim idLinha As Integer = nMo.Pk_MatrizModular
            '3 copiar distribui
            For Each ano In anos
                Dim nDstr = New DistribuicaoModular()
                nDstr.CargaHoraria = 0
                nDstr.Fk_Ano = ano.Pk_NomeAnoEscolar
                nDstr.Fk_Escola = curso.Fk_Escola
                nDstr.Fk_MatrizModular = idLinha
                nDstr.Fk_TipoAvaliacao = curso.Fk_TipoAvaliacao
                ' As in CriaCurriculo, the order of each year row equals its year key. School and
                ' evaluation type come from the course itself.
                nDstr.Ordem = ano.Pk_NomeAnoEscolar
                nDistriumc.Add(nDstr)
            Next
        Next
        ' All new year rows are inserted together once every module exists.
        nDistriumc.BatchSave()

    End Sub


End Class
End Namespace
