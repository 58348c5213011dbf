' Builds, for one class, a list of its enrolled students, each with the subjects they carry hours
' in. It reads the class, its enrolments and absences, the student records, the enrolment
' situations, and each enrolment's modules. School, UFCD and own-course modules are resolved into
' one shared subject list. Then each enrolment gets its own hours per subject. Subjects with no
' hours for that student are dropped.
Imports System.Collections.Generic
Imports InovarDal
Imports InovarDal.DALEducacaoFormacaoAdultos
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports InovarDal.EFAOrmModel
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs
Imports i9.relatorios.consulta.BuComum
Imports InovarDal.DataAcessFactorys

Imports MilaLia.Core

Namespace EducacaoFormacaoAdultos
Public Class InicialPorDisciplinasService

    Const FormTec As String = "Formação Tecnológica"
    Const FormTecPPT As String = "Formação Tecnológica " 'Formação Tecnológica com espaço no final

    Public Shared Function GetAlunos(idTurma As Integer) As List(Of DTOAlunoInicialPorDisciplina)

        Dim rtn As New List(Of DTOAlunoInicialPorDisciplina)

        Dim turma = EFAFactory.GetTurmaById(idTurma)
       
        Dim modulos = EFAFactory.GetModulosTurmaByIdTurma(idTurma)
        Dim matriculas = EFAFactory.GetMatriculasTurma(idTurma)

        ' With no enrolments, the method returns an empty list before running any of the other
        ' queries.
        If Not matriculas.Any Then Return rtn

        Dim faltas = InicialService.GetFaltasTurma(idTurma)

        Dim alunos = New IdentAlunoCollection().Where(IdentAluno.Columns.Pk_IdentAluno, SubSonic.Comparison.In, matriculas.Select(Function(x) x.IdAluno).Distinct).Load().GetList()

        Dim situacoesMat = (New SituacaoMatriculaCollection).Load().ToDictionary(Function(x) x.Pk_SituacaoMatricula, Function(t) t.Abreviatura)


        ' The class has technological training only when its CodReferencial is non-empty.
        Dim formacao_tecnologica As Boolean = Not [String].IsNullOrEmpty(turma.CodReferencial)

        Dim modulosMat = EFAFactory.GetModulosMatriculas(matriculas.Select(Function(x) x.Id).Distinct.ToList())

        'Criar lista
        Dim modulos_EFA As List(Of Modulo) = New List(Of Modulo)()
        Dim modulos_Mistos As List(Of Cursos_Ufcd) = New List(Of Cursos_Ufcd)
        Dim modulos_CursoProprio As List(Of CursoProprioModulo) = New List(Of CursoProprioModulo)

        ' A module id above zero means the enrolment module is of that kind; zero or less means it
        ' is not set.
        If modulosMat.Any(Function(x) x.IdModuloEscolar > 0) Then
            Dim modulosEscolares As List(Of Integer) = modulosMat.FindAll(Function(x) x.IdModuloEscolar > 0).Select(Function(x) x.IdModuloEscolar).ToList()

            modulos_EFA = New ModuloCollection().Where(Modulo.Columns.Pk_Modulo, SubSonic.Comparison.In, modulosEscolares).Load().GetList()

        End If

        If modulosMat.Any(Function(x) x.IdModuloUFCD > 0) Then
            Dim modulosUFCD = modulosMat.FindAll(Function(x) x.IdModuloUFCD > 0).Select(Function(x) x.IdModuloUFCD).Distinct.ToList()

            modulos_Mistos = New Cursos_UfcdCollection().Where(Cursos_Ufcd.Columns.Pk_Curso_Ufcd, SubSonic.Comparison.In, modulosUFCD).Load().GetList()

        End If

        If modulosMat.Any(Function(x) x.IdModuloProprio > 0) Then
            Dim modulosProprio = modulosMat.FindAll(Function(x) x.IdModuloProprio > 0).Select(Function(x) x.IdModuloProprio).ToList()

            modulos_CursoProprio = EFACursoFactory.GetUnidades(modulosProprio)
        End If

        Dim disciplinas = New List(Of DTODisciplinasEFA)

        If modulos_EFA.Any Then

            Dim disciplinasEFA = New DisciplinaCollection().Where(Disciplina.Columns.Pk_Disciplina, SubSonic.Comparison.In, modulos_EFA.Select(Function(x) x.Fk_Disciplina).Distinct.ToList()).Load().GetList()

            ' Subjects start with 0 hours; their load is summed later from each student's own
            ' modules.
            disciplinasEFA.ForEach(Sub(x) disciplinas.Add(New DTODisciplinasEFA(x.Designacao, 0, x.Pk_Disciplina)))
        End If

        If modulos_CursoProprio.Any Then

            Dim areasCursoProprio = EFACursoFactory.GetAreasByIds(modulos_CursoProprio.Select(Function(x) x.IdCursoProprioArea).Distinct.ToList())

            areasCursoProprio.ForEach(Sub(x) disciplinas.Add(New DTODisciplinasEFA(x.Descricao, 0, x.Id)))
        End If

        ' Pk_Disciplina -1 marks the technological training entry. Its base hours are the class
        ' duration, and each student's UFCD module loads are added on top.
        If formacao_tecnologica Then disciplinas.Add(New DTODisciplinasEFA(FormTec, EFAFactory.DaDuracaoFormacaoTecnologica(idTurma), -1))

          
        ' When there are no subjects at all, a placeholder entry with key -1 is still added, so
        ' UFCD hours have somewhere to be counted.
        If formacao_tecnologica = False And disciplinas.Count = 0 Then
            disciplinas.Add(New DTODisciplinasEFA(FormTecPPT, EFAFactory.DaDuracaoFormacaoTecnologica(idTurma), -1)) 'Se não tiver disciplinas nem formação tecnológica, adiciona a formação tecnológica com o nome com um espaço no final
        End If


        For Each matricula In matriculas

            Dim aluno = alunos.Find(Function(x) x.Pk_IdentAluno = matricula.IdAluno)

            ' Enrolments whose student record did not load are left out of the result.
            If aluno Is Nothing Then Continue For

            Dim mods = modulosMat.FindAll(Function(x) x.IdMatricula = matricula.Id)


            Dim modulosDisciplinas As New List(Of DTODisciplinaAlunoInicialPorDisciplina)

            For Each disciplina In disciplinas

                Dim dto As New DTODisciplinaAlunoInicialPorDisciplina
                dto.Carga = disciplina.Horas
                dto.Disciplina = disciplina.Disciplina
                dto.Pk_Disciplina = disciplina.Pk_Disciplina
                dto.Profissional = disciplina.Disciplina.IsIn({FormTec, FormTecPPT})
                ' Absences are matched by subject key and student, so the -1 entry gets absences
                ' recorded with IdDisciplina -1.
                dto.Faltas = faltas.FindAll(Function(x) x.IdDisciplina = disciplina.Pk_Disciplina AndAlso x.IdAluno = matricula.IdAluno)

                ' Example: a base duration of 50 plus two UFCD modules of 25 gives a Carga of 100.
                ' UFCD ids with no loaded module are ignored.
                If disciplina.Pk_Disciplina = -1 Then 'Formação Tecnológica
                    For Each m In mods.FindAll(Function(x) x.IdModuloUFCD > 0)

                        Dim mod_ufcd = modulos_Mistos.FirstOrDefault(Function(n) n.Pk_Curso_Ufcd = m.IdModuloUFCD)
                        If mod_ufcd Is Nothing Then Continue For
                        dto.Carga += mod_ufcd.CargaHorariaUnidade

                    Next
                ElseIf mods.Any(Function(x) x.IdModuloEscolar > 0) Then

                    ' School modules are counted only for real subjects, never for the -1 entry,
                    ' and only toward the subject they belong to.
                    For Each m In mods.FindAll(Function(x) x.IdModuloEscolar > 0)
                        Dim modulo = modulos_EFA.FirstOrDefault(Function(n) n.Pk_Modulo = m.IdModuloEscolar)
                        If modulo Is Nothing Then Continue For

                        If modulo.Fk_Disciplina = disciplina.Pk_Disciplina Then
                            dto.Carga += modulo.CargaHoraria
                        End If

                    Next
                End If

                ' Own-course units add their Carga to the area that matches their
                ' IdCursoProprioArea. This can stack on school-module hours when the keys
                ' coincide.
                If disciplina.Pk_Disciplina <> -1 AndAlso mods.Any(Function(x) x.IdModuloProprio > 0) Then

                    For Each mod_proprio In mods.FindAll(Function(x) x.IdModuloProprio > 0)

                        Dim unidade = modulos_CursoProprio.FirstOrDefault(Function(n) n.Id = mod_proprio.IdModuloProprio)

                        If unidade Is Nothing Then Continue For

                        If unidade.IdCursoProprioArea = disciplina.Pk_Disciplina Then
                            dto.Carga += unidade.Carga
                        End If
                    Next
                End If

                ' A subject that still has 0 hours for this student, such as a 0-hour
                ' technological entry with no UFCD modules, is left out of their list.
                If dto.Carga = 0 Then Continue For

                modulosDisciplinas.Add(dto)

            Next

            Dim alunoDisciplinas As New DTOAlunoInicialPorDisciplina
            alunoDisciplinas.Aluno = aluno.Nome
            alunoDisciplinas.IdAluno = aluno.Pk_IdentAluno
            alunoDisciplinas.IdMatricula = matricula.Id
            alunoDisciplinas.IdSituacao = matricula.Fk_Situacao
            alunoDisciplinas.IdTurma = matricula.IdTurma
            alunoDisciplinas.Ordem = matricula.NumOrdem
            alunoDisciplinas.Processo = aluno.NumeroProcesso
            ' The abbreviation comes from the dictionary loaded above. An empty text is used when
            ' the situation id is not in it.
            alunoDisciplinas.Situacao = Dictionaries.Try(situacoesMat, matricula.Fk_Situacao, "")
            alunoDisciplinas.Disciplinas = modulosDisciplinas
            rtn.Add(alunoDisciplinas)
        Next

        Return rtn

    End Function


End Class
End Namespace
