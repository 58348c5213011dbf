Imports InovarDal
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico

    ''' <summary>
    ''' The course (curriculum) of a class: a class has no course of its own, it reaches it through its curricular
    ''' offers (M_OfertaCurricular), whose matrix rows (M_MatrizCurricular) belong to one course.
    ''' </summary>
    Partial Public Class CurriculosService

        ''' <summary>
        ''' The course of the class's curricular offers; a class with no offer gives an empty DTOCursoTurma (PK_Curso 0).
        ''' </summary>
        Public Function DaCursoDaTurma(pkTurma As Integer) As DALDTOs.DTOCursoTurma
            ' The columns are aliased so that Try can read them by plain name below. The path goes
            ' from course to matrix row to offer of the class. TOP 1 keeps only the first row
            ' returned; the query sets no order when the offers reach more than one course.
            Dim dt = DALENSINOBASICO.DB.Select("TOP 1 " & DALENSINOBASICO.Curso.Pk_CursoColumn.QualifiedName & " Pk_Curso",
                                               DALENSINOBASICO.Curso.DecretoLeiColumn.QualifiedName & " DecretoLei",
                                               DALENSINOBASICO.Curso.NomeColumn.QualifiedName & " Nome",
                                               DALENSINOBASICO.Curso.Fk_NivelEnsinoColumn.QualifiedName & " Fk_NivelEnsino",
                                               DALENSINOBASICO.Curso.AnoLectivoInicioColumn.QualifiedName & " AnoLectivoInicio",
                                               DALENSINOBASICO.Curso.AnoLectivoFimColumn.QualifiedName & " AnoLectivoFim",
                                               DALENSINOBASICO.Curso.Codigo_InternoColumn.QualifiedName & " Codigo_Interno",
                                               DALENSINOBASICO.Curso.Fk_ProfessorDirectorCursoColumn.QualifiedName & " Fk_ProfessorDirectorCurso") _
                     .From(DALENSINOBASICO.Curso.Schema) _
                     .InnerJoin(DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn, DALENSINOBASICO.Curso.Pk_CursoColumn) _
                     .InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                     .Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                     .ExecuteDataSet().Tables(0)
            ' With no offer, every field is zero or empty, in the constructor's order: key,
            ' decree, name, level, start, end, internal code, course director.
            If dt.Rows.Count = 0 Then Return New DALDTOs.DTOCursoTurma(0, "", "", 0, 0, 0, 0, 0)
            Dim r = dt.Rows(0)
            ' Null columns become 0 or "" through the Try defaults.
            Return New DALDTOs.DTOCursoTurma(r.Try("Pk_Curso", 0), r.Try("DecretoLei", ""), r.Try("Nome", ""), r.Try("Fk_NivelEnsino", 0),
                                             r.Try("AnoLectivoInicio", 0), r.Try("AnoLectivoFim", 0), r.Try("Codigo_Interno", 0), r.Try("Fk_ProfessorDirectorCurso", 0))
        End Function

        ''' <summary>
        ''' Goes through DaCursoDaTurma, so a class with no offer gives 0.
        ''' </summary>
        Public Function DaPKCursoPelaTurma(pkTurma As Integer) As Integer
            Return DaCursoDaTurma(pkTurma).PK_Curso
        End Function

        ''' <summary>
        ''' The internal code of the class's course (the id of a course defined in code, see Cursos.Curso); 0 without one.
        ''' </summary>
        Public Shared Function GetCodigoInternoCursoDaTurma(idTurma As Integer) As Integer
            ' Creates a service instance so the shared caller can use the instance query; it gives
            ' 0 when the class has no offer.
            Return New CurriculosService().DaCursoDaTurma(idTurma).CodigoInterno
        End Function

        Public Shared Function GetCodigoInternoCurso(idCurso As Integer) As Integer
            ' Unlike the class variant, this reads the course record directly by its key.
            Return New DALENSINOBASICO.Curso(idCurso).Codigo_Interno
        End Function

        ''' <summary>
        ''' The key and name of the course with this internal code, the official one (the template a school's copy is made
        ''' from) or the school's own; (0, "") when there is none.
        ''' </summary>
        Public Function Get_PKCursoENomeFromCodigoInterno(codigoInterno As Integer, oficial As Boolean) As Tuple(Of Integer, String)
            ' Ordering by key makes the choice fixed. If courses with keys 7 and 12 share the code
            ' and officiality, 7 is returned.
            Dim dt = DALENSINOBASICO.DB.Select("TOP 1 " & DALENSINOBASICO.Curso.Pk_CursoColumn.QualifiedName & " Pk_Curso",
                                               DALENSINOBASICO.Curso.NomeColumn.QualifiedName & " Nome") _
                     .From(DALENSINOBASICO.Curso.Schema) _
                     .Where(DALENSINOBASICO.Curso.Columns.Codigo_Interno).IsEqualTo(codigoInterno) _
                     .And(DALENSINOBASICO.Curso.Columns.CursoOficial).IsEqualTo(oficial) _
                     .OrderAsc(DALENSINOBASICO.Curso.Pk_CursoColumn.QualifiedName) _
                     .ExecuteDataSet().Tables(0)
            ' No course with that code and officiality gives (0, "").
            If dt.Rows.Count = 0 Then Return Tuple.Create(0, "")
            Return Tuple.Create(dt.Rows(0).Try("Pk_Curso", 0), dt.Rows(0).Try("Nome", ""))
        End Function

        ''' <summary>The level of education (FK_NivelEnsino) of the course; 0 for an unknown course.</summary>
        Public Function DaIDNivelEnsinoPeloCurso(pkCurso As Integer) As Integer
            Return New DALENSINOBASICO.Curso(pkCurso).Fk_NivelEnsino
        End Function

        Public Function DaIDNivelEnsinoPelaTurma(pkTurma As Integer) As Integer
            ' The level is taken from TurmaService, not from the class's course.
            Return New TurmaService().DaIDNivelEnsinoPelaTurma(pkTurma)
        End Function

        ''' <summary>
        ''' The course of the matrix row.
        ''' </summary>
        Public Function GetCursoId(pkMatrizCurricular As Integer) As Integer
            ' Reads the matrix row by key and returns its course.
            Return New DALENSINOBASICO.MatrizCurricular(pkMatrizCurricular).Fk_Curso
        End Function

        ''' <summary>
        ''' For each class, its course as {id, name}; a class with no course gets {"0", ""}.
        ''' </summary>
        Public Function DaIDNomeCursoPelasTurmas(idsTurmas As IEnumerable(Of Integer)) As Dictionary(Of Integer, List(Of String))
            Dim res As New Dictionary(Of Integer, List(Of String))
            ' Repeated ids are removed so that each class is set and queried once.
            Dim ids = idsTurmas.Distinct().ToList()
            ' Every requested class gets {"0", ""} before the query, so a class without offers is
            ' still a key in the result.
            For Each id In ids
                res(id) = New List(Of String) From {"0", ""}
            Next
            ' Empty input returns the empty dictionary without a query.
            If ids.Count = 0 Then Return res
            ' DISTINCT folds the several offers of a class that reach the same course into one
            ' row.
            Dim dt = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " Fk_Turma",
                                               DALENSINOBASICO.Curso.Pk_CursoColumn.QualifiedName & " Pk_Curso",
                                               DALENSINOBASICO.Curso.NomeColumn.QualifiedName & " Nome") _
                     .From(DALENSINOBASICO.Curso.Schema) _
                     .InnerJoin(DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn, DALENSINOBASICO.Curso.Pk_CursoColumn) _
                     .InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                     .Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).In(ids) _
                     .ExecuteDataSet().Tables(0)
            ' If a class's offers reach more than one course, each row overwrites the last, and
            ' the last row read wins.
            For Each r As DataRow In dt.Rows
                ' The course key is stored as text, next to the name, to fit the List(Of String)
                ' value.
                res(r.Try("Fk_Turma", 0)) = New List(Of String) From {r.Try("Pk_Curso", 0).ToString(), r.Try("Nome", "")}
            Next
            Return res
        End Function

        ''' <summary>
        ''' The option group of the subject in the class: of the offer of that subject and shift number taught by the
        ''' teacher, else of any offer of that subject and shift.
        ''' </summary>
        Public Function GetFKGrupoOpcaoDisciplinar(fkTurma As Integer, fkDisciplina As Integer, numeroTurno As Integer, fkProfessor As Integer) As Integer
            ' Each row is one shift of the given number, in an offer of the class whose matrix row
            ' has the subject. It carries that matrix row's option group and the shift key.
            Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " Fk_GrupoOpcaoDisciplinar",
                                               DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " Pk_OfertaTurno") _
                     .From(DALENSINOBASICO.OfertaCurricular.Schema) _
                     .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                     .InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn) _
                     .Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(fkTurma) _
                     .And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(fkDisciplina) _
                     .And(DALENSINOBASICO.OfertaTurno.Columns.Numero).IsEqualTo(numeroTurno) _
                     .ExecuteDataSet().Tables(0)
            ' No offer of that subject and shift number in the class gives 0.
            If dt.Rows.Count = 0 Then Return 0
            ' Runs one OfertaProfessor query per row until a shift taught by the teacher is found;
            ' that row's option group is returned.
            For Each r As DataRow In dt.Rows
                If TurnoDoProfessor(r.Try("Pk_OfertaTurno", 0), fkProfessor) Then Return r.Try("Fk_GrupoOpcaoDisciplinar", 0)
            Next
            ' When no matching shift has the teacher, the first row returned decides.
            Return dt.Rows(0).Try("Fk_GrupoOpcaoDisciplinar", 0)
        End Function

        ''' <summary>
        ''' The option group of the subject offered in the shift; the teacher does not change it.
        ''' </summary>
        Public Function GetFKGrupoOpcaoDisciplinar(fkOfertaTurno As Integer, fkProfessor As Integer) As Integer
            ' fkProfessor is not passed on, because the shift alone determines the offer and so
            ' its option group.
            Return GetFKGrupoOpcaoDisciplinar(fkOfertaTurno)
        End Function

        Public Function GetFKGrupoOpcaoDisciplinar(fkOfertaTurno As Integer) As Integer
            ' The path goes from shift to offer to matrix row. ExecuteScalar reads the first
            ' column of the first row.
            Return DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName) _
                   .From(DALENSINOBASICO.OfertaTurno.Schema) _
                   .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                   .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                   .Where(DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno).IsEqualTo(fkOfertaTurno) _
                   .ExecuteScalar(Of Integer)()
        End Function

        ''' <summary>
        ''' The type of secondary subject (C_CorrespondenciaTipoDisciplinasSecundario) of the subject offered in the shift; 0 when it has none.
        ''' </summary>
        Public Function GetFKTipoDisciplina(fkOfertaTurno As Integer) As Integer
            ' The subject type is joined on the offer's matrix row through
            ' CorrespondenciaTipoDisciplinasSecundario. The inner join yields no row for a matrix
            ' row without a correspondence.
            Return DALENSINOBASICO.DB.Select(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_TipoDisciplinaColumn.QualifiedName) _
                   .From(DALENSINOBASICO.OfertaTurno.Schema) _
                   .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                   .InnerJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                   .Where(DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno).IsEqualTo(fkOfertaTurno) _
                   .ExecuteScalar(Of Integer)()
        End Function

        ''' <summary>
        ''' The order a new matrix row of the course takes: one after the highest.
        ''' </summary>
        Public Function DaProximaOrdemDisponivelMatrizCurricular(pkCurso As Integer) As Integer
            ' All matrix rows of the course are loaded into memory only to find the highest order.
            Dim matriz = New DALENSINOBASICO.MatrizCurricularCollection().Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso, pkCurso).Load()
            ' A course with no rows starts at order 1.
            If matriz.Count = 0 Then Return 1
            ' Gaps are not filled: orders 1, 2 and 5 give 6.
            Return matriz.Max(Function(m) m.Ordem) + 1
        End Function

        ''' <summary>
        ''' The subjects of the course's matrix in their order; soActivas leaves out the inactive ones.
        ''' </summary>
        Public Function DaListaDisciplinasDoCurriculo(pkCurso As Integer, Optional soActivas As Boolean = False) As List(Of DALDTOs.DTODisciplinaDoCurriculo)
            ' The inner join with Disciplina supplies the subject's full name, and it drops any
            ' matrix row whose subject record does not exist.
            Dim q = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " Pk_MatrizCurricular",
                                              DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " Fk_Disciplina",
                                              DALENSINOBASICO.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " Fk_GrupoOpcaoDisciplinar",
                                              DALENSINOBASICO.MatrizCurricular.DisciplinaActivaColumn.QualifiedName & " DisciplinaActiva",
                                              DALENSINOBASICO.Disciplina.NomeExtensoColumn.QualifiedName & " NomeExtenso") _
                    .From(DALENSINOBASICO.MatrizCurricular.Schema) _
                    .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
                    .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(pkCurso)
            ' Inactive means DisciplinaActiva equal to 0; any other value counts as active.
            If soActivas Then q = q.And(DALENSINOBASICO.MatrizCurricular.Columns.DisciplinaActiva).IsNotEqualTo(0)
            ' Sorted by the matrix row's Ordem, the order that
            ' DaProximaOrdemDisponivelMatrizCurricular extends.
            Dim dt = q.OrderAsc(DALENSINOBASICO.MatrizCurricular.OrdemColumn.QualifiedName).ExecuteDataSet().Tables(0)
            ' A null DisciplinaActiva reads as active through the True default.
            Return dt.Rows.Cast(Of DataRow).Select(Function(r) New DALDTOs.DTODisciplinaDoCurriculo With {
                .PK_MatrizCurricular = r.Try("Pk_MatrizCurricular", 0),
                .FK_Disciplina = r.Try("Fk_Disciplina", 0),
                .FK_GrupoOpcaoDisciplinar = r.Try("Fk_GrupoOpcaoDisciplinar", 0),
                .NomeDisciplina = r.Try("NomeExtenso", ""),
                .Activo = r.Try("DisciplinaActiva", True)}).ToList()
        End Function

        ''' <summary>
        ''' The matrix rows of the course that have a load in the year, with that load.
        ''' </summary>
        Public Function ListarMatrizDisponivel(fkAno As Integer, pkCurso As Integer) As List(Of TurmaDTO.DisciplinaDaMatrizCurricularDoAno)
            ' The inner join keeps only matrix rows that have a distribution for the year. A row
            ' with several distributions in that year appears once for each.
            Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn.QualifiedName & " Pk_DistribuicaoCurricular",
                                               DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " Pk_MatrizCurricular",
                                               DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " Fk_Disciplina",
                                               DALENSINOBASICO.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " Fk_GrupoOpcaoDisciplinar",
                                               DALENSINOBASICO.DistribuicaoCurricular.CargaHorariaColumn.QualifiedName & " CargaHoraria") _
                     .From(DALENSINOBASICO.MatrizCurricular.Schema) _
                     .InnerJoin(DALENSINOBASICO.DistribuicaoCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                     .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(pkCurso) _
                     .And(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_Ano).IsEqualTo(fkAno) _
                     .OrderAsc(DALENSINOBASICO.MatrizCurricular.OrdemColumn.QualifiedName) _
                     .ExecuteDataSet().Tables(0)
            ' CargaHoraria is read as a Double, with 0.0 when null.
            Return dt.Rows.Cast(Of DataRow).Select(Function(r) New TurmaDTO.DisciplinaDaMatrizCurricularDoAno With {
                .PK_DistribuicaoCurricular = r.Try("Pk_DistribuicaoCurricular", 0),
                .PK_MatrizCurricular = r.Try("Pk_MatrizCurricular", 0),
                .PK_Disciplina = r.Try("Fk_Disciplina", 0),
                .PK_OfertaGrupoOpcaoDisciplinar = r.Try("Fk_GrupoOpcaoDisciplinar", 0),
                .CargaHoraria = r.Try("CargaHoraria", 0.0)}).ToList()
        End Function

        ''' <summary>
        ''' A course is active in the school years from its start to its end (0: no end).
        ''' </summary>
        Public Function CheckIfCursoIsActivated(curso As DALENSINOBASICO.Curso, anoLectivo As Integer) As Boolean
            ' Both ends are inclusive. A course from 2020 with end 0 is active in 2030; one ending
            ' in 2022 is active in 2022 but not in 2023.
            Return curso.AnoLectivoInicio <= anoLectivo AndAlso (curso.AnoLectivoFim = 0 OrElse curso.AnoLectivoFim >= anoLectivo)
        End Function

        ''' <summary>
        ''' True when at least one OfertaProfessor row links the teacher to the shift.
        ''' </summary>
        Private Shared Function TurnoDoProfessor(pkOfertaTurno As Integer, pkProfessor As Integer) As Boolean
            ' ExecuteScalar takes the key of the first matching row, and a positive key counts as
            ' a match.
            Return DALENSINOBASICO.DB.Select(DALENSINOBASICO.OfertaProfessor.Pk_OfertaProfessorColumn.QualifiedName) _
                   .From(DALENSINOBASICO.OfertaProfessor.Schema) _
                   .Where(DALENSINOBASICO.OfertaProfessor.Columns.Fk_OfertaTurno).IsEqualTo(pkOfertaTurno) _
                   .And(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
                   .ExecuteScalar(Of Integer)() > 0
        End Function

    End Class
End Namespace
