' Serves a teacher-facing screen with lookups and small updates for class directors,
' pedagogical-team minutes and lesson summaries. Each method builds its own data-access entities,
' query builders or service objects, so there is no shared state and no required call order. Reads
' either load an entity by key and return early when it does not exist, or run a filtered query
' and reduce it to distinct keys, a DTO list or one text value. Summary texts always pass through
' UtilService.ReplaceBadChars before being returned. Record-related work is mostly handed to
' RegistosDirectorTurmaService.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.Disciplinas.ClassificacoesDTOs
Imports TalroZo.GLOBAL_.DFs
Imports TalroZo.GLOBAL_.Disciplinas
Imports TalroZo.GLOBAL_.Escola.Agrupamento.DTO
Imports TalroZo.GLOBAL_.Escola
Imports TalroZo.GLOBAL_.Sumarios.Sumarios
Imports TalroZo.GLOBAL_.Extensions
Imports TalroZo.GLOBAL_.DFs.ProfJust
Imports TalroZo.GLOBAL_.DisciplinasService
Imports TalroZo.GLOBAL_.Atribuicao_de_Cursos

Namespace EnsinoBasico
Partial Public Class ProfessorServiceNovoLayout

#Region "Inicio Disciplina Outras"

#Region "Gestão Eleitoral - Director de Turma - Conselho de Turma"

    Public Function DaListaEmailsProfsDaTurma(ByVal pkturma As Integer) As List(Of String)
        Dim utilS As New TalroZo.GLOBAL_.UtilService

        ' Takes the class's teacher assignments and keeps only active ones. It then resolves their
        ' professor keys to identity records and returns just the emails that pass EmailValido.
        ' Teachers with a missing or invalid email are dropped silently, so the list can be empty.
        Return UtilService.DaIdentProfs(DaListaProfessoresTurma(pkturma).
                                             Where(Function(x) x.Activo).
                                             Select(Function(x) x.FK_Professor).
                                             ToList).
                                             Where(Function(x) utilS.EmailValido(x.Value.Email)).Select(Function(x) x.Value.Email).ToList
    End Function


#End Region

#Region "Configurações"

    ''' <summary>
    ''' A shift change is allowed when the professor has no summaries in this offer. Otherwise it is
    ''' allowed only when the professor holds more than one assignment in the same shift. The count
    ''' includes the assignment itself. Example: with summaries and a single row in the shift, the
    ''' count is 1, so the result is False; with two rows it is 2, so the result is True.
    ''' </summary>
    Public Function VerificaSePodeAlterarTurnoDoProf(ByVal pkofertaprofessor As Integer) As Boolean
        Dim ofP As New DALENSINOBASICO.OfertaProfessor(pkofertaprofessor)
        Dim ofpClt As DALENSINOBASICO.OfertaProfessorCollection = New DALENSINOBASICO.OfertaProfessorCollection().
                                                                    Where(DALENSINOBASICO.OfertaProfessor.Columns.Fk_OfertaTurno, ofP.Fk_OfertaTurno).
                                                                    Load

        Dim prof_temsumarios As Boolean = VerificaProfessorTemSumariosDisciplina(pkofertaprofessor)

        Dim vr_ProfessoresPorTurno As Boolean = ofpClt.Where(Function(x) x.Fk_Professor = ofP.Fk_Professor).Count > 1

        If prof_temsumarios = False Then
            Return True
        Else
            Return vr_ProfessoresPorTurno
        End If
    End Function


#End Region

