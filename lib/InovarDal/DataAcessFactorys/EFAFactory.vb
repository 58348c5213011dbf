Imports ServiceStack.OrmLite
Imports InovarDal.EFAOrmModel

Namespace DataAcessFactorys

    ''' <summary>Classes, enrolments and modules of adult education (EFA).</summary>
    Public Class EFAFactory

        Public Shared Function GetTurmaById(id As Integer) As Turma
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                Return db.GetByIdParam(Of Turma)(id)
            End Using
        End Function

        Public Shared Function SaveTurma(turma As Turma) As Turma
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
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
                Return db.SelectParam(Of Matricula)(Function(x) x.IdTurma = idTurma AndAlso x.IdAluno = idAluno).FirstOrDefault()
            End Using
        End Function

        Public Shared Function GetModulosTurmaByIdTurma(idTurma As Integer) As List(Of TurmaModulo)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                Return db.SelectParam(Of TurmaModulo)(Function(x) x.IdTurma = idTurma)
            End Using
        End Function

        ''' <summary>The class's school modules (not UFCDs).</summary>
        Public Shared Function GetModulosEscolaresTurma(idTurma As Integer) As List(Of TurmaModulo)
            Return GetModulosTurmaByIdTurma(idTurma).FindAll(Function(x) x.IdModuloEscolar > 0)
        End Function

        ''' <summary>The class's professional modules (UFCDs).</summary>
        Public Shared Function GetModulosProfissionaisTurma(idTurma As Integer) As List(Of TurmaModulo)
            Return GetModulosTurmaByIdTurma(idTurma).FindAll(Function(x) x.IdModuloUFCD > 0)
        End Function

        Public Shared Function GetModulosMatricula(idMatricula As Integer) As List(Of MatriculaModulo)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                Return db.SelectParam(Of MatriculaModulo)(Function(x) x.IdMatricula = idMatricula)
            End Using
        End Function

        Public Shared Function GetModulosMatriculas(idsMatricula As List(Of Integer)) As List(Of MatriculaModulo)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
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
            Dim modulos = GetModulosTurmaByIdTurma(idTurma).Select(Function(x) x.Id).ToList()
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                Return db.SelectParam(Of TurmaModuloProfessor)(Function(x) modulos.Contains(x.IdTurmaModulo))
            End Using
        End Function

        Public Shared Function GetProfessoresDoModulo(idTurmaModulo As Integer) As List(Of TurmaModuloProfessor)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                Return db.SelectParam(Of TurmaModuloProfessor)(Function(x) x.IdTurmaModulo = idTurmaModulo)
            End Using
        End Function

        ''' <summary>Every teacher of some EFA module, each once.</summary>
        Public Shared Function GetAllIdProfessores() As List(Of Integer)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                Return db.Select(Of TurmaModuloProfessor)().Select(Function(x) x.IdProfessor).Distinct().ToList()
            End Using
        End Function

    End Class

    ''' <summary>The lesson summaries of EFA classes and the absences in them.</summary>
    Public Class EFASumariosFactory

        Public Shared Function GetSumarioByIdTurmaInicioFim(idTurma As Integer, inicio As Date, fim As Date) As List(Of Sumario)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                Return db.SelectParam(Of Sumario)(Function(x) x.IdTurma = idTurma AndAlso x.Data >= inicio AndAlso x.Data <= fim)
            End Using
        End Function

        Public Shared Function GetAusencias(idsSumario As List(Of Integer)) As List(Of SumarioAusencia)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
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
                OrmObjectsExtensions.Save(db, ausencia, user)
            End Using
        End Sub

    End Class

    ''' <summary>The areas and modules of the schools' own EFA courses.</summary>
    Public Class EFACursoFactory

        Public Shared Function GetUnidades(ids As List(Of Integer)) As List(Of CursoProprioModulo)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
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
