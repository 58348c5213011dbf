Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared

Namespace GLOBAL_
    ''' <summary>
    ''' The class lookups by application (AppItem.Profissional: the vocational data, any other:
    ''' the regular data).
    ''' </summary>
    Partial Public Class TurmaService

        Private Shared Function Profissional(aplicacao As AppItem) As Boolean
            Return aplicacao = AppItem.Profissional
        End Function

        ''' <summary>Whether the teacher directs the class of that application.</summary>
        Public Shared Function IsDiretorTurma(idProf As Integer, aplicacao As AppItem, idTurma As Integer) As Boolean
            Return idProf <> 0 AndAlso GetIdDirectorTurma(aplicacao, idTurma) = idProf
        End Function

        ''' <summary>The name of the class director of the class of that application; "" when none.</summary>
        Public Shared Function GetNomeDirectorTurma(aplicacao As AppItem, idTurma As Integer) As String
            Dim dto = GetProfessoresDTSecretariosByIdsTurmas(Profissional(aplicacao), {idTurma}).FirstOrDefault()
            Return If(dto Is Nothing, "", If(dto.diretorTurmaNome, ""))
        End Function

        ''' <summary>The students enrolled in the class of that application (each once).</summary>
        Public Shared Function GetIdsAlunosRegularProfissional(idTurma As Integer, aplicacao As AppItem) As List(Of Integer)
            If Profissional(aplicacao) Then
                Return BriteRix.DAL.DB.Select("DISTINCT " & BriteRix.DAL.Matricula.Fk_AlunoColumn.QualifiedName & " Fk_Aluno").
                    From(BriteRix.DAL.Matricula.Schema).
                    InnerJoin(BriteRix.DAL.LinhaMatricula.Fk_MatriculaColumn, BriteRix.DAL.Matricula.Pk_MatriculaColumn).
                    InnerJoin(BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn, BriteRix.DAL.LinhaMatricula.Fk_OfertaTurnoColumn).
                    InnerJoin(BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn).
                    Where(BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn).IsEqualTo(idTurma).
                    ExecuteDataSet().Tables(0).Distinct(Of Integer)("Fk_Aluno").ToList()
            End If
            Return InovarDal.DALENSINOBASICO.DB.Select("DISTINCT " & InovarDal.DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & " Fk_Aluno").
                From(InovarDal.DALENSINOBASICO.Matricula.Schema).
                Where(InovarDal.DALENSINOBASICO.Matricula.Fk_TurmaColumn).IsEqualTo(idTurma).
                ExecuteDataSet().Tables(0).Distinct(Of Integer)("Fk_Aluno").ToList()
        End Function

        ''' <summary>The student of the enrolment of that application; 0 when not found.</summary>
        Public Shared Function GetIdAlunoRegularProfissional(aplicacao As AppItem, idMatricula As Integer) As Integer
            If Profissional(aplicacao) Then Return New BriteRix.DAL.Matricula(idMatricula).Fk_Aluno
            Return New InovarDal.DALENSINOBASICO.Matricula(idMatricula).Fk_Aluno
        End Function

        ''' <summary>The class director's data of a vocational class, as the vocational class service gives it (the GLOBAL_ vocational services call it here).</summary>
        Public Function DaDadosDirectorTurma(idTurma As Integer) As List(Of BriteRix.DALDTOs.DTODirectorTurma)
            Return New BriteRix.DAL.TurmaService().DaDadosDirectorTurma(idTurma)
        End Function

        ''' <summary>The vocational class of the enrolment (0 when none), as the vocational class service finds it.</summary>
        Public Function DaIDTurmaPelaMatricula(idMatricula As Integer) As Integer
            Return New BriteRix.DAL.TurmaService().DaIDTurmaPelaMatricula(idMatricula)
        End Function

    End Class
End Namespace
