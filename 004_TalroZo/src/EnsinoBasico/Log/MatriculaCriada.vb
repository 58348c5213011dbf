' Looks up one student by process number or by name and returns one log entry for each class that
' student is enrolled in. It covers both the regular and the professional subsystems. GetLog first
' resolves the student key and returns an empty list if none is found. It then queries each
' enabled subsystem and wraps each row in a DTOLog whose nested DTO holds the student and class
' data. Each entry's FriendlyID and PrettyPrint are built only from that DTO.
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Data
Imports InovarDal

Namespace EnsinoBasico.Log
    Friend Class MatriculaCriada
        Implements ILogType

        ''' <summary>
        ''' Payload of each DTOLog. Both parts start empty and GetLog replaces them with filled
        ''' instances.
        ''' </summary>
        Friend Class DTO
            Public Class Aluno
                Inherits BaseDTO

                Public Property IdAluno As Integer
                Public Property Nome As String
                Public Property NumeroProcesso As Integer
            End Class

            Public Class Turma
                Public Property IdTurma As Integer
                Public Property Designacao As String
            End Class

            Public Property OAluno As New Aluno
            Public Property ATurma As New Turma
        End Class

        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.CriaMatricula
            End Get
        End Property

        ''' <summary>
        ''' Only these two filters are declared, and GetLog reads only NumeroProcesso and NomeAluno
        ''' from the query.
        ''' </summary>
        Public ReadOnly Property Filters() As API.Filtro()
            Get
                Return New API.Filtro() {API.Filtro.NomeAluno, API.Filtro.NumeroProcesso}
            End Get
        End Property

        Public Function GetLog(query As API.Data) As Generic.IEnumerable(Of I) Implements ILogType.GetLog
            Dim logs = New List(Of I)

            Dim service = New LogService("", "")

            Dim pkAluno = 0

            ' The process number takes precedence: the name lookup below runs only when this step
            ' leaves the key at 0.
            If query.NumeroProcesso > 0 Then
                pkAluno = (New AlunoService()).DaIDAlunoPeloProcesso(query.NumeroProcesso, 1)
            End If
            ' The stored name is uppercased with spaces removed under a case- and accent-sensitive
            ' collation, and the parameter is normalised the same way. If several students match,
            ' only the first row is used.
            If pkAluno = 0 AndAlso Trim(query.NomeAluno).Length > 0 Then
                Dim q = "SELECT PK_IdentAluno " &
                        "FROM I_IdentAluno " &
                        "WHERE (replace(upper(Nome collate SQL_Latin1_General_Cp1251_CS_AS),' ','') = @Nome)"
                ' For example, the input "Ana Maria" is sent as "ANAMARIA" and compared with the
                ' stored name after the same uppercasing and space removal.
                Dim dt = SQL.Q(BdItem.Ident, q, SQL.Parameter("Nome", Replace(UCase(query.NomeAluno), " ", "")))
                If dt.Rows.Count > 0 Then
                    ' A null key column falls back to 0, which ends the method with an empty list
                    ' just below.
                    pkAluno = dt.Rows(0).Try("PK_IdentAluno", 0)
                End If
            End If

            If pkAluno = 0 Then
                ' Não achou o aluno pelos filtros
                Return logs
            End If

            ' Loaded once and reused for the name and process number of every entry, in both
            ' subsystems.
            Dim aluno As New DALIDENT.IdentAluno(pkAluno)

            If SubSistema.TemRegular() Then


                ' DISTINCT collapses repeated enrolment rows for the same creation data and class,
                ' and newest years come first.
                Dim q = "select distinct M_Matricula.CreatedOn, M_Matricula.CreatedBy, M_Turma.PK_Turma, M_Turma.AnoLectivo "
                q &= "from M_matricula inner join "
                q &= "M_Turma on pk_turma = fk_turma "
                q &= "where (FK_Aluno = @PKALuno) "
                q &= "order by M_Turma.AnoLectivo desc"
                Dim dt = SQL.Q(BdItem.Current, q, SQL.Parameter("PKAluno", pkAluno))
                Dim ts = New TurmaService()
                For Each row As DataRow In dt.Rows

                    ' A missing creation time falls back to a fixed floor date instead of failing.
                    Dim l = New DTOLog() With {
                        .CreatedBy = row.Try("CreatedBy", ""),
                        .CreatedOn = row.Try("CreatedOn", New DateTime(1900, 1, 1, 0, 0, 0))
                    }

                    Dim anolectivo As Integer = row.Try("AnoLectivo", 0)
                    Dim IdTurma As Integer = row.Try("PK_Turma", 0)
                    ' The print name has " - Turma" removed before the year prefix is added.
                    Dim desig As String = Replace(ts.DaNomeTurmaParaImpressao(IdTurma, True), " - Turma", "")
                    ' Built from the AnoLectivo integer and the last two digits of that value plus
                    ' one; for example, 123 gives "(123/24) " followed by the class name.
                    Dim designacao = "(" & anolectivo & "/" & Strings.Right(anolectivo + 1, 2) & ") " & desig
                    l.Data.OAluno = New DTO.Aluno() With {.IdAluno = pkAluno, .Nome = aluno.Nome, .NumeroProcesso = aluno.NumeroProcesso}
                    l.Data.ATurma = New DTO.Turma() With {.IdTurma = IdTurma, .Designacao = designacao}

                    logs.Add(l)
                Next

            End If

            ' Professional entries are appended after the regular ones, so the combined list is
            ' ordered by year only within each subsystem.
            If SubSistema.TemProfissional(False) Then

                ' Reaches the class through enrolment lines, shift offers and curricular offers,
                ' and reads from the IdentRecorrente database instead of the current one.
                Dim q = "select distinct M_Matricula.CreatedOn, M_Matricula.CreatedBy, M_Turma.FK_Ano, M_Turma.designacao, M_Turma.AnoLectivo, M_Turma.PK_Turma "
                q &= "from M_matricula inner join "
                q &= "M_LinhaMatricula on PK_Matricula = FK_Matricula inner join "
                q &= "M_OfertaTurno on pk_ofertaturno = fk_ofertaturno inner join "
                q &= "M_OfertaCurricular on pk_ofertacurricular = fk_ofertacurricular inner join  "
                q &= "M_Turma on pk_turma = fk_turma "
                q &= "where (FK_Aluno = @PKALuno) "
                q &= "order by M_Turma.AnoLectivo desc"
                Dim dt = SQL.Q(BdItem.IdentRecorrente, q, SQL.Parameter("PKAluno", pkAluno))

                For Each row As DataRow In dt.Rows

                    Dim l = New DTOLog() With {
                        .CreatedBy = row.Try("CreatedBy", ""),
                        .CreatedOn = row.Try("CreatedOn", New DateTime(1900, 1, 1, 0, 0, 0))
                    }
                    Dim anolectivo As Integer = row.Try("AnoLectivo", 0)

                    Dim EA = ""
                    ' Any other FK_Ano value leaves EA empty, so the designation then reads "Prof
                    ' - " followed by two spaces before the class name.
                    Select Case row.Try("FK_Ano", 0)
                        Case 14 : EA = "1(10)"
                        Case 15 : EA = "2(11)"
                        Case 16 : EA = "3(12)"
                    End Select

                    Dim designacao = "(" & anolectivo & "/" & Strings.Right(anolectivo + 1, 2) & ")" & " Prof - " & EA & " " & row.Try(Of String)("designacao", "")

                    l.Data.OAluno = New DTO.Aluno() With {.IdAluno = pkAluno, .Nome = aluno.Nome, .NumeroProcesso = aluno.NumeroProcesso}
                    l.Data.ATurma = New DTO.Turma() With {.IdTurma = row.Try("PK_Turma", 0), .Designacao = designacao}

                    logs.Add(l)
                Next

            End If

            Return logs
        End Function

        Public Class DTOLog
            Implements I

            ''' <summary>
            ''' Returns the instance itself, so GetLog fills the payload by assigning through this
            ''' property.
            ''' </summary>
            Friend ReadOnly Property Data() As DTO
                Get
                    Return _data
                End Get
            End Property

            Private ReadOnly _data As New DTO()

            Property CreatedBy() As String Implements I.CreatedBy

            Property CreatedOn() As Date Implements I.CreatedOn

            Public Function FriendlyID() As String Implements I.FriendlyID
                ' Joins name, process number and class designation with ", ".
                Return String.Join(", ", New Object() {_data.OAluno.Nome, _data.OAluno.NumeroProcesso, _data.ATurma.Designacao})
            End Function

            Public Function PrettyPrint() As String Implements I.PrettyPrint
                ' Dumps the whole nested DTO through the ServiceStack TypeSerializer.
                Return ServiceStack.Text.TypeSerializer.Dump(_data)
            End Function

            Public Property IP As String Implements I.IP
        End Class
    End Class
End Namespace
