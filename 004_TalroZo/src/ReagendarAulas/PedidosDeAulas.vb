Imports MilaLia.Core
Imports MilaLia.Core.Shared

Namespace ReagendarAulas

    ''' <summary>
    ''' The teachers' requests for extra lessons and for moving a lesson: no DAL record holds them,
    ''' so a table of the identification database per kind (the database of the timetable they
    ''' change), created when missing (as ResticoesDisciplinasBlocosService creates its table); a
    ''' request is pending until it is answered (Estado 0).
    ''' </summary>
    Friend NotInheritable Class PedidosDeAulasStore
        Private Shared ReadOnly Criadas As New HashSet(Of String)

        Friend Shared Sub CriaTabela(tabela As String)
            SyncLock Criadas
                If Criadas.Contains(tabela) Then Return
                SQL.X(BdItem.Ident,
                      "IF OBJECT_ID(N'dbo." & tabela & "', N'U') IS NULL " &
                      "CREATE TABLE dbo." & tabela & " (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, IdProfessor INT NOT NULL, IdHorario INT NULL, " &
                      "TipoDeServico INT NOT NULL, DataAula DATETIME NOT NULL, HoraInicio NVARCHAR(10) NULL, HoraTermo NVARCHAR(10) NULL, " &
                      "Estado INT NOT NULL DEFAULT 0, Observacoes NVARCHAR(MAX) NULL, CreatedBy NVARCHAR(255) NULL, CreatedOn DATETIME NULL, " &
                      "ModifiedBy NVARCHAR(255) NULL, ModifiedOn DATETIME NULL)",
                      SQL.EmptyParam)
                Criadas.Add(tabela)
            End SyncLock
        End Sub

        ''' <summary>Whether the teacher has a pending request for a lesson on that day.</summary>
        Friend Shared Function TemPendenteNoDia(tabela As String, idProfessor As Integer, data As Date) As Boolean
            CriaTabela(tabela)
            Return SQL.S(Of Integer)(BdItem.Ident,
                                     "SELECT COUNT(*) FROM " & tabela & " WHERE IdProfessor = @prof AND Estado = 0 AND DataAula >= @dia AND DataAula < @diaSeguinte",
                                     SQL.Parameter("prof", idProfessor), SQL.Parameter("dia", data.Date), SQL.Parameter("diaSeguinte", data.Date.AddDays(1))) > 0
        End Function
    End Class

    ''' <summary>The requests for extra lessons (table ReagendarAulas_PedidoAulaExtra).</summary>
    Public NotInheritable Class PedirAulasExtra
        Private Const Tabela As String = "ReagendarAulas_PedidoAulaExtra"

        Public Shared Function JaExistePedidoDoProfessorParaAData(idProfessor As Integer, dataAula As Date) As Boolean
            Return PedidosDeAulasStore.TemPendenteNoDia(Tabela, idProfessor, dataAula)
        End Function
    End Class

    ''' <summary>The requests for moving a lesson, by the day it moves to (table ReagendarAulas_PedidoReagendamento).</summary>
    Public NotInheritable Class PedirReagendamentoAula
        Private Const Tabela As String = "ReagendarAulas_PedidoReagendamento"

        Public Shared Function JaExistePedidoDoProfessorParaAData(idProfessor As Integer, dataDestino As Date) As Boolean
            Return PedidosDeAulasStore.TemPendenteNoDia(Tabela, idProfessor, dataDestino)
        End Function
    End Class

End Namespace
