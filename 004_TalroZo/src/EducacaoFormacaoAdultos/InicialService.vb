' Assembles each student's initial view of a class (turma) and answers who may view or edit it.
' GetAlunosV2 loads the turma, its modules, its enrolments, the absences from GetFaltasTurma, the
' student records, the situation abbreviations and each enrolment's modules. It then groups three
' kinds of enrolled module (school, UFCD and own-course units) under display disciplines.
' CriaModuloDTO matches each enrolled module to a turma module and attaches that student's
' absences. The IsDocenteDoModulo overloads check edit rights on these DTOs, and TrataJustificacao
' and TrataRecuperacao set the flags that GetFaltasTurma reads back.
Imports InovarDal
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data

Namespace EducacaoFormacaoAdultos
Public Class InicialService

    ''' <summary>
    ''' The two constants differ only by a trailing space. FormTec names the technological group
    ''' when the turma has a CodReferencial. FormTecPPT names it only when the turma has none and no
    ''' other discipline was found. Both are given Pk -1 and both mark a discipline as Profissional.
    ''' </summary>
    Const FormTec As String = "Formação Tecnológica"
    Const FormTecPPT As String = "Formação Tecnológica "

#Region "Inicial listas - DTOS"

    ''' <summary>
    ''' The turma's mediator always passes. For a Profissional discipline, teachers are looked up
    ''' with discipline id -1, the same id GetAlunosV2 gives the technological group. Any other
    ''' discipline is looked up by its own Pk_Disciplina. The turma is fetched again on every call.
    ''' </summary>
    Public Shared Function IsDocenteDoModulo(disciplina As DTODisciplinaAlunoInicialPorDisciplina, idDocente As Integer, idTurma As Integer) As Boolean
        Dim turma = DataAcessFactorys.EFAFactory.GetTurmaById(idTurma)
        'FT do mediador da turma pode ver e editar
        If idDocente = turma.IdDocenteMediador Then
            Return True
        End If
        If disciplina.Profissional = True Then
            Return DataAcessFactorys.EFAFactory.GetProfessoresDaDisciplina(-1, idTurma).Any(Function(x) x.IdProfessor = idDocente)
        End If
        Return DataAcessFactorys.EFAFactory.GetProfessoresDaDisciplina(disciplina.Pk_Disciplina, idTurma).Any(Function(x) x.IdProfessor = idDocente)
    End Function

    ''' <summary>
    ''' For DTOs built by CriaModuloDTO, IdModulo holds the turma module's Id, so teachers are
    ''' matched per turma module. The mediator check comes first and skips that lookup.
    ''' </summary>
    Public Shared Function IsDocenteDoModulo(modulo As DTOModuloAlunoInicial, idDocente As Integer, idTurma As Integer) As Boolean
        Dim turma = DataAcessFactorys.EFAFactory.GetTurmaById(idTurma)
        'FT do mediador da turma pode ver e editar
        If idDocente = turma.IdDocenteMediador Then
            Return True
        End If

        Return DataAcessFactorys.EFAFactory.GetProfessoresDoModulo(modulo.IdModulo).Any(Function(x) x.IdProfessor = idDocente)
    End Function

    ''' <summary>
    ''' Returns one DTO per enrolment whose student record exists, or an empty list when the turma
    ''' has no enrolments. Absences, students and modules are each loaded once in bulk and then
    ''' filtered in memory per enrolment.
    ''' </summary>
    Public Shared Function GetAlunosV2(idTurma As Integer) As List(Of DTOAlunoInicial)
        Dim res As New List(Of DTOAlunoInicial)
        Dim turma = DataAcessFactorys.EFAFactory.GetTurmaById(idTurma)

        Dim modulosTurma = DataAcessFactorys.EFAFactory.GetModulosTurmaByIdTurma(idTurma)

        Dim matriculas = DataAcessFactorys.EFAFactory.GetMatriculasTurma(idTurma)

        If matriculas.Any = False Then
            Return res
        End If

        ' Loaded for the whole turma. CriaModuloDTO later narrows it by turma module and student.
        Dim ausencias = GetFaltasTurma(idTurma)

        ' Runs a single IN query over the distinct student ids. An enrolment whose student is not
        ' returned is skipped later.
        Dim alunos = (From dtoAluno In New DALIDENT.IdentAlunoCollection().Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, SubSonic.Comparison.In, matriculas.Select(Function(x) x.IdAluno).Distinct).Load).GetList

        ' Maps situation key to abbreviation. An unknown Fk_Situacao later gives "" through Try.
        Dim situacoesMatricula = DirectCast(New DALMISI.SituacaoMatriculaCollection().Load(), SubSonic.AbstractList(Of DALMISI.SituacaoMatricula, DALMISI.SituacaoMatriculaCollection)).ToDictionary(Function(x) x.Pk_SituacaoMatricula, Function(t) t.Abreviatura)

        ' Uses the same test as VerificaTurmaProfissional and decides whether the FormTec entry is
        ' added.
        Dim temAreas As Boolean = Not String.IsNullOrEmpty(turma.CodReferencial)

        'obter os módulos das matrículas
        Dim modulosDasMatriculas As List(Of EFAOrmModel.MatriculaModulo) = DataAcessFactorys.EFAFactory.GetModulosMatriculas(matriculas.Select(Function(x) x.Id).Distinct.ToList)

        'IdModuloEscolar
        Dim modulosIdiomas As New List(Of DALEducacaoFormacaoAdultos.Modulo)
        Dim cursosufcd As New List(Of DALMISI.Cursos_Ufcd)
        Dim unidadesFM As New List(Of EFAOrmModel.CursoProprioModulo)

        ' Each module kind is queried only when at least one enrolment module references it with
        ' an id above zero. Otherwise its list stays empty and the matching loops below find
        ' nothing.
        If modulosDasMatriculas.Any(Function(x) x.IdModuloEscolar > 0) Then
            Dim ids As List(Of Integer) = modulosDasMatriculas.FindAll(Function(x) x.IdModuloEscolar > 0).Select(Function(x) x.IdModuloEscolar).ToList
            modulosIdiomas = (From dtoModulo In New DALEducacaoFormacaoAdultos.ModuloCollection().Where(DALEducacaoFormacaoAdultos.Modulo.Columns.Pk_Modulo, SubSonic.Comparison.In, ids).Load).GetList

        End If

        If modulosDasMatriculas.Any(Function(x) x.IdModuloUFCD > 0) Then
            Dim idsUFCD As List(Of Integer) = modulosDasMatriculas.FindAll(Function(x) x.IdModuloUFCD > 0).
                               Select(Function(x) x.IdModuloUFCD).Distinct.ToList

            cursosufcd = (From dtoModulo In New DALMISI.Cursos_UfcdCollection().Where(DALMISI.Cursos_Ufcd.Columns.Pk_Curso_Ufcd, SubSonic.Comparison.In, idsUFCD).Load).GetList
        End If

        'ir buscar a area do curso 
        If modulosDasMatriculas.Any(Function(x) x.IdModuloProprio > 0) Then
            Dim ids As List(Of Integer) = modulosDasMatriculas.FindAll(Function(x) x.IdModuloProprio > 0).
                Select(Function(x) x.IdModuloProprio).ToList

            ' Own-course units supply both the module data and, through IdCursoProprioArea, the
            ' area used as a discipline.
            unidadesFM = DataAcessFactorys.EFACursoFactory.GetUnidades(ids)
        End If

        For Each matricula In matriculas
            matricula.IdMatriculaModulo_Temp = 0
        Next

        'ir buscar as disciplinas
        Dim disciplians As New List(Of DALDTOs.DTODisciplinasEFA)
        ' Discipline list order: school disciplines keyed by Pk_Disciplina, then own-course areas
        ' keyed by area Id, then at most one technological entry with key -1. Example: a turma
        ' with a CodReferencial and two school disciplines yields three entries. A turma with
        ' neither CodReferencial nor other disciplines yields only FormTecPPT.
        If modulosIdiomas.Any Then
            Dim dixIdioma = (New DALEducacaoFormacaoAdultos.DisciplinaCollection().Where(DALEducacaoFormacaoAdultos.Disciplina.Columns.Pk_Disciplina, SubSonic.Comparison.In, modulosIdiomas.Select(Function(x) x.Fk_Disciplina).Distinct.ToList).Load()).GetList
            dixIdioma.ForEach(Sub(x) disciplians.Add(New DTODisciplinasEFA(x.Designacao, 0, x.Pk_Disciplina)))
        End If

        If unidadesFM.Any Then
            Dim areas = DataAcessFactorys.EFACursoFactory.GetAreasByIds(unidadesFM.Select(Function(x) x.IdCursoProprioArea).Distinct.ToList)
            areas.ForEach(Sub(x) disciplians.Add(New DTODisciplinasEFA(x.Descricao, 0, x.Id)))
        End If

        If temAreas Then
            disciplians.Add(New DTODisciplinasEFA(FormTec, DataAcessFactorys.EFAFactory.DaDuracaoFormacaoTecnologica(idTurma), -1))
        End If
        ' Without a CodReferencial, the -1 entry exists only when nothing else was found, so UFCD
        ' modules appear only through that entry.
        If temAreas = False And disciplians.Count = 0 Then
            disciplians.Add(New DTODisciplinasEFA(FormTecPPT, DataAcessFactorys.EFAFactory.DaDuracaoFormacaoTecnologica(idTurma), -1))
        End If


        For Each matricula In matriculas

            Dim aluno As DALIDENT.IdentAluno = alunos.Find(Function(x) x.Pk_IdentAluno = matricula.IdAluno)

            If aluno Is Nothing Then
                Continue For
            End If


            Dim modsDoAluno As List(Of EFAOrmModel.MatriculaModulo) =
                modulosDasMatriculas.FindAll(Function(y) y.IdMatricula = matricula.Id)

            'preencher os modulos


            Dim disciplinasDTO = New List(Of DTODisciplinaAlunoInicial)

            ' Built fresh for each student. The key -1 collects UFCD modules, and any other key
            ' collects the school modules and own-course units whose discipline or area equals
            ' that key.
            For Each disciplina In disciplians

                'preencher ufcds
                Dim disciplinaModuloDTO As New DTODisciplinaAlunoInicial
                disciplinaModuloDTO.Disciplina = disciplina.Disciplina
                disciplinaModuloDTO.Pk_Disciplina = disciplina.Pk_Disciplina
                disciplinaModuloDTO.Profissional = disciplina.Disciplina.IsIn({FormTec, FormTecPPT})
                disciplinaModuloDTO.Modulos = New List(Of DTOModuloAlunoInicial)

                ' Every UFCD module of the student goes here regardless of area. Modules missing
                ' from cursosufcd, or with no turma module, are dropped.
                If disciplina.Pk_Disciplina = -1 Then
                    'Profissional: traz os cursos do aluno na turma
                    For Each mat_curso In modsDoAluno.FindAll(Function(x) x.IdModuloUFCD > 0)
                        Dim ufcd = cursosufcd.FirstOrDefault(Function(x) x.Pk_Curso_Ufcd = mat_curso.IdModuloUFCD)

                        If ufcd Is Nothing Then
                            Continue For
                        End If

                        Dim m = CriaModuloDTO(mat_curso,
                                              modulosTurma,
                                              ausencias,
                                              matricula.IdAluno,
                                              ufcd.CargaHorariaUnidade,
                                              ufcd.CodigoUFCD,
                                              ufcd.Ufcd)
                        If m IsNot Nothing Then
                            disciplinaModuloDTO.Modulos.Add(m)
                        End If
                    Next
                Else
                    For Each mat_mod_escolar In modsDoAluno.FindAll(Function(x) x.IdModuloEscolar > 0)
                        Dim modulo = modulosIdiomas.FirstOrDefault(Function(x) x.Pk_Modulo = mat_mod_escolar.IdModuloEscolar)

                        If modulo Is Nothing Then
                            Continue For
                        End If
                        ' A school module belongs to this discipline only when its Fk_Disciplina
                        ' equals the entry's key.
                        If modulo.Fk_Disciplina <> disciplina.Pk_Disciplina Then
                            Continue For
                        End If

                        Dim m = CriaModuloDTO(mat_mod_escolar,
                                              modulosTurma,
                                              ausencias,
                                              matricula.IdAluno,
                                              modulo.CargaHoraria,
                                              modulo.CodigoDesignativo,
                                              modulo.Designacao)
                        If m IsNot Nothing Then
                            disciplinaModuloDTO.Modulos.Add(m)
                        End If
                    Next

                    'preencher as unidades FM
                    For Each mat_unidade In modsDoAluno.FindAll(Function(x) x.IdModuloProprio > 0)
                        Dim unidade = unidadesFM.FirstOrDefault(Function(x) x.Id = mat_unidade.IdModuloProprio)

                        If unidade Is Nothing Then
                            Continue For
                        End If
                        ' Units are matched on area id against the same key field, which holds the
                        ' area Id for area entries.
                        If unidade.IdCursoProprioArea <> disciplina.Pk_Disciplina Then
                            Continue For
                        End If

                        Dim m = CriaModuloDTO(mat_unidade,
                                              modulosTurma,
                                              ausencias,
                                              matricula.IdAluno,
                                              unidade.Carga,
                                              unidade.Codigo,
                                              unidade.Descricao)
                        If m IsNot Nothing Then
                            disciplinaModuloDTO.Modulos.Add(m)
                        End If
                    Next
                End If

                ' A discipline where this student has no matched module is left out of the
                ' student's list entirely.
                If disciplinaModuloDTO.Modulos.Any = False Then
                    Continue For
                End If

                ' Carga is the sum of the rounded module loads. Example: modules of 25 and 50 give
                ' 75.
                disciplinaModuloDTO.Carga = disciplinaModuloDTO.Modulos.Sum(Function(x) x.Carga)

                disciplinasDTO.Add(disciplinaModuloDTO)
            Next


            Dim dto As New DTOAlunoInicial
            dto.Aluno = aluno.Nome
            dto.IdAluno = aluno.Pk_IdentAluno
            dto.IdMatricula = matricula.Id
            dto.IdSituacao = matricula.Fk_Situacao
            dto.IdTurma = matricula.IdTurma
            dto.Ordem = matricula.NumOrdem
            dto.Processo = aluno.NumeroProcesso
            dto.Situacao = situacoesMatricula.Try(matricula.Fk_Situacao, "")
            dto.Disciplinas = disciplinasDTO

            res.Add(dto)
        Next

        Return res
    End Function


    ''' <summary>
    ''' Finds the turma module whose three module ids all equal the enrolment's, zeros included. It
    ''' returns Nothing when none matches, and callers then skip the module. CInt rounds the load
    ''' half to even, so 12.5 becomes 12. Absences are kept only when their IdModulo equals the
    ''' turma module's Id and they belong to this student.
    ''' </summary>
    Private Shared Function CriaModuloDTO(md As EFAOrmModel.MatriculaModulo, modulosTurma As List(Of EFAOrmModel.TurmaModulo), ausencias As List(Of DTOFaltaAlunoInicial), idAluno As Integer, carga As Double, codModulo As String, nomeModulo As String) As DTOModuloAlunoInicial

        Dim tm = modulosTurma.FirstOrDefault(Function(x) x.IdModuloEscolar = md.IdModuloEscolar AndAlso x.IdModuloProprio = md.IdModuloProprio AndAlso x.IdModuloUFCD = md.IdModuloUFCD)
        If tm Is Nothing Then
            Return Nothing
        End If
        Dim moduloDTO As New DTOModuloAlunoInicial
        moduloDTO.Carga = CInt(carga)
        moduloDTO.CodModulo = codModulo
        moduloDTO.Faltas = ausencias.FindAll(Function(x) x.IdModulo = tm.Id AndAlso x.IdAluno = idAluno)
        moduloDTO.IdModulo = tm.Id
        moduloDTO.Modulo = nomeModulo

        Return moduloDTO

    End Function

    ''' <summary>
    ''' Joins each summary to its absences for the turma, with the id passed as a parameter. Missing
    ''' columns fall back to 0, False or 1900-01-01. Rows whose parsed absence is zero minutes are
    ''' not returned.
    ''' </summary>
    Public Shared Function GetFaltasTurma(idTurma As Integer) As List(Of DTOFaltaAlunoInicial)
        Dim sqlQuery As String = "select A.Id, S.Data, S.Inicio, S.Fim, A.HorasAusencia, A.Justificada, A.Recuperada, " & vbCrLf &
            "s.IdModulo IdModuloSumario, A.IdModulo IdModuloAusencia, S.IdDisciplina, A.IdAluno" & vbCrLf &
            "From EFA_Sumario S Join EFA_SumarioAusencia A On S.Id = A.IdSumario Where S.IdTurma = @idTurma"
        Dim dtbResults As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.EFA, sqlQuery, MilaLia.Core.SQL.Parameter("idTurma", idTurma))
        Dim ListDto As New List(Of DALDTOs.DTOFaltaAlunoInicial)
        For Each row As DataRow In dtbResults.Rows

            Dim id As Integer = row.Try("Id", 0)
            Dim dataInicio As Date = row.Try(Of Date)("Data", New Date(1900, 1, 1))
            Dim horaInicio As Date = row.Try(Of Date)("Inicio", New Date(1900, 1, 1))
            Dim horaFim As Date = row.Try(Of Date)("Fim", New Date(1900, 1, 1))
            Dim ausenciaBD As String = row.Try("HorasAusencia")
            Dim idModuloSumario As Integer = row.Try("IdModuloSumario", 0)
            Dim idModuloAusencia As Integer = row.Try("IdModuloAusencia", 0)
            Dim idDisciplina As Integer = row.Try("IdDisciplina", 0)
            Dim idAluno As Integer = row.Try("IdAluno", 0)


            ' Session length comes from the summary's end minus its start time.
            Dim duracao As TimeSpan = horaFim - horaInicio

            ' HorasAusencia is read as hours:minutes. It needs at least two parts, both numeric
            ' and non-negative, otherwise it counts as zero. Example: "01:30" gives 90 minutes and
            ' is kept. "0:00", "abc" or "90" give zero and are skipped. Parts after the second are
            ' ignored.
            Dim ausencia() As String = Split(ausenciaBD, ":")
            Dim ausenciaTS As New TimeSpan
            If ausencia.Length > 1 Then
                If IsNumeric(Trim(ausencia(0))) AndAlso IsNumeric(Trim(ausencia(1))) Then
                    If CType(Trim(ausencia(0)), Integer) >= 0 AndAlso
                        CType(Trim(ausencia(1)), Integer) >= 0 Then
                        ausenciaTS = New TimeSpan(CType(Trim(ausencia(0)), Integer),
                                                  CType(Trim(ausencia(1)), Integer),
                                                  0)
                    End If
                End If


            End If
            If ausenciaTS.TotalMinutes = 0 Then
                Continue For
            End If

            Dim dtoFalta As New DALDTOs.DTOFaltaAlunoInicial
            dtoFalta.Ausencia = ausenciaBD
            dtoFalta.AusenciaTS = ausenciaTS
            dtoFalta.Data = dataInicio
            ' CStr renders the start using the current culture's date format.
            dtoFalta.Hora = CStr(horaInicio)
            ' Only Hours and Minutes are padded, so whole days are not shown. Example: 09:00 to
            ' 10:30 gives "01:30".
            dtoFalta.Duracao = String.Concat(duracao.Hours.ToString().PadLeft(2, "0"c), ":", duracao.Minutes.ToString().PadLeft(2, "0"c))
            dtoFalta.DuracaoTS = duracao
            dtoFalta.IdAusencia = id
            dtoFalta.Justificada = row.Try("Justificada", False)
            dtoFalta.Recuperada = row.Try("Recuperada", False)
            dtoFalta.IdDisciplina = idDisciplina
            ' The absence's own module wins when set. Example: A.IdModulo 0 and S.IdModulo 12 give
            ' 12. This value is what CriaModuloDTO compares with the turma module Id.
            dtoFalta.IdModulo = If(idModuloAusencia > 0, idModuloAusencia, idModuloSumario)
            dtoFalta.IdAluno = idAluno
            ListDto.Add(dtoFalta)
        Next

        Return ListDto

    End Function

    Public Shared Function VerificaTurmaProfissional(idTurma As Integer) As Boolean
        'Vê na turma
        Dim oTurma = DataAcessFactorys.EFAFactory.GetTurmaById(idTurma)
        ' A turma counts as Profissional exactly when its CodReferencial is non-empty, the same
        ' rule GetAlunosV2 uses for temAreas.
        Return Not String.IsNullOrEmpty(oTurma.CodReferencial)
    End Function


    Public Shared Function VerificaTurmaFM(idTurma As Integer) As Boolean
        Dim oTurma = DataAcessFactorys.EFAFactory.GetTurmaById(idTurma)
        ' The turma's IdTipologia is used as the Curso key, and the result depends on an exact,
        ' case-sensitive match of Designacao to "FM".
        Dim oCurso = New DALEducacaoFormacaoAdultos.Curso(oTurma.IdTipologia)
        Return oCurso.Designacao = "FM"
    End Function

    Public Shared Function GetCodReferencial(idTurma As Integer) As String
        Dim oTurma = DataAcessFactorys.EFAFactory.GetTurmaById(idTurma)
        ' Returned as stored, so callers may get an empty or null value.
        Return oTurma.CodReferencial
    End Function

    ''' <summary>
    ''' Loads the absence, changes only its Justificada flag and saves it under the given user.
    ''' GetFaltasTurma reads this flag back into the DTO.
    ''' </summary>
    Public Shared Sub TrataJustificacao(idAusencia As Integer, justificado As Boolean, user As String)
        Dim oAusencia = DataAcessFactorys.EFASumariosFactory.GetAusenciaById(idAusencia)
        oAusencia.Justificada = justificado
        DataAcessFactorys.EFASumariosFactory.Save(oAusencia, user)
    End Sub

    ''' <summary>
    ''' Same load, set and save sequence as TrataJustificacao, but for the Recuperada flag.
    ''' </summary>
    Public Shared Sub TrataRecuperacao(idAusencia As Integer, recuperada As Boolean, user As String)
        Dim oAusencia = DataAcessFactorys.EFASumariosFactory.GetAusenciaById(idAusencia)
        oAusencia.Recuperada = recuperada
        DataAcessFactorys.EFASumariosFactory.Save(oAusencia, user)
    End Sub
#End Region

End Class
End Namespace
