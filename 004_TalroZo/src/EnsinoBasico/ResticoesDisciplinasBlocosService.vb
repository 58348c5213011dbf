Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared

Namespace EnsinoBasico
    ''' <summary>
    ''' The subjects whose teachers the meeting scheduling considers, per school year, regular and
    ''' vocational apart: a subject with Ativo False leaves its teachers out. No DAL record holds
    ''' them: the table M_RestricoesBlocosDisciplinas of the basic-education database, created
    ''' when missing (as Utils creates LoginDoAluno).
    ''' </summary>
    Public Class ResticoesDisciplinasBlocosService

        ''' <summary>
        ''' The name is concatenated into every statement of the class, so all of them act on the
        ''' same table.
        ''' </summary>
        Private Const Tabela As String = "M_RestricoesBlocosDisciplinas"
        ''' <summary>
        ''' The flag is shared across instances and set only after the create statement returns. A
        ''' failure therefore leaves it False, and the next call tries again.
        ''' </summary>
        Private Shared TabelaCriada As Boolean

        Private Shared Sub CriaTabela()
            If TabelaCriada Then Return
            ' OBJECT_ID with type 'U' returns NULL only when no such user table exists, so the
            ' statement does nothing once the table is there.
            MilaLia.Core.SQL.X(BdItem.EnsinoBasico,
                               "IF OBJECT_ID(N'dbo." & Tabela & "', N'U') IS NULL " &
                               "CREATE TABLE dbo." & Tabela & " (Pk_RestricoesBlocosDisciplinas INT IDENTITY(1,1) NOT NULL PRIMARY KEY, " &
                               "AnoLectivo INT NOT NULL, Fk_Disciplina INT NOT NULL, DesignacaoDisciplina NVARCHAR(255) NULL, " &
                               "Profissional BIT NOT NULL, Ativo BIT NOT NULL)",
                               MilaLia.Core.SQL.EmptyParam)
            TabelaCriada = True
        End Sub

        ''' <summary>Subject id to its restriction, regular subjects of the school year.</summary>
        Public Function GetDicAnoDTORestricoesBlocosDisciplina(anoLetivo As Integer) As Dictionary(Of Integer, DALDTOs.DTORestricoesBlocosDisciplinas)
            ' Regular and vocational restrictions share one table and differ only in the
            ' Profissional bit.
            Return Le(anoLetivo, False)
        End Function

        ''' <summary>Subject id to its restriction, vocational subjects of the school year.</summary>
        Public Function GetDicAnoDTORestricoesBlocosDisciplinaPro(anoLetivo As Integer) As Dictionary(Of Integer, DALDTOs.DTORestricoesBlocosDisciplinas)
            Return Le(anoLetivo, True)
        End Function

        ''' <summary>Stores a subject's restriction of the school year (a new row when its key is 0).</summary>
        Public Function Grava(anoLetivo As Integer, profissional As Boolean, d As DALDTOs.DTORestricoesBlocosDisciplinas) As DALDTOs.DTORestricoesBlocosDisciplinas
            ' The table must exist before the first insert or update.
            CriaTabela()
            ' A key of 0 marks a restriction not yet stored. Any other key is taken as an existing
            ' row.
            If d.PK_RestricoesBlocosDisciplinas = 0 Then
                ' The insert and SCOPE_IDENTITY run in one batch, so the new row's key comes back
                ' as column Pk. A Nothing designation is stored as "".
                Dim dt = MilaLia.Core.SQL.Q(BdItem.EnsinoBasico,
                    "INSERT INTO dbo." & Tabela & " (AnoLectivo, Fk_Disciplina, DesignacaoDisciplina, Profissional, Ativo) " &
                    "VALUES (@ano, @disciplina, @designacao, @profissional, @ativo); SELECT CAST(SCOPE_IDENTITY() AS INT) AS Pk",
                    MilaLia.Core.SQL.Parameter("ano", anoLetivo), MilaLia.Core.SQL.Parameter("disciplina", d.FK_Disciplina),
                    MilaLia.Core.SQL.Parameter("designacao", If(d.DesignacaoDisciplina, "")), MilaLia.Core.SQL.Parameter("profissional", profissional),
                    MilaLia.Core.SQL.Parameter("ativo", d.Ativo))
                ' The new key is written into the given DTO. A later Grava with the same object
                ' then updates the row instead of inserting a second one.
                If dt.Rows.Count > 0 Then d.PK_RestricoesBlocosDisciplinas = dt.Rows(0).Try("Pk", 0)
            Else
                ' An update changes only Ativo and the designation. The row's year, subject and
                ' Profissional bit stay as stored, whatever anoLetivo and profissional are passed.
                MilaLia.Core.SQL.X(BdItem.EnsinoBasico,
                    "UPDATE dbo." & Tabela & " SET Ativo = @ativo, DesignacaoDisciplina = @designacao WHERE Pk_RestricoesBlocosDisciplinas = @pk",
                    MilaLia.Core.SQL.Parameter("ativo", d.Ativo), MilaLia.Core.SQL.Parameter("designacao", If(d.DesignacaoDisciplina, "")),
                    MilaLia.Core.SQL.Parameter("pk", d.PK_RestricoesBlocosDisciplinas))
            End If
            ' The same object passed in is returned, now carrying its key.
            Return d
        End Function

        Private Function Le(anoLetivo As Integer, profissional As Boolean) As Dictionary(Of Integer, DALDTOs.DTORestricoesBlocosDisciplinas)
            ' Reading first creates the table if missing, so a new year simply yields an empty
            ' dictionary.
            CriaTabela()
            Dim res As New Dictionary(Of Integer, DALDTOs.DTORestricoesBlocosDisciplinas)
            Dim dt = MilaLia.Core.SQL.Q(BdItem.EnsinoBasico,
                "SELECT Pk_RestricoesBlocosDisciplinas, Fk_Disciplina, DesignacaoDisciplina, Ativo FROM dbo." & Tabela &
                " WHERE AnoLectivo = @ano AND Profissional = @profissional ORDER BY Pk_RestricoesBlocosDisciplinas",
                MilaLia.Core.SQL.Parameter("ano", anoLetivo), MilaLia.Core.SQL.Parameter("profissional", profissional))
            ' Rows are read in ascending key order and assigned by subject id, so when one subject
            ' has several rows in a year and kind, the newest wins. For example, rows with keys 3
            ' and 8 for subject 12 leave the entry with key 8.
            For Each r As DataRow In dt.Rows
                Dim idDisciplina = r.Try("Fk_Disciplina", 0)
                ' A NULL Ativo is read as True, which keeps the subject's teachers considered.
                res(idDisciplina) = New DALDTOs.DTORestricoesBlocosDisciplinas(r.Try("Pk_RestricoesBlocosDisciplinas", 0), idDisciplina,
                                                                               r.Try("DesignacaoDisciplina", ""), r.Try("Ativo", True))
            Next
            Return res
        End Function

    End Class
End Namespace
