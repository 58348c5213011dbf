' Removes duplicate AnosCriteriosAvaliacao records from the GalmelioConverterDB database by
' keeping one structure row, the one with the highest StructureId, for each combination of six
' integer members. The methods are meant to run in order. CriaIndexInteiros speeds up the member
' lookups, and CriaEstruturaComDadosBons copies the surviving structure rows into tmpCriterios.
' MoveDadosDaTabelaComDadosBonsParaCriterios empties every criteria table and reloads the
' structure table from tmpCriterios, and CalcularIndexesCriterios then rebuilds the emptied value
' tables through SisoDb. Each command is allowed 600 seconds.
Imports System.Data.SqlClient
Imports TalroZo.GLOBAL_
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports TalroZo.CriteriosDeAvaliacao.Models
Imports SisoDb

''' <summary>
''' Because the error flag is True, any code that references this class fails to compile rather than
''' getting a warning.
''' </summary>
<Obsolete("Esta classe já não é necessária", True)>
Public Class CorrigeCriteriosDuplicados

    ''' <summary>
    ''' The index on (MemberPath, Value), with StructureId included, matches the six self-joins in
    ''' CriaEstruturaComDadosBons, which filter Integers by MemberPath and read StructureId. Running
    ''' it twice fails because the index name already exists.
    ''' </summary>
    Public Sub CriaIndexInteiros()

        Using cn As New SqlConnection(GetConnectionString([Shared].BdItem.GalmelioConverterDB))
            cn.Open()
            Using cmd As New SqlCommand("CREATE NONCLUSTERED INDEX [AnosCriteriosAvaliacaoIntegers_StructureId] ON [dbo].[AnosCriteriosAvaliacaoIntegers] ([MemberPath],[Value])  INCLUDE([StructureId])", cn)
                cmd.CommandTimeout = 600
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Collects the surviving StructureId of each duplicate group and saves those structure rows in
    ''' a new table, tmpCriterios, which the next step reads back.
    ''' </summary>
    Public Sub CriaEstruturaComDadosBons()

        Dim lCriteriosBons As New List(Of Long)

        Using cn As New SqlConnection(GetConnectionString([Shared].BdItem.GalmelioConverterDB))

            cn.Open()

            ' Each left join picks one member's integer value, and isnull turns a missing member
            ' into 0, so missing and zero values fall in the same group. Example: structures 10
            ' and 15 both have IDCurriculo 3 and IDTurma 7 and no other members, so both land in
            ' group (3,7,0,0,0,0) and only 15 is kept.
            Dim tsql As String = "select max(s.[StructureId]) from [AnosCriteriosAvaliacaoStructure] s " &
                                 "  left join [AnosCriteriosAvaliacaoIntegers] mem0 on mem0.[StructureId] = s.[StructureId] and mem0.[MemberPath] = 'IDCurriculo'" &
                                 "  left join [AnosCriteriosAvaliacaoIntegers] mem1 on mem1.[StructureId] = s.[StructureId] and mem1.[MemberPath] = 'IDTurma'" &
                                 "  left join [AnosCriteriosAvaliacaoIntegers] mem2 on mem2.[StructureId] = s.[StructureId] and mem2.[MemberPath] = 'IDDisciplina'" &
                                 "  left join [AnosCriteriosAvaliacaoIntegers] mem3 on mem3.[StructureId] = s.[StructureId] and mem3.[MemberPath] = 'IDGrupoOpcaoDisciplinar'" &
                                 "  left join [AnosCriteriosAvaliacaoIntegers] mem4 on mem4.[StructureId] = s.[StructureId] and mem4.[MemberPath] = 'AplicacaoOrigem'" &
                                 "  left join [AnosCriteriosAvaliacaoIntegers] mem5 on mem5.[StructureId] = s.[StructureId] and mem5.[MemberPath] = 'IDModulo'" &
                                 "  group by isnull(mem0.[Value],0), isnull(mem1.[Value],0), isnull(mem2.[Value],0), isnull(mem3.[Value],0), isnull(mem4.[Value],0), isnull(mem5.[Value],0)"

            Using cmd As New SqlCommand(tsql, cn)

                cmd.CommandTimeout = 600

                Using rdr = cmd.ExecuteReader
                    While rdr.Read
                        ' Each row gives one group's max StructureId, read as a 64-bit integer.
                        lCriteriosBons.Add(rdr.GetInt64(0))
                    End While
                End Using

            End Using

            ' SELECT INTO creates tmpCriterios, so this fails if the table already exists. The ids
            ' are pasted in as literals, and with no groups the IN list is empty and SQL Server
            ' rejects the statement.
            Using cmd As New SqlCommand("select * into tmpCriterios from AnosCriteriosAvaliacaoStructure where StructureId in (" & String.Join(", ", lCriteriosBons) & ")", cn)
                cmd.CommandTimeout = 600
                cmd.ExecuteNonQuery()
            End Using

        End Using

    End Sub


    ''' <summary>
    ''' Afterwards only the rows from tmpCriterios remain in the structure table, and the value
    ''' tables stay empty until CalcularIndexesCriterios runs.
    ''' </summary>
    Public Sub MoveDadosDaTabelaComDadosBonsParaCriterios()

        Using cn As New SqlConnection(GetConnectionString([Shared].BdItem.GalmelioConverterDB))

            cn.Open()

            Using cmd As New SqlCommand("TRUNCATE TABLE AnosCriteriosAvaliacaoDates; TRUNCATE TABLE AnosCriteriosAvaliacaoFractals; TRUNCATE TABLE AnosCriteriosAvaliacaoBooleans; TRUNCATE TABLE AnosCriteriosAvaliacaoGuids; TRUNCATE TABLE AnosCriteriosAvaliacaoIntegers; TRUNCATE TABLE AnosCriteriosAvaliacaoStrings; TRUNCATE TABLE AnosCriteriosAvaliacaoTexts; TRUNCATE TABLE AnosCriteriosAvaliacaoUniques; ", cn)
                cmd.CommandTimeout = 600
                cmd.ExecuteNonQuery()
            End Using

            ' SQL Server refuses to TRUNCATE a table that a foreign key references. So the eight
            ' keys are dropped, the structure table is truncated, and the keys are re-created with
            ' ON DELETE CASCADE. WITH NOCHECK skips checking existing rows, and there are none at
            ' this point.
            Using cmd As New SqlCommand("ALTER TABLE [dbo].[AnosCriteriosAvaliacaoBooleans] DROP CONSTRAINT [FK_AnosCriteriosAvaliacaoBooleans_AnosCriteriosAvaliacaoStructure] ALTER TABLE [dbo].[AnosCriteriosAvaliacaoDates] DROP CONSTRAINT [FK_AnosCriteriosAvaliacaoDates_AnosCriteriosAvaliacaoStructure] ALTER TABLE [dbo].[AnosCriteriosAvaliacaoFractals] DROP CONSTRAINT [FK_AnosCriteriosAvaliacaoFractals_AnosCriteriosAvaliacaoStructure] ALTER TABLE [dbo].[AnosCriteriosAvaliacaoGuids] DROP CONSTRAINT [FK_AnosCriteriosAvaliacaoGuids_AnosCriteriosAvaliacaoStructure] ALTER TABLE [dbo].[AnosCriteriosAvaliacaoIntegers] DROP CONSTRAINT [FK_AnosCriteriosAvaliacaoIntegers_AnosCriteriosAvaliacaoStructure] ALTER TABLE [dbo].[AnosCriteriosAvaliacaoStrings] DROP CONSTRAINT [FK_AnosCriteriosAvaliacaoStrings_AnosCriteriosAvaliacaoStructure] ALTER TABLE [dbo].[AnosCriteriosAvaliacaoTexts] DROP CONSTRAINT [FK_AnosCriteriosAvaliacaoTexts_AnosCriteriosAvaliacaoStructure] ALTER TABLE [dbo].[AnosCriteriosAvaliacaoUniques] DROP CONSTRAINT [FK_AnosCriteriosAvaliacaoUniques_AnosCriteriosAvaliacaoStructure] TRUNCATE TABLE [AnosCriteriosAvaliacaoStructure] ALTER TABLE [dbo].[AnosCriteriosAvaliacaoBooleans]  WITH NOCHECK ADD  CONSTRAINT [FK_AnosCriteriosAvaliacaoBooleans_AnosCriteriosAvaliacaoStructure] FOREIGN KEY([StructureId]) REFERENCES [dbo].[AnosCriteriosAvaliacaoStructure] ([StructureId])  ON DELETE CASCADE;ALTER TABLE [dbo].[AnosCriteriosAvaliacaoDates]  WITH NOCHECK ADD  CONSTRAINT [FK_AnosCriteriosAvaliacaoDates_AnosCriteriosAvaliacaoStructure] FOREIGN KEY([StructureId]) REFERENCES [dbo].[AnosCriteriosAvaliacaoStructure] ([StructureId])  ON DELETE CASCADE;ALTER TABLE [dbo].[AnosCriteriosAvaliacaoFractals]  WITH NOCHECK ADD  CONSTRAINT [FK_AnosCriteriosAvaliacaoFractals_AnosCriteriosAvaliacaoStructure] FOREIGN KEY([StructureId]) REFERENCES [dbo].[AnosCriteriosAvaliacaoStructure] ([StructureId])  ON DELETE CASCADE;ALTER TABLE [dbo].[AnosCriteriosAvaliacaoGuids]  WITH NOCHECK ADD  CONSTRAINT [FK_AnosCriteriosAvaliacaoGuids_AnosCriteriosAvaliacaoStructure] FOREIGN KEY([StructureId]) REFERENCES [dbo].[AnosCriteriosAvaliacaoStructure] ([StructureId])  ON DELETE CASCADE;ALTER TABLE [dbo].[AnosCriteriosAvaliacaoIntegers]  WITH NOCHECK ADD  CONSTRAINT [FK_AnosCriteriosAvaliacaoIntegers_AnosCriteriosAvaliacaoStructure] FOREIGN KEY([StructureId]) REFERENCES [dbo].[AnosCriteriosAvaliacaoStructure] ([StructureId])  ON DELETE CASCADE;ALTER TABLE [dbo].[AnosCriteriosAvaliacaoStrings]  WITH NOCHECK ADD  CONSTRAINT [FK_AnosCriteriosAvaliacaoStrings_AnosCriteriosAvaliacaoStructure] FOREIGN KEY([StructureId]) REFERENCES [dbo].[AnosCriteriosAvaliacaoStructure] ([StructureId])  ON DELETE CASCADE;ALTER TABLE [dbo].[AnosCriteriosAvaliacaoTexts]  WITH NOCHECK ADD  CONSTRAINT [FK_AnosCriteriosAvaliacaoTexts_AnosCriteriosAvaliacaoStructure] FOREIGN KEY([StructureId]) REFERENCES [dbo].[AnosCriteriosAvaliacaoStructure] ([StructureId])  ON DELETE CASCADE;ALTER TABLE [dbo].[AnosCriteriosAvaliacaoUniques]  WITH NOCHECK ADD  CONSTRAINT [FK_AnosCriteriosAvaliacaoUniques_AnosCriteriosAvaliacaoStructure] FOREIGN KEY([StructureId]) REFERENCES [dbo].[AnosCriteriosAvaliacaoStructure] ([StructureId])  ON DELETE CASCADE;", cn)
                cmd.CommandTimeout = 600
                cmd.ExecuteNonQuery()
            End Using

            ' IDENTITY_INSERT lets the copy keep the original rowid and structureid values instead
            ' of new identity numbers, and it is switched off again in the same batch.
            Using cmd As New SqlCommand("SET IDENTITY_INSERT AnosCriteriosAvaliacaoStructure ON;  insert  into AnosCriteriosAvaliacaoStructure (rowid, structureid, json) select rowid, structureid, json from tmpcriterios; SET IDENTITY_INSERT AnosCriteriosAvaliacaoStructure OFF;  ", cn)
                cmd.CommandTimeout = 600
                cmd.ExecuteNonQuery()
            End Using

        End Using

    End Sub

    ''' <summary>
    ''' Regenerates the SisoDb query-index rows of AnosCriteriosAvaliacao from the stored
    ''' structures, refilling the value tables truncated above. The driver timeout is raised for
    ''' this long run.
    ''' </summary>
    Public Sub CalcularIndexesCriterios()
        Using c = DBSiso.GetSession()
            c.DbClient.Driver.CommandTimeout = 600
            c.Db.Maintenance.RegenerateQueryIndexesFor(Of AnosCriteriosAvaliacao)()
        End Using
    End Sub

End Class
