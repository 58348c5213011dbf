Imports MilaLia.Core.Shared

''' <summary>
''' The messages a student and the teacher exchange about a lesson-summary addendum (AdendaMensagem)
''' and whether their addressee has read them.
''' </summary>
Public Class AdendaMensagensService

    ' No record holds the addenda's messages: they sit beside S_SumarioAdenda and
    ' S_SumarioAdendaConsulta in the shared database, in a table named after the model, created when
    ' missing.
    Private Const CriaTabela As String =
        "IF OBJECT_ID(N'dbo.S_SumarioAdendaMensagem', N'U') IS NULL " &
        "CREATE TABLE dbo.S_SumarioAdendaMensagem (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, IdSumarioAdenda INT NOT NULL, " &
        "IdAluno INT NOT NULL, Texto NVARCHAR(MAX) NULL, Data DATETIME NOT NULL, DoAluno BIT NOT NULL, DataLeitura DATETIME NULL)"

    ''' <summary>
    ''' Whether the addendum's conversation with the student has messages its addressee has not read:
    ''' with paraAluno those the teacher sent to the student, else those the student sent.
    ''' </summary>
    Public Shared Function TemMensagensPorLer(paraAluno As Boolean, idAluno As Integer, idAdenda As Integer) As Boolean
        MilaLia.Core.SQL.X(BdItem.Compartilhada, CriaTabela, MilaLia.Core.SQL.EmptyParam)
        Dim total = MilaLia.Core.SQL.Q(BdItem.Compartilhada,
                                       "SELECT COUNT(*) FROM dbo.S_SumarioAdendaMensagem WHERE IdSumarioAdenda = @idAdenda AND IdAluno = @idAluno " &
                                       "AND DoAluno = @doAluno AND DataLeitura IS NULL",
                                       MilaLia.Core.SQL.Parameter("idAdenda", idAdenda), MilaLia.Core.SQL.Parameter("idAluno", idAluno),
                                       MilaLia.Core.SQL.Parameter("doAluno", Not paraAluno))
        Return total.Rows.Count > 0 AndAlso CInt(total.Rows(0)(0)) > 0
    End Function

End Class
