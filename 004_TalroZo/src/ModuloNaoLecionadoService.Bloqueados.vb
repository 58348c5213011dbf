Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data

Partial Public Class ModuloNaoLecionadoService

    ' The regular track's teacher shifts (OfertaProfessor) keep no list of modules not taught, as the
    ' vocational ProfessorTurno.ModulosNaoLecionados does: a table named after the model in the basic
    ' education database, created when missing (as Utils.CheckTabelaLoginAunoExiste does).
    Private Shared Sub GaranteTabela()
        SQL.X(BdItem.EnsinoBasico,
              "IF OBJECT_ID(N'dbo.ModuloNaoLecionado', N'U') IS NULL " &
              "CREATE TABLE dbo.ModuloNaoLecionado (PK_ModuloNaoLecionado INT IDENTITY(1,1) NOT NULL PRIMARY KEY, FK_Turma INT NOT NULL, " &
              "FK_Disciplina INT NOT NULL, FK_GrupoOpcaoDisciplinar INT NOT NULL DEFAULT 0, FK_Professor INT NOT NULL, NumeroTurno INT NOT NULL DEFAULT 0, " &
              "IdModulo INT NOT NULL, NaoLecionado BIT NOT NULL DEFAULT 1)",
              SQL.EmptyParam)
    End Sub

    ''' <summary>
    ''' The modules (matrix module keys) that the teacher's shift of the subject in the class does not teach,
    ''' so the summary may not name them.
    ''' </summary>
    Public Function GetListaModulosBloqueados(ByVal idTurma As Integer, ByVal idDisciplina As Integer, ByVal idGrupoOpcaoDisciplinar As Integer, ByVal idProfessor As Integer, ByVal numeroTurno As Integer) As List(Of Integer)
        GaranteTabela()
        Dim dt As DataTable = SQL.Q(BdItem.EnsinoBasico,
            "SELECT DISTINCT IdModulo FROM dbo.ModuloNaoLecionado WHERE NaoLecionado = 1 AND FK_Turma = @turma AND FK_Disciplina = @disciplina " &
            "AND FK_GrupoOpcaoDisciplinar = @god AND FK_Professor = @professor AND NumeroTurno = @turno",
            SQL.Parameter("turma", idTurma), SQL.Parameter("disciplina", idDisciplina), SQL.Parameter("god", idGrupoOpcaoDisciplinar),
            SQL.Parameter("professor", idProfessor), SQL.Parameter("turno", numeroTurno))
        Return (From r As DataRow In dt.Rows Select r.Try("IdModulo", 0)).ToList()
    End Function

End Class