#Region "Fim Equipa Pedagogica"

    ''' <summary>
    ''' Overwrites any earlier attachment and file name on the minutes. If no minutes row exists for
    ''' the key, it returns without saving or raising an error.
    ''' </summary>
    Public Sub GravaAnexoEquipaPedagogicaActas(ByVal pkacta As Integer,
                                               ByVal ficheiro() As Byte,
                                               ByVal nome As String)
        Dim eq As New DALENSINOBASICO.EquipaPedagogicaActa(pkacta)

        If eq.IsNew() Then
            Return
        End If

        eq.Anexo = ficheiro
        eq.NomeFicheiroAnexo = nome
        eq.Save()
    End Sub

    ''' <summary>
    ''' Clears the attachment by setting the bytes to Nothing and the file name to an empty string.
    ''' A missing minutes row is ignored silently.
    ''' </summary>
    Public Sub ApagaAnexoEquiPedagogicaActa(ByVal pkacta As Integer)
        Dim eq As New DALENSINOBASICO.EquipaPedagogicaActa(pkacta)

        If eq.IsNew() Then
            Return
        End If

        eq.Anexo = Nothing
        eq.NomeFicheiroAnexo = ""
        eq.Save()
    End Sub

#End Region

#Region "DT - Registo Diario"

    ''' <summary>
    ''' Returns an empty list when the enrolment does not exist. Otherwise it reads the student's
    ''' and guardian's emails with two scalar queries. It then delegates to the shared service,
    ''' passing AppItem.Professores as the calling application.
    ''' </summary>
    Public Function DaListaRegistosDT(ByVal pkprofessor As Integer, ByVal pkturma As Integer, ByVal pkmatricula As Integer, ByVal datainicio As Date, ByVal datatermo As Date) As List(Of DALDTOs.DTORegistoDirectorTurma)
        Dim lista As New List(Of DALDTOs.DTORegistoDirectorTurma)

        Dim vr_Matricula As New DALENSINOBASICO.Matricula(pkmatricula)

        If vr_Matricula.IsNew Then
            Return lista
        End If

        Dim emearl_aluno As String = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Email).From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).IsEqualTo(vr_Matricula.Fk_Aluno).ExecuteScalar(Of String)()
        Dim emearl_encarregado As String = DALIDENT.DB.Select(DALIDENT.EncarregadoEducacao.Columns.Email).From(DALIDENT.EncarregadoEducacao.Schema).Where(DALIDENT.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).IsEqualTo(vr_Matricula.Fk_EncarregadoEducacao).ExecuteScalar(Of String)()

        Return RegistosDirectorTurmaService.DaListaRegistosDT(pkprofessor, pkturma, pkmatricula, vr_Matricula.Fk_Aluno, emearl_aluno, emearl_encarregado, datainicio, datatermo, AppItem.Professores)
    End Function

    ''' <summary>
    ''' Obsolete with True turns every call into a compile error, so this and the next two members
    ''' remain only as forwarders to RegistosDirectorTurmaService.
    ''' </summary>
    <Obsolete("Usar GLOBAL_.RegistosDirectorTurmaService.DaListaTipoRegisto", True)>
    Public Function DaListaTipoRegisto() As Dictionary(Of Integer, String)
        Return RegistosDirectorTurmaService.DaListaTipoRegisto()
    End Function

    <Obsolete("Usar GLOBAL_.RegistosDirectorTurmaService.GravaRegistoDT", True)>
    Public Function GravaRegistoDT(ByVal registo As DALDTOs.DTORegistoDirectorTurma, ByVal user As String, ByVal ip As String) As Integer
        Return New RegistosDirectorTurmaService().GravaRegistoDT(registo, user, ip)
    End Function

    <Obsolete("Usar GLOBAL_.RegistosDirectorTurmaService.EliminaRegistoDT", True)>
    Public Sub EliminaRegistoDT(ByVal pkregisto As Integer, ByVal user As String, ByVal ip As String)
        Dim regSer As New GLOBAL_.RegistosDirectorTurmaService

        regSer.EliminaRegistoDT(pkregisto, user, ip)
    End Sub

#End Region

    ''' <summary>
    ''' Builds the SELECT TOP(1) with the query builder, then appends the WHERE clause by hand with
    ''' named parameters. A NULL SemNumeracao counts as 0 before it is compared with
    ''' TipoSumario.Normal. Sorting by date and then start time, both descending, makes the single
    ''' row the most recent normal summary.
    ''' </summary>
    Public Function DaTextoUltimoSumarioNormal(ByVal pkprofessor As Integer, ByVal pkofertaturno As Integer, ByVal pkdisciplina As Integer) As String
        Dim query As String = DALENSINOBASICO.DB.Select("TOP(1) " & DALENSINOBASICO.ProfessorSumario.Columns.DescricaoSumario).From(DALENSINOBASICO.ProfessorSumario.Schema).BuildSqlStatement()

        query &= " Where " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Disciplina & " = @pkdisciplina " _
        & " And " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_OfertaTurno & " = @pkofertaturno " _
        & " And " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Professor & " = @pkprofessor " _
        & " And isnull(" & DALENSINOBASICO.ProfessorSumario.Columns.SemNumeracao & ", 0) = " & DALDTOs.TipoSumario.Normal _
        & "order by " & DALENSINOBASICO.ProfessorSumario.Columns.DataSumario & " desc, " & DALENSINOBASICO.ProfessorSumario.Columns.HoraInicio & " desc"

        Dim p As System.Data.SqlClient.SqlParameter = SQL.Parameter("pkdisciplina", pkdisciplina)

        Dim dt As DataTable = SQL.Q(BdItem.EnsinoBasico, query, p, SQL.Parameter("pkofertaturno", pkofertaturno), SQL.Parameter("pkprofessor", pkprofessor))

        ' No matching summary yields an empty string rather than Nothing. FirstCell also falls
        ' back to an empty string when the cell is empty.
        If dt.Rows.Count = 0 Then Return ""
        Dim repS As New GLOBAL_.UtilService

        Return repS.ReplaceBadChars(dt.FirstCell(Of String)(""))
    End Function

    ''' <summary>
    ''' Loads every summary of this non-teaching activity for the professor, newest date and start
    ''' time first, and keeps only the first row's text. Returns an empty string when there are
    ''' none.
    ''' </summary>
    Public Function DaTextoUltimoSumarioAtividade(ByVal pkprofessor As Integer, ByVal pkAtividade As Integer) As String
        Dim col As DALENSINOBASICO.SumariosActividadesNaoLectivaCollection = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.SumariosActividadesNaoLectiva.Schema).
        Where(DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.Fk_Professor).IsEqualTo(pkprofessor).
        And(DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.Fk_ActividadeNaoLectiva).IsEqualTo(pkAtividade).
        OrderDesc(DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.DataSumario).
        OrderDesc(DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.HoraInicio).ExecuteAsCollection(Of DALENSINOBASICO.SumariosActividadesNaoLectivaCollection)()

        If col.Count = 0 Then Return ""
        Dim repS As New GLOBAL_.UtilService
        Return repS.ReplaceBadChars(col.First.DescricaoSumario)
    End Function

    ''' <summary>
    ''' Does the same for individual-support summaries, matching on discipline, group and professor
    ''' together. The text comes from the newest row by date and start time.
    ''' </summary>
    Public Function DaTextoUltimoSumarioApoio(ByVal pkprofessor As Integer, ByVal grupo As String, ByVal pkdisciplina As Integer) As String
        Dim col As DALENSINOBASICO.SumarioApoioIndividualCollection

        col = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.SumarioApoioIndividual.Schema).
            Where(DALENSINOBASICO.SumarioApoioIndividual.Columns.Fk_Disciplina).IsEqualTo(pkdisciplina).
            And(DALENSINOBASICO.SumarioApoioIndividual.Columns.Grupo).IsEqualTo(grupo).
            And(DALENSINOBASICO.SumarioApoioIndividual.Columns.Fk_Professor).IsEqualTo(pkprofessor).
            OrderDesc(DALENSINOBASICO.SumarioApoioIndividual.Columns.DataSumario).
            OrderDesc(DALENSINOBASICO.SumarioApoioIndividual.Columns.HoraInicio).
            ExecuteAsCollection(Of DALENSINOBASICO.SumarioApoioIndividualCollection)()

        If col.Count = 0 Then Return ""
        Dim repS As New GLOBAL_.UtilService
        Return repS.ReplaceBadChars(col.First.DescricaoSumario)
    End Function

    ''' <summary>
    ''' Selects the classes of the given school year that name this professor as class director.
    ''' Duplicate keys are removed before TurmaService builds the DTOs for the given school. The
    ''' Using block disposes the DataTable once the list is built.
    ''' </summary>
    Public Function DaListaTurmasProfessorDT(ByVal pkProfessor As Integer, ByVal anoLectivo As Integer, ByVal pkEscola As Integer) As List(Of DALDTOs.DTOTurmas)
        Using dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Pk_Turma & " Pk_Turma").From(DALENSINOBASICO.Turma.Schema).
                             Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                             And(DALENSINOBASICO.Turma.Columns.Fk_ProfessorDirectorTurma).IsEqualTo(pkProfessor).
                             ExecuteDataSet().Tables(0)

            Return New TurmaService().Get_ListaTurmas(DataTables.Distinct(dt, "Pk_Turma"), pkEscola)
        End Using
    End Function

    Public Function DaListaPKOfertaProfessor(ByVal idTurma As Integer, ByVal idDisciplina As Integer) As List(Of Integer)
        ' Joins curriculum matrix to curricular offer, shift offer and professor offer, so each
        ' professor assignment is linked back to its discipline and class.
        Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.OfertaProfessor.Columns.Pk_OfertaProfessor).From(DALENSINOBASICO.MatrizCurricular.Schema).
        InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
        InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn).
        InnerJoin(DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn).
        Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).And(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).ExecuteDataSet().Tables(0)

        ' A professor offer reached through several join paths appears only once in the result.
        Return DataTables.Distinct(dt, DALENSINOBASICO.OfertaProfessor.Columns.Pk_OfertaProfessor).ToList()
    End Function

    ''' <summary>
    ''' Carries the discipline, optional-group, discipline-type and class keys of one
    ''' class/discipline pairing.
    ''' </summary>
    Public Class TurmaDisciplina
        Public Property PK_Disciplina As Integer
        Public Property PK_GrupoOpcaoDisciplinar As Integer
        Public Property PK_TipoDisciplina As Integer
        Public Property PK_Turma As Integer
    End Class

    ''' <summary>
    ''' Collects every summary key that shares the given joint-lesson key, with duplicates removed.
    ''' </summary>
    Public Shared Function GetIdsSumariosAulasConjuntas(guidAulasConjuntas As String) As List(Of Integer)
        Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.ProfessorSumario.Columns.Pk_ProfessorSumario).
            From(DALENSINOBASICO.ProfessorSumario.Schema).
            Where(DALENSINOBASICO.ProfessorSumario.Columns.SumarioAulasConjuntas).IsEqualTo(guidAulasConjuntas).
            ExecuteDataSet().Tables(0)

        Return DataTables.Distinct(dt)
    End Function

    ''' <summary>
    ''' Returns the joint-lesson key together with the ids of all summaries that share it. When the
    ''' summary has no key, or only whitespace, the result is an empty key and a list holding just
    ''' the given id. That way a single summary can be handled the same way as a group.
    ''' </summary>
    Public Shared Function GetIdsSumariosComKeyAulasConjuntas(idSumario As Integer) As Tuple(Of String, List(Of Integer))
        Dim key = SumariosService.GetKeyAulasConjuntas(idSumario)

        If String.IsNullOrWhiteSpace(key) Then
            Return Tuple.Create("", {idSumario}.ToList())
        Else
            Return Tuple.Create(key, GetIdsSumariosAulasConjuntas(key))
        End If
    End Function

#End Region

End Class
End Namespace
