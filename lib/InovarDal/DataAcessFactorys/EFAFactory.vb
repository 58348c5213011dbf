Imports ServiceStack.OrmLite
Imports InovarDal.EFAOrmModel

Namespace DataAcessFactorys

    ''' <summary>Classes, enrolments and modules of adult education (EFA).</summary>
    Public Class EFAFactory

        Public Shared Function GetTurmaById(id As Integer) As Turma
            ' Uses the EFA connection factory, not the Identificacao one used by the criteria
            ' factories. Each method opens and disposes its own connection.
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                Return db.GetByIdParam(Of Turma)(id)
            End Using
        End Function

        Public Shared Function SaveTurma(turma As Turma) As Turma
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                ' Returns the result of OrmObjectsExtensions.Save, passing the turma's own
                ' ModifiedBy as the user.
                Return OrmObjectsExtensions.Save(db, turma, turma.ModifiedBy)
            End Using
        End Function

        Public Shared Function GetMatriculasTurma(idTurma As Integer) As List(Of Matricula)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                Return db.SelectParam(Of Matricula)(Function(x) x.IdTurma = idTurma)
            End Using
        End Function

        Public Shared Function GetMatriculaById(id As Integer) As Matricula
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                Return db.GetByIdParam(Of Matricula)(id)
            End Using
        End Function

        Public Shared Function GetMatricula(idTurma As Integer, idAluno As Integer) As Matricula
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                ' If the student has several enrolments in the class, the first row returned is
                ' used. If there is none, the result is Nothing.
                Return db.SelectParam(Of Matricula)(Function(x) x.IdTurma = idTurma AndAlso x.IdAluno = idAluno).FirstOrDefault()
            End Using
        End Function

        Public Shared Function GetModulosTurmaByIdTurma(idTurma As Integer) As List(Of TurmaModulo)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                ' Returns both school modules and UFCDs. The two methods below split them by which
                ' of their ids is above zero.
                Return db.SelectParam(Of TurmaModulo)(Function(x) x.IdTurma = idTurma)
            End Using
        End Function

        ''' <summary>The class's school modules: the class-module id with the module.</summary>
        Public Shared Function GetModulosEscolaresTurma(idTurma As Integer) As List(Of Tuple(Of Integer, DALEducacaoFormacaoAdultos.Modulo))
            ' Only rows with an IdModuloEscolar above 0 are treated as school modules.
            Dim tms = GetModulosTurmaByIdTurma(idTurma).FindAll(Function(x) x.IdModuloEscolar > 0)
            ' Returning early skips the IN lookup when there is nothing to look up.
            If tms.Count = 0 Then Return New List(Of Tuple(Of Integer, DALEducacaoFormacaoAdultos.Modulo))
            ' Modules are loaded in one IN query over the distinct ids, through the SubSonic
            ' collection rather than OrmLite, and keyed by Pk_Modulo.
            Dim modulos = New DALEducacaoFormacaoAdultos.ModuloCollection().Where(DALEducacaoFormacaoAdultos.Modulo.Columns.Pk_Modulo, SubSonic.Comparison.In, tms.Select(Function(x) x.IdModuloEscolar).Distinct().ToList()).Load().ToDictionary(Function(m) m.Pk_Modulo)
            ' Keeps the class-module order and drops rows whose module was not found. Two class
            ' modules that point at the same module both get that one Modulo object.
            Return tms.Where(Function(x) modulos.ContainsKey(x.IdModuloEscolar)).Select(Function(x) Tuple.Create(x.Id, modulos(x.IdModuloEscolar))).ToList()
        End Function

        ''' <summary>The class's professional modules (UFCDs): the class-module id with the UFCD.</summary>
        Public Shared Function GetModulosProfissionaisTurma(idTurma As Integer) As List(Of Tuple(Of Integer, DALMISI.Cursos_Ufcd))
            ' Same pattern as the school modules, but selected by IdModuloUFCD and looked up in
            ' the Cursos_Ufcd table, keyed by Pk_Curso_Ufcd.
            Dim tms = GetModulosTurmaByIdTurma(idTurma).FindAll(Function(x) x.IdModuloUFCD > 0)
            If tms.Count = 0 Then Return New List(Of Tuple(Of Integer, DALMISI.Cursos_Ufcd))
            Dim ufcds = New DALMISI.Cursos_UfcdCollection().Where(DALMISI.Cursos_Ufcd.Columns.Pk_Curso_Ufcd, SubSonic.Comparison.In, tms.Select(Function(x) x.IdModuloUFCD).Distinct().ToList()).Load().ToDictionary(Function(u) u.Pk_Curso_Ufcd)
            Return tms.Where(Function(x) ufcds.ContainsKey(x.IdModuloUFCD)).Select(Function(x) Tuple.Create(x.Id, ufcds(x.IdModuloUFCD))).ToList()
        End Function

        ''' <summary>The disciplines of the class's school modules: class-module id, module id, discipline id.</summary>
        Public Shared Function GetAreasDaTurma(idTurma As Integer) As List(Of Tuple(Of Integer, Integer, Integer))
            ' Only school modules contribute, so UFCDs never appear in this result.
            Return GetModulosEscolaresTurma(idTurma).Select(Function(x) Tuple.Create(x.Item1, x.Item2.Pk_Modulo, x.Item2.Fk_Disciplina)).ToList()
        End Function

        ''' <summary>The hours of the class's technological training: the sum of its UFCDs' hours.</summary>
        Public Shared Function DaDuracaoFormacaoTecnologica(idTurma As Integer) As Integer
            ' For example, UFCDs of 25, 50 and 25 hours give 100. A UFCD used by two class modules
            ' counts twice, and a class with no UFCDs gives 0.
            Return GetModulosProfissionaisTurma(idTurma).Sum(Function(x) x.Item2.CargaHorariaUnidade)
        End Function

        Public Shared Function GetModulosMatricula(idMatricula As Integer) As List(Of MatriculaModulo)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                Return db.SelectParam(Of MatriculaModulo)(Function(x) x.IdMatricula = idMatricula)
            End Using
        End Function

        Public Shared Function GetModulosMatriculas(idsMatricula As List(Of Integer)) As List(Of MatriculaModulo)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                ' Fetches the modules of many enrolments in one query. Rows from different
                ' enrolments come back together, so group them by IdMatricula where needed.
                Return db.SelectParam(Of MatriculaModulo)(Function(x) idsMatricula.Contains(x.IdMatricula))
            End Using
        End Function

        Public Shared Function GetMatriculaModuloById(id As Integer) As MatriculaModulo
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                Return db.GetByIdParam(Of MatriculaModulo)(id)
            End Using
        End Function

        Public Shared Sub Save(turmaModulo As TurmaModulo)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                ' The three Save overloads differ only in entity type, and each passes the
                ' entity's own ModifiedBy as the user.
                OrmObjectsExtensions.Save(db, turmaModulo, turmaModulo.ModifiedBy)
            End Using
        End Sub

        Public Shared Sub Save(matriculaModulo As MatriculaModulo)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                OrmObjectsExtensions.Save(db, matriculaModulo, matriculaModulo.ModifiedBy)
            End Using
        End Sub

        Public Shared Sub Save(matricula As Matricula)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                OrmObjectsExtensions.Save(db, matricula, matricula.ModifiedBy)
            End Using
        End Sub

        ''' <summary>The teachers of the class's modules of a discipline; of every module when idDisciplina is -1.</summary>
        Public Shared Function GetProfessoresDaDisciplina(idDisciplina As Integer, idTurma As Integer) As List(Of TurmaModuloProfessor)
            ' First reads the class's module ids, then the teacher rows in a second query. A
            ' teacher of several modules appears once per module.
            Dim modulos = GetModulosTurmaByIdTurma(idTurma).Select(Function(x) x.Id).ToList()
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                Return db.SelectParam(Of TurmaModuloProfessor)(Function(x) modulos.Contains(x.IdTurmaModulo))
            End Using
        End Function

        Public Shared Function GetProfessoresDoModulo(idTurmaModulo As Integer) As List(Of TurmaModuloProfessor)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                ' Returns one row per teacher assigned to the class module.
                Return db.SelectParam(Of TurmaModuloProfessor)(Function(x) x.IdTurmaModulo = idTurmaModulo)
            End Using
        End Function

        ''' <summary>Every teacher of some EFA module, each once.</summary>
        Public Shared Function GetAllIdProfessores() As List(Of Integer)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                ' Loads every assignment row and reduces it to distinct teacher ids in memory.
                Return db.Select(Of TurmaModuloProfessor)().Select(Function(x) x.IdProfessor).Distinct().ToList()
            End Using
        End Function

    End Class

    ''' <summary>The lesson summaries of EFA classes and the absences in them.</summary>
    Public Class EFASumariosFactory

        ''' <summary>The text of the class's latest summary of the discipline (and module); empty when none.</summary>
        Public Shared Function DaUltimoSumarioDaDisciplina(idDisciplina As Integer, idTurma As Integer, idModulo As Integer) As String
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                ' The latest summary is found by Data, then by Inicio, both descending. Of two
                ' summaries on the same day, the later start wins.
                Dim s = db.SelectParam(Of Sumario)(Function(x) x.IdTurma = idTurma AndAlso x.IdDisciplina = idDisciplina AndAlso x.IdModulo = idModulo) _
                          .OrderByDescending(Function(x) x.Data).ThenByDescending(Function(x) x.Inicio).FirstOrDefault()
                ' Returns an empty string rather than Nothing, so callers can use the result
                ' directly as text.
                Return If(s Is Nothing, "", s.Texto)
            End Using
        End Function

        ''' <summary>
        ''' The modules of the class the teacher gives, for a summary: class-module id, discipline id (-1 for a
        ''' UFCD), code, hours.
        ''' </summary>
        Public Shared Function GetModulosTurmaProfessorParaSumario(idTurma As Integer, idProfessor As Integer) As List(Of Tuple(Of Integer, Integer, String, Integer))
            Dim doProfessor As List(Of Integer)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                ' Collects the teacher's class-module ids in any class. Intersecting them with
                ' this class's modules below narrows them to idTurma.
                doProfessor = db.SelectParam(Of TurmaModuloProfessor)(Function(x) x.IdProfessor = idProfessor).Select(Function(x) x.IdTurmaModulo).ToList()
            End Using
            Dim res As New List(Of Tuple(Of Integer, Integer, String, Integer))
            ' Adds school modules first, then UFCDs, and the result keeps that order. CInt rounds
            ' a fractional hour count to the nearest integer.
            For Each m In EFAFactory.GetModulosEscolaresTurma(idTurma).Where(Function(x) doProfessor.Contains(x.Item1))
                res.Add(Tuple.Create(m.Item1, m.Item2.Fk_Disciplina, m.Item2.CodigoDesignativo, CInt(m.Item2.CargaHoraria)))
            Next
            For Each u In EFAFactory.GetModulosProfissionaisTurma(idTurma).Where(Function(x) doProfessor.Contains(x.Item1))
                ' A discipline id of -1 marks the entry as a UFCD, since UFCDs carry no school
                ' discipline here.
                res.Add(Tuple.Create(u.Item1, -1, u.Item2.CodigoUFCD, u.Item2.CargaHorariaUnidade))
            Next
            Return res
        End Function

        Public Shared Function GetSumarioByIdTurmaInicioFim(idTurma As Integer, inicio As Date, fim As Date) As List(Of Sumario)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                ' Both bounds are inclusive. If fim has no time part, a summary stored with a
                ' later time on that day falls outside the range.
                Return db.SelectParam(Of Sumario)(Function(x) x.IdTurma = idTurma AndAlso x.Data >= inicio AndAlso x.Data <= fim)
            End Using
        End Function

        Public Shared Function GetAusencias(idsSumario As List(Of Integer)) As List(Of SumarioAusencia)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                ' Fetches the absences of many summaries in one query, matched by IdSumario.
                Return db.SelectParam(Of SumarioAusencia)(Function(x) idsSumario.Contains(x.IdSumario))
            End Using
        End Function

        Public Shared Function GetAusenciaById(id As Integer) As SumarioAusencia
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                Return db.GetByIdParam(Of SumarioAusencia)(id)
            End Using
        End Function

        Public Shared Sub Save(ausencia As SumarioAusencia, user As String)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                ' Unlike the other Save methods, the user comes from the parameter rather than
                ' from the entity.
                OrmObjectsExtensions.Save(db, ausencia, user)
            End Using
        End Sub

    End Class

    ''' <summary>The areas and modules of the schools' own EFA courses.</summary>
    Public Class EFACursoFactory

        Public Shared Function GetUnidades(ids As List(Of Integer)) As List(Of CursoProprioModulo)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                ' Both id lookups pass their list on unchanged and return the rows GetByIds finds.
                Return db.GetByIds(Of CursoProprioModulo)(ids)
            End Using
        End Function

        Public Shared Function GetAreasByIds(ids As List(Of Integer)) As List(Of CursoProprioArea)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                Return db.GetByIds(Of CursoProprioArea)(ids)
            End Using
        End Function

        Public Shared Function GetAreaById(id As Integer) As CursoProprioArea
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                Return db.GetByIdParam(Of CursoProprioArea)(id)
            End Using
        End Function

    End Class

End Namespace
