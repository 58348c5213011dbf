''' <summary>
''' Builds SQL Server query text for the database named by bdProfissional, producing rows for
''' students, roles, demographics, courses, classes and enrollments. Each function joins its select
''' columns to a shared FROM/WHERE tail from Student_Where or Classes_Where, then fills placeholders
''' with String.Format. In that text {0} is the database name, {1} the student prefix and {2} the
''' teacher prefix, with both prefixes coming from base-class helpers. Every query keeps only rows
''' whose school year is flagged active. Class and user identifiers are built with the same
''' expressions across queries, so rows from different queries refer to each other.
''' </summary>
Public Class QueriesV2_Profissional
    Inherits QueriesV2_Base
    ''' <summary>
    ''' Only {0} and {1} are supplied here, so the combined select and tail must not use {2} or
    ''' higher, or String.Format throws.
    ''' </summary>
    Friend Shared Function Student(ByVal bdProfissional As String, ByVal UsarEmailInstitucional As Boolean, ByVal fullLastName As Boolean, ByVal prefixo As Boolean) As String
        Dim query = Student_Select(UsarEmailInstitucional, fullLastName) +
                 Student_Where()
        Return String.Format(query, bdProfissional, GetPrefixAluno(prefixo))
    End Function
    ''' <summary>
    ''' DISTINCT gives one row per student and school with the fixed role 'student'; the prefixed id
    ''' uses the same {1} prefix as the student half of Enrollment.
    ''' </summary>
    Friend Shared Function RolesStudent(ByVal bdProfissional As String, ByVal UsarEmailInstitucional As Boolean, ByVal fullLastName As Boolean, ByVal prefixo As Boolean) As String
        Dim query = "select distinct '{1}' + cast(PK_IdentAluno as varchar) [userSourcedId]," &
                    "Esc.CodigoEscola [orgSourcedId], " &
                    " 'student' role " &
                    Student_Where()
        Return String.Format(query, bdProfissional, GetPrefixAluno(prefixo))
    End Function
    Friend Shared Function DemographicsStudent(ByVal bdProfissional As String, ByVal UsarEmailInstitucional As Boolean, ByVal fullLastName As Boolean, ByVal prefixo As Boolean) As String
        ' CONVERT style 23 renders the birth date as yyyy-mm-dd.
        Dim query = "select distinct '{1}' + cast(PK_IdentAluno as varchar) [userSourcedId], " &
                    " convert(varchar, NASCIMENTO, 23) [birthDate] " &
                    Student_Where()
        Return String.Format(query, bdProfissional, GetPrefixAluno(prefixo))
    End Function
    Friend Shared Function Courses(ByVal bdProfissional As String) As String
        ' DISTINCT collapses the many turma and offer rows of Classes_Where to one row per
        ' discipline, school and title, so a discipline taught at two schools yields two rows with
        ' the same sourcedId.
        Dim query = "select distinct cast(D.PK_Disciplina as varchar) [sourcedId], " &
                        " Esc.CodigoEscola [orgSourcedId], replace(D.NomeExtenso,',',' -') collate database_default [title]  " &
                        Classes_Where()
        Return String.Format(query, bdProfissional)
    End Function

    Friend Shared Function Classes(ByVal bdProfissional As String, ByVal usaCourses As Boolean) As String
        ' The class id is the shift offer key times 10000, e.g. 37 becomes '370000'; Enrollment
        ' builds classSourcedId with the same expression, so the two must change together. Title
        ' example: abbreviation P4, designation A, discipline Matemática, second of two shifts
        ' gives 'P4 A, Matemática T2'. P4 then becomes Pré and the comma becomes ' -', ending as
        ' 'Pré A - Matemática T2'. Each replace hits every occurrence in the whole title,
        ' including inside the discipline name.
        Dim query = "select distinct cast(PK_OfertaTurno * 10000 as varchar) [sourcedId]," &
                    " Esc.CodigoEscola [orgSourcedId], replace(replace(replace(replace(replace(replace( " &
                            " A.NomeAbreviadoParaTurma collate database_default + ' ' + T.Designacao collate database_default + ', ' + D.NomeExtenso collate database_default + " &
                            " (case when Turnos.FK_OfertaCurricular is null then '' else ' T' + cast(OT.Numero as varchar) end), " &
                            " ' ano', ''), 'P3', 'Pré'), 'P4', 'Pré'), 'P5', 'Pré'), 'P6', 'Pré'),',',' -') [title] "
        ' The optional column sits after title and before FROM, so it must be appended before
        ' Classes_Where.
        If usaCourses Then
            query &= ",cast(D.PK_Disciplina as varchar) [courseSourcedId]  "
        End If
        query &= Classes_Where()
        Return String.Format(query, bdProfissional)
    End Function

    Friend Shared Function Enrollment(ByVal bdProfissional As String, ByVal prefixo As Boolean) As String

        ' Students come from enrollment lines with FK_SituacaoMatricula = 1, and teachers from
        ' active M_ProfessorTurno rows, both in active years. UNION also removes duplicates across
        ' the two halves, but a person listed as both student and teacher keeps two rows because
        ' the role differs.
        Dim query = "select distinct cast(PK_OfertaTurno * 10000 as varchar) [classSourcedId], '{1}' + cast(Fk_Aluno as varchar) [userSourcedId] , 'student' as [role] " &
            "from {0}.dbo.M_Turma T " &
            "join {0}.dbo.M_OfertaCurricular on PK_Turma = FK_Turma " &
                "join {0}.dbo.M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular " &
                    "join {0}.dbo.M_LinhaMatricula on PK_OfertaTurno = FK_OfertaTurno " &
                        "join {0}.dbo.M_Matricula on FK_Matricula = PK_Matricula " &
                            "join dbo.D_AnoLectivo AL on T.AnoLectivo = AL.Ano " &
                                "where AL.Activo = 1 and FK_SituacaoMatricula= 1 " &
                                 " union " &
        "select distinct cast(PK_OfertaTurno * 10000 as varchar) [classSourcedId], '{2}' + cast(Fk_Professor as varchar) [userSourcedId], 'teacher' as [role] " &
            "from {0}.dbo.M_Turma T " &
            "join {0}.dbo.M_OfertaCurricular on PK_Turma = FK_Turma " &
                "join {0}.dbo.M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular " &
                    "join {0}.dbo.M_ProfessorTurno on PK_OfertaTurno = FK_OfertaTurno " &
                        "join dbo.D_AnoLectivo AL on T.AnoLectivo = AL.Ano " &
                            "where AL.Activo = 1 and {0}.dbo.M_ProfessorTurno.Activo = 1 "

        Return String.Format(query, bdProfissional, GetPrefixAluno(prefixo), GetPrefixProf(prefixo))
    End Function

    Private Shared Function Classes_Where() As String
        ' The left join to Turnos, the offers with more than one shift, never drops rows. It only
        ' makes Turnos.FK_OfertaCurricular non-null for multi-shift offers, which Classes reads to
        ' add the ' T' suffix. Tables written without {0} resolve in the connection's current
        ' database.
        Return " from {0}.dbo.M_Turma T " &
                      "join {0}.dbo.M_OfertaCurricular on PK_Turma = FK_Turma " &
                        "join {0}.dbo.M_OfertaTurno OT on PK_OfertaCurricular = FK_OfertaCurricular " &
                            "join {0}.dbo.C_DistribuicaoCurricular on FK_DistribuicaoCurricular = PK_DistribuicaoCurricular " &
                                "join {0}.dbo.C_MatrizCurricular on FK_MatrizCurricular = PK_MatrizCurricular " &
                                    "join {0}.dbo.C_Disciplina D on FK_Disciplina = PK_Disciplina " &
                                        "join dbo.D_NomeAnoEscolar A on T.FK_Ano = PK_NomeAnoEscolar " &
                                            "join dbo.D_AnoLectivo AL on T.AnoLectivo = AL.Ano " &
                                                    "join D_EscolasAgrupamento Esc on T.FK_EscolaAgrupamento = Esc.PK_EscolaAgrupamento " &
                                                        "left join " &
                                                            "( " &
                                                                "select FK_OfertaCurricular " &
                                                                 " from {0}.dbo.M_OfertaTurno " &
                                                                " group by FK_OfertaCurricular " &
                                                                " having count(FK_OfertaCurricular) > 1) Turnos on OT.FK_OfertaCurricular = Turnos.FK_OfertaCurricular " &
                                                            "where AL.Activo = 1 "
    End Function
    Private Shared Function Student_Where() As String
        ' Walks from the student identity through enrollment, enrollment line, shift offer and
        ' curricular offer to the turma. A student with several lines therefore yields several
        ' rows, which RolesStudent and DemographicsStudent collapse with DISTINCT.
        Return " from dbo.I_IdentAluno join {0}.dbo.M_Matricula on PK_IdentAluno = FK_Aluno" &
                        " join {0}.dbo.M_LinhaMatricula on FK_Matricula = PK_Matricula" &
                            " join {0}.dbo.M_OfertaTurno on PK_OfertaTurno = FK_OfertaTurno" &
                                " join {0}.dbo.M_OfertaCurricular on PK_OfertaCurricular = FK_OfertaCurricular" &
                                    " join {0}.dbo.M_Turma T on PK_Turma = FK_Turma" &
                                        " join dbo.D_AnoLectivo AL on T.AnoLectivo = AL.Ano" &
                                        " join D_EscolasAgrupamento Esc on T.FK_EscolaAgrupamento = Esc.PK_EscolaAgrupamento" &
                                        " where AL.Activo = 1 " &
                                        " and FK_SituacaoMatricula= 1 "
    End Function
End Class
