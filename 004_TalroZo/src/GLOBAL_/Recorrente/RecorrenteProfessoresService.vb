' Lists the distinct keys of teachers with an active assignment to a shift offering whose class
' belongs to the given school year. The query starts from enrolments and reaches the class through
' enrolment lines and offerings, so only shift offerings with at least one enrolment line count.
Imports System.Collections.Generic
Imports System.Linq
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_.Recorrente
Public Class RecorrenteProfessoresService

    ''' <summary>
    ''' Activo is compared with 1. The SQL DISTINCT and the Distinct extension on the result both
    ''' remove repeated teachers before the column is cast to integers.
    ''' </summary>
    Public Function DaPksProfessoresComServico(anoLetivo As Integer) As List(Of Integer)
        Return CType(InovarRecorrenteDAL.DAL.DB.Select("Distinct " & InovarRecorrenteDAL.DAL.ProfessorTurno.Columns.Fk_Professor).
                From(InovarRecorrenteDAL.DAL.Matricula.Schema).
                InnerJoin(InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_MatriculaColumn, InovarRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn).
                InnerJoin(InovarRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn, InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(InovarRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, InovarRecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(InovarRecorrenteDAL.DAL.Turma.Pk_TurmaColumn, InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn).
                InnerJoin(InovarRecorrenteDAL.DAL.ProfessorTurno.Fk_OfertaTurnoColumn, InovarRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn).
                Where(InovarRecorrenteDAL.DAL.ProfessorTurno.Columns.Activo).IsEqualTo(1).
                And(InovarRecorrenteDAL.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).
                ExecuteDataSet().Tables(0).Distinct(InovarRecorrenteDAL.DAL.ProfessorTurno.Columns.Fk_Professor), IEnumerable(Of Integer)).ToList()
    End Function

End Class
End Namespace
