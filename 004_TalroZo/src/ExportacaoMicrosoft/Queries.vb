' Builds the SQL text behind each CSV of the export; nothing here runs a query, and the caller
' executes the strings. Database names are spliced in through String.Format placeholders.
' UnionQueries joins the regular and profissional halves of each file according to which
' subsystems exist. Identifiers must agree across files: the SIS ID prefixes from CheckPrefix and
' the PK_OfertaTurno * 10000 form of profissional sections appear both where an entity is listed
' and where enrollment and roster rows reference it. Every person query splits the single Nome
' field into name columns with the same SQL expressions.
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]

Namespace ExportacaoMicrosoft
''' <summary>
''' Column aliases are the CSV headers. TrataBrivoza finds identifier columns by these exact names,
''' so renaming one changes which values get the school-code prefix.
''' </summary>
Public Class Queries

#Region "CSV"

    Friend Shared Function School() As String
        ' Name is wrapped in double quotes inside the value itself, with a trailing space. Only
        ' active groupings with a non-empty name and a CodigoEscola above 0 are listed.
        Dim sql = "SELECT cast(PK_EscolaAgrupamento as varchar) [SIS ID], " &
            "'""' + NomeEscola + '"" ' Name , CodigoEscola [School NCES_ID] " &
            "from D_EscolasAgrupamento " &
            "Where Activa = 1 and (NomeEscola is not null and NomeEscola <>'' and CodigoEscola > 0);"
        Return sql
    End Function

    ''' <summary>
    ''' Placeholders are {0} for the users database, {1} for the head school id used as School SIS
    ''' ID on every row, and {2} for the teacher prefix. First Name is the text up to the first
    ''' space. For 'Ana Maria Costa Silva', CHARINDEX gives 4, so 3 characters are taken: 'Ana'.
    ''' With no space, CHARINDEX is 0, so -1 becomes NULL through nullif and isnull falls back to
    ''' LEN, giving the whole name.
    ''' </summary>
    Friend Shared Function Teacher(bdUsers As String, idEscolaSede As Integer, UsarEmailInstitucional As Boolean, fullLastName As Boolean, prefixo As Boolean) As String
        Dim query = "select distinct '{2}' + cast(Pk_Professor as varchar) [SIS ID], cast({1} as varchar)  [School SIS ID], " &
                    "SUBSTRING(Nome, 1,isnull(nullif(CHARINDEX(' ', Nome) - 1,-1),LEN(nome))) COLLATE database_default [First Name],"
        If fullLastName Then
            ' The full last name starts just after the first space: 'Maria Costa Silva' in the
            ' example. With no space, CHARINDEX+1 is 1, nullif makes it NULL and isnull restores
            ' 1, so the whole name is repeated here.
            query &= "SUBSTRING(Nome, isnull(nullif(CHARINDEX(' ', Nome) + 1,+1),1),LEN(nome)) COLLATE database_default [Last Name],"
        Else
            ' Reverses the name, turns each space into an element break of an XML fragment, takes
            ' the first element and reverses it back. This yields the last word: 'Silva'.
            query &= "REVERSE(CAST('<a>'+REPLACE(REVERSE(Nome),' ','</a><a>')+'</a>' as xml).value('/a[1]','nvarchar(max)')) COLLATE database_default [Last Name], "
        End If
        query &= "Login COLLATE database_default [Username], " &
                    "NumeroContribuinte [Teacher Number],"
        If fullLastName Then
            query &= "'' [Middle Name],"
        Else
            ' Only a name with at least two spaces (three words) gets a middle name, the
            ' second-to-last word: 'Costa' in the example. Two-word names get an empty middle
            ' name.
            query &= "(case when len(nome)-len(Replace(Nome,' ',''))>1 then REVERSE(CAST('<a>'+REPLACE(REVERSE(Nome),' ','</a><a>')+'</a>' as xml).value('/a[2]','nvarchar(max)')) else '' end) COLLATE database_default [Middle Name],"
        End If
        ' Commas are removed from the email rather than quoted. UsarEmailInstitucional has no
        ' effect on this teacher half.
        query &= "Replace(D_Professor.Email, ',', '') COLLATE database_default [Secondary Email] " &
                    "from dbo.D_Professor " &
                    "left join dbo.D_LigacaoUtilizadorProfessor on PK_Professor = FK_Professor " &
                    "left join {0}.dbo.Utilizador on FK_Utilizador = PK_Utilizador " &
                    "where Apagado = 0 "

        ' The staff half must list the same eight columns, in the same order, as the teacher half
        ' for UNION ALL to work. It always uses the last-word and middle-word split, whatever
        ' fullLastName is, and it leaves Username and Teacher Number empty.
        If SubSistema.TemPessoal Then
            Dim q = "select distinct '{2}' + cast(PK_Pessoal * 10000 as varchar) [SIS ID], cast({1} as varchar) [School SIS ID], " &
                        "SUBSTRING(Nome, 1,isnull(nullif(CHARINDEX(' ', Nome) - 1,-1),LEN(nome))) COLLATE database_default [First Name], " &
                        "REVERSE(CAST('<a>'+REPLACE(REVERSE(Nome),' ','</a><a>')+'</a>' as xml).value('/a[1]','nvarchar(max)')) COLLATE database_default [Last Name], " &
                        "'' [Username], '' [Teacher Number], " &
                        "(case when len(nome)-len(Replace(Nome,' ',''))>1 then REVERSE(CAST('<a>'+REPLACE(REVERSE(Nome),' ','</a><a>')+'</a>' as xml).value('/a[2]','nvarchar(max)')) else '' end) COLLATE database_default [Middle Name]," &
                        IIf(UsarEmailInstitucional, "CASE WHEN (ISNULL(EmailInstitucional, '') = '') THEN Email ELSE EmailInstitucional END COLLATE database_default [Secondary Email] ", "Email COLLATE database_default [Secondary Email] ") &
                    "from {0}.dbo.Pessoal " &
                    "where DOCENTE='N' and Activo = 1 and Deleted=0 "

            ' The staff query is formatted on its own before it is appended, because its {0} is
            ' the Pessoal database and its {2} is the staff prefix. The outer String.Format then
            ' finds no placeholders left in it. The staff SIS ID is PK_Pessoal * 10000.
            query &= Environment.NewLine & "Union ALL " & Environment.NewLine & [String].Format(q, SQL.GetBdName(BdItem.Pessoal), idEscolaSede, GetPrefixFunc(prefixo))
        End If

        Return String.Format(query, bdUsers, idEscolaSede, GetPrefixProf(prefixo))
    End Function

    Friend Shared Function Section(bdRegular As String, bdProfissional As String) As String
        Return UnionQueries(Section_Regular(bdRegular), Section_Profissional(bdProfissional))
    End Function

    Private Shared Function Section_Regular(bdRegular As String) As String
        ' Section Name example: NomeAbreviadoParaTurma '5 ano', Designacao 'B', NomeExtenso
        ' 'Matemática' and Numero 2, on an offer with two turnos, give '"5 B, Matemática T2" '
        ' once ' ano' is removed. The T suffix appears only when the left-joined Turnos subquery
        ' finds more than one M_OfertaTurno for the same curricular offer. The replacements act on
        ' the whole string, discipline name included.
        Dim sql As String = "select distinct cast(PK_OfertaTurno as varchar) [SIS ID], " &
        "cast(T.FK_Escola as varchar) [School SIS ID], " &
        "replace(replace(replace(replace(replace( " &
            "'""' + A.NomeAbreviadoParaTurma collate database_default + ' ' + T.Designacao collate database_default + ', ' + D.NomeExtenso collate database_default + " &
            " (case when Turnos.FK_OfertaCurricular is null then '' else ' T' + cast(OT.Numero as varchar) end) + '"" ', " &
            "' ano', ''), 'P3', 'Pré'), 'P4', 'Pré'), 'P5', 'Pré'), 'P6', 'Pré') [Section Name], " &
            "'' [Section Number], " &
        " cast(D.PK_Disciplina as varchar) [Course SIS ID], " &
            " '""' + D.NomeExtenso collate database_default + '""' [Course Name], " &
            " '' [Course Number], " &
            " '""' + D.NomeExtenso collate database_default + '""' [Course Description], " &
            " '""' + D.NomeExtenso collate database_default + '""' [Course Subject] " &
        " from {0}.dbo.M_Turma T " &
        "join {0}.dbo.M_OfertaCurricular on PK_Turma = FK_Turma " &
        "join {0}.dbo.M_OfertaTurno OT on PK_OfertaCurricular = FK_OfertaCurricular " &
        "join {0}.dbo.C_MatrizCurricular on FK_MatrizCurricular = PK_MatrizCurricular " &
        "join {0}.dbo.C_Disciplina D on FK_Disciplina = PK_Disciplina " &
        "join dbo.D_NomeAnoEscolar A on FK_Ano = PK_NomeAnoEscolar " &
        "join dbo.D_AnoLectivo AL on T.AnoLectivo = AL.Ano " &
        "left join ( " &
        "select FK_OfertaCurricular " &
        " from {0}.dbo.M_OfertaTurno " &
        " group by FK_OfertaCurricular " &
        " having count(FK_OfertaCurricular) > 1) Turnos on OT.FK_OfertaCurricular = Turnos.FK_OfertaCurricular" &
        " where AL.Activo = 1 "

        Return String.Format(sql, bdRegular)
    End Function

    Private Shared Function Section_Profissional(bdProfissional As String) As String
        ' Profissional section SIS IDs are PK_OfertaTurno * 10000, so 37 becomes 370000.
        ' StudentEnrollment_Profissional and TeacherRoster_Profissional build Section SIS ID the
        ' same way, so all three must change together. The extra join through
        ' C_DistribuicaoCurricular reaches the matrix that the regular query joins directly.
        Dim sql As String = "select distinct cast(PK_OfertaTurno * 10000 as varchar) [SIS ID], " &
            "cast(T.FK_EscolaAgrupamento as varchar) [School SIS ID], " &
            "replace(replace(replace(replace(replace(  " &
                "'""' + A.NomeAbreviadoParaTurma collate database_default + ' ' + T.Designacao collate database_default + ', ' + D.NomeExtenso collate database_default + " &
                " (case when Turnos.FK_OfertaCurricular is null then '' else ' T' + cast(OT.Numero as varchar) end) + '""', " &
                " ' ano', ''), 'P3', 'Pré'), 'P4', 'Pré'), 'P5', 'Pré'), 'P6', 'Pré') [Section Name], " &
            "'' [Section Number],  cast(D.PK_Disciplina as varchar) [Course SIS ID], " &
            " '""' + D.NomeExtenso collate database_default + '""' [Course Name], " &
            " '' [Course Number], " &
            " '""' + D.NomeExtenso collate database_default + '""' [Course Description], " &
            " '""' + D.NomeExtenso collate database_default + '""' [Course Subject] " &
        " from {0}.dbo.M_Turma T " &
        "join {0}.dbo.M_OfertaCurricular on PK_Turma = FK_Turma " &
        "join {0}.dbo.M_OfertaTurno OT on PK_OfertaCurricular = FK_OfertaCurricular " &
        "join {0}.dbo.C_DistribuicaoCurricular on FK_DistribuicaoCurricular = PK_DistribuicaoCurricular " &
        "join {0}.dbo.C_MatrizCurricular on FK_MatrizCurricular = PK_MatrizCurricular " &
        "join {0}.dbo.C_Disciplina D on FK_Disciplina = PK_Disciplina " &
        "join dbo.D_NomeAnoEscolar A on T.FK_Ano = PK_NomeAnoEscolar " &
        "join dbo.D_AnoLectivo AL on T.AnoLectivo = AL.Ano " &
        "left join ( " &
        "select FK_OfertaCurricular " &
        " from {0}.dbo.M_OfertaTurno " &
        " group by FK_OfertaCurricular " &
        " having count(FK_OfertaCurricular) > 1) Turnos on OT.FK_OfertaCurricular = Turnos.FK_OfertaCurricular" &
        " where AL.Activo = 1 "

        Return String.Format(sql, bdProfissional)
    End Function

    Friend Shared Function StudentEnrollment(bdRegular As String, bdProfissional As String, prefixo As Boolean) As String
        Return UnionQueries(StudentEnrollment_Regular(bdRegular, prefixo), StudentEnrollment_Profissional(bdProfissional, prefixo))
    End Function

    Private Shared Function StudentEnrollment_Regular(bdRegular As String, prefixo As Boolean) As String
        ' FK_OfertaTurno equals the joined PK_OfertaTurno, so it matches the SIS ID from
        ' Section_Regular. A row needs an enrollment with FK_SituacaoDaMatricula 1, a line with
        ' FK_SituacaoMatricula 1 or 8, and a non-zero student. {1} is the student prefix, so SIS
        ' ID matches student.csv.
        Dim sql As String = "select distinct cast(FK_OfertaTurno as varchar) [Section SIS ID], " &
        "'{1}' + cast(Fk_Aluno as varchar) [SIS ID] from {0}.dbo.M_Turma T join {0}.dbo.M_Matricula m on PK_Turma = FK_Turma join {0}.dbo.M_LinhaMatricula on PK_Matricula = FK_Matricula join {0}.dbo.m_ofertaturno On PK_OfertaTurno = FK_OfertaTurno Join {0}.dbo.M_OfertaCurricular On PK_OfertaCurricular = FK_OfertaCurricular Join {0}.dbo.C_MatrizCurricular on PK_MatrizCurricular = FK_MatrizCurricular join dbo.D_AnoLectivo AL on T.AnoLectivo = AL.Ano where AL.Activo = 1 and m.FK_SituacaoDaMatricula = 1 and FK_SituacaoMatricula in (1,8) and fk_aluno <> 0 "
        Return String.Format(sql, bdRegular, GetPrefixAluno(prefixo))
    End Function

    Private Shared Function StudentEnrollment_Profissional(bdProfissional As String, prefixo As Boolean) As String
        ' Only line status 1 is checked here; the status on M_Matricula is not filtered.
        Dim sql As String = "select distinct cast(PK_OfertaTurno * 10000 as varchar) [Section SIS ID], " &
        "'{1}' + cast(Fk_Aluno as varchar) [SIS ID] from {0}.dbo.M_Turma T join {0}.dbo.M_OfertaCurricular on PK_Turma = FK_Turma join {0}.dbo.M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular join {0}.dbo.M_LinhaMatricula on PK_OfertaTurno = FK_OfertaTurno join {0}.dbo.M_Matricula on FK_Matricula = PK_Matricula join dbo.D_AnoLectivo AL on T.AnoLectivo = AL.Ano where AL.Activo = 1 and FK_SituacaoMatricula= 1 "

        Return String.Format(sql, bdProfissional, GetPrefixAluno(prefixo))
    End Function

    Friend Shared Function Student(bdRegular As String, bdProfissional As String, UsarEmailInstitucional As Boolean, fullLastName As Boolean, prefixo As Boolean) As String
        Return UnionQueries(Student_Regular(bdRegular, UsarEmailInstitucional, fullLastName, prefixo), Student_Profissional(bdProfissional, UsarEmailInstitucional, fullLastName, prefixo))
    End Function

    Private Shared Function Student_Regular(bdRegular As String, UsarEmailInstitucional As Boolean, fullLastName As Boolean, prefixo As Boolean) As String

        ' {1} is the student prefix, the same one StudentEnrollment puts on its SIS ID. The name
        ' splits work as in Teacher, without the collation clauses.
        Dim sql As String = "select distinct '{1}' + cast(PK_IdentAluno as varchar) [SIS ID], " &
            "cast(T.Fk_Escola as varchar) [School SIS ID], " &
            "SUBSTRING(Nome, 1,isnull(nullif(CHARINDEX(' ', Nome) - 1,-1),LEN(nome))) [First Name],"
        If fullLastName Then
            sql &= "SUBSTRING(Nome, isnull(nullif(CHARINDEX(' ', Nome) + 1,+1),1),LEN(nome)) [Last Name],"
        Else
            sql &= "REVERSE(CAST('<a>'+REPLACE(REVERSE(Nome),' ','</a><a>')+'</a>' as xml).value('/a[1]','nvarchar(max)')) [Last Name], "
        End If
        ' NumeroProcesso fills both Username and Student Number. With UsarEmailInstitucional,
        ' EmailInstitucional is used when non-empty, and EMAIL otherwise; commas are removed
        ' either way.
        sql &= "cast(NumeroProcesso as varchar) [Username], " &
            IIf(UsarEmailInstitucional, "Replace(CASE WHEN (ISNULL(EmailInstitucional,'') <> '') THEN EmailInstitucional ELSE EMAIL END, ',', '') [Secondary Email], ", "Replace(EMAIL, ',', '') [Secondary Email], ") &
            "cast(NumeroProcesso as varchar) [Student Number], "

        If fullLastName Then
            sql &= "'' [Middle Name],"
        Else
            sql &= "(case when len(nome)-len(Replace(Nome,' ',''))>1 then REVERSE(CAST('<a>'+REPLACE(REVERSE(Nome),' ','</a><a>')+'</a>' as xml).value('/a[2]','nvarchar(max)')) else '' end) [Middle Name],"
        End If
        ' Style 23 of convert gives the birth date as yyyy-mm-dd.
        sql &= "'' [Grade], " &
         "convert(varchar, NASCIMENTO, 23) [Birthdate] " &
         "from dbo.I_IdentAluno " &
         "join {0}.dbo.M_Matricula m on PK_IdentAluno = FK_Aluno " &
         "join {0}.dbo.M_Turma T on PK_Turma = FK_Turma " &
         "join dbo.D_AnoLectivo AL on T.AnoLectivo = AL.Ano " &
         "where AL.Activo = 1 and m.FK_SituacaoDaMatricula = 1 "

        Return String.Format(sql, bdRegular, GetPrefixAluno(prefixo))
    End Function

    Private Shared Function Student_Profissional(bdProfissional As String, UsarEmailInstitucional As Boolean, fullLastName As Boolean, prefixo As Boolean) As String
        ' The union in UnionQueries needs the same columns, in the same order, as Student_Regular.
        ' This half reaches the class through enrollment lines and turnos rather than through
        ' M_Matricula's own FK_Turma.
        Dim sql As String = "select distinct '{1}' + cast(PK_IdentAluno as varchar) [SIS ID], " &
            "cast(T.Fk_EscolaAgrupamento as varchar) [School SIS ID], " &
                "SUBSTRING(Nome, 1,isnull(nullif(CHARINDEX(' ', Nome) - 1,-1),LEN(nome))) [First Name],"
        If fullLastName Then
            sql &= "SUBSTRING(Nome, isnull(nullif(CHARINDEX(' ', Nome) + 1,+1),1),LEN(nome)) [Last Name],"
        Else
            sql &= "REVERSE(CAST('<a>'+REPLACE(REVERSE(Nome),' ','</a><a>')+'</a>' as xml).value('/a[1]','nvarchar(max)')) [Last Name], "
        End If
        sql &= "cast(NumeroProcesso as varchar) [Username], " &
            IIf(UsarEmailInstitucional, "Replace(CASE WHEN (ISNULL(EmailInstitucional,'') <> '') THEN EmailInstitucional ELSE EMAIL END, ',', '') [Secondary Email], ", "Replace(EMAIL, ',', '') [Secondary Email], ") &
            "cast(NumeroProcesso as varchar) [Student Number], "

        If fullLastName Then
            sql &= "'' [Middle Name],"
        Else
            sql &= "(case when len(nome)-len(Replace(Nome,' ',''))>1 then REVERSE(CAST('<a>'+REPLACE(REVERSE(Nome),' ','</a><a>')+'</a>' as xml).value('/a[2]','nvarchar(max)')) else '' end) [Middle Name],"
        End If
        sql &= "'' [Grade], " &
        "convert(varchar, NASCIMENTO, 23) [Birthdate] " &
        "from dbo.I_IdentAluno " &
        "join {0}.dbo.M_Matricula on PK_IdentAluno = FK_Aluno " &
        "join {0}.dbo.M_LinhaMatricula on FK_Matricula = PK_Matricula " &
        "join {0}.dbo.M_OfertaTurno on PK_OfertaTurno = FK_OfertaTurno " &
        "join {0}.dbo.M_OfertaCurricular on PK_OfertaCurricular = FK_OfertaCurricular " &
        "join {0}.dbo.M_Turma T on PK_Turma = FK_Turma " &
        "join dbo.D_AnoLectivo AL on T.AnoLectivo = AL.Ano " &
        "where AL.Activo = 1  and FK_SituacaoMatricula= 1 "

        Return String.Format(sql, bdProfissional, GetPrefixAluno(prefixo))
    End Function


    Friend Shared Function TeacherRoster(bdRegular As String, bdProfissional As String, prefixo As Boolean) As String
        Return UnionQueries(TeacherRoster_Regular(bdRegular, prefixo), TeacherRoster_Profissional(bdProfissional, prefixo))
    End Function

    Private Shared Function TeacherRoster_Regular(bdRegular As String, prefixo As Boolean) As String
        ' The teacher SIS ID uses the teacher prefix, so it matches teacher.csv. Only
        ' M_OfertaProfessor links with Activo = 1 count.
        Dim sql As String = "select distinct cast(PK_OfertaTurno as varchar) [Section SIS ID], " &
        "'{1}' + cast(Fk_Professor as varchar) [SIS ID] from {0}.dbo.M_Turma T join {0}.dbo.M_OfertaCurricular on PK_Turma = FK_Turma join {0}.dbo.M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular join {0}.dbo.M_OfertaProfessor on PK_OfertaTurno = FK_OfertaTurno join dbo.D_AnoLectivo AL on T.AnoLectivo = AL.Ano where AL.Activo = 1 and {0}.dbo.M_OfertaProfessor.Activo = 1 "
        Return String.Format(sql, bdRegular, GetPrefixProf(prefixo))
    End Function

    Private Shared Function TeacherRoster_Profissional(bdProfissional As String, prefixo As Boolean) As String
        ' Profissional teachers come from M_ProfessorTurno, and the section id uses the same *
        ' 10000 form as Section_Profissional.
        Dim sql As String = "select distinct cast(PK_OfertaTurno * 10000 as varchar) [Section SIS ID], " &
        "'{1}' + cast(Fk_Professor as varchar) [SIS ID] from {0}.dbo.M_Turma T join {0}.dbo.M_OfertaCurricular on PK_Turma = FK_Turma join {0}.dbo.M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular join {0}.dbo.M_ProfessorTurno on PK_OfertaTurno = FK_OfertaTurno join dbo.D_AnoLectivo AL on T.AnoLectivo = AL.Ano where AL.Activo = 1 and {0}.dbo.M_ProfessorTurno.Activo = 1 "
        Return String.Format(sql, bdProfissional, GetPrefixProf(prefixo))
    End Function
#End Region

#Region "Others"

    ''' <summary>
    ''' Each half is added only when its subsystem exists. With both, ' union ' (not UNION ALL) also
    ''' drops duplicate rows; with neither, the result is an empty string. Both halves must return
    ''' the same columns in the same order.
    ''' </summary>
    Private Shared Function UnionQueries(qRegular As String, qProfissional As String) As String
        Dim u As New List(Of String)

        If SubSistema.TemRegular Then u.Add(qRegular)
        If SubSistema.TemProfissional(False) Then u.Add(qProfissional)

        Return String.Join(" union ", u)
    End Function

    Private Shared Function GetPrefixAluno(prefixo As Boolean)
        Return CheckPrefix(prefixo, "a")
    End Function

    Private Shared Function GetPrefixProf(prefixo As Boolean)
        Return CheckPrefix(prefixo, "p")
    End Function

    Private Shared Function GetPrefixFunc(prefixo As Boolean)
        Return CheckPrefix(prefixo, "f")

    End Function
    Private Shared Function CheckPrefix(comPrefixo As Boolean, prefixo As String)
        ' With prefixes on, aluno 123 becomes 'a_123', professor 123 becomes 'p_123' and staff
        ' keys start with 'f_'. With prefixes off, the empty string leaves the raw key.
        Return If(comPrefixo, prefixo & "_", "")
    End Function

#End Region

End Class
End Namespace
