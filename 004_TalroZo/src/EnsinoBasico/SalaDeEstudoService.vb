' Reads and writes a four-level hierarchy: study rooms per school year, the disciplines linked to
' each room, the professors linked to each of those discipline links, and the students assigned to
' each professor link. The read methods run one query per level for a whole list of parent keys.
' They then join the rows into nested DTOs through dictionaries keyed by the parent key, taking
' display names from the Disciplina table and the DALIDENT professor and student tables. Saves go
' top-down, passing each saved key to the children before they are written. Deletes go bottom-up,
' so child rows are removed before the row they point at.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    ''' <summary>
    ''' Holds no fields, so every call runs its own queries and nothing is cached between calls.
    ''' </summary>
    Public Class SalaDeEstudoService

        Public Function GetIDTurmaBy(idDisciplinaSalaDeEstudo As Integer) As Integer

            ' Finds the class of the room that owns a discipline link by joining the link to its
            ' room and reading only the room's Fk_Turma.
            Return DB.Select(SalaDeEstudo.Columns.Fk_Turma).From(SalaDeEstudo.Schema).InnerJoin(DisciplinasSalaDeEstudo.Fk_SalaDeEstudoColumn, SalaDeEstudo.Pk_SalaDeEstudoColumn).Where(DisciplinasSalaDeEstudo.Columns.Pk_DisciplinasSalaDeEstudo).IsEqualTo(idDisciplinaSalaDeEstudo).ExecuteScalar(Of Integer)

        End Function

        '--------------------------------------------------------------------------------------
        'GET - SalaDeEstudo
        '--------------------------------------------------------------------------------------
        Public Function GetSalasDeEstudo(anoLetivo As Integer) As List(Of DTOSalaDeEstudo)
            Dim oListSalas As New List(Of DTOSalaDeEstudo)
            ' Loads every room of the given year, then fetches the discipline links for all of
            ' them in one batched call rather than one call per room.
            Dim oSalas = DB.Select().From(SalaDeEstudo.Schema).Where(SalaDeEstudo.Columns.AnoLetivo).IsEqualTo(anoLetivo).ExecuteAsCollection(Of SalaDeEstudoCollection)()

            Dim dicDisciplinas = GetDisciplinasSalaDeEstudo(oSalas.Select(Function(s) s.Pk_SalaDeEstudo).Distinct.ToList)

            For Each oSala In oSalas
                ' A room with no discipline links has no key in the dictionary, so it gets a new
                ' empty list instead of Nothing.
                Dim lDisciplinaSalaDeEstudos = If(dicDisciplinas.ContainsKey(oSala.Pk_SalaDeEstudo), dicDisciplinas(oSala.Pk_SalaDeEstudo), New List(Of DTODisciplinaSalaDeEstudo))
                oListSalas.Add(New DTOSalaDeEstudo(oSala.Pk_SalaDeEstudo, oSala.Nome, lDisciplinaSalaDeEstudos, anoLetivo, oSala.Fk_Turma))
            Next

            Return oListSalas
        End Function
        '--------------------------------------------------------------------------------------
        'GET - SalaDeEstudo
        '--------------------------------------------------------------------------------------
        Public Function GetSalasDeEstudoProfessor(ByVal idProfessor As Integer, ByVal anoletivo As Integer) As List(Of DTOSalaDeEstudo)
            Dim oListSalas As New List(Of DTOSalaDeEstudo)
            ' Loads the whole year first and filters it afterwards, so each returned room already
            ' carries its disciplines and their professors.
            Dim oListSalasDeEstudosAno As List(Of DTOSalaDeEstudo) = GetSalasDeEstudo(anoletivo)
            ' The id list has one entry per matching professor link. A room where the professor
            ' holds two disciplines appears twice there and is added twice below, and the output
            ' follows the order of this list, not the year's order.
            Dim idsSalasDeEstudo As List(Of Integer) = GetIdsSalasDeEstudoProfessor(idProfessor, anoletivo)

            For Each id As Integer In idsSalasDeEstudo
                ' Copies the loop variable into a local so the lambda compares against this
                ' iteration's value.
                Dim idI = id
                oListSalas.AddRange(oListSalasDeEstudosAno.Where(Function(x) x.PK_SalaDeEstudo = idI).ToList())
            Next

            Return oListSalas
        End Function

        ''' <summary>
        ''' Makes the same selection as GetSalasDeEstudoProfessor but returns it keyed by room key.
        ''' </summary>
        Public Function GetDicSalasDeEstudoProfessor(ByVal idProfessor As Integer, ByVal anoletivo As Integer) As Dictionary(Of Integer, DTOSalaDeEstudo)
            Dim oDicSalas As New Dictionary(Of Integer, DTOSalaDeEstudo)
            Dim oListSalas As New List(Of DTOSalaDeEstudo)
            Dim oListSalasDeEstudosAno As List(Of DTOSalaDeEstudo) = GetSalasDeEstudo(anoletivo)
            Dim idsSalasDeEstudo As List(Of Integer) = GetIdsSalasDeEstudoProfessor(idProfessor, anoletivo)

            For Each id As Integer In idsSalasDeEstudo
                Dim idI = id
                oListSalas.AddRange(oListSalasDeEstudosAno.Where(Function(x) x.PK_SalaDeEstudo = idI).ToList())
            Next

            For Each sala As DTOSalaDeEstudo In oListSalas
                ' Assigning through the indexer overwrites an existing key instead of throwing, so
                ' a room repeated in the id list collapses to one entry.
                oDicSalas(sala.PK_SalaDeEstudo) = sala
            Next


            Return oDicSalas
        End Function

        '--------------------------------------------------------------------------------------
        'GET - DisciplinaSalaDeEstudo
        '--------------------------------------------------------------------------------------
        Public Function GetDisciplinasSalaDeEstudo(lIDsSalasDeEstudo As List(Of Integer)) As Dictionary(Of Integer, List(Of DTODisciplinaSalaDeEstudo))
            Dim dicSalas As New Dictionary(Of Integer, List(Of DTODisciplinaSalaDeEstudo))

            ' Selects every link whose room is in the given list; discipline names and professor
            ' links for all of them are then fetched in two batched calls.
            Dim oDisciplinaSalaDeEstudos = DB.Select().From(DisciplinasSalaDeEstudo.Schema).Where(DisciplinasSalaDeEstudo.Columns.Fk_SalaDeEstudo).In(lIDsSalasDeEstudo).ExecuteAsCollection(Of DisciplinasSalaDeEstudoCollection)
            Dim oDicDisciplinas = GetDicDisciplinas(oDisciplinaSalaDeEstudos.Select(Function(d) d.Fk_Disciplina).Distinct.ToList)
            Dim oDicProfessoresDisciplinas = GetProfessoresDisciplinasSalaDeEstudo(oDisciplinaSalaDeEstudos.Select(Function(p) p.Pk_DisciplinasSalaDeEstudo).Distinct.ToList)

            For Each oDisciplinaSalaDeEstudo In oDisciplinaSalaDeEstudos
                ' Creates the room's list when its first link is seen, which groups the links by
                ' Fk_SalaDeEstudo.
                If Not dicSalas.ContainsKey(oDisciplinaSalaDeEstudo.Fk_SalaDeEstudo) Then dicSalas(oDisciplinaSalaDeEstudo.Fk_SalaDeEstudo) = New List(Of DTODisciplinaSalaDeEstudo)
                ' A link with no professor rows gets an empty list rather than Nothing.
                Dim lProfessores As List(Of DTOProfessorDisciplinaSalaDeEstudo) = If(oDicProfessoresDisciplinas.ContainsKey(oDisciplinaSalaDeEstudo.Pk_DisciplinasSalaDeEstudo), oDicProfessoresDisciplinas(oDisciplinaSalaDeEstudo.Pk_DisciplinasSalaDeEstudo), New List(Of DTOProfessorDisciplinaSalaDeEstudo))

                ' Every link's Fk_Disciplina must have a Disciplina row, because the dictionary
                ' indexer throws KeyNotFoundException for a missing key.
                dicSalas(oDisciplinaSalaDeEstudo.Fk_SalaDeEstudo).Add(New DTODisciplinaSalaDeEstudo(oDisciplinaSalaDeEstudo.Pk_DisciplinasSalaDeEstudo, oDisciplinaSalaDeEstudo.Fk_Disciplina, oDicDisciplinas(oDisciplinaSalaDeEstudo.Fk_Disciplina), oDisciplinaSalaDeEstudo.Fk_SalaDeEstudo, lProfessores))
            Next
            Return dicSalas
        End Function

        ''' <summary>
        ''' Groups the professor links of the given discipline links by Fk_DisciplinasSalaDeEstudo,
        ''' each with the professor's name. Names come from GetDicProfessores, which does not filter
        ''' on Apagado, so a professor marked as removed still resolves here.
        ''' </summary>
        Private Function GetProfessoresDisciplinasSalaDeEstudo(ByVal lIDsDisciplinasSalasDeEstudo As List(Of Integer)) As Dictionary(Of Integer, List(Of DTOProfessorDisciplinaSalaDeEstudo))
            Dim dic As New Dictionary(Of Integer, List(Of DTOProfessorDisciplinaSalaDeEstudo))
            Dim oProfessorDisciplinas = DB.Select().From(ProfessorDisciplinasSalaDeEstudo.Schema).Where(ProfessorDisciplinasSalaDeEstudo.Columns.Fk_DisciplinasSalaDeEstudo).In(lIDsDisciplinasSalasDeEstudo).ExecuteAsCollection(Of ProfessorDisciplinasSalaDeEstudoCollection)
            Dim oDicProfessores = GetDicProfessores(oProfessorDisciplinas.Select(Function(p) p.Fk_Professor).Distinct.ToList)

            For Each oProfessorDisciplina In oProfessorDisciplinas
                If Not dic.ContainsKey(oProfessorDisciplina.Fk_DisciplinasSalaDeEstudo) Then dic(oProfessorDisciplina.Fk_DisciplinasSalaDeEstudo) = New List(Of DTOProfessorDisciplinaSalaDeEstudo)
                ' A Fk_Professor without a matching Professor row throws KeyNotFoundException at
                ' this lookup.
                dic(oProfessorDisciplina.Fk_DisciplinasSalaDeEstudo).Add(New DTOProfessorDisciplinaSalaDeEstudo(oProfessorDisciplina.Pk_ProfessorDisciplinasSalaDeEstudo, oProfessorDisciplina.Fk_DisciplinasSalaDeEstudo, oProfessorDisciplina.Fk_Professor, oDicProfessores(oProfessorDisciplina.Fk_Professor)))
            Next

            Return dic
        End Function
        '--------------------------------------------------------------------------------------
        'GET - AlunosProfessorDisciplinasSalaDeEstudo
        '--------------------------------------------------------------------------------------
        Public Function GetListAlunosProfessor(ByVal idTurma As Integer, ByVal idProfessorDisciplinaSalaDeEstudo As Integer) As List(Of DTOAlunoProfessorDisciplinaSalaDeEstudo)
            ' Builds one row per current student of the class for a single professor link, marking
            ' whether that student already has an assignment row for it.
            Dim olistAluno As New List(Of DTOAlunoProfessorDisciplinaSalaDeEstudo)

            ' A class key of 0 returns an empty list before any query runs.
            If idTurma = 0 Then
                Return olistAluno
            End If

            Dim oTServices As New TurmaService()
            Dim oListAlunosProfessorDisciplinaSalaDeEstudo = DB.Select().From(AlunosProfessorDisciplinasSalaDeEstudo.Schema).Where(AlunosProfessorDisciplinasSalaDeEstudo.Columns.Fk_ProfessorDisciplinasSalaDeEstudo).IsEqualTo(idProfessorDisciplinaSalaDeEstudo).ExecuteAsCollection(Of AlunosProfessorDisciplinasSalaDeEstudoCollection)
            ' Leaves out students whose SituacaoMatricula is TR in any letter case, since UCase is
            ' applied before the comparison. Assignment rows belonging to students outside this
            ' list are not returned at all.
            Dim lAlunos = oTServices.DaListaAlunosTurma(idTurma).Where(Function(x) UCase(x.SituacaoMatricula) <> "TR")

            For Each al In lAlunos
                Dim y As Integer = al.FK_Aluno


                Dim oRel = From x As AlunosProfessorDisciplinasSalaDeEstudo In oListAlunosProfessorDisciplinaSalaDeEstudo Where x.Fk_Aluno = y

                ' When a student has several assignment rows for the link, only the first is used.
                ' For example, student 7 with one stored row gets that row's key, its DataInicio
                ' and DataTermo, and True.
                If oRel.Count > 0 Then
                    Dim oRelacao As AlunosProfessorDisciplinasSalaDeEstudo = oRel.First

                    olistAluno.Add(New DTOAlunoProfessorDisciplinaSalaDeEstudo(oRelacao.Pk_AlunosProfessorDisciplinasSalaDeEstudo, oRelacao.Fk_Aluno, oRelacao.Fk_ProfessorDisciplinasSalaDeEstudo, al.NomeAluno, oRelacao.DataInicio, oRelacao.DataTermo, True))
                Else
                    ' A student with no assignment row, for example student 8, gets key 0, both
                    ' dates set to 1 January 1900, and False. This DTO carries the professor link
                    ' key passed in, so it can be saved later as-is.
                    olistAluno.Add(New DTOAlunoProfessorDisciplinaSalaDeEstudo(0, al.FK_Aluno, idProfessorDisciplinaSalaDeEstudo, al.NomeAluno, New DateTime(1900, 1, 1), New DateTime(1900, 1, 1), False))
                End If
            Next

            Return olistAluno
        End Function
        ''' <summary>
        ''' Maps each requested discipline link key to its Fk_Disciplina; link keys with no row are
        ''' simply absent.
        ''' </summary>
        Private Function GetDisciplinasDisciplinaSalaDeEstudo(lIDsDisciplinasSalasDeEstudo As List(Of Integer)) As Dictionary(Of Integer, Integer)
            Dim dic As New Dictionary(Of Integer, Integer)
            Dim oDisciplinaSalaDeEstudos = DB.Select().From(DisciplinasSalaDeEstudo.Schema).Where(DisciplinasSalaDeEstudo.Columns.Pk_DisciplinasSalaDeEstudo).In(lIDsDisciplinasSalasDeEstudo).ExecuteAsCollection(Of DisciplinasSalaDeEstudoCollection)
            For Each oDisciplinaSalaDeEstudo In oDisciplinaSalaDeEstudos
                dic(oDisciplinaSalaDeEstudo.Pk_DisciplinasSalaDeEstudo) = oDisciplinaSalaDeEstudo.Fk_Disciplina
            Next
            Return dic
        End Function

        Public Function GetProfessoresDisciplina(idDisciplinaSalaDeEstudo As Integer, anoLetivo As Integer) As List(Of DTOProfessorDisciplinaSalaDeEstudo)
            Dim dicRel = GetDisciplinasDisciplinaSalaDeEstudo(New List(Of Integer) From {idDisciplinaSalaDeEstudo})
            ' The link must exist, because a missing key throws KeyNotFoundException at this
            ' dictionary lookup.
            Dim idDisciplina = dicRel(idDisciplinaSalaDeEstudo)
            ' Candidates are professors with an offer of this discipline in any class of the year,
            ' found through the Turma, OfertaCurricular, OfertaTurno, OfertaProfessor and
            ' MatrizCurricular joins; the class of the room itself plays no part. The professor
            ' keys are then deduplicated, limited to rows with Apagado 0, and sorted by Nome.
            Dim oProffessorDisciplinas As New List(Of DTOProfessorDisciplinaSalaDeEstudo)
            'Build Query
            Dim params = DB.Select(MatrizCurricular.Columns.Fk_Disciplina, OfertaProfessor.Columns.Fk_Professor).
                From(Turma.Schema).
                    InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                    InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                    InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                    InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).
                And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).ExecuteDataSet.Tables(0)
            'Transform in list of ids
            Dim lIDProfessor = DataTables.Distinct(params, OfertaProfessor.Columns.Fk_Professor)
            'From ids, get real objects
            Dim oProfessores = DALIDENT.DB.Select.From(DALIDENT.Professor.Schema).Where(DALIDENT.Professor.Columns.Apagado).IsEqualTo(0).And(DALIDENT.Professor.Columns.Pk_Professor).In(lIDProfessor).OrderAsc(DALIDENT.Professor.Columns.Nome).ExecuteAsCollection(Of DALIDENT.ProfessorCollection)().GetList()
            ' Loads the existing professor links for this discipline link, which is how assigned
            ' candidates are told apart from unassigned ones.
            Dim oProffessorDisciplinasSalaDeEstudos = DB.Select().From(ProfessorDisciplinasSalaDeEstudo.Schema).Where(ProfessorDisciplinasSalaDeEstudo.Columns.Fk_DisciplinasSalaDeEstudo).IsEqualTo(idDisciplinaSalaDeEstudo).ExecuteAsCollection(Of ProfessorDisciplinasSalaDeEstudoCollection)

            For Each p As DALIDENT.Professor In oProfessores
                Dim idP = p.Pk_Professor
                Dim ListaProfessorSE = From x As ProfessorDisciplinasSalaDeEstudo In oProffessorDisciplinasSalaDeEstudos Where x.Fk_Professor = idP
                ' A candidate with a stored link keeps that link's key, and any other gets 0. For
                ' example, with candidates A and B where only B has link 42, A comes back with 0
                ' and B with 42, both sorted by name.
                If ListaProfessorSE.Count > 0 Then
                    Dim oProfessorDisciplinaSalaDeEstudo = ListaProfessorSE(0)
                    oProffessorDisciplinas.Add(New DTOProfessorDisciplinaSalaDeEstudo(oProfessorDisciplinaSalaDeEstudo.Pk_ProfessorDisciplinasSalaDeEstudo, idDisciplinaSalaDeEstudo, p.Pk_Professor, p.Nome))
                Else
                    oProffessorDisciplinas.Add(New DTOProfessorDisciplinaSalaDeEstudo(0, idDisciplinaSalaDeEstudo, p.Pk_Professor, p.Nome))
                End If
            Next

            Return oProffessorDisciplinas
        End Function

        ''' <summary>
        ''' Maps discipline key to NomeExtenso for every key found; unknown keys are left out.
        ''' </summary>
        Public Function GetDicDisciplinas(lIDsDisciplinas As List(Of Integer)) As Dictionary(Of Integer, String)
            Dim dic As New Dictionary(Of Integer, String)
            Dim oDisciplinaSalaDeEstudos = DB.Select().From(Disciplina.Schema).Where(Disciplina.Columns.Pk_Disciplina).In(lIDsDisciplinas).ExecuteAsCollection(Of DisciplinaCollection)
            For Each oDisciplina In oDisciplinaSalaDeEstudos
                dic(oDisciplina.Pk_Disciplina) = oDisciplina.NomeExtenso
            Next
            Return dic
        End Function

        ''' <summary>
        ''' The argument holds discipline keys, but the result is keyed by discipline-link key,
        ''' because the join gives one row per link of those disciplines. For example, discipline 5
        ''' linked into two rooms as links 11 and 12 yields entries 11 and 12, both holding
        ''' discipline 5's NomeExtenso.
        ''' </summary>
        Public Function GetDicDisciplinasSalaDeEstudo(lIDsDisciplinas As List(Of Integer)) As Dictionary(Of Integer, String)
            Dim dic As New Dictionary(Of Integer, String)
            Dim oDisciplinaSalaDeEstudos = DB.Select(Disciplina.Columns.NomeExtenso, DisciplinasSalaDeEstudo.Columns.Pk_DisciplinasSalaDeEstudo).From(Disciplina.Schema).InnerJoin(DisciplinasSalaDeEstudo.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn).Where(Disciplina.Columns.Pk_Disciplina).In(lIDsDisciplinas).ExecuteDataSet().Tables(0)
            For Each oRow As DataRow In oDisciplinaSalaDeEstudos.Rows
                dic(DataRows.Try(oRow, DisciplinasSalaDeEstudo.Columns.Pk_DisciplinasSalaDeEstudo, 0)) = DataRows.Try(oRow, Disciplina.Columns.NomeExtenso)
            Next
            Return dic
        End Function

        ''' <summary>
        ''' Maps each IdentAluno key to the student's Nome.
        ''' </summary>
        Public Function GetDicAlunos(lIDsAlunos As List(Of Integer)) As Dictionary(Of Integer, String)
            Dim dic As New Dictionary(Of Integer, String)
            Dim oDisciplinaSalaDeEstudos = DALIDENT.DB.Select().From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(lIDsAlunos).ExecuteAsCollection(Of DALIDENT.IdentAlunoCollection)
            For Each oDisciplina In oDisciplinaSalaDeEstudos
                dic(oDisciplina.Pk_IdentAluno) = oDisciplina.Nome
            Next
            Return dic
        End Function

        ''' <summary>
        ''' Returns the keys of the assignment rows themselves, not student keys, which is what
        ''' DeleteAlunosProfessorDisciplinaSalaDeEstudo takes.
        ''' </summary>
        Private Function GetIDsALunosProfessorSalaDeEstudo(idProfessorDisciplinaSalaDeEstudo As Integer) As List(Of Integer)
            Dim oAlunosProfessorDisciplinasSalaDeEstudos = DB.Select().From(AlunosProfessorDisciplinasSalaDeEstudo.Schema).Where(AlunosProfessorDisciplinasSalaDeEstudo.Columns.Fk_ProfessorDisciplinasSalaDeEstudo).IsEqualTo(idProfessorDisciplinaSalaDeEstudo).ExecuteAsCollection(Of AlunosProfessorDisciplinasSalaDeEstudoCollection)
            Return oAlunosProfessorDisciplinasSalaDeEstudos.Select(Function(x) x.Pk_AlunosProfessorDisciplinasSalaDeEstudo).ToList
        End Function

        ''' <summary>
        ''' Maps professor key to Nome with no Apagado filter, so every matching professor row is
        ''' included.
        ''' </summary>
        Private Function GetDicProfessores(lIDsProfessores As List(Of Integer)) As Dictionary(Of Integer, String)
            Dim dic As New Dictionary(Of Integer, String)
            Dim oProfessores = DALIDENT.DB.Select().From(DALIDENT.Professor.Schema).Where(DALIDENT.Professor.Columns.Pk_Professor).In(lIDsProfessores).ExecuteAsCollection(Of DALIDENT.ProfessorCollection)
            For Each oProfessor In oProfessores
                dic(oProfessor.Pk_Professor) = oProfessor.Nome
            Next
            Return dic
        End Function

        '--------------------------------------------------------------------------------------
        'SAVE - SalaDeEstudo
        '--------------------------------------------------------------------------------------
        Private Function SaveSalaDeEstudo(salaDeEstudo As DTOSalaDeEstudo) As DTOSalaDeEstudo
            ' Builds the record from the DTO's key, then copies the name, year and class onto it.
            Dim oSalaDeEstudo As New SalaDeEstudo(salaDeEstudo.PK_SalaDeEstudo)
            oSalaDeEstudo.Nome = salaDeEstudo.DescricaoSalaDeEstudo
            oSalaDeEstudo.AnoLetivo = salaDeEstudo.AnoLetivo
            oSalaDeEstudo.Fk_Turma = salaDeEstudo.FK_Turma
            ' Save runs only when a copied value changed the record, so an unchanged room causes
            ' no write.
            If oSalaDeEstudo.IsDirty Then oSalaDeEstudo.Save()
            ' Writes the record's key back into the same DTO instance, which SaveAll relies on
            ' before saving the child rows.
            salaDeEstudo.PK_SalaDeEstudo = oSalaDeEstudo.Pk_SalaDeEstudo
            Return salaDeEstudo
        End Function
        '--------------------------------------------------------------------------------------
        'SAVE - DisciplinaSalaDeEstudo
        '--------------------------------------------------------------------------------------
        Private Function SaveDisciplinaSalaDeEstudo(disciplinaSalaDeEstudos As DTODisciplinaSalaDeEstudo) As DTODisciplinaSalaDeEstudo
            Dim oDisciplinaSalaDeEstudo As New DisciplinasSalaDeEstudo(disciplinaSalaDeEstudos.PK_DisciplinaSalaDeEstudo)
            oDisciplinaSalaDeEstudo.Fk_Disciplina = disciplinaSalaDeEstudos.FK_Disciplina
            oDisciplinaSalaDeEstudo.Fk_SalaDeEstudo = disciplinaSalaDeEstudos.FK_SalaDeEstudo
            ' Same pattern as the room: the link is written only when a copied key changed it.
            If oDisciplinaSalaDeEstudo.IsDirty Then oDisciplinaSalaDeEstudo.Save()
            ' The key is written back into the DTO it received, so callers holding that instance
            ' see it.
            disciplinaSalaDeEstudos.PK_DisciplinaSalaDeEstudo = oDisciplinaSalaDeEstudo.Pk_DisciplinasSalaDeEstudo
            Return disciplinaSalaDeEstudos
        End Function
        Private Function SaveDisciplinasSalasDeEstudo(lDisciplinaSalaDeEstudos As List(Of DTODisciplinaSalaDeEstudo)) As List(Of DTODisciplinaSalaDeEstudo)
            For Each dtoDisciplinaSe In lDisciplinaSalaDeEstudos
                ' Reassigning the loop variable does not change the list, but the call returns the
                ' same instance it received with its key set, so the list's elements still carry
                ' the saved keys.
                dtoDisciplinaSe = SaveDisciplinaSalaDeEstudo(dtoDisciplinaSe)
            Next
            Return lDisciplinaSalaDeEstudos
        End Function
        Public Function SaveDisciplinasSalasDeEstudoEprofessores(lDisciplinaSalaDeEstudos As List(Of DTODisciplinaSalaDeEstudo)) As List(Of DTODisciplinaSalaDeEstudo)
            For Each dtoDisciplinaSe In lDisciplinaSalaDeEstudos
                dtoDisciplinaSe = SaveDisciplinaSalaDeEstudo(dtoDisciplinaSe)
                For Each dtoProfessorDisciplinaSe In dtoDisciplinaSe.ListaProfessorDisciplina
                    ' Each professor link takes the discipline link's key only after that link is
                    ' saved, so links created in this call pass their new key down.
                    dtoProfessorDisciplinaSe.FK_DisciplinaSalaDeEstudo = dtoDisciplinaSe.PK_DisciplinaSalaDeEstudo
                    dtoProfessorDisciplinaSe = SaveProfessorDisciplinaSalaDeEstudo(dtoProfessorDisciplinaSe)
                Next
            Next
            Return lDisciplinaSalaDeEstudos
        End Function
        '--------------------------------------------------------------------------------------
        'SAVE - AlunosProfessorDisciplinasSalaDeEstudo
        '--------------------------------------------------------------------------------------

        Public Function SaveAlunoDisciplinaSalaDeEstudo(dto As DTOAlunoProfessorDisciplinaSalaDeEstudo) As DTOAlunoProfessorDisciplinaSalaDeEstudo
            ' Only the student key and professor-link key are copied onto the record; the DTO's
            ' dates are not written by this method.
            Dim oAlunoDisciplinaSalaDeEstudo As New AlunosProfessorDisciplinasSalaDeEstudo(dto.PK_AlunoProfessorDisciplinaSalaDeEstudo)
            oAlunoDisciplinaSalaDeEstudo.Fk_Aluno = dto.FK_Aluno
            oAlunoDisciplinaSalaDeEstudo.Fk_ProfessorDisciplinasSalaDeEstudo = dto.FK_ProfessorDisciplinaSalaDeEstudo
            If oAlunoDisciplinaSalaDeEstudo.IsDirty Then oAlunoDisciplinaSalaDeEstudo.Save()
            ' Marks the DTO as active after saving, matching the True flag that
            ' GetListAlunosProfessor gives to stored rows.
            dto.Ativo = True
            dto.PK_AlunoProfessorDisciplinaSalaDeEstudo = oAlunoDisciplinaSalaDeEstudo.Pk_AlunosProfessorDisciplinasSalaDeEstudo
            Return dto
        End Function

        '--------------------------------------------------------------------------------------
        'SAVE - ProfessorDisciplinasSalaDeEstudo
        '--------------------------------------------------------------------------------------

        Public Function SaveProfessorDisciplinaSalaDeEstudo(professorDisciplinaSalaDeEstudo As DTOProfessorDisciplinaSalaDeEstudo) As DTOProfessorDisciplinaSalaDeEstudo
            Dim oProfessorDisciplinaSalaDeEstudo As New ProfessorDisciplinasSalaDeEstudo(professorDisciplinaSalaDeEstudo.PK_ProfessorDisciplinaSalaDeEstudo)
            oProfessorDisciplinaSalaDeEstudo.Fk_DisciplinasSalaDeEstudo = professorDisciplinaSalaDeEstudo.FK_DisciplinaSalaDeEstudo
            oProfessorDisciplinaSalaDeEstudo.Fk_Professor = professorDisciplinaSalaDeEstudo.FK_Professor
            ' Written only when the discipline-link or professor key differs from what the record
            ' held.
            If oProfessorDisciplinaSalaDeEstudo.IsDirty Then oProfessorDisciplinaSalaDeEstudo.Save()
            professorDisciplinaSalaDeEstudo.PK_ProfessorDisciplinaSalaDeEstudo = oProfessorDisciplinaSalaDeEstudo.Pk_ProfessorDisciplinasSalaDeEstudo
            Return professorDisciplinaSalaDeEstudo
        End Function

        Public Function SaveAll(salaDeEstudo As DTOSalaDeEstudo) As DTOSalaDeEstudo
            ' Order matters. The room is saved first so its key is known, then SetPKs_SalaDeEstudo
            ' runs on the DTO, then the discipline links and their professor links are written.
            ' Rows already stored but absent from the DTO lists are left in place; removing them
            ' goes through the delete methods.
            salaDeEstudo = SaveSalaDeEstudo(salaDeEstudo)
            salaDeEstudo.SetPKs_SalaDeEstudo()
            salaDeEstudo.ListaDeDisciplinas = SaveDisciplinasSalasDeEstudoEprofessores(salaDeEstudo.ListaDeDisciplinas)
            Return salaDeEstudo
        End Function

        '--------------------------------------------------------------------------------------
        'DELETE - SalaDeEstudo
        '--------------------------------------------------------------------------------------
        Public Sub DeleteSalaDeEstudosAndRelations(idSalaDeEstudo As Integer)
            ' Reloads the room's discipline links and their professor links from the database
            ' instead of using a DTO. It then deletes the assignments, professor links, discipline
            ' links and finally the room, in that order.
            Dim dicDisciplinas = GetDisciplinasSalaDeEstudo(New List(Of Integer) From {idSalaDeEstudo})
            ' A room with no discipline links skips straight to deleting the room row.
            Dim lDisciplinaSalaDeEstudos = If(dicDisciplinas.ContainsKey(idSalaDeEstudo), dicDisciplinas(idSalaDeEstudo), New List(Of DTODisciplinaSalaDeEstudo))
            Dim dicProfessores = GetProfessoresDisciplinasSalaDeEstudo(lDisciplinaSalaDeEstudos.Select(Function(x) x.PK_DisciplinaSalaDeEstudo).ToList)
            For Each disciplinadeEstudo In lDisciplinaSalaDeEstudos
                Dim lProfessoresDisciplinaSalaDeEstudo = If(dicProfessores.ContainsKey(disciplinadeEstudo.PK_DisciplinaSalaDeEstudo), dicProfessores(disciplinadeEstudo.PK_DisciplinaSalaDeEstudo), New List(Of DTOProfessorDisciplinaSalaDeEstudo))
                For Each professorDisciplinaSalaDeEstudo In lProfessoresDisciplinaSalaDeEstudo
                    ' Runs one query per professor link to find its assignment rows, deleting each
                    ' by its own key.
                    For Each idAlunoProfessorDisciplinaSalaDeEstudo In GetIDsALunosProfessorSalaDeEstudo(professorDisciplinaSalaDeEstudo.PK_ProfessorDisciplinaSalaDeEstudo)
                        DeleteAlunosProfessorDisciplinaSalaDeEstudos(idAlunoProfessorDisciplinaSalaDeEstudo)
                    Next
                    DeleteProfessorDisciplinaSalaDeEstudos(professorDisciplinaSalaDeEstudo.PK_ProfessorDisciplinaSalaDeEstudo)
                Next
                DeleteDisciplinaSalaDeEstudos(disciplinadeEstudo.PK_DisciplinaSalaDeEstudo)
            Next
            DeleteSalaDeEstudos(idSalaDeEstudo)
        End Sub
        '--------------------------------------------------------------------------------------
        'DELETE - DisciplinaSalaDeEstudo
        '--------------------------------------------------------------------------------------
        Public Sub DeleteDisciplinaSalaDeEstudosAndRelation(idDisciplinaSalaDeEstudo As Integer)
            ' Applies the same bottom-up order to one discipline link: assignments, then professor
            ' links, then the link itself.
            Dim dicProfessores = GetProfessoresDisciplinasSalaDeEstudo(New List(Of Integer) From {idDisciplinaSalaDeEstudo})
            Dim lProfessoresDisciplinaSalaDeEstudo = If(dicProfessores.ContainsKey(idDisciplinaSalaDeEstudo), dicProfessores(idDisciplinaSalaDeEstudo), New List(Of DTOProfessorDisciplinaSalaDeEstudo))
            For Each professorDisciplinaSalaDeEstudo In lProfessoresDisciplinaSalaDeEstudo
                For Each idAlunoProfessorDisciplinaSalaDeEstudo In GetIDsALunosProfessorSalaDeEstudo(professorDisciplinaSalaDeEstudo.PK_ProfessorDisciplinaSalaDeEstudo)
                    DeleteAlunosProfessorDisciplinaSalaDeEstudos(idAlunoProfessorDisciplinaSalaDeEstudo)
                Next
                DeleteProfessorDisciplinaSalaDeEstudos(professorDisciplinaSalaDeEstudo.PK_ProfessorDisciplinaSalaDeEstudo)
            Next
            DeleteDisciplinaSalaDeEstudos(idDisciplinaSalaDeEstudo)
        End Sub
        Public Sub DeleteSalaDeEstudos(idSalaDeEstudo As Integer)
            ' Deletes only the room row; DeleteSalaDeEstudosAndRelations clears its children as
            ' well.
            SalaDeEstudo.Delete(idSalaDeEstudo)
        End Sub
        Public Sub DeleteDisciplinaSalaDeEstudos(idDisciplinaSalaDeEstudo As Integer)
            DisciplinasSalaDeEstudo.Delete(idDisciplinaSalaDeEstudo)
        End Sub

        '--------------------------------------------------------------------------------------
        'DELETE - ProfessorDisciplinaSalaDeEstudo
        '--------------------------------------------------------------------------------------

        Public Sub DeleteProfessorDisciplinaSalaDeEstudos(idProfessorDisciplinaSalaDeEstudo As Integer)
            ' Deletes only the professor link row, leaving any assignment rows that point at it.
            ProfessorDisciplinasSalaDeEstudo.Delete(idProfessorDisciplinaSalaDeEstudo)
        End Sub
        '--------------------------------------------------------------------------------------
        'DELETE - AlunosProfessorDisciplinaSalaDeEstudo
        '--------------------------------------------------------------------------------------

        Public Sub DeleteAlunosProfessorDisciplinaSalaDeEstudos(idAlunoProfessorDisciplinaSalaDeEstudo As Integer)
            AlunosProfessorDisciplinasSalaDeEstudo.Delete(idAlunoProfessorDisciplinaSalaDeEstudo)
        End Sub
        Public Sub DeleteProfessorDisciplinaSalaDeEstudoAndAlunos(idProfessorDisciplinaSalaDeEstudo As Integer)
            ' Removes the professor link by key, then removes all assignment rows pointing at it
            ' in one delete by column value rather than one call per row.
            DeleteProfessorDisciplinaSalaDeEstudos(idProfessorDisciplinaSalaDeEstudo)
            AlunosProfessorDisciplinasSalaDeEstudo.Delete(AlunosProfessorDisciplinasSalaDeEstudo.Columns.Fk_ProfessorDisciplinasSalaDeEstudo, idProfessorDisciplinaSalaDeEstudo)
        End Sub
        Public Function GetIdsSalasDeEstudoProfessor(ByVal idProfessor As Integer, ByVal anoLetivo As Integer) As List(Of Integer)
            Dim result As New List(Of Integer)
            ' The joins give one row per professor link that matches the year and professor, so a
            ' room key repeats when the professor holds several disciplines in the same room.
            Dim getSubTurmas = DB.Select("*").From(SalaDeEstudo.Schema).
                InnerJoin(DisciplinasSalaDeEstudo.Fk_SalaDeEstudoColumn, SalaDeEstudo.Pk_SalaDeEstudoColumn).
                InnerJoin(ProfessorDisciplinasSalaDeEstudo.Fk_DisciplinasSalaDeEstudoColumn, DisciplinasSalaDeEstudo.Pk_DisciplinasSalaDeEstudoColumn).
                Where(SalaDeEstudo.Columns.AnoLetivo).IsEqualTo(anoLetivo).
                And(ProfessorDisciplinasSalaDeEstudo.Columns.Fk_Professor).IsEqualTo(idProfessor).
                ExecuteDataSet().Tables(0)

            For Each dr As DataRow In getSubTurmas.Rows
                result.Add(DataRows.Try(dr, SalaDeEstudo.Columns.Pk_SalaDeEstudo, 0))
            Next

            Return result
        End Function

        ''' <summary>
        ''' Works like GetProfessoresDisciplina, but the candidates are every professor with Apagado
        ''' 0, sorted by Nome, not only those with an offer of the discipline.
        ''' </summary>
        Public Function CarregaListaDtoProfessores(ByVal idDisciplinaSalaDeEstudo As Integer) As List(Of DTOProfessorDisciplinaSalaDeEstudo)
            Dim oProffessorDisciplinas As New List(Of DTOProfessorDisciplinaSalaDeEstudo)

            Dim lIDProfessor As New List(Of Integer)

            Dim oProfessores = DALIDENT.DB.Select.From(DALIDENT.Professor.Schema).Where(DALIDENT.Professor.Columns.Apagado).IsEqualTo(0).OrderAsc(DALIDENT.Professor.Columns.Nome).ExecuteAsCollection(Of DALIDENT.ProfessorCollection)().GetList()

            For Each prof In oProfessores
                lIDProfessor.Add(prof.Pk_Professor)
            Next

            Dim oProffessorDisciplinasSalaDeEstudos = DB.Select().From(ProfessorDisciplinasSalaDeEstudo.Schema).Where(ProfessorDisciplinasSalaDeEstudo.Columns.Fk_DisciplinasSalaDeEstudo).IsEqualTo(idDisciplinaSalaDeEstudo).ExecuteAsCollection(Of ProfessorDisciplinasSalaDeEstudoCollection)

            For Each p As DALIDENT.Professor In oProfessores
                Dim idP = p.Pk_Professor
                Dim ListaProfessorSE = From x As ProfessorDisciplinasSalaDeEstudo In oProffessorDisciplinasSalaDeEstudos Where x.Fk_Professor = idP
                ' A professor with a stored link for this discipline link keeps that link's key;
                ' any other professor gets key 0.
                If ListaProfessorSE.Count > 0 Then
                    Dim oProfessorDisciplinaSalaDeEstudo = ListaProfessorSE(0)
                    oProffessorDisciplinas.Add(New DTOProfessorDisciplinaSalaDeEstudo(oProfessorDisciplinaSalaDeEstudo.Pk_ProfessorDisciplinasSalaDeEstudo, idDisciplinaSalaDeEstudo, p.Pk_Professor, p.Nome))
                Else
                    oProffessorDisciplinas.Add(New DTOProfessorDisciplinaSalaDeEstudo(0, idDisciplinaSalaDeEstudo, p.Pk_Professor, p.Nome))
                End If
            Next

            Return oProffessorDisciplinas
        End Function


    End Class
End Namespace
