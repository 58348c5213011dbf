' Builds SQL text for the export from the recorrente database, with lower-case headers such as
' sourcedId, orgSourcedId, userSourcedId and role. Each method puts its own SELECT in front of one
' of two shared FROM/WHERE fragments and then fills the placeholders. {0} is always the database;
' the later placeholders hold prefixes or the school code. Class ids carry a 'rec_' prefix in both
' Classes and Enrollment, and every query limits student rows to FK_SituacaoMatricula 6 or 7, so
' the files point at the same people and classes.
Namespace ExportacaoMicrosoft
Public Class QueriesV2_Recorrente
    Inherits QueriesV2_Base

    Friend Shared Function Student(bdRecorrente As String, UsarEmailInstitucional As Boolean, fullLastName As Boolean, prefixo As Boolean) As String
        Dim sql = Student_Select(UsarEmailInstitucional, fullLastName) & Student_Where()
        ' The format arguments are the same as in RolesStudent and DemographicsStudent, so the
        ' student prefix in {1} stays consistent across these files.
        Return String.Format(sql, bdRecorrente, GetPrefixAluno(prefixo))
    End Function

    Friend Shared Function RolesStudent(codEscola As String, bdRecorrente As String, UsarEmailInstitucional As Boolean, fullLastName As Boolean, prefixo As Boolean) As String
        Dim sql = "select distinct '{1}' + cast(PK_IdentAluno as varchar) [userSourcedId],'{2}' [orgSourcedId],  'student' role " & Student_Where()
        ' The school code goes inside a SQL string literal, so single quotes are doubled: A'B
        ' becomes 'A''B'. Nothing becomes an empty string first.
        Return String.Format(sql, bdRecorrente, GetPrefixAluno(prefixo), If(codEscola, "").Replace("'", "''"))
    End Function

    Friend Shared Function DemographicsStudent(bdRecorrente As String, UsarEmailInstitucional As Boolean, fullLastName As Boolean, prefixo As Boolean) As String
        Dim sql = "select distinct '{1}' + cast(PK_IdentAluno as varchar) [userSourcedId],  convert(varchar, NASCIMENTO, 23) [birthDate] " & Student_Where()
        Return String.Format(sql, bdRecorrente, GetPrefixAluno(prefixo))
    End Function

    Friend Shared Function Courses(codEscola As String, bdRecorrente As String) As String
        ' Commas in the discipline title become ' -'. sourcedId is PK_Disciplina, the same value
        ' Classes puts in courseSourcedId.
        Dim sql As String = "select distinct cast(D.PK_Disciplina as varchar) [sourcedId],  '{1}' [orgSourcedId], replace(D.NomeExtenso,',',' -') collate database_default [title]  " & Classes_Where()
        Return String.Format(sql, bdRecorrente, If(codEscola, "").Replace("'", "''"))
    End Function

    Friend Shared Function Classes(codEscola As String, bdRecorrente As String, usaCourses As Boolean) As String
        ' The title is built as in the Section queries of Queries, but without surrounding double
        ' quotes and with commas turned into ' -'.
        Dim sql As String = "select distinct 'rec_'+cast(PK_OfertaTurno as varchar) [sourcedId], '{1}' [orgSourcedId], replace(replace(replace(replace(replace(replace( " &
            " A.NomeAbreviadoParaTurma collate database_default + ' ' + T.Designacao collate database_default + ', ' + D.NomeExtenso collate database_default + " &
            " (case when Turnos.FK_OfertaCurricular is null then '' else ' T' + cast(OT.Numero as varchar) end), " &
            " ' ano', ''), 'P3', 'Pré'), 'P4', 'Pré'), 'P5', 'Pré'), 'P6', 'Pré'),',',' -') [title] "
        ' The optional column comes after title and before the shared FROM clause.
        If usaCourses Then sql &= ",cast(D.PK_Disciplina as varchar) [courseSourcedId]  "

        sql &= Classes_Where()

        Return String.Format(sql, bdRecorrente, If(codEscola, "").Replace("'", "''"))
    End Function

    Friend Shared Function Enrollment(bdRecorrente As String, prefixo As Boolean) As String
        ' Students and teachers are unioned into one file and told apart by the role column. {1}
        ' is the student prefix and {2} the teacher prefix.
        Dim sql = "select distinct 'rec_' + cast(PK_OfertaTurno as varchar) [classSourcedId], '{1}' + cast(Fk_Aluno as varchar) [userSourcedId] , 'student' as [role] from {0}.dbo.M_Turma T " &
            "join {0}.dbo.M_OfertaCurricular on PK_Turma = FK_Turma " &
            "join {0}.dbo.M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular " &
            "join {0}.dbo.M_LinhaMatricula on PK_OfertaTurno = FK_OfertaTurno " &
            "join {0}.dbo.M_Matricula on FK_Matricula = PK_Matricula " &
            "join dbo.D_AnoLectivo AL on T.AnoLectivo = AL.Ano " &
            "where AL.Activo = 1 and FK_SituacaoMatricula in (6,7) " &
        " union " &
            "select distinct 'rec_' + cast(PK_OfertaTurno as varchar) [classSourcedId], '{2}' + cast(Fk_Professor as varchar) [userSourcedId], 'teacher' as [role] from {0}.dbo.M_Turma T " &
            "join {0}.dbo.M_OfertaCurricular on PK_Turma = FK_Turma " &
            "join {0}.dbo.M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular " &
            "join {0}.dbo.M_ProfessorTurno on PK_OfertaTurno = FK_OfertaTurno " &
            "join dbo.D_AnoLectivo AL on T.AnoLectivo = AL.Ano " &
            "where AL.Activo = 1 and {0}.dbo.M_ProfessorTurno.Activo = 1 "

        Return String.Format(sql, bdRecorrente, GetPrefixAluno(prefixo), GetPrefixProf(prefixo))
    End Function

