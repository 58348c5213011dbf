' Copies each student's social-support bracket (EscalaoAse) and family-allowance bracket
' (EscalaoAbonoFamilia) from a SASE database into the enrolments of one class. The two methods
' differ only in the data source and in how students are matched. Both read the class's school
' year and student list, fetch every matching support row in a single query, then walk the
' students and update only those that have a row. The changed enrolments are saved in one batch,
' and the return value is how many were updated, so students with no support record for that year
' are left out of the count.
Imports TalroZo.DALDTOs

Namespace EnsinoBasico

    Public Class SaseService

        Public Function ActualizaMatriculasSaseGalmelio(pkTurma As Integer, user As String, ip As String) As Integer
            Dim logService = New LogService(user, ip)
            Dim anoLectivo = (New GalmelioDal.DALENSINOBASICO.Turma(pkTurma)).AnoLectivo

            Dim alunosTurma = New TurmaService().DaListaAlunosTurma(pkTurma)

            ' Students are matched by FK_Aluno, and the query is limited to these IDs and to the
            ' class's school year, so candidatures from other years are ignored.
            Dim matriculasIDs = alunosTurma.Select(Function(x) x.FK_Aluno).ToList()
            Dim tabela = (
                New GalmelioDal.DALSASE.DB().Select(
                    GalmelioDal.DALSASE.Candidatura.Columns.Fk_Aluno & " Fk_Aluno",
                    "ISNULL(" & GalmelioDal.DALSASE.Candidatura.Columns.EscAbonoFamilia & ", '') EscAbonoFamilia",
                    "ISNULL(" & GalmelioDal.DALSASE.Escalo.Columns.Abreviatura & ", '') Abreviatura"
                    )
                ).From(GalmelioDal.DALSASE.Candidatura.Schema
                ).InnerJoin(GalmelioDal.DALSASE.Escalo.Pk_EscalaoColumn, GalmelioDal.DALSASE.Candidatura.Fk_EscalaoColumn
                ).Where(GalmelioDal.DALSASE.Candidatura.Columns.Fk_Aluno).In(matriculasIDs
                ).And(GalmelioDal.DALSASE.Candidatura.Columns.AnoLectivo).IsEqualTo(anoLectivo
                ).ExecuteDataSet().Tables(0)

            Dim coll = New GalmelioDal.DALENSINOBASICO.MatriculaCollection

            For Each alunoTurma In alunosTurma
                ' This filters the table already in memory instead of querying again; when a
                ' student has several candidature rows, only the first one is used.
                Dim rows = tabela.Select("Fk_Aluno = " & alunoTurma.FK_Aluno)
                If rows.Length = 0 Then
                    Continue For
                End If

                Dim matricula = New GalmelioDal.DALENSINOBASICO.Matricula(alunoTurma.FK_Matricula)

                ' The log call is made before any enrolment field is assigned, with a fixed
                ' identifier string passed alongside the enrolment.
                logService.SetLog("C5DC8799-0034-4A6B-911C-3FCFC555D43F", matricula)

                matricula.EscalaoAse = rows(0).Try(Of String)("Abreviatura")
                ' ISNULL in the query turns a missing value into an empty string or empty bracket,
                ' and 0 is passed to Try as the default.
                matricula.EscalaoAbonoFamilia = rows(0).Try(Of Integer)("EscAbonoFamilia", 0)
                coll.Add(matricula)
            Next

            ' The user name is cut to its first 50 characters before it is handed to BatchSave.
            coll.BatchSave(Left(user, 50))

            Return coll.Count

        End Function

        ''' <summary>
        ''' Same update as ActualizaMatriculasSaseGalmelio, but students are matched on their process
        ''' number against Ficha_Sase.
        ''' </summary>
        Public Function ActualizaMatriculasSaseMiretec(pkTurma As Integer, user As String, ip As String) As Integer
            Dim logService = New LogService(user, ip)

            Dim anoLectivo = (New GalmelioDal.DALENSINOBASICO.Turma(pkTurma)).AnoLectivo

            Dim alunosTurma = New TurmaService().DaListaAlunosTurma(pkTurma)

            Dim connstr = GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase
            ' The LEFT JOINs keep a Ficha_Sase row even when it has no allowance type or bracket,
            ' with ISNULL supplying 0 or '' instead; the IN list is appended from the students'
            ' process numbers.
            Dim sqlText = "SELECT ISNULL(Ficha_Sase.Numero, 0) Processo, ISNULL(Escaloes_Limites.Escalao, '') Escalao, ISNULL(TipoAbonosFamilia.Escalao, 0) Abono FROM Ficha_Sase LEFT JOIN TipoAbonosFamilia ON Ficha_Sase.IDTipoAbonoFamilia = TipoAbonosFamilia.ID LEFT JOIN Escaloes_Limites ON Ficha_Sase.ID_Escalao = Escaloes_Limites.ID WHERE Ficha_Sase.AnoLectivo = @anoLectivo AND Ficha_Sase.Numero IN "


            Dim tabela = MilaLia.Core.SQL.Q(connstr, sqlText & GLOBAL_.UtilService.BuildIN(alunosTurma.Select(Function(x) x.NumeroProcesso), ""), MilaLia.Core.SQL.Parameter("anoLectivo", anoLectivo))

            Dim coll = New GalmelioDal.DALENSINOBASICO.MatriculaCollection
            For Each alunoTurma In alunosTurma
                ' Matching is by process number here, so two students in the class sharing a
                ' number would both take the same first matching row.
                Dim rows = tabela.Select("Processo = " & alunoTurma.NumeroProcesso)
                If rows.Length = 0 Then
                    Continue For
                End If

                Dim matricula = New GalmelioDal.DALENSINOBASICO.Matricula(alunoTurma.FK_Matricula)
                logService.SetLog("5BF81DE7-D2CF-4DBF-9F20-C5C0D82294F2", matricula)

                matricula.EscalaoAse = rows(0).Try(Of String)("Escalao")
                matricula.EscalaoAbonoFamilia = rows(0).Try(Of Integer)("Abono", 0)
                coll.Add(matricula)
            Next

            coll.BatchSave(Left(user, 50))

            Return coll.Count

        End Function

    End Class

End Namespace
