' Builds lists used to organise a class's turns: teachers assigned to a curricular or modular
' offer, the subjects and modules offered to a class, and the students enrolled in a subject's
' turns. Each list method runs one or two SubSonic queries into DataTables, resolves names through
' lookups keyed by the distinct foreign keys it found, and maps each row into a DTO. Paired
' methods handle the subject (curricular) and module (modular) sides, and the public methods
' taking an eModulo flag dispatch between them. No state is kept between calls; each call reads
' the database again.
Imports System.Data
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports SubSonic

Namespace InovarProfij

    Partial Public Class TurmasService

        ''' <summary>
        ''' Returns one DTO per teacher assignment on any turn of the given curricular offer. The
        ''' inner join drops assignments whose turn row is missing, and an offer with no assignments
        ''' yields an empty list.
        ''' </summary>
        Public Function DaListaProfessoresTurmaDisciplina(pkOfertaCurricular As Integer) As List(Of DTOProfessoresDaModuloDisciplina)
            Dim lista As New List(Of DTOProfessoresDaModuloDisciplina)
            ' Selects the assignment columns plus the turn's Numero. The filter goes through the
            ' joined turn's Fk_OfertaCurricular, not a column on the assignment itself.
            Dim dt = GalmelioDal.DALENSINOBASICO.DB.Select(OfertaProfessor.Columns.Pk_OfertaProfessor, OfertaProfessor.Columns.Fk_OfertaTurno, OfertaProfessor.Columns.Fk_Professor, _
                                                         OfertaProfessor.Columns.Inicio, OfertaProfessor.Columns.Fim, OfertaProfessor.Columns.Activo, OfertaTurno.Columns.Numero) _
                                    .From(OfertaProfessor.Schema).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn _
                                    ).Where(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(pkOfertaCurricular).ExecuteDataSet.Tables(0)
            ' Names are fetched in one batch for the distinct teacher keys in the result, so the
            ' loop below looks each row up by key instead of querying once per row.
            Dim dicProfs = EnsinoBasico.UtilService.DaIdentProfs(dt.Distinct(Of Integer)(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor))

            Dim util As New UtilService
            For Each dr As DataRow In dt.Rows
                Dim fkProf As Integer = dr(OfertaProfessor.Columns.Fk_Professor)
                Dim prof = dicProfs(fkProf)
                ' Fills the curricular slots of the shared DTO: the assignment key goes first, the
                ' offer key third and Fk_OfertaTurno eleventh. The slots used by
                ' DaListaProfessoresTurmaModulos get zeros, and the last argument is False. A null
                ' Inicio or Fim falls back to the current time, and a null Activo falls back to
                ' False.
                lista.Add(New DTOProfessoresDaModuloDisciplina(dr.Try(DALENSINOBASICO.OfertaProfessor.Columns.Pk_OfertaProfessor, 0), _
                                                               0,
                                                               pkOfertaCurricular,
                                                               0, _
                                                               fkProf, _
                                                               prof.Nome, _
                                                               dr.Try(Of Date)(DALENSINOBASICO.OfertaProfessor.Columns.Inicio, Now), _
                                                               dr.Try(Of Date)(DALENSINOBASICO.OfertaProfessor.Columns.Fim, Now), _
                                                               dr.Try(Of Boolean)(DALENSINOBASICO.OfertaProfessor.Columns.Activo, False), _
                                                               0, _
                                                               dr.Try(DALENSINOBASICO.OfertaProfessor.Columns.Fk_OfertaTurno, 0), _
                                                               0, _
                                                               dr.Try(DALENSINOBASICO.OfertaTurno.Columns.Numero, 0), _
                                                               False))

            Next
        
            Return lista
        End Function

        ''' <summary>
        ''' Module counterpart of DaListaProfessoresTurmaDisciplina. It reads OfertaModuloProfessor
        ''' joined to OfertaTurnoModulo and filters by the turn's Fk_OfertaModular.
        ''' </summary>
        Public Function DaListaProfessoresTurmaModulos(pkOfertaModular As Integer) As List(Of DTOProfessoresDaModuloDisciplina)
            Dim lista As New List(Of DTOProfessoresDaModuloDisciplina)
            Dim dt = GalmelioDal.DALENSINOBASICO.DB.Select(OfertaModuloProfessor.Columns.Pk_OfertaModuloProfessor, OfertaModuloProfessor.Columns.Fk_OfertaTurnoModulo, _
                                                         OfertaModuloProfessor.Columns.Fk_Professor, OfertaModuloProfessor.Columns.Inicio, OfertaModuloProfessor.Columns.Fim, _
                                                         OfertaModuloProfessor.Columns.Activo, OfertaModuloProfessor.Columns.Fk_ProfessorSubstitui, OfertaTurnoModulo.Columns.Numero) _
                                    .From(OfertaModuloProfessor.Schema).InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn,
                                                                                  OfertaModuloProfessor.Fk_OfertaTurnoModuloColumn).Where( _
                                                                                     OfertaTurnoModulo.Columns.Fk_OfertaModular).IsEqualTo(pkOfertaModular).ExecuteDataSet().Tables(0)
            ' Same batched name lookup as the subject version, keyed by the distinct teacher keys
            ' of the result rows.
            Dim dicProfs = EnsinoBasico.UtilService.DaIdentProfs(dt.Distinct(Of Integer)(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor))

            Dim util As New UtilService
            For Each dr As DataRow In dt.Rows
                Dim fkProf As Integer = dr(OfertaModuloProfessor.Columns.Fk_Professor)
                Dim prof = dicProfs(fkProf)
                ' Mirror image of the subject DTO: the assignment key goes second, the modular
                ' offer fourth and Fk_OfertaTurnoModulo twelfth. The curricular slots get zeros
                ' and the last argument is True, so a consumer can tell the two kinds apart by
                ' that flag.
                lista.Add(New DTOProfessoresDaModuloDisciplina(0, _
                                                               dr.Try(DALENSINOBASICO.OfertaModuloProfessor.Columns.Pk_OfertaModuloProfessor, 0), _
                                                               0,
                                                               pkOfertaModular, _
                                                               fkProf, _
                                                               prof.Nome, _
                                                               dr.Try(Of Date)(DALENSINOBASICO.OfertaModuloProfessor.Columns.Inicio, Now), _
                                                               dr.Try(Of Date)(DALENSINOBASICO.OfertaModuloProfessor.Columns.Fim, Now), _
                                                               dr.Try(Of Boolean)(DALENSINOBASICO.OfertaModuloProfessor.Columns.Activo, False), _
                                                               0, _
                                                               0, _
                                                               dr.Try(DALENSINOBASICO.OfertaModuloProfessor.Columns.Fk_OfertaTurnoModulo, 0), _
                                                               dr.Try(DALENSINOBASICO.OfertaTurno.Columns.Numero, 0), _
                                                               True))

            Next
            Return lista
        End Function

        ''' <summary>
        ''' Picks the module or subject list by eModulo. The same integer is read as a modular offer
        ''' key when the flag is True and as a curricular offer key otherwise.
        ''' </summary>
        Public Function DaListaProfessoresUnidadesCurriculares(pkOfertaUnidadeCurricular As Integer, eModulo As Boolean) As List(Of DTOProfessoresDaModuloDisciplina)
            If eModulo Then
                Return DaListaProfessoresTurmaModulos(pkOfertaUnidadeCurricular)
            Else
                Return DaListaProfessoresTurmaDisciplina(pkOfertaUnidadeCurricular)
            End If
        End Function

        ''' <summary>
        ''' Finds the key of the turn with the given number inside a curricular offer. It returns 0
        ''' when no such turn exists, so callers test for zero rather than Nothing; for example, an
        ''' offer with turns numbered 1 and 2, asked for numeroTurno 3, gives 0.
        ''' </summary>
        Private Function DaFKOfertaTurnoDisciplina(pkOfertaCurricular As Integer, numeroTurno As Integer) As Integer
            Dim ot = GalmelioDal.DALENSINOBASICO.DB.Select().From(OfertaTurno.Schema).Where(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(pkOfertaCurricular) _
                                                    .And(OfertaTurno.Columns.Numero).IsEqualTo(numeroTurno).ExecuteSingle(Of OfertaTurno)()
            If ot Is Nothing Then Return 0

            Return ot.Pk_OfertaTurno
        End Function

        ''' <summary>
        ''' Same lookup over OfertaTurnoModulo for a modular offer, also returning 0 when nothing
        ''' matches.
        ''' </summary>
        Private Function DaFKOfertaTurnoModulo(pkOfertaModular As Integer, numeroTurno As Integer) As Integer
            Dim ot = GalmelioDal.DALENSINOBASICO.DB.Select().From(OfertaTurnoModulo.Schema).Where(OfertaTurnoModulo.Columns.Fk_OfertaModular).IsEqualTo(pkOfertaModular) _
                                                    .And(OfertaTurnoModulo.Columns.Numero).IsEqualTo(numeroTurno).ExecuteSingle(Of OfertaTurnoModulo)()
            If ot Is Nothing Then Return 0

            Return ot.Pk_OfertaTurnoModulo
        End Function

        ''' <summary>
        ''' Despite its name, pkOfertaModular is passed on as a curricular offer key when eModulo is
        ''' False.
        ''' </summary>
        Public Function DaFKOfertaTurno(pkOfertaModular As Integer, numeroTurno As Integer, eModulo As Boolean) As Integer
            If eModulo Then
                Return DaFKOfertaTurnoModulo(pkOfertaModular, numeroTurno)
            Else
                Return DaFKOfertaTurnoDisciplina(pkOfertaModular, numeroTurno)
            End If
        End Function

        ''' <summary>
        ''' Lists the subjects offered to a class with non-zero weekly hours, in MatrizCurricular
        ''' order. Each subject becomes a DTO carrying its turn number and turn key.
        ''' </summary>
        Public Function DaListaDisciplinasTurma(pkTurma As Integer) As List(Of DTODisciplinasConjuntasProfij)
            Dim lista As New List(Of DTODisciplinasConjuntasProfij)

            ' Grouping by every selected column makes each combination appear once even if the
            ' joins repeat it. Offers with a CargaHorariaSemanal of 0 are left out.
            Dim dt = DALENSINOBASICO.DB.Select(New Aggregate(Disciplina.Pk_DisciplinaColumn, "Pk_Disciplina", AggregateFunction.GroupBy), _
                                               New Aggregate(Disciplina.NomeExtensoColumn, "NomeExtenso", AggregateFunction.GroupBy), _
                                               New Aggregate(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "Fk_GrupoOpcaoDisciplinar", AggregateFunction.GroupBy), _
                                               New Aggregate(MatrizCurricular.OrdemColumn, AggregateFunction.GroupBy), _
                                               New Aggregate(OfertaCurricular.Pk_OfertaCurricularColumn, "Pk_OfertaCurricular", AggregateFunction.GroupBy), _
                                               New Aggregate(MatrizCurricular.Pk_MatrizCurricularColumn, "Pk_MatrizCurricular", AggregateFunction.GroupBy)) _
                    .From(OfertaCurricular.Schema).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn _
                    ).InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma _
                    ).And(OfertaCurricular.Columns.CargaHorariaSemanal).IsNotEqualTo(0).OrderAsc(MatrizCurricular.Columns.Ordem).ExecuteDataSet().Tables(0)

            ' Loads the turns of only the offers found above, in one query. Because Pk_OfertaTurno
            ' is grouped, each turn forms its own group, and Max(Numero) is simply that turn's own
            ' number.
            Dim dt2 = DALENSINOBASICO.DB.Select(New Aggregate(OfertaTurno.NumeroColumn, "Numero", AggregateFunction.Max), _
                                                New Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "Pk_OfertaTurno", AggregateFunction.GroupBy), _
                                                New Aggregate(OfertaTurno.Fk_OfertaCurricularColumn, "Fk_OfertaCurricular", AggregateFunction.GroupBy)) _
                                    .From(OfertaTurno.Schema).Where(OfertaTurno.Columns.Fk_OfertaCurricular).In(dt.Distinct(Of Integer)("PK_OfertaCurricular")) _
                                    .ExecuteDataSet().Tables(0)

            For Each dr As DataRow In dt.Rows
                Dim nome As String = dr("NomeExtenso")

                ' Subjects in option group LE1 or LE2 get the group appended to the display name,
                ' so two such subjects can be told apart. Every other group keeps the plain name.
                Select Case CInt(dr("Fk_GrupoOpcaoDisciplinar"))
                    Case Grupo.LE1
                        nome &= " (LE1)"
                    Case Grupo.LE2
                        nome &= " (LE2)"
                End Select

                ' These defaults remain when the offer has no turn rows: key 0 and turn number 1.
                Dim pkOt As Integer = 0
                Dim numeroTurno As Integer = 1

                ' Each matching turn overwrites the values from the one before, so with several
                ' turns the pair kept comes from the last row Select returns. With turns 1 and 2
                ' the result is whichever of them comes last, never a combination of both.
                For Each drOfeta In dt2.Select("Fk_OfertaCurricular = " & CInt(dr("PK_OfertaCurricular")))
                    pkOt = CInt(drOfeta("Pk_OfertaTurno"))
                    numeroTurno = CInt(drOfeta("Numero"))
                Next

                ' Subject DTOs carry the option group and the MatrizCurricular key and pass False
                ' as the last argument; the module list passes zeros in those slots and True.
                Dim disciplinaConjunta As New DTODisciplinasConjuntasProfij(CInt(dr("Pk_Disciplina")), nome, 0, numeroTurno, pkTurma, "", False, _
                                             CInt(dr("Fk_GrupoOpcaoDisciplinar")), CInt(dr(MatrizCurricular.Columns.Pk_MatrizCurricular)), 0, False)
                disciplinaConjunta.AtribuiTexto(nome)
                ' Registers this class with the chosen turn key, which is 0 when no turn row
                ' matched.
                disciplinaConjunta.Add(pkTurma, pkOt)
                disciplinaConjunta.FK_OfertaCurricular = CInt(dr("PK_OfertaCurricular"))
                lista.Add(disciplinaConjunta)
            Next

            Return lista
        End Function

        ''' <summary>
        ''' Module counterpart of DaListaDisciplinasTurma: lists offers with non-zero weekly hours
        ''' in MatrizModular order. Their names come from Cursos_Ufcd rows read through DALMISI.
        ''' </summary>
        Public Function DaListaModulosTurma(pkTurma As Integer) As List(Of DTODisciplinasConjuntasProfij)
            Dim lista As New List(Of DTODisciplinasConjuntasProfij)

            ' Fk_Modulo is aliased Pk_Modulo and Fk_MatrizModular is aliased Pk_MatrizModular. The
            ' rows below are read by those aliases.
            Dim dt = DALENSINOBASICO.DB.Select(New Aggregate(MatrizModular.OrdemColumn, AggregateFunction.GroupBy), _
                                               New Aggregate(MatrizModular.Fk_ModuloColumn, "Pk_Modulo", AggregateFunction.GroupBy), _
                                               New Aggregate(OfertaModular.Pk_OfertaModularColumn, "Pk_OfertaModular", AggregateFunction.GroupBy), _
                                               New Aggregate(OfertaModular.Fk_MatrizModularColumn, "Pk_MatrizModular", AggregateFunction.GroupBy)) _
                    .From(OfertaModular.Schema).InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn _
                    ).Where(OfertaModular.Columns.Fk_Turma).IsEqualTo(pkTurma _
                    ).And(OfertaModular.Columns.CargaHorariaSemanal).IsNotEqualTo(0).OrderAsc(MatrizModular.Columns.Ordem).ExecuteDataSet().Tables(0)

            ' Same per-turn query as for subjects, restricted to the modular offers in dt, so each
            ' row again carries its own turn number.
            Dim dt2 = DALENSINOBASICO.DB.Select(New Aggregate(OfertaTurnoModulo.NumeroColumn, "Numero", AggregateFunction.Max), _
                                                New Aggregate(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, "Pk_OfertaTurnoModulo", AggregateFunction.GroupBy), _
                                                New Aggregate(OfertaTurnoModulo.Fk_OfertaModularColumn, "Fk_OfertaModular", AggregateFunction.GroupBy)) _
                                    .From(OfertaTurnoModulo.Schema).Where(OfertaTurnoModulo.Columns.Fk_OfertaModular).In(dt.Distinct(Of Integer)("Pk_OfertaModular")) _
                                    .ExecuteDataSet().Tables(0)

            Dim listaPksOModulares = dt.Distinct(Of Integer)("Pk_OfertaModular")
            Dim lista_pkC = dt.Distinct("Pk_Modulo").ToList()

            ' Fetches, in one query, the Cursos_Ufcd rows whose Pk_Curso_Ufcd equals a module key
            ' from dt, then indexes them by that key for the loop below.
            Dim cursos_ufcds = DALMISI.DB.Select().From(DALMISI.Cursos_Ufcd.Schema).Where(DALMISI.Cursos_Ufcd.Columns.Pk_Curso_Ufcd).In(lista_pkC).ExecuteAsCollection(Of DALMISI.Cursos_UfcdCollection)()
            Dim dict As New Dictionary(Of Integer, DALMISI.Cursos_Ufcd)

            For Each unidade In cursos_ufcds
                ' Dictionary.Add throws if two fetched rows share the same Pk_Curso_Ufcd.
                dict.Add(unidade.Pk_Curso_Ufcd, unidade)
            Next

            For Each dr As DataRow In dt.Rows
                Dim pkOt As Integer = 0
                Dim numeroTurno As Integer = 1

                ' As with subjects, the last matching turn wins, and no match leaves key 0 and
                ' number 1.
                For Each drOfeta In dt2.Select("Fk_OfertaModular = " & CInt(dr("PK_OfertaModular")))
                    pkOt = CInt(drOfeta("Pk_OfertaTurnoModulo"))
                    numeroTurno = CInt(drOfeta("Numero"))
                Next
                ' Modules with no matching Cursos_Ufcd row are skipped entirely, so the result can
                ' hold fewer entries than dt has rows.
                If Not dict.ContainsKey(CInt(dr("Pk_Modulo"))) Then
                    Continue For
                End If
                ' The display name is the Ufcd field, with no option-group suffix.
                Dim nome As String = dict(CInt(dr("Pk_Modulo"))).Ufcd
                ' Module DTOs carry 0 for the option group and the curricular matrix. The
                ' MatrizModular key goes in the tenth argument and True is passed last.
                Dim disciplinaConjunta As New DTODisciplinasConjuntasProfij(CInt(dr("Pk_Modulo")), nome, 0, numeroTurno, pkTurma, "", False, _
                                             0, 0, CInt(dr(MatrizModular.Columns.Pk_MatrizModular)), True)
                disciplinaConjunta.AtribuiTexto(nome)
                disciplinaConjunta.Add(pkTurma, pkOt)
                disciplinaConjunta.FK_OfertaModular = CInt(dr("PK_OfertaModular"))
                lista.Add(disciplinaConjunta)
            Next

            Return lista
        End Function

        ''' <summary>
        ''' Subjects come first and modules after, each block in its own matrix order. The two lists
        ''' are concatenated, not merged by Ordem, and the subject list instance is returned with
        ''' the modules appended.
        ''' </summary>
        Public Function DaListaDisciplinasEModulosDaTurma(pkTurma As Integer) As List(Of DTODisciplinasConjuntasProfij)
            Dim lista As List(Of DTODisciplinasConjuntasProfij) = DaListaDisciplinasTurma(pkTurma)
            lista.AddRange(DaListaModulosTurma(pkTurma))

            Return lista
        End Function

        ''' <summary>
        ''' Lists each student of the class who is enrolled in any turn of the given curricular
        ''' offer, once per student. Each entry carries the enrolment, enrolment line and turn data
        ''' from one of that student's rows.
        ''' </summary>
        Public Function DaListaAlunosTurmaEDisciplinaParaTurnos(pkTurma As Integer, fkOfertaCurricular As Integer) As List(Of DtoAlunoDaTurmaParaTunoProfij)
            Dim lista As New List(Of DtoAlunoDaTurmaParaTunoProfij)
            ' Rows run from Matricula through LinhaMatricula to OfertaTurno, so a student enrolled
            ' in several turns of the offer appears once per turn. Rows are ordered by turn
            ' number, descending.
            Dim dt = GalmelioDal.DALENSINOBASICO.DB.Select(New Aggregate(Matricula.Pk_MatriculaColumn, "PK_Matricula", AggregateFunction.GroupBy), _
                                                         New Aggregate(Matricula.Fk_AlunoColumn, "Fk_Aluno", AggregateFunction.GroupBy), _
                                                         New Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdemTurma", AggregateFunction.GroupBy), _
                                                         New Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "Pk_LinhaMatricula", AggregateFunction.GroupBy), _
                                                         New Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "Pk_OfertaTurno", AggregateFunction.GroupBy), _
                                                         New Aggregate(OfertaTurno.NumeroColumn, "Numero", AggregateFunction.GroupBy)) _
                                    .From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn _
                                            ).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                                    .Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma).And(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(fkOfertaCurricular) _
                                    .OrderDesc(OfertaTurno.Columns.Numero) _
                                    .ExecuteDataSet().Tables(0)

            ' Student identities are loaded in one batch for the distinct Fk_Aluno values.
            Dim dicAlunos = EnsinoBasico.UtilService.DaIdentAlunos(dt.Distinct(Of Integer)("Fk_Aluno"))
            Dim listaUzados As New List(Of Integer)

            For Each dr As DataRow In dt.Rows
                Dim fkIdent As Integer = CInt(dr("Fk_Aluno"))
                ' Keeps only the first row for each student. Given the descending order, that is
                ' the highest-numbered turn, so a student in turns 1 and 3 is listed with turn 3.
                If listaUzados.Contains(fkIdent) Then Continue For

                Dim aluno = dicAlunos(fkIdent)
                lista.Add(New DtoAlunoDaTurmaParaTunoProfij(aluno.Pk_IdentAluno, aluno.Nome, aluno.NumeroProcesso, CInt(dr("PK_Matricula")), CInt(dr("Pk_LinhaMatricula")), _
                                                            CInt(dr("Pk_OfertaTurno")), CInt(dr("Numero")), CInt(dr("NumeroOrdemTurma")), 0, 0, False))
                listaUzados.Add(fkIdent)
            Next

            Return lista
        End Function
    End Class
End Namespace