#Region "Others"


    Private Shared Function Classes_Where() As String
        ' The left join to Turnos adds no rows. Its subquery groups by FK_OfertaCurricular, giving
        ' one row per offer with more than one turno, which Classes uses for the T suffix.
        Return " from {0}.dbo.M_Turma T " &
            "join {0}.dbo.M_OfertaCurricular on PK_Turma = FK_Turma " &
            "join {0}.dbo.M_OfertaTurno OT on PK_OfertaCurricular = FK_OfertaCurricular " &
            "join {0}.dbo.C_MatrizCurricular on FK_MatrizCurricular = PK_MatrizCurricular " &
            "join {0}.dbo.C_Disciplina D on FK_Disciplina = PK_Disciplina " &
            "join dbo.D_NomeAnoEscolar A on T.FK_Ano = PK_NomeAnoEscolar " &
            "join dbo.D_AnoLectivo AL on T.AnoLectivo = AL.Ano " &
            "left join ( " &
            "select FK_OfertaCurricular " &
            " from {0}.dbo.M_OfertaTurno " &
            " group by FK_OfertaCurricular " &
            " having count(FK_OfertaCurricular) > 1) Turnos on OT.FK_OfertaCurricular = Turnos.FK_OfertaCurricular " &
            "where AL.Activo = 1 "
    End Function

    Private Shared Function Student_Where() As String
        ' The leading space keeps the SQL valid when this fragment is appended straight after a
        ' select list.
        Return " from dbo.I_IdentAluno " &
            "join {0}.dbo.M_Matricula on PK_IdentAluno = FK_Aluno " &
            "join {0}.dbo.M_LinhaMatricula on FK_Matricula = PK_Matricula " &
            "join {0}.dbo.M_OfertaTurno on PK_OfertaTurno = FK_OfertaTurno " &
            "join {0}.dbo.M_OfertaCurricular on PK_OfertaCurricular = FK_OfertaCurricular " &
            "join {0}.dbo.M_Turma T on PK_Turma = FK_Turma " &
            "join dbo.D_AnoLectivo AL on T.AnoLectivo = AL.Ano " &
            "where AL.Activo = 1 and FK_SituacaoMatricula in(6,7) "
    End Function


#End Region

End Class
End Namespace
