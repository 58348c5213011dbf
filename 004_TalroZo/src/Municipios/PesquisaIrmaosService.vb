Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL

Namespace Municipios
    Public Class PesquisaIrmaosService

        Public Class Irmao
            Public Property Processo As Integer
            Public Property Nome As String
            Public Property IdMatricula As Integer
            Public Property IdAluno As Integer
            Public Property Turma As String
            Public Property Ano As String
            Public Property AnoAbreviado As String
            Public Property Pai As String
            Public Property Mae As String
            Public Property EE As String
        End Class

        ''' <summary>
        ''' Runs three searches on one query template, one by parent identity number or document,
        ''' one by student name and one by parent name, then merges and de-duplicates the rows. A
        ''' criterion that is empty or whitespace becomes the clause " 1 = 0", so that search
        ''' returns no rows, and the other searches still run.
        ''' </summary>
        Public Shared Function SearchForStudent(numIDEE As String, anoLetivo As Integer, codEscola As Integer, apelidoMae As String, apelidoPai As String, apelido As String) As List(Of Irmao)
            Dim NumIDEEAux As String = numIDEE
            ' For a non-numeric value longer than 8 characters whose first 8 characters are
            ' numeric, only that prefix is used for the document match. For example, "12345678ZZ4"
            ' becomes "12345678", while "AB123456789" is kept whole.
            If Not IsNumeric(numIDEE) AndAlso numIDEE.Length > 8 Then
                Dim temp As String = numIDEE.Substring(0, 8)
                If IsNumeric(temp) Then
                    NumIDEEAux = temp
                End If
            End If

            Dim numIdeeInt As Long = 0
            ' The fiscal-number comparison uses this value, which stays 0 unless the whole input
            ' is numeric.
            If IsNumeric(numIDEE) Then numIdeeInt = CLng(numIDEE)

            ' Converts the external school code into the key stored in M_Turma.FK_Escola by
            ' reading the first cell of the lookup result.
            Dim codEscolaInt As Integer = Q([Shared].BdItem.Escola, "select PK_EscolaAgrupamento from D_EscolasAgrupamento where CodigoEscolaMISI = " & codEscola).FirstCell(Of Integer)(0)

            Dim dtIdeeIdList As DataTable
            Dim dtApelidoList As DataTable
            Dim dtFamiliaApelidoList As DataTable

            ' "{0}" is filled in by FormatWith with one filter. The parentheses keep that filter's
            ' OR terms from escaping the year, school and FK_SituacaoDaMatricula = 1 conditions.
            ' Tables held in the Escola database are qualified with its name from GetBdName.
            Dim sql As String = "select numeroprocesso, pai, mae, i.Nome, ee.nome NomeEE, PK_Matricula, PK_IdentAluno, d.Designacao Ano, d.NomeAbreviadoParaTurma, M_Turma.Designacao Turma from M_Matricula " &
                                "join M_Turma on fk_turma = PK_Turma " &
                                "join " & GetBdName([Shared].BdItem.Escola) & ".dbo.I_IdentAluno i on FK_Aluno = PK_IdentAluno " &
                                "join " & GetBdName([Shared].BdItem.Escola) & ".dbo.D_NomeAnoEscolar d on FK_Ano = PK_NomeAnoEscolar " &
                                "left join " & GetBdName([Shared].BdItem.Escola) & ".dbo.D_EncarregadoEducacao ee on FK_EncarregadoEducacao = PK_EncarregadoEducacao " &
                                "where AnoLectivo = " & anoLetivo & " and FK_SituacaoDaMatricula = 1 and M_Turma.FK_Escola = " & codEscolaInt & " and ({0}) "


            ' Matches a parent's fiscal number exactly, or a parent's identity document starting
            ' with the given text. Quotes are doubled to fit the SQL literal. Accents are stripped
            ' on the input side, and the CI_AI collation ignores case and accents on the column
            ' side.
            Dim sqlNumIdeeApelidoPai As String = If(String.IsNullOrWhiteSpace(numIDEE), " 1 = 0", " i.NFiscalMAE = " & numIdeeInt & " or i.NFiscalPAI = " & numIdeeInt & " or CONVERT(varchar(200), i.DocIdent_Mae) COLLATE Cyrillic_General_CI_AI like '" & NumIDEEAux.StripAccents().Replace("'", "''") & "%' or CONVERT(varchar(200), i.DocIdent_Pai) COLLATE Cyrillic_General_CI_AI like '" & NumIDEEAux.StripAccents().Replace("'", "''") & "%'")
            ' Matches the trimmed surname anywhere in the student's name.
            Dim sqlApelido As String = If(String.IsNullOrWhiteSpace(apelido), " 1 = 0", " CONVERT(varchar(500), i.Nome) COLLATE Cyrillic_General_CI_AI like '%" & apelido.Trim().StripAccents().Replace("'", "''") & "%'")
            ' Father and mother conditions are joined by OR, and each empty side collapses to "1 =
            ' 0". So either name alone can still match, and both empty yields no rows.
            Dim sqlFamiliaApelido As String = " " & If(String.IsNullOrWhiteSpace(apelidoPai), "1 = 0", "CONVERT(varchar(500), i.PAI) COLLATE Cyrillic_General_CI_AI like '%" & apelidoPai.Trim().StripAccents().Replace("'", "''") & "%'") & " or " & If(String.IsNullOrWhiteSpace(apelidoMae), "1 = 0", "CONVERT(varchar(500), i.MAE) COLLATE Cyrillic_General_CI_AI like '%" & apelidoMae.Trim().StripAccents().Replace("'", "''") & "%'")

            ' The queries run against the Aluno database, while the school lookup above used the
            ' Escola database.
            dtIdeeIdList = Q([Shared].BdItem.Aluno, sql.FormatWith(sqlNumIdeeApelidoPai))
            dtApelidoList = Q([Shared].BdItem.Aluno, sql.FormatWith(sqlApelido))
            dtFamiliaApelidoList = Q([Shared].BdItem.Aluno, sql.FormatWith(sqlFamiliaApelido))

            ' Merge appends the other two result sets into the first table.
            dtIdeeIdList.Merge(dtApelidoList)
            dtIdeeIdList.Merge(dtFamiliaApelidoList)
            ' ToTable(True) keeps only rows that are distinct across every selected column. A
            ' student found by more than one search therefore appears once.
            dtIdeeIdList = dtIdeeIdList.DefaultView.ToTable(True)

            Dim studentList As List(Of Irmao) = New List(Of Irmao)
            ' Rows are mapped into Irmao in the order the merged table holds them. Numeric fields
            ' pass 0 as the fallback given to Try.
            For Each dr As DataRow In dtIdeeIdList.Rows
                Dim e As New Irmao
                e.Processo = dr.Try("numeroprocesso", 0)
                e.Nome = dr.Try("Nome")
                e.IdMatricula = dr.Try("PK_Matricula", 0)
                e.IdAluno = dr.Try("PK_IdentAluno", 0)
                e.Turma = dr.Try("Turma")
                e.Ano = dr.Try("Ano")
                e.AnoAbreviado = dr.Try("NomeAbreviadoParaTurma")
                e.Pai = dr.Try("pai")
                e.Mae = dr.Try("mae")
                e.EE = dr.Try("NomeEE")
                studentList.Add(e)
            Next

            Return studentList
        End Function

        ''' <summary>
        ''' Uses the same query as SearchForStudent, filtered by process number instead of search
        ''' clauses.
        ''' </summary>
        Public Shared Function GetStudent(processo As Integer, anoLetivo As Integer, codEscola As Integer) As Irmao
            Dim dt As DataTable

            Dim codEscolaInt As Integer = Q([Shared].BdItem.Escola, "select PK_EscolaAgrupamento from D_EscolasAgrupamento where CodigoEscolaMISI = " & codEscola).FirstCell(Of Integer)(0)


            Dim sql As String = "select numeroprocesso, pai, mae, i.Nome, ee.nome NomeEE, PK_Matricula, PK_IdentAluno, d.Designacao Ano, d.NomeAbreviadoParaTurma, M_Turma.Designacao Turma from M_Matricula " &
                                "join M_Turma on fk_turma = PK_Turma " &
                                "join " & GetBdName([Shared].BdItem.Escola) & ".dbo.I_IdentAluno i on FK_Aluno = PK_IdentAluno " &
                                "join " & GetBdName([Shared].BdItem.Escola) & ".dbo.D_NomeAnoEscolar d on FK_Ano = PK_NomeAnoEscolar " &
                                "left join " & GetBdName([Shared].BdItem.Escola) & ".dbo.D_EncarregadoEducacao ee on FK_EncarregadoEducacao = PK_EncarregadoEducacao " &
                                "where AnoLectivo = " & anoLetivo & " and FK_SituacaoDaMatricula = 1 and M_Turma.FK_Escola = " & codEscolaInt & " and numeroprocesso = " & processo

            dt = Q([Shared].BdItem.Aluno, sql)

            ' Returns Nothing when no enrolment matches. If several rows match, only the first is
            ' used.
            If dt.Rows.Count = 0 Then
                Return Nothing
            Else
                Dim dr As DataRow = dt.Rows(0)
                Dim e As New Irmao
                e.Processo = dr.Try("numeroprocesso", 0)
                e.Nome = dr.Try("Nome")
                e.IdMatricula = dr.Try("PK_Matricula", 0)
                e.IdAluno = dr.Try("PK_IdentAluno", 0)
                e.Turma = dr.Try("Turma")
                e.Ano = dr.Try("Ano")
                e.AnoAbreviado = dr.Try("NomeAbreviadoParaTurma")
                e.Pai = dr.Try("pai")
                e.Mae = dr.Try("mae")
                e.EE = dr.Try("NomeEE")
                Return e
            End If
        End Function


    End Class
End Namespace
