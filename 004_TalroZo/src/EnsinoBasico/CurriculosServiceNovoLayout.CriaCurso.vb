' Reads and creates school curricula. The two list functions first load a course's active subjects
' from the curricular matrix, ordered by Ordem. A second query then fetches every curricular
' distribution for those matrix keys. Each subject's distributions are folded into per-year
' workload and key pairs, and one DTO is built per subject in matrix order.
' CriaCursoComBaseEmClass saves a new non-official course, then saves one matrix row per subject,
' and batches the distributions, which depend on keys produced by those earlier saves.
' CriaCurriculo resolves an official course by internal code before creating a curriculum from it.
Imports System.Data.Common
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Enumeradores
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.Cursos
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
Partial Public Class CurriculosServiceNovoLayout

    ''' <summary>
    ''' Dada a Pk de um curso, retorna a lista de disciplinas de um currículo e das respectivas cargas hórarias
    ''' </summary>
    Public Function DaListaDisciplinasECargaHorariaPREAngola(ByVal idCurso As Integer) As List(Of DALDTOs.DTODisciplinasTurmasPreAngola)
        Dim _list As New List(Of DALDTOs.DTODisciplinasTurmasPreAngola)

        ' Inner join with Disciplina supplies the subject name; rows with DisciplinaActiva equal
        ' to 0 are excluded. Ordering by Ordem here fixes the order of the returned list.
        Dim tabelaMatriz As DataTable = DB.Select(MatrizCurricular.Columns.Fk_Curso, _
                                                     MatrizCurricular.Columns.Fk_Disciplina, _
                                                     Disciplina.Columns.NomeExtenso, _
                                                     MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, _
                                                     MatrizCurricular.Columns.Pk_MatrizCurricular,
                                                     MatrizCurricular.Columns.Ordem,
                                                     MatrizCurricular.Columns.MostraDisciplinaNaPauta) _
                                                       .From(Disciplina.Schema) _
                                                       .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
                                                       .Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso) _
                                                       .And(MatrizCurricular.Columns.DisciplinaActiva).IsNotEqualTo(0) _
                                                       .OrderAsc(MatrizCurricular.Columns.Ordem) _
                                                       .ExecuteDataSet.Tables(0)

        ' Distinct matrix keys feed a single IN query, so distributions are fetched in one round
        ' trip rather than once per subject.
        Dim idsMatrizCurricular = tabelaMatriz.Distinct(Of Integer)(MatrizCurricular.Columns.Pk_MatrizCurricular)

        ' Sorted by Ordem: when a subject has several distributions for the same year, the later
        ' one overwrites the earlier in the Select Case below, so the highest Ordem wins.
        Dim distribuicaoCurriculares = DB.Select() _
                                        .From(DistribuicaoCurricular.Schema) _
                                        .Where(DistribuicaoCurricular.Columns.Fk_MatrizCurricular).In(idsMatrizCurricular) _
                                        .OrderAsc(DistribuicaoCurricular.Columns.Ordem) _
                                        .ExecuteDataSet()

        ' The workload and key variables are reset for every subject, so a year with no
        ' distribution reports workload 0 and key 0.
        For Each row As DataRow In tabelaMatriz.Rows
            Dim c7Ano As Double = 0
            Dim c8Ano As Double = 0
            Dim c9Ano As Double = 0
            Dim c10Ano As Double = 0
            Dim c11Ano As Double = 0
            Dim c12Ano As Double = 0
            Dim pk7 As Integer = 0
            Dim pk8 As Integer = 0
            Dim pk9 As Integer = 0
            Dim pk10 As Integer = 0
            Dim pk11 As Integer = 0
            Dim pk12 As Integer = 0
            Dim pkTipoAvaliacao As Integer = 0

            ' DataTable.Select filters the cached distributions in memory with an expression built
            ' from the integer matrix key, for example "<column> = 12".
            Dim distCurriculares As DataRow() = _
            distribuicaoCurriculares.Tables(0).Select(DistribuicaoCurricular.Columns.Fk_MatrizCurricular & " = " & CInt(row(MatrizCurricular.Columns.Pk_MatrizCurricular)))

            For Each distRow As DataRow In distCurriculares

                ' A null workload becomes 0.0 through Try instead of failing the conversion.
                Dim carga As Double = distRow.Try(DistribuicaoCurricular.Columns.CargaHoraria, 0.0)
                Dim pk As Integer = distRow(DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular)
                ' Overwritten on each distribution, so the DTO receives the evaluation type of the
                ' last distribution seen, or 0 when the subject has none.
                pkTipoAvaliacao = distRow(DistribuicaoCurricular.Columns.Fk_TipoAvaliacao)


                ' Each Fk_Ano value listed fills the year slot named by the variables it assigns;
                ' rows with any other year value are read but ignored.
                Select Case CType(distRow(DistribuicaoCurricular.Columns.Fk_Ano), Integer)
                    Case 63
                        c7Ano = carga
                        pk7 = pk
                    Case 64
                        c8Ano = carga
                        pk8 = pk
                    Case 65
                        c9Ano = carga
                        pk9 = pk
                    Case 66
                        c10Ano = carga
                        pk10 = pk
                    Case 67
                        c11Ano = carga
                        pk11 = pk
                    Case 68
                        c12Ano = carga
                        pk12 = pk
                End Select

            Next

            ' A DBNull in MostraDisciplinaNaPauta becomes False; the other matrix fields are
            ' passed as raw column values.
            _list.Add(New DALDTOs.DTODisciplinasTurmasPreAngola(row(MatrizCurricular.Columns.Fk_Curso),
                                                                row(MatrizCurricular.Columns.Fk_Disciplina),
                                                                row(Disciplina.Columns.NomeExtenso),
                                                                row(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar),
                                                                row(MatrizCurricular.Columns.Pk_MatrizCurricular),
                                                                c7Ano,
                                                                pk7,
                                                                c8Ano,
                                                                pk8,
                                                                c9Ano,
                                                                pk9,
                                                                c10Ano,
                                                                pk10,
                                                                c11Ano,
                                                                pk11,
                                                                c12Ano,
                                                                pk12, row(MatrizCurricular.Columns.Ordem), pkTipoAvaliacao, If(row(MatrizCurricular.Columns.MostraDisciplinaNaPauta) IsNot DBNull.Value, CBool(row(MatrizCurricular.Columns.MostraDisciplinaNaPauta)), False)))
        Next

        Return _list
    End Function

    ''' <summary>
    ''' Retorna colecção de disciplinas e respectivas cargas horárias de um curso 
    ''' </summary>
    Public Function DaListaDisciplinasECargaHorariaCresce(ByVal pkCurso As Integer) _
                    As List(Of DTODisciplinasTurmasCresce)
        Dim _list As New List(Of DTODisciplinasTurmasCresce)

        ' Each column is aliased to a short name so the rows below can be read with literal names
        ' such as "Pk_MatrizCurricular".
        Dim tabelaMatriz As DataTable = DB.Select(MatrizCurricular.Columns.Fk_Curso + " Fk_Curso",
                                                     MatrizCurricular.Columns.Fk_Disciplina + " Fk_Disciplina",
                                                     Disciplina.Columns.NomeExtenso + " NomeExtenso",
                                                     MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar + " Fk_GrupoOpcaoDisciplinar",
                                                     MatrizCurricular.Columns.Pk_MatrizCurricular + " Pk_MatrizCurricular",
                                                     MatrizCurricular.Columns.Ordem + " Ordem",
                                                     MatrizCurricular.Columns.MostraDisciplinaNaPauta + " MostraDisciplinaNaPauta",
                                                     MatrizCurricular.Columns.MostraEmRegistosAvaliacao + " MostraEmRegistosAvaliacao") _
                                                       .From(Disciplina.Schema) _
                                                       .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
                                                       .Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(pkCurso) _
                                                       .And(MatrizCurricular.Columns.DisciplinaActiva).IsNotEqualTo(0) _
                                                       .OrderAsc(MatrizCurricular.Columns.Ordem) _
                                                       .ExecuteDataSet.Tables(0)

        Dim idsMatrizCurricular = tabelaMatriz.Distinct(Of Integer)("Pk_MatrizCurricular")

        ' Loaded as a typed collection with no ordering, so when one year appears twice for a
        ' subject, which row wins depends on the order the database returns.
        Dim distribuicaoCurriculares = DB.Select() _
                                        .From(DistribuicaoCurricular.Schema) _
                                        .Where(DistribuicaoCurricular.Columns.Fk_MatrizCurricular).In(idsMatrizCurricular) _
                                        .ExecuteAsCollection(Of DistribuicaoCurricularCollection)

        ' Used for typed reads with fallback values when a column holds null or cannot be
        ' converted.
        Dim utilService As New GLOBAL_.UtilService
        For Each row As DataRow In tabelaMatriz.Rows
            Dim cargaHoraria7 As Double = 0
            Dim cargaHoraria8 As Double = 0
            Dim cargaHoraria9 As Double = 0
            Dim pkDistrCurric7 As Integer = 0
            Dim pkDistrCurric8 As Integer = 0
            Dim pkDistrCurric9 As Integer = 0
            Dim pkTipoAvaliacao As Integer = 0
            Dim pkMatriz As Integer = CInt(row("Pk_MatrizCurricular"))

            ' Scans the whole collection for each subject, so the cost grows with subjects times
            ' distributions.
            For Each distRow In distribuicaoCurriculares.Where(Function(d) d.Fk_MatrizCurricular = pkMatriz)
                pkTipoAvaliacao = distRow.Fk_TipoAvaliacao
                ' Only three Fk_Ano values are recognised, filling the slots named 7, 8 and 9;
                ' others are skipped.
                Select Case distRow.Fk_Ano
                    Case 39

                        cargaHoraria7 = distRow.CargaHoraria
                        pkDistrCurric7 = distRow.Pk_DistribuicaoCurricular

                    Case 40

                        cargaHoraria8 = distRow.CargaHoraria
                        pkDistrCurric8 = distRow.Pk_DistribuicaoCurricular

                    Case 41

                        cargaHoraria9 = distRow.CargaHoraria
                        pkDistrCurric9 = distRow.Pk_DistribuicaoCurricular

                End Select
            Next

            ' Missing values fall back to 0 for keys and Ordem; MostraDisciplinaNaPauta falls back
            ' to False, whereas MostraEmRegistosAvaliacao falls back to True.
            _list.Add(New DTODisciplinasTurmasCresce(row.Try("Fk_Curso", 0),
                                                    row.Try("Fk_Disciplina", 0),
                                                    row.Try("NomeExtenso"),
                                                    row.Try("Fk_GrupoOpcaoDisciplinar", 0),
                                                    row.Try("Pk_MatrizCurricular", 0),
                                                    cargaHoraria7,
                                                    pkDistrCurric7,
                                                    cargaHoraria8,
                                                    pkDistrCurric8,
                                                    cargaHoraria9,
                                                    pkDistrCurric9,
                                                    utilService.TryGetValue(Of Integer)(row("Ordem"), 0),
                                                    pkTipoAvaliacao,
                                                    utilService.TryGetValue(Of Boolean)(row("MostraDisciplinaNaPauta"), False),
                                                    utilService.TryGetValue(Of Boolean)(row("MostraEmRegistosAvaliacao"), True)))


        Next

        Return _list
    End Function

    ''' <summary>
    ''' Only a course flagged as official (CursoOficial not 0) with the given internal code is used
    ''' as the source.
    ''' </summary>
    Public Function CriaCurriculo(ByVal codigoInternoOficialParaCopiar As Integer, ByVal anolectivo As Integer, ByVal utilizador As String) As Integer
        'Obter o nome do curso oficial a copiar.
        Dim cursoOficial = DB.Select.From(DALENSINOBASICO.Curso.Schema).Where(DALENSINOBASICO.Curso.Columns.Codigo_Interno).IsEqualTo(codigoInternoOficialParaCopiar).And(DALENSINOBASICO.Curso.Columns.CursoOficial).IsNotEqualTo(0).ExecuteSingle(Of DALENSINOBASICO.Curso)
        Dim serviceTurmaNL As New TurmaServiceNovoLayout
        ' The level flags decide which text names the new curriculum: CEF courses pass their Nome,
        ' all others pass their DecretoLei.
        Dim niveis As Dictionary(Of NivelEnsino, Boolean) = serviceTurmaNL.VerificaNivel(cursoOficial.Fk_NivelEnsino)
        Dim isNivelCEF = niveis(NivelEnsino.CEF)
        Return CriaCurriculo(cursoOficial.Pk_Curso, If(isNivelCEF, cursoOficial.Nome, cursoOficial.DecretoLei), anolectivo, utilizador, 0)
    End Function


    Public Sub CriaCursoComBaseEmClass(ByVal idCodInterno As Integer, ByVal nomeCurriculo As String, ByVal anolectivo As Integer, ByVal utilizador As String)

        ' First throws InvalidOperationException when no course matches the internal code.
        Dim curso = New Cursos.Curso().CursosByListOfIDs(New List(Of Integer) From {idCodInterno}).First
        CriaCursoComBaseEmClass(curso, nomeCurriculo, anolectivo, utilizador)
    End Sub

    Public Sub CriaCursoComBaseEmClass(ByVal curso As Cursos.Curso, ByVal nomeCurriculo As String, ByVal anolectivo As Integer, ByVal utilizador As String)
        ' The user name is cut to 50 characters before every save; Left returns shorter names
        ' unchanged.
        Dim utilizadorFunc = Left(utilizador, 50)
        Dim _curso As New DALENSINOBASICO.Curso

        'Nome limitado a 50 caracteres.
        Dim decretoLei = nomeCurriculo.Substring(0, If(nomeCurriculo.Length > 50, 50, nomeCurriculo.Length))

        Dim isArtisticoBAsicoIntegrado = CursoArtisticoHelper.isArtisticoBAsicoIntegrado(curso.ID)
        Dim isArtistico = CursoArtisticoHelper.isArtistico(curso.ID)
        Dim isCEBI = curso.Nivel = NivelEnsinoAN.PrimeiroCicloEnsinoBasico

        ' Starts at 2; the second and third cycles switch it to 1, and the first cycle to 5. The
        ' CEBI check runs last, so it takes precedence.
        Dim idTipoAvaliacao = 2 'anual

        If curso.Nivel.IsIn(NivelEnsinoAN.SegundoCicloEnsinoBasico, NivelEnsinoAN.TerceiroCicloEnsinoBasico) Then idTipoAvaliacao = 1 'semestral
        If (isCEBI) Then idTipoAvaliacao = 5

        ' A non-blank DecretoLei on the source course replaces the truncated curriculum name, and
        ' it is not itself cut to 50 characters.
        If (Not String.IsNullOrWhiteSpace(curso.DecretoLei)) Then
            decretoLei = curso.DecretoLei
        End If

        _curso.Abreviatura = ""
        _curso.Codigo_Interno = curso.ID
        _curso.CursoOficial = False
        _curso.DecretoLei = decretoLei
        _curso.Fk_CEFAreaFormacao = 0
        _curso.Fk_Escola = 1
        _curso.Fk_NivelEnsino = curso.Nivel
        _curso.Fk_TipoAvaliacao = idTipoAvaliacao
        ' Artistic courses take the curriculum name passed in; all other courses keep the source
        ' course's name.
        _curso.Nome = If(isArtistico, nomeCurriculo, curso.Nome)
        _curso.SaidaProfissional = ""
        _curso.CurriculoAcores = False
        _curso.AnoLectivoInicio = anolectivo
        _curso.AnoLectivoFim = 0
        _curso.Fk_ProfessorDirectorCurso = 0
        ' Saved first, because every matrix row below needs the generated Pk_Curso.
        _curso.Save(utilizadorFunc)


        Dim colDistCurric As New DistribuicaoCurricularCollection
        Dim colMatrizCurric As New MatrizCurricularCollection

        For Each disc In curso.Disciplinas
            Dim _matriz As New MatrizCurricular

            Dim idGrupo = CType(disc.IDGrupo, Integer)

            ' For integrated artistic basic courses the subject group is cleared to 0, except LE1
            ' and LE2. In the third cycle, LE1 maps to 22 and LE2 to 24; in the second cycle only
            ' LE1 is kept, as 22.
            If isArtisticoBAsicoIntegrado Then
                idGrupo = 0
                If curso.Nivel = NivelEnsinoAN.TerceiroCicloEnsinoBasico Then
                    If disc.IDGrupo = Grupo.LE1 Then
                        idGrupo = 22
                    ElseIf disc.IDGrupo = Grupo.LE2 Then
                        idGrupo = 24
                    End If
                ElseIf curso.Nivel = NivelEnsinoAN.SegundoCicloEnsinoBasico Then
                    If disc.IDGrupo = Grupo.LE1 Then idGrupo = 22
                End If

            End If

            _matriz.CargaHorariaTotal = 1
            _matriz.Categoria = ""
            _matriz.Fk_Curso = _curso.Pk_Curso
            _matriz.Fk_Disciplina = disc.IDDisciplina
            _matriz.Fk_GrupoOpcaoDisciplinar = idGrupo
            ' A subject order of 0 falls back to the course ID; for example, with order 0 and
            ' course ID 7, Ordem becomes 7.
            _matriz.Ordem = If(disc.Ordem = 0, curso.ID, disc.Ordem)
            _matriz.SubCategoria = ""
            _matriz.MostraDisciplinaNaPauta = True
            _matriz.MostraEmRegistosAvaliacao = True
            _matriz.DisciplinaActiva = True

            ' Saved one at a time, inside the loop, so Pk_MatrizCurricular is set before the
            ' distributions reference it.
            _matriz.Save(utilizadorFunc)
            colMatrizCurric.Add(_matriz)

            For Each dist In disc.Distribuicao

                ' A zero workload is skipped unless the course is both CEBI and artistic. For
                ' example, a CEBI non-artistic course makes Not isArtistico true, so a zero row is
                ' skipped.
                If dist.Carga = 0 AndAlso (Not isCEBI OrElse Not isArtistico) Then Continue For 'carga à 0 não interessa guardar. =! Cursos CEBI de artes

                Dim _distrib As New DistribuicaoCurricular
                _distrib.CargaHoraria = dist.Carga
                _distrib.Fk_Ano = dist.Ano.ID
                _distrib.Fk_Escola = 1
                _distrib.Fk_MatrizCurricular = _matriz.Pk_MatrizCurricular
                _distrib.Fk_TipoAvaliacao = idTipoAvaliacao
                colDistCurric.Add(_distrib)
            Next
        Next
        ' All distributions are written in one batch after the loop. If that save fails, the
        ' course and matrix rows saved earlier remain stored.
        colDistCurric.BatchSave(utilizadorFunc)
    End Sub

    ''' <summary>
    ''' True when any of CEF, Vocacional, Profissionalizante or Licenciatura is flagged; the
    ''' dictionary indexer throws KeyNotFoundException if one of these keys is absent.
    ''' </summary>
    Public Function UsaAnoLectivoTermoCurso(ByVal niveis As Dictionary(Of NivelEnsino, Boolean)) As Boolean
        Return (niveis(NivelEnsino.CEF) OrElse niveis(NivelEnsino.Vocacional) OrElse niveis(NivelEnsino.Profissionalizante)) OrElse niveis(NivelEnsino.Licenciatura)
    End Function
End Class
End Namespace
