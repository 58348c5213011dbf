' Produces the EFA parts of the export's SQL texts: students, roles, birth dates, courses, classes
' and enrollments. Every query takes the school-year bounds and keeps only enrolments with
' Fk_Situacao = 1 in classes whose dates overlap that year. Class modules come in three kinds,
' told apart by which of IdModuloEscolar, IdModuloUFCD or IdModuloProprio is positive, each with
' its own FROM builder, so course, class and enrollment texts are unions of three or six selects.
' The {0} placeholder is the EFA database name, filled in after the pieces are joined.
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions

Namespace ExportacaoMicrosoft
Public Class QueriesV2_EFA
    Inherits QueriesV2_Base

    ''' <summary>
    ''' The select list from Student_Select is followed by the FROM and filters of Student_Where;
    ''' {1} becomes the student prefix.
    ''' </summary>
    Friend Shared Function [Student](bdEFA As String, UsarEmailInstitucional As Boolean, fullLastName As Boolean, prefixo As Boolean, inicio As DateTime, fim As DateTime) As String
        Dim baseQuery As String = Student_Select(UsarEmailInstitucional, fullLastName) & Student_Where(inicio, fim)
        Return String.Format(baseQuery, bdEFA, GetPrefixAluno(prefixo))
    End Function

    Friend Shared Function RolesStudent(bdEFA As String, UsarEmailInstitucional As Boolean, fullLastName As Boolean, prefixo As Boolean, inicio As DateTime, fim As DateTime) As String
        ' orgSourcedId is the school of the enrolment's class, so a student enrolled in classes of
        ' several schools gets one role row per school; distinct removes repeats from several
        ' modules.
        Dim baseQuery As String = "select distinct '{1}' + cast(PK_IdentAluno as varchar) [userSourcedId], Esc.CodigoEscola [orgSourcedId],  'student' role " & Student_Where(inicio, fim)
        Return String.Format(baseQuery, bdEFA, GetPrefixAluno(prefixo))
    End Function

    Friend Shared Function DemographicsStudent(bdEFA As String, UsarEmailInstitucional As Boolean, fullLastName As Boolean, prefixo As Boolean, inicio As DateTime, fim As DateTime) As String
        ' Style 23 writes NASCIMENTO as yyyy-mm-dd.
        Dim baseQuery As String = "select distinct '{1}' + cast(PK_IdentAluno as varchar) [userSourcedId],  convert(varchar, NASCIMENTO, 23) [birthDate] " & Student_Where(inicio, fim)
        Return String.Format(baseQuery, bdEFA, GetPrefixAluno(prefixo))
    End Function

    Friend Shared Function Courses(bdEFA As String, inicio As DateTime, fim As DateTime) As String
        ' Course ids are 'EFA_' plus the class-module id, so module 31 gives 'EFA_31', while
        ' own-course modules use 'CET_'. Titles replace commas with ' -' to stay one CSV field.
        Dim baseQueryEFA As String = "select distinct 'EFA_' + cast(tm.Id as varchar) [sourcedId], Esc.CodigoEscola [orgSourcedId], replace(md.Designacao,',',' -') collate database_default [title] " & Classes_Where_EFA(inicio, fim)
        Dim baseQueryPro As String = "select distinct 'EFA_' + cast(tm.Id as varchar) [sourcedId], Esc.CodigoEscola [orgSourcedId], replace(md.UFCD,',',' -') collate database_default [title] " & Classes_Where_EFA_PRO(inicio, fim)
        Dim baseQueryCet As String = "select distinct 'CET_' + cast(tm.Id as varchar) [sourcedId], Esc.CodigoEscola [orgSourcedId], replace(md.Descricao,',',' -') collate database_default [title] " & Classes_Where_EFA_CET(inicio, fim)

        Dim QueryCompleta As String = baseQueryEFA & " union " & baseQueryPro & " union " & baseQueryCet

        ' These texts hold only {0}, so no prefix argument is passed.
        Return String.Format(QueryCompleta, bdEFA)
    End Function

    Friend Shared Function Classes(bdEFA As String, usaCourses As Boolean, inicio As DateTime, fim As DateTime) As String
        Dim usarCourse1 As String = ""
        Dim usarCourse2 As String = ""
        Dim usarCourse3 As String = ""

        If usaCourses Then
            ' Built like the course ids in Courses, so each class row points at a row of
            ' courses.csv.
            usarCourse1 = ", 'EFA_' + cast(tm.Id as varchar) [courseSourcedId]  "
            usarCourse2 = ", 'EFA_' + cast(tm.Id as varchar) [courseSourcedId]  "
            usarCourse3 = ", 'CET_' + cast(tm.Id as varchar) [courseSourcedId]  "
        End If

        ' Class ids join the class and class-module ids, so class 7 with module 31 gives
        ' 'EFA_7_31' here and 'EFA_7_CET_31' for own-course modules; the title is 'class - module'
        ' wrapped in double-quote characters, and collate gives the literals the database default
        ' collation for concatenation with the joined columns.
        Dim baseQueryEFA As String = "select distinct 'EFA_' + cast(T.Id as varchar) + '_' + cast(tm.Id as varchar) [sourcedId], Esc.CodigoEscola [orgSourcedId], '""' collate database_default + t.Designacao + ' - ' +  md.Designacao + '""' collate database_default [title] " & usarCourse1 & Classes_Where_EFA(inicio, fim)
        Dim baseQueryPro As String = "select distinct 'EFA_' + cast(T.Id as varchar) + '_' + cast(tm.Id as varchar) [sourcedId], Esc.CodigoEscola [orgSourcedId],'""' collate database_default + t.Designacao + ' - ' +  md.UFCD + '""' collate database_default [title] " & usarCourse2 & Classes_Where_EFA_PRO(inicio, fim)
        Dim baseQueryCET As String = "select distinct 'EFA_' + cast(T.Id as varchar) + '_CET_' + cast(tm.Id as varchar) [sourcedId], Esc.CodigoEscola [orgSourcedId],'""' collate database_default + t.Designacao + ' - ' + md.Descricao + '""' collate database_default [title] " & usarCourse3 & Classes_Where_EFA_CET(inicio, fim)

        Dim QueryCompleta As String = baseQueryEFA & " union " & baseQueryPro & " union " & baseQueryCET

        Return String.Format(QueryCompleta, bdEFA)
    End Function

    ''' <summary>
    ''' bdRecorrente receives the EFA database name from QueriesV2.Enrollments. Class ids are built
    ''' exactly as in Classes, so each enrollment points at an exported class.
    ''' </summary>
    Friend Shared Function Enrollment(bdRecorrente As String, prefixo As Boolean, inicio As DateTime, fim As DateTime) As String
        Dim baseQueryAluno As String = "select distinct 'EFA_' + cast(T.Id as varchar) + '_' + cast(tm.Id as varchar) [classSourcedId], '{1}' + cast(m.IdAluno as varchar) [userSourcedId] , 'student' as [role] " & Classes_Where_EFA(inicio, fim)
        Dim baseQueryAlunoPro As String = "select distinct 'EFA_' + cast(T.Id as varchar) + '_' + cast(tm.Id as varchar) [classSourcedId], '{1}' + cast(m.IdAluno as varchar) [userSourcedId] , 'student' as [role] " & Classes_Where_EFA_PRO(inicio, fim)
        Dim baseQueryAlunoCet As String = "select distinct 'EFA_' + cast(T.Id as varchar) + '_CET_' + cast(tm.Id as varchar) [classSourcedId], '{1}' + cast(m.IdAluno as varchar) [userSourcedId] , 'student' as [role] " & Classes_Where_EFA_CET(inicio, fim)
        ' Teacher rows reuse the same class ids with mp.IdProfessor and the teacher prefix {2};
        ' because the FROM joins both enrolments and teachers, distinct collapses the repeated
        ' combinations.
        Dim baseQueryProf As String = "select distinct 'EFA_' + cast(T.Id as varchar) + '_' + cast(tm.Id as varchar) [classSourcedId], '{2}' + cast(mp.IdProfessor as varchar) [userSourcedId] , 'teacher' as [role] " & Classes_Where_EFA(inicio, fim)
        Dim baseQueryProfPro As String = "select distinct 'EFA_' + cast(T.Id as varchar) + '_' + cast(tm.Id as varchar) [classSourcedId], '{2}' + cast(mp.IdProfessor as varchar) [userSourcedId] , 'teacher' as [role] " & Classes_Where_EFA_PRO(inicio, fim)
        Dim baseQueryProfCet As String = "select distinct 'EFA_' + cast(T.Id as varchar) + '_CET_' + cast(tm.Id as varchar) [classSourcedId], '{2}' + cast(mp.IdProfessor as varchar) [userSourcedId] , 'teacher' as [role] " & Classes_Where_EFA_CET(inicio, fim)

        Dim QueryCompleta As String = baseQueryAluno & " union " & baseQueryAlunoPro & " union " & baseQueryAlunoCet & " union " & baseQueryProf & " union " & baseQueryProfPro & " union " & baseQueryProfCet

        ' {1} is the student prefix and {2} the teacher prefix.
        Return String.Format(QueryCompleta, bdRecorrente, GetPrefixAluno(prefixo), GetPrefixProf(prefixo))
    End Function

    ''' <summary>
    ''' School-module kind; every join is inner, so a class module with no EFA_TurmaModuloProfessor
    ''' row, or a class with no active enrolled student, produces no rows in any query built on
    ''' this.
    ''' </summary>
    Private Shared Function Classes_Where_EFA(inicio As DateTime, fim As DateTime) As String
        Return " from {0}.dbo.EFA_Turma t " & vbCrLf &
            "    join {0}.dbo.EFA_TurmaModulo tm on t.Id = tm.IdTurma" & vbCrLf &
            "    join {0}.dbo.C_Modulo md on tm.IdModuloEscolar = md.Pk_Modulo" & vbCrLf &
            "    join {0}.dbo.C_Disciplina d on md.Fk_Disciplina = d.Pk_Disciplina" & vbCrLf &
            "    join {0}.dbo.EFA_TurmaModuloProfessor mp on tm.Id = mp.IdTurmaModulo" & vbCrLf &
            "    join {0}.dbo.EFA_Matricula m on t.Id = m.IdTurma" & vbCrLf &
            "    join dbo.D_EscolasAgrupamento Esc on t.IdEscola = Esc.PK_EscolaAgrupamento" & vbCrLf &
            "where m.Fk_Situacao = 1 and IdAluno > 0 and tm.IdModuloEscolar > 0 and " & GetFiltroDatas(inicio, fim)
    End Function

    Private Shared Function Classes_Where_EFA_PRO(inicio As DateTime, fim As DateTime) As String
        ' The UFCD table lives in another database whose name is written into the text directly;
        ' it must hold no braces, because the joined query passes through String.Format
        ' afterwards.
        Dim bdProfissional As String = SQL.GetBdName(CType(10, BdItem))
        Return " from {0}.dbo.EFA_Turma t " & vbCrLf &
            "    join {0}.dbo.EFA_TurmaModulo tm on t.Id = tm.IdTurma" & vbCrLf &
            "    join {0}.dbo.EFA_TurmaModuloProfessor mp on tm.Id = mp.IdTurmaModulo" & vbCrLf &
            "    join {0}.dbo.EFA_Matricula m on t.Id = m.IdTurma" & vbCrLf &
            "    join dbo.D_EscolasAgrupamento Esc on t.IdEscola = Esc.PK_EscolaAgrupamento" & vbCrLf &
            "    join " & bdProfissional & ".dbo.cursos_ufcd md on tm.IdModuloUFCD = md.Pk_Curso_UFCD" & vbCrLf &
            "where m.Fk_Situacao = 1 and IdAluno > 0 and tm.IdModuloUFCD > 0 and " & GetFiltroDatas(inicio, fim)
    End Function

    ''' <summary>
    ''' Own-course kind, reached through EFA_CursoProprioModulo and its area, with the same
    ''' inner-join rules as Classes_Where_EFA.
    ''' </summary>
    Private Shared Function Classes_Where_EFA_CET(inicio As DateTime, fim As DateTime) As String
        Return " from {0}.dbo.EFA_Turma t " & vbCrLf &
            "    join {0}.dbo.EFA_TurmaModulo tm on t.Id = tm.IdTurma" & vbCrLf &
            "    join {0}.dbo.EFA_CursoProprioModulo md on tm.IdModuloProprio = md.Id" & vbCrLf &
            "    join {0}.dbo.EFA_CursoProprioArea d on md.IdCursoProprioArea = d.Id" & vbCrLf &
            "    join {0}.dbo.EFA_TurmaModuloProfessor mp on tm.Id = mp.IdTurmaModulo" & vbCrLf &
            "    join {0}.dbo.EFA_Matricula m on t.Id = m.IdTurma" & vbCrLf &
            "    join dbo.D_EscolasAgrupamento Esc on t.IdEscola = Esc.PK_EscolaAgrupamento" & vbCrLf &
            "where m.Fk_Situacao = 1 and IdAluno > 0 and tm.IdModuloProprio > 0 and " & GetFiltroDatas(inicio, fim)
    End Function

    ''' <summary>
    ''' A class counts when it starts within the year, ends within it, or starts before and ends
    ''' after it, which together cover every class whose span overlaps the year; a class lying
    ''' wholly inside the year is caught by the first clause.
    ''' </summary>
    Private Shared Function GetFiltroDatas(inicio As DateTime, fim As DateTime) As String
        Return String.Format("(t.Inicio between '{0}' and '{1}' or " & vbCrLf &
            "            t.Fim between '{2}' and '{3}' or " & vbCrLf &
            "            (t.Inicio < '{4}' and t.Fim > '{5}'))", inicio.ToSqlDate, fim.ToSqlDate, inicio.ToSqlDate, fim.ToSqlDate, inicio.ToSqlDate, fim.ToSqlDate)
    End Function

    ''' <summary>
    ''' Each enrolment module row must equal its class module on all three module id columns, so it
    ''' joins only the class module of the same kind and id; the EFA_Turma join is aliased t because
    ''' the date filter reads t.Inicio and t.Fim.
    ''' </summary>
    Private Shared Function Student_Where(inicio As DateTime, fim As DateTime) As String
        Return " from dbo.I_IdentAluno " & vbCrLf &
            "    join {0}.dbo.EFA_Matricula m on PK_IdentAluno = IdAluno " & vbCrLf &
            "    join {0}.dbo.EFA_MatriculaModulo mm on m.Id = mm.IdMatricula " & vbCrLf &
            "    join {0}.dbo.EFA_TurmaModulo tm on " & vbCrLf &
            "        m.IdTurma = tm.IdTurma and " & vbCrLf &
            "        tm.IdModuloEscolar = mm.IdModuloEscolar and" & vbCrLf &
            "        tm.IdModuloUFCD = mm.IdModuloUFCD and" & vbCrLf &
            "        tm.IdModuloProprio = mm.IdModuloProprio " & vbCrLf &
            "    join {0}.dbo.EFA_Turma t on tm.IdTurma = t.Id " & vbCrLf &
            "    join dbo.D_EscolasAgrupamento Esc on t.IdEscola = Esc.PK_EscolaAgrupamento" & vbCrLf &
            "    where m.Fk_Situacao = 1 and " & GetFiltroDatas(inicio, fim)
    End Function

End Class
End Namespace
