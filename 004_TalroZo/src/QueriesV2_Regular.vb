' Builds SQL Server query text for the database named by bdRegular, with the same functions,
' output columns and placeholders ({0} database, {1} student prefix, {2} teacher prefix) as
' QueriesV2_Profissional but a different table path. Here class ids are the plain shift offer key,
' without multiplying. Students are reached through M_Matricula's own turma link, and teachers
' come from M_OfertaProfessor. Every query is limited to active school years, and String.Format
' fills the placeholders last.
Imports MilaLia.Core

Public Class QueriesV2_Regular
    Inherits QueriesV2_Base
    ''' <summary>
    ''' Only {0} and {1} are supplied, so the combined select and tail must not reference {2} or
    ''' higher, or String.Format throws.
    ''' </summary>
    Friend Shared Function Student(ByVal bdRegular As String, ByVal UsarEmailInstitucional As Boolean, ByVal fullLastName As Boolean, ByVal prefixo As Boolean) As String
        Dim query = Student_Select(UsarEmailInstitucional, fullLastName) +
                Student_Where()
        Return String.Format(query, bdRegular, GetPrefixAluno(prefixo))
    End Function
    Friend Shared Function RolesStudent(ByVal bdRegular As String, ByVal UsarEmailInstitucional As Boolean, ByVal fullLastName As Boolean, ByVal prefixo As Boolean) As String
        Dim query = "select distinct '{1}' + cast(PK_IdentAluno as varchar) [userSourcedId]," &
                    "Esc.CodigoEscola [orgSourcedId], " &
                    " 'student' role " &
                    Student_Where()
        Return String.Format(query, bdRegular, GetPrefixAluno(prefixo))
    End Function
    Friend Shared Function DemographicsStudent(ByVal bdRegular As String, ByVal UsarEmailInstitucional As Boolean, ByVal fullLastName As Boolean, ByVal prefixo As Boolean) As String
        Dim query = "select distinct '{1}' + cast(PK_IdentAluno as varchar) [userSourcedId], " &
                    "convert(varchar, NASCIMENTO, 23) [birthDate] " &
                    Student_Where()
        Return String.Format(query, bdRegular, GetPrefixAluno(prefixo))
    End Function

    Friend Shared Function Courses(ByVal bdRegular As String) As String
        ' DISTINCT gives one row per discipline, school and title; commas in the title become '
        ' -'.
        Dim query = "select distinct cast(D.PK_Disciplina as varchar) [sourcedId], " &
                    " Esc.CodigoEscola [orgSourcedId], replace(D.NomeExtenso,',',' -') collate database_default [title]  " &
                    Classes_Where()
        Return String.Format(query, bdRegular)
    End Function

    Friend Shared Function Classes(ByVal bdRegular As String, ByVal usaCourses As Boolean) As String
        ' The class id is the shift offer key itself, e.g. 37 stays '37'. Enrollment reaches the
        ' same key through FK_OfertaTurno for students and PK_OfertaTurno for teachers, which the
        ' joins make equal, so both sides must change together. The title is built and cleaned
        ' exactly as in the other query set.
        Dim query = "select distinct cast(PK_OfertaTurno as varchar) [sourcedId], " &
                   "Esc.CodigoEscola [orgSourcedId], replace(replace(replace(replace(replace(replace( " &
                    "A.NomeAbreviadoParaTurma collate database_default + ' ' + T.Designacao collate database_default + ', ' + D.NomeExtenso collate database_default + " &
                    " (case when Turnos.FK_OfertaCurricular is null then '' else ' T' + cast(OT.Numero as varchar) end) , " &
                    "' ano', ''), 'P3', 'Pré'), 'P4', 'Pré'), 'P5', 'Pré'), 'P6', 'Pré'),',',' -') [title] "
        ' The optional column sits after title and before FROM, so it must be appended before
        ' Classes_Where.
        If usaCourses Then
            query &= ", cast(D.PK_Disciplina as varchar) [courseSourcedId]  "
        End If
        query &= Classes_Where()
        Return String.Format(query, bdRegular)
    End Function

    Friend Shared Function Enrollment(ByVal bdRegular As String, ByVal prefixo As Boolean) As String
        ' A student row needs an active enrollment (FK_SituacaoDaMatricula = 1), a line status of
        ' 1 or 8, and a non-zero student key. The inner join to C_MatrizCurricular also drops
        ' offers that have no curricular matrix. UNION adds teachers from active M_OfertaProfessor
        ' rows and removes duplicates.
        Dim query = "select distinct cast(FK_OfertaTurno as varchar) [classSourcedId], '{1}' + cast(Fk_Aluno as varchar) [userSourcedId], 'student' as [role] " &
                    "from {0}.dbo.M_Turma T " &
                        "join {0}.dbo.M_Matricula m on PK_Turma = FK_Turma " &
                            "join {0}.dbo.M_LinhaMatricula on PK_Matricula = FK_Matricula " &
                                "join {0}.dbo.m_ofertaturno On PK_OfertaTurno = FK_OfertaTurno " &
                                    "Join {0}.dbo.M_OfertaCurricular On PK_OfertaCurricular = FK_OfertaCurricular " &
                                        "Join {0}.dbo.C_MatrizCurricular on PK_MatrizCurricular = FK_MatrizCurricular" &
                                            " join dbo.D_AnoLectivo AL on T.AnoLectivo = AL.Ano " &
                                                "where AL.Activo = 1 and m.FK_SituacaoDaMatricula = 1 and FK_SituacaoMatricula in (1,8) and fk_aluno <> 0 " &
                                                 " union " &
        "select distinct cast(PK_OfertaTurno as varchar) [classSourcedId], '{2}' + cast(Fk_Professor as varchar) [userSourcedId], 'teacher' as [role] " &
        "from {0}.dbo.M_Turma T " &
            "join {0}.dbo.M_OfertaCurricular on PK_Turma = FK_Turma " &
                "join {0}.dbo.M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular " &
                    "join {0}.dbo.M_OfertaProfessor on PK_OfertaTurno = FK_OfertaTurno " &
                        "Join {0}.dbo.C_MatrizCurricular on PK_MatrizCurricular = FK_MatrizCurricular" &
                            " join dbo.D_AnoLectivo AL on T.AnoLectivo = AL.Ano" &
                                " where AL.Activo = 1 and {0}.dbo.M_OfertaProfessor.Activo = 1 "


        Return String.Format(query, bdRegular, GetPrefixAluno(prefixo), GetPrefixProf(prefixo))
    End Function
    Private Shared Function Student_Where() As String
        ' Joins M_Matricula straight to the turma, so students are chosen by active enrollment
        ' (FK_SituacaoDaMatricula = 1) in an active year. Unlike Enrollment, it does not look at
        ' enrollment lines or their status. The school is found through T.Fk_Escola.
        Return " from dbo.I_IdentAluno join {0}.dbo.M_Matricula m on PK_IdentAluno = FK_Aluno " &
                   "join {0}.dbo.M_Turma T on PK_Turma = FK_Turma " &
                        "join dbo.D_AnoLectivo AL on T.AnoLectivo = AL.Ano " &
                            "join D_EscolasAgrupamento Esc on T.Fk_Escola = Esc.PK_EscolaAgrupamento" &
                            " where AL.Activo = 1 and m.FK_SituacaoDaMatricula = 1 "
    End Function
    Private Shared Function Classes_Where() As String
        ' Same shape as the other query set's tail, minus the C_DistribuicaoCurricular step: the
        ' matrix is joined directly from the curricular offer, and the school comes from
        ' T.Fk_Escola. Turnos again marks offers with more than one shift, which adds the title
        ' suffix.
        Return " from {0}.dbo.M_Turma T " &
                        "join {0}.dbo.M_OfertaCurricular on PK_Turma = FK_Turma " &
                            "join {0}.dbo.M_OfertaTurno OT on PK_OfertaCurricular = FK_OfertaCurricular " &
                                "join {0}.dbo.C_MatrizCurricular on FK_MatrizCurricular = PK_MatrizCurricular " &
                                    "join {0}.dbo.C_Disciplina D on FK_Disciplina = PK_Disciplina " &
                                        "join dbo.D_NomeAnoEscolar A on FK_Ano = PK_NomeAnoEscolar " &
                                            "join dbo.D_AnoLectivo AL on T.AnoLectivo = AL.Ano " &
                                                "join D_EscolasAgrupamento Esc on T.Fk_Escola = Esc.PK_EscolaAgrupamento " &
                                                    "left join " &
                                                        "( " &
                                                            "select FK_OfertaCurricular " &
                                                             " from {0}.dbo.M_OfertaTurno " &
                                                            " group by FK_OfertaCurricular " &
                                                            " having count(FK_OfertaCurricular) > 1) Turnos on OT.FK_OfertaCurricular = Turnos.FK_OfertaCurricular " &
                                            "where AL.Activo = 1 "
    End Function


End Class
