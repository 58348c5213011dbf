' Identifies free courses by comparing values with fixed identifiers, and loads their curricular
' data through SubSonic queries. The Is* checks each compare one value with a shared constant; the
' class-based check first resolves the course's internal code through CurriculosService.
' DaListaDisciplinasECargaHoraria runs two queries, one for a course's active matrix subjects and
' one for all their distributions, then matches them in memory to build one DTO per subject.
' DaIdsMatriculaCursosLivres filters a student's enrollments by IdAno.
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports SubSonic
Imports TalroZo.DALDTOs

Public Class CursoLivreService

#Region " Variables "

    ''' <summary>
    ''' The Is* checks and the queries below test against these constants, so changing one changes
    ''' which rows count as a free course throughout this class.
    ''' </summary>
    Public Const CodigoInterno As Int32 = 710
    Public Const TipoNivelEnsino As String = "440"
    Public Const IdNivelEnsino As Int32 = 48
    Public Const IdAno As Int32 = 108

#End Region

#Region " Methods "

    Public Shared Function IsCursoLivre(ByVal codigoInterno As Int32) As Boolean
        Return CursoLivreService.CodigoInterno = codigoInterno
    End Function

    ''' <summary>
    ''' Two steps: the class's course internal code is fetched first and then compared with
    ''' CodigoInterno, so the result depends on CurriculosService resolving that code.
    ''' </summary>
    Public Shared Function IsCursoLivreByIdTurma(ByVal idTurma As Int32) As Boolean
        Dim codigoInternoCurso As Int32 = TalroZo.EnsinoBasico.CurriculosService.GetCodigoInternoCursoDaTurma(idTurma)
        Return CursoLivreService.IsCursoLivre(codigoInternoCurso)
    End Function

    Public Shared Function IsCursoLivreByIdNivelEnsino(ByVal idNivelEnsino As Int32) As Boolean
        Return CursoLivreService.IdNivelEnsino = idNivelEnsino
    End Function

    Public Shared Function IsCursoLivreByIdAno(ByVal idAno As Int32) As Boolean
        Return CursoLivreService.IdAno = idAno
    End Function

    'página 473 PDF - servicoUtil.getDisciplinasTurmaCursoLivre
    Public Shared Function DaListaDisciplinasECargaHoraria(ByVal idCurso As Int32) As List(Of DTODisciplinasTurmaCursoLivre)
        Dim disciplinas As New List(Of DTODisciplinasTurmaCursoLivre)

        ' Only rows with DisciplinaActiva = 1 are kept, ordered by Ordem, so the returned list
        ' follows that order.
        Dim dtDisciplinas As DataTable = DB.Select(MatrizCurricular.Columns.Fk_Curso, MatrizCurricular.Columns.Fk_Disciplina, Disciplina.Columns.NomeExtenso, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, MatrizCurricular.Columns.Pk_MatrizCurricular, MatrizCurricular.Columns.Ordem, MatrizCurricular.Columns.MostraDisciplinaNaPauta, MatrizCurricular.Columns.MostraEmRegistosAvaliacao) _
                                     .From(Disciplina.Schema) _
                                     .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
                                     .Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso) _
                                     .And(MatrizCurricular.Columns.DisciplinaActiva).IsEqualTo(1) _
                                     .OrderAsc(MatrizCurricular.Columns.Ordem) _
                                     .ExecuteDataSet().Tables(0)

        ' These matrix keys feed the In filter of the next query, which fetches every distribution
        ' for the course in one round trip instead of one per subject.
        Dim distinctMatrizCurricular As List(Of Int32) = dtDisciplinas.Distinct(Of Int32)(MatrizCurricular.Columns.Pk_MatrizCurricular)

        Dim dsDistribuicaoCurricular As DataSet = DB.Select() _
                                                               .From(DistribuicaoCurricular.Schema) _
                                                               .Where(DistribuicaoCurricular.Columns.Fk_MatrizCurricular).In(distinctMatrizCurricular) _
                                                               .OrderAsc(DistribuicaoCurricular.Columns.Ordem) _
                                                               .ExecuteDataSet()

        Dim serviceUtil As New TalroZo.GLOBAL_.UtilService()

        For Each disciplinasTurma As DataRow In dtDisciplinas.Rows
            Dim cargaHoraria As Double = 0D
            Dim idDistribuicaoCurricular As Int32 = 0
            Dim idTipoAvaliacao As Int32 = 0
            Dim colunaFiltro As String = DistribuicaoCurricular.Columns.Fk_MatrizCurricular
            Dim idValorFiltro As Int32 = disciplinasTurma.Try(MatrizCurricular.Columns.Pk_MatrizCurricular, 0)

            ' Filters the already loaded distributions in memory to this matrix row. The key is an
            ' integer, so concatenation gives an expression such as "Fk_MatrizCurricular = 5".
            Dim dr As DataRow() = dsDistribuicaoCurricular.Tables(0).Select(colunaFiltro & " = " & idValorFiltro)

            ' Every matching row overwrites idTipoAvaliacao whatever its year, but hours and
            ' distribution id come only from rows whose Fk_Ano equals IdAno, and the last such row
            ' wins. Example: rows (Ano 107, 30 h, tipo 2) then (Ano 108, 45 h, tipo 3) give 45 h
            ' and tipo 3; in reverse order they give 45 h and tipo 2. With no year match, hours
            ' and id stay 0.
            For Each drLinha As DataRow In dr
                Dim cargaHorariaUnica As Double = drLinha.Try(Of Double)(DistribuicaoCurricular.Columns.CargaHoraria, 0D)
                ' This column is read without a Try fallback, so it must hold a value.
                Dim idDistribuicaoCurricularUnica As Int32 = drLinha(DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular)
                idTipoAvaliacao = drLinha.Try(DistribuicaoCurricular.Columns.Fk_TipoAvaliacao, 0)
                Dim idAnoTemp As Int32 = drLinha.Try(DistribuicaoCurricular.Columns.Fk_Ano, 0)
                If idAnoTemp = CursoLivreService.IdAno Then
                    cargaHoraria = cargaHorariaUnica
                    idDistribuicaoCurricular = idDistribuicaoCurricularUnica
                End If
            Next

            ' Missing columns fall back to 0 or an empty name. When the flag values cannot be read
            ' as Boolean, the pauta flag falls back to False and the evaluation-records flag to
            ' True.
            disciplinas.Add(New DTODisciplinasTurmaCursoLivre(disciplinasTurma.Try(MatrizCurricular.Columns.Fk_Curso, 0),
                                                              disciplinasTurma.Try(MatrizCurricular.Columns.Fk_Disciplina, 0),
                                                              disciplinasTurma.Try(Of String)(Disciplina.Columns.NomeExtenso, ""),
                                                              disciplinasTurma.Try(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0),
                                                              idValorFiltro,
                                                              cargaHoraria,
                                                              idDistribuicaoCurricular,
                                                              disciplinasTurma.Try(MatrizCurricular.Columns.Ordem, 0),
                                                              idTipoAvaliacao,
                            serviceUtil.TryGetValue(Of Boolean)(disciplinasTurma(MatrizCurricular.Columns.MostraDisciplinaNaPauta), False),
                            serviceUtil.TryGetValue(Of Boolean)(disciplinasTurma(MatrizCurricular.Columns.MostraEmRegistosAvaliacao), True)
                                                              ))
        Next

        Return disciplinas
    End Function

    Public Shared Function DaIdsMatriculaCursosLivres(idAluno As Int32, anoLetivo As Int32) As List(Of Integer)
        'página 604 - matriculaCursoLivreService.getIdsMatriculaCursosLivres

        Dim dbMatriculas As DataTable = DB.Select(Matricula.Columns.Pk_Matricula) _
            .From(Matricula.Schema) _
            .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
            .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
            .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
            .And(Turma.Columns.Fk_Ano).IsEqualTo(CursoLivreService.IdAno) _
            .ExecuteDataSet().Tables(0)

        ' This literal has to match the name of the selected Pk_Matricula column.
        Return dbMatriculas.Distinct(Of Int32)("Pk_Matricula")

    End Function

