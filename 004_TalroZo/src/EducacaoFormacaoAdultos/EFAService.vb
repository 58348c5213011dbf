Imports InovarDal
Imports InovarDal.DataAcessFactorys

Namespace EducacaoFormacaoAdultos

    ''' <summary>
    ''' Lookups on the adult-education (EFA) classes: their students, subjects and the modules of a course.
    ''' </summary>
    Public Class EFAService

        ' The enrolment situation of a student attending the course, as EFA015e16 reads it.
        Private Const SITUACAO_ATIVO As Integer = 1

        ''' <summary>
        ''' The class's enrolments: with apenasAtivos only those attending (situation 1); with incluiFinalizados also those
        ''' whose course is finished (a finishing date set), else not.
        ''' </summary>
        Public Function DaAlunos(idTurma As Integer, apenasAtivos As Boolean, incluiFinalizados As Boolean) As List(Of EFAOrmModel.Matricula)
            Dim l = EFAFactory.GetMatriculasTurma(idTurma)
            If apenasAtivos Then l = l.FindAll(Function(m) m.Fk_Situacao = SITUACAO_ATIVO)
            If Not incluiFinalizados Then l = l.FindAll(Function(m) Not m.DataFinalizacaoCurso.HasValue OrElse m.DataFinalizacaoCurso.Value.Year <= 1900)
            Return l
        End Function

        ''' <summary>
        ''' The subjects of the class's school modules, in the order of their first module (of the teacher's modules
        ''' when idProfessor is given, 0 for all), with the hours left at 0 as InicialService lists them.
        ''' </summary>
        Public Function DaDisciplinasPorTurma(idTurma As Integer, idProfessor As Integer) As List(Of DALDTOs.DTODisciplinasEFA)
            Dim idsDisciplinas = EFAFactory.GetModulosEscolaresTurma(idTurma).Select(Function(x) x.Item2.Fk_Disciplina).Where(Function(id) id > 0).Distinct().ToList()
            If idProfessor > 0 Then
                idsDisciplinas = idsDisciplinas.FindAll(Function(id) EFAFactory.GetProfessoresDaDisciplina(id, idTurma).Any(Function(p) p.IdProfessor = idProfessor))
            End If
            If idsDisciplinas.Count = 0 Then Return New List(Of DALDTOs.DTODisciplinasEFA)
            Dim disciplinas = New DALEducacaoFormacaoAdultos.DisciplinaCollection() _
                .Where(DALEducacaoFormacaoAdultos.Disciplina.Columns.Pk_Disciplina, SubSonic.Comparison.In, idsDisciplinas).Load() _
                .ToDictionary(Function(d) d.Pk_Disciplina)
            Return idsDisciplinas.Where(Function(id) disciplinas.ContainsKey(id)) _
                .Select(Function(id) New DALDTOs.DTODisciplinasEFA(disciplinas(id).Designacao, 0, id)).ToList()
        End Function

        ''' <summary>
        ''' The modules of the course: those of the levels the course lists (C_Curso.Niveis, the levels' ids separated by
        ''' commas, semicolons or spaces; Modulo.Fk_Nivel).
        ''' </summary>
        Public Function DaModulosPorCurso(idCurso As Integer) As List(Of DALEducacaoFormacaoAdultos.Modulo)
            Dim curso As New DALEducacaoFormacaoAdultos.Curso(idCurso)
            Dim niveis As New List(Of Integer)
            For Each parte In If(curso.Niveis, "").Split({","c, ";"c, " "c, "|"c}, StringSplitOptions.RemoveEmptyEntries)
                Dim n As Integer
                If Integer.TryParse(parte.Trim(), n) Then niveis.Add(n)
            Next
            If niveis.Count = 0 Then Return New List(Of DALEducacaoFormacaoAdultos.Modulo)
            Return New DALEducacaoFormacaoAdultos.ModuloCollection() _
                .Where(DALEducacaoFormacaoAdultos.Modulo.Columns.Fk_Nivel, SubSonic.Comparison.In, niveis.Distinct().ToList()).Load().ToList()
        End Function

    End Class

End Namespace
