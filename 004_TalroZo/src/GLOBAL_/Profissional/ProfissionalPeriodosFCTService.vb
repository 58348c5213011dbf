Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_.DALDTOsProfissional

Namespace GLOBAL_.Profissional

    ''' <summary>
    ''' The work-placement (FCT) periods of a vocational class, in which it has no lessons.
    ''' </summary>
    Public Class ProfissionalPeriodosFCTService

        ' No record of 009 or InovarDal holds a class's FCT periods (DTOPeriodosFCT: name, start, end,
        ' order): a table named after the model in the vocational database, created when missing (as
        ' ModuloNaoLecionadoService.GaranteTabela does).
        Private Shared Sub GaranteTabela()
            SQL.X(BdItem.Profissional,
                  "IF OBJECT_ID(N'dbo.PeriodosFCT', N'U') IS NULL " &
                  "CREATE TABLE dbo.PeriodosFCT (PK_PeriodoFCT INT IDENTITY(1,1) NOT NULL PRIMARY KEY, FK_Turma INT NOT NULL, " &
                  "NomePeriodo NVARCHAR(100) NULL, Inicio DATETIME NULL, Termo DATETIME NULL, Ordem INT NOT NULL DEFAULT 0)",
                  SQL.EmptyParam)
        End Sub

        ''' <summary>The class's FCT periods, in their order.</summary>
        Public Shared Function DaListaPeriodosFCTDaTurma(idTurma As Integer) As List(Of DTOPeriodosFCT)
            GaranteTabela()
            Dim dt As DataTable = SQL.Q(BdItem.Profissional,
                "SELECT PK_PeriodoFCT, NomePeriodo, Inicio, Termo, Ordem FROM dbo.PeriodosFCT WHERE FK_Turma = @turma ORDER BY Ordem, Inicio",
                SQL.Parameter("turma", idTurma))
            Return (From r As DataRow In dt.Rows
                    Select New DTOPeriodosFCT With {.IdPeriodo = r.Try("PK_PeriodoFCT", 0), .NomePeriodo = r.Try("NomePeriodo", ""),
                                                    .Inicio = r.Try("Inicio", New Date(1900, 1, 1)), .Termo = r.Try("Termo", New Date(1900, 1, 1)),
                                                    .Ordem = r.Try("Ordem", 0)}).ToList()
        End Function

        ''' <summary>
        ''' The class's FCT periods by id, as (start, end); an unset bound reads 1900-01-01, which the
        ''' callers skip.
        ''' </summary>
        Public Shared Function DaPeriodosFCTDaTurma(idTurma As Integer) As Dictionary(Of Integer, Tuple(Of Date, Date))
            Return DaListaPeriodosFCTDaTurma(idTurma).ToDictionary(Function(p) p.IdPeriodo, Function(p) Tuple.Create(p.Inicio, p.Termo))
        End Function

    End Class

End Namespace