#End Region

End Class

''' <summary>
''' Flat result row built by DaListaDisciplinasECargaHoraria; CargaHoraria and
''' IdDistribuicaoCurricular are 0 when no distribution for IdAno exists.
''' </summary>
Public Class DTODisciplinasTurmaCursoLivre
    Public Property IdCurso As Int32
    Public Property IdDisciplina As Int32
    Public Property NomeExtenso As String
    Public Property IdGrupoOpcaoDisciplinar As Int32
    Public Property IdMatrizCurricular As Int32
    Public Property CargaHoraria As Double
    Public Property IdDistribuicaoCurricular As Int32
    Public Property Ordem As Int32
    Public Property IdTipoAvaliacao As Int32

    Public Property MostraDisciplinaNaPauta As Boolean

    ''' <summary>
    ''' The only constructor assigns this property, so its True initializer is replaced on every
    ''' instance.
    ''' </summary>
    Public Property MostraEmRegistosAvaliacao As Boolean = True

    Public Sub New(idCurso As Int32, idDisciplina As Int32, nomeExtenso As String, idGrupoOpcaoDisciplinar As Int32, idMatrizCurricular As Int32, cargaHoraria As Double, idDistribuicaoCurricular As Int32, ordem As Int32, idTipoAvaliacao As Int32, mostraDisciplinaPauta As Boolean, mostraEmRegistosAvaliacao As Boolean)
        Me.IdCurso = idCurso
        Me.IdDisciplina = idDisciplina
        Me.NomeExtenso = nomeExtenso
        Me.IdGrupoOpcaoDisciplinar = idGrupoOpcaoDisciplinar
        Me.IdMatrizCurricular = idMatrizCurricular
        Me.CargaHoraria = cargaHoraria
        Me.IdDistribuicaoCurricular = idDistribuicaoCurricular
        Me.Ordem = ordem
        Me.IdTipoAvaliacao = idTipoAvaliacao
        Me.MostraDisciplinaNaPauta = mostraDisciplinaPauta
        Me.MostraEmRegistosAvaliacao = mostraEmRegistosAvaliacao
    End Sub

End Class
