' Assembles the SQL text for each CSV of the export by joining per-subsystem pieces. Student-side
' pieces come from QueriesV2_Regular, QueriesV2_Profissional, QueriesV2_Recorrente and
' QueriesV2_EFA, teacher and staff pieces are built here, and UnionQueries keeps only the
' subsystems whose export flag is set. The constructor stores the database names and flags and
' reads the active school year, whose bounds go to every EFA piece. Texts are only built here;
' ExportadorV2 runs them.
Imports InovarDal
Imports InovarDal.DALIDENT
Imports MilaLia.Core
Imports MilaLia.Core.Shared

Namespace ExportacaoMicrosoft
Public Class QueriesV2
    Inherits QueriesV2_Base

    Private _bdRegular As String = ""
    Private _bdProfissional As String = ""
    Private _bdUsers As String = ""
    Private _bdRecorrente As String = ""
    Private _bdEFA As String = ""

    ''' <summary>
    ''' Shared rather than per instance, so UnionQueries sees the flags of the most recently
    ''' constructed QueriesV2.
    ''' </summary>
    Private Shared _expRegular As Boolean
    Private Shared _expProfissional As Boolean
    Private Shared _expEFA As Boolean
    Private Shared _expRecorrente As Boolean

    ''' <summary>
    ''' Stay at the DateTime default when no active AnoLectivo is found, and are then passed as is
    ''' to the EFA date filters.
    ''' </summary>
    Private _inicioAnoLetivo As DateTime
    Private _fimAnoLetivo As DateTime

    Friend Sub New(bdUsers As String, expRegular As Boolean, bdRegular As String, expProfissional As Boolean, bdProfissional As String, expEFA As Boolean, bdEFA As String, expRecorrente As Boolean, bdRecorrente As String)
        Me._bdUsers = bdUsers
        _expRegular = expRegular
        Me._bdRegular = bdRegular
        _expProfissional = expProfissional
        Me._bdProfissional = bdProfissional
        _expEFA = expEFA
        Me._bdEFA = bdEFA
        _expRecorrente = expRecorrente
        Me._bdRecorrente = bdRecorrente

        Dim ano As New AnoLectivo(AnoLectivo.Columns.Activo, 1)
        If Not ano.IsNew Then
            _inicioAnoLetivo = ano.P1DataInicio
            _fimAnoLetivo = ano.P3DataFim
        End If
    End Sub

    Friend Function Orgs() As String
        ' The first part gives the D_Escola school with an empty parent; the second adds each
        ' active grouping school that has a name and a positive code other than that one, each
        ' parented to it. Commas in names become ' -' so a name cannot split a CSV column, and
        ' union drops repeated rows.
        Dim baseQuery As String = "select top 1 CodigoEscola [sourcedId], REPLACE(NomeEscola,',',' -') [name] ,'school' [type] , '' [parentSourcedId] from d_escola union SELECT CodigoEscola [sourcedId],  REPLACE(NomeEscola,',',' -') [name] ,'school' [type] ,(select top 1 CodigoEscola [sourcedId] from d_escola) as [parentSourcedId] from D_EscolasAgrupamento Where Activa = 1 and  (NomeEscola is not null and NomeEscola <>'' and CodigoEscola > 0) and CodigoEscola <> (select top 1 CodigoEscola [sourcedId] from d_escola) "
        Return baseQuery
    End Function

    Friend Function Users(codEscolaRecorrente As String, UsarEmailInstitucional As Boolean, fullLastName As Boolean, prefixo As Boolean) As String

        ' Empty texts are filtered out so that, when no student subsystem is exported, no dangling
        ' union is left and only the teacher part remains.
        Return String.Join(" union ",
                           New String() {Student(codEscolaRecorrente, UsarEmailInstitucional, fullLastName, prefixo),
                           Teacher(UsarEmailInstitucional, fullLastName, prefixo)}.Where(Function(q) q <> ""))
    End Function

    ''' <summary>
    ''' Both the teacher and the staff SELECT take givenName as Nome up to its first space; with no
    ''' space CHARINDEX gives 0, 0 - 1 is turned into NULL and LEN(nome) is used instead, so 'Aa Bb
    ''' Cc' gives 'Aa' and 'Aa' stays 'Aa'.
    ''' </summary>
    Private Function Teacher(UsarEmailInstitucional As Boolean, fullLastName As Boolean, prefixo As Boolean) As String
        'Queries de staff e professores
        Dim baseQuery As String = "select distinct '{1}' + cast(Pk_Professor as varchar) [sourcedId], SUBSTRING(Nome, 1,isnull(nullif(CHARINDEX(' ', Nome) - 1,-1),LEN(nome))) COLLATE database_default [givenName],"

        If fullLastName Then
            ' Everything after the first space, so 'Aa Bb Cc' gives 'Bb Cc'; with no space the
            ' start falls back to 1 and the whole name is kept.
            baseQuery = baseQuery & "SUBSTRING(Nome, isnull(nullif(CHARINDEX(' ', Nome) + 1,+1),1),LEN(nome)) COLLATE database_default [familyName],"
        Else
            ' Last word only: the reversed name is split on spaces into XML elements, the first
            ' element is taken and reversed back, so 'Aa Bb Cc' gives 'Cc'.
            baseQuery = baseQuery & "REVERSE(CAST('<a>'+REPLACE(REVERSE(Nome),' ','</a><a>')+'</a>' as xml).value('/a[1]','nvarchar(max)')) COLLATE database_default [familyName], "
        End If
        baseQuery = baseQuery & "Login COLLATE database_default [username], NumeroContribuinte COLLATE database_default [userNumber],"
        ' Commas are removed from the e-mail to keep it one CSV field; teachers always use
        ' D_Professor.Email, whatever UsarEmailInstitucional says.
        baseQuery = baseQuery & "Replace(D_Professor.Email, ',', '') COLLATE database_default [email] from dbo.D_Professor left join dbo.D_LigacaoUtilizadorProfessor on PK_Professor = FK_Professor left join {0}.dbo.Utilizador on FK_Utilizador = PK_Utilizador where Apagado = 0 "

        If SubSistema.TemPessoal() Then
            Dim StaffQuery As String = "select distinct '{1}' + cast(PK_Pessoal as varchar) [sourcedId], SUBSTRING(Nome, 1,isnull(nullif(CHARINDEX(' ', Nome) - 1,-1),LEN(nome))) COLLATE database_default [givenName], "

            If fullLastName Then
                StaffQuery = StaffQuery & "SUBSTRING(Nome, isnull(nullif(CHARINDEX(' ', Nome) + 1,+1),1),LEN(nome)) COLLATE database_default [familyName],"
            Else
                StaffQuery = StaffQuery & "REVERSE(CAST('<a>'+REPLACE(REVERSE(Nome),' ','</a><a>')+'</a>' as xml).value('/a[1]','nvarchar(max)')) COLLATE database_default [familyName], "
            End If

            ' Staff username is the staff prefix plus cf and userNumber is cf alone, passed
            ' through bigint so it is written as plain integer text. With UsarEmailInstitucional,
            ' EmailInstitucional is used and Email is the fallback when it is NULL.
            StaffQuery = StaffQuery & " '{1}' + cast(cast(cf as bigint) as varchar) [username],  cast(cast(cf as bigint) as varchar) [userNumber], " & IIf(UsarEmailInstitucional, " ISNULL(EmailInstitucional, Email) COLLATE database_default [email]", " Email COLLATE database_default [email] ") &
 " from {0}.dbo.Pessoal p " &
 "join {0}.dbo.categoriaprofissional c on p.ID_Categoria = PK_CategoriaProfissional " &
 "where p.DOCENTE='N' and p.Activo = 1 and p.Deleted=0 "

            ' The staff text is formatted on its own before being appended, so its {0} and {1} get
            ' the staff database name and staff prefix instead of the teacher values; Union ALL
            ' keeps both rows even when a teacher and a staff row are identical.
            baseQuery = baseQuery & Environment.NewLine & "Union ALL " & Environment.NewLine & String.Format(StaffQuery, SQL.GetBdName(CType(3, BdItem)), GetPrefixFunc(prefixo))
        End If
        Return String.Format(baseQuery, _bdUsers, GetPrefixProf(prefixo))
    End Function

    Private Function Student(codEscolaRecorrente As String, UsarEmailInstitucional As Boolean, fullLastName As Boolean, prefixo As Boolean) As String
        Dim qRegular As String = QueriesV2_Regular.Student(_bdRegular, UsarEmailInstitucional, fullLastName, prefixo)
        Dim qProfissional As String = QueriesV2_Profissional.Student(_bdProfissional, UsarEmailInstitucional, fullLastName, prefixo)
        Dim qRecorrente As String = QueriesV2_Recorrente.Student(_bdRecorrente, UsarEmailInstitucional, fullLastName, prefixo)
        Dim qEFA As String = QueriesV2_EFA.Student(_bdEFA, UsarEmailInstitucional, fullLastName, prefixo, _inicioAnoLetivo, _fimAnoLetivo)

        Return UnionQueries(qRegular, qProfissional, qRecorrente, qEFA)
    End Function

    ''' <summary>
    ''' Teacher and staff role rows followed by the student role rows; the Recorrente part receives
    ''' codEscolaRecorrente, which ExportCSV fills with the head-school code. The same empty-text
    ''' filter as Users applies.
    ''' </summary>
    Friend Function Roles(codigoEscolaSede As String, codEscolaRecorrente As String, UsarEmailInstitucional As Boolean, fullLastName As Boolean, prefixo As Boolean) As String
        Return String.Join(" union ",
                           New String() {RolesStaff(codigoEscolaSede, UsarEmailInstitucional, fullLastName, prefixo),
                           UnionQueries(
                                        QueriesV2_Regular.RolesStudent(_bdRegular, UsarEmailInstitucional, fullLastName, prefixo),
                                        QueriesV2_Profissional.RolesStudent(_bdProfissional, UsarEmailInstitucional, fullLastName, prefixo),
                                        QueriesV2_Recorrente.RolesStudent(codEscolaRecorrente, _bdRecorrente, UsarEmailInstitucional, fullLastName, prefixo),
                                        QueriesV2_EFA.RolesStudent(_bdEFA, UsarEmailInstitucional, fullLastName, prefixo, _inicioAnoLetivo, _fimAnoLetivo))}.Where(Function(q) q <> ""))
    End Function

    ''' <summary>
    ''' Every teacher gets role 'teacher' and orgSourcedId codEscola, whose single quotes are
    ''' doubled so a quote in the code cannot end the SQL literal.
    ''' </summary>
    Private Function RolesStaff(codEscola As String, UsarEmailInstitucional As Boolean, fullLastName As Boolean, prefixo As Boolean) As String
        'Queries de staff e professores
        Dim baseQuery As String = "select distinct '{1}' + cast(Pk_Professor as varchar) [userSourcedId], '{2}' [orgSourcedId], 'teacher' role from dbo.D_Professor left join dbo.D_LigacaoUtilizadorProfessor on PK_Professor = FK_Professor left join {0}.dbo.Utilizador on FK_Utilizador = PK_Utilizador where Apagado = 0 "

        If SubSistema.TemPessoal() Then
            ' Staff whose category CodME is 4 or 5 become 'assistant', everyone else 'staff'.
            Dim StaffQuery As String = "select distinct '{1}' + cast(PK_Pessoal as varchar) [userSourcedId], '{2}' [orgSourcedId],CASE WHEN c.CodME in (4,5) then 'assistant' ELSE 'staff' END as Role from {0}.dbo.Pessoal p join {0}.dbo.categoriaprofissional c on p.ID_Categoria = PK_CategoriaProfissional where p.DOCENTE='N' and p.Activo = 1 and p.Deleted=0 "
            ' Formatted before appending, as in Teacher, so {0} and {1} take the staff database
            ' and prefix; {2} is the same org code in both parts.
            baseQuery = baseQuery & Environment.NewLine & "Union ALL " & Environment.NewLine & String.Format(StaffQuery, SQL.GetBdName(CType(3, BdItem)), GetPrefixFunc(prefixo), codEscola.Replace("'", "''"))
        End If
        Return String.Format(baseQuery, _bdUsers, GetPrefixProf(prefixo), codEscola.Replace("'", "''"))
    End Function

    Friend Function DemographicsStudent(UsarEmailInstitucional As Boolean, fullLastName As Boolean, prefixo As Boolean) As String
        Dim qRegular As String = QueriesV2_Regular.DemographicsStudent(_bdRegular, UsarEmailInstitucional, fullLastName, prefixo)
        Dim qProfissional As String = QueriesV2_Profissional.DemographicsStudent(_bdProfissional, UsarEmailInstitucional, fullLastName, prefixo)
        Dim qRecorrente As String = QueriesV2_Recorrente.DemographicsStudent(_bdRecorrente, UsarEmailInstitucional, fullLastName, prefixo)
        Dim qEFA As String = QueriesV2_EFA.DemographicsStudent(_bdEFA, UsarEmailInstitucional, fullLastName, prefixo, _inicioAnoLetivo, _fimAnoLetivo)

        Return UnionQueries(qRegular, qProfissional, qRecorrente, qEFA)
    End Function

    Friend Function Courses(codEscolaRecorrente As String) As String
        Dim qRegular As String = QueriesV2_Regular.Courses(_bdRegular)
        Dim qProfissional As String = QueriesV2_Profissional.Courses(_bdProfissional)
        Dim qRecorrente As String = QueriesV2_Recorrente.Courses(codEscolaRecorrente, _bdRecorrente)
        Dim qEFA As String = QueriesV2_EFA.Courses(_bdEFA, _inicioAnoLetivo, _fimAnoLetivo)

        Return UnionQueries(qRegular, qProfissional, qRecorrente, qEFA)
    End Function

    ''' <summary>
    ''' usaCourses reaches every builder, so class rows carry courseSourcedId exactly when ExportCSV
    ''' also produces courses.csv.
    ''' </summary>
    Friend Function Classes(codEscolaRecorrente As String, usaCourses As Boolean) As String
        Dim qRegular As String = QueriesV2_Regular.Classes(_bdRegular, usaCourses)
        Dim qProfissional As String = QueriesV2_Profissional.Classes(_bdProfissional, usaCourses)
        Dim qRecorrente As String = QueriesV2_Recorrente.Classes(codEscolaRecorrente, _bdRecorrente, usaCourses)
        Dim qEFA As String = QueriesV2_EFA.Classes(_bdEFA, usaCourses, _inicioAnoLetivo, _fimAnoLetivo)

        Return UnionQueries(qRegular, qProfissional, qRecorrente, qEFA)
    End Function

    Friend Function Enrollments(prefixo As Boolean) As String
        Dim qRegular As String = QueriesV2_Regular.Enrollment(_bdRegular, prefixo)
        Dim qProfissional As String = QueriesV2_Profissional.Enrollment(_bdProfissional, prefixo)
        Dim qRecorrente As String = QueriesV2_Recorrente.Enrollment(_bdRecorrente, prefixo)
        Dim qEFA As String = QueriesV2_EFA.Enrollment(_bdEFA, prefixo, _inicioAnoLetivo, _fimAnoLetivo)

        Return UnionQueries(qRegular, qProfissional, qRecorrente, qEFA)
    End Function

    ''' <summary>
    ''' Appends in the order Regular, Profissional, EFA, Recorrente, which differs from the
    ''' parameter order; with no flag set the result is an empty string. Plain union removes rows
    ''' repeated across subsystems.
    ''' </summary>
    Private Shared Function UnionQueries(qRegular As String, qProfissional As String, qRecorrente As String, qEFA As String) As String
        Dim l As New List(Of String)
        If _expRegular Then l.Add(qRegular)
        If _expProfissional Then l.Add(qProfissional)
        If _expEFA Then l.Add(qEFA)
        If _expRecorrente Then l.Add(qRecorrente)
        Return String.Join(" union ", l)
    End Function
End Class
End Namespace
