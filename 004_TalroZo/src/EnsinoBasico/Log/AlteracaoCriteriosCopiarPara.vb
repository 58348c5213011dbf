Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico.Log

    ''' <summary>
    ''' The log of the assessment criteria copied to other subjects ("a tabela nova" that
    ''' AlteracaoCriteriosProfissional.GetLog adds to its own entries). No file shows its store: a table named after
    ''' the model in the application's database, created when missing (as ModuloNaoLecionadoService's is).
    ''' </summary>
    Public Class AlteracaoCriteriosCopiarPara

        Private Const Tabela As String = "AlteracaoCriteriosCopiarPara"

        Private Shared Function Bd(app As AppItem) As BdItem
            Return If(app = AppItem.Profissional, BdItem.Profissional, BdItem.EnsinoBasico)
        End Function

        Private Shared Sub GaranteTabela(app As AppItem)
            SQL.X(Bd(app),
                  "IF OBJECT_ID(N'dbo." & Tabela & "', N'U') IS NULL " &
                  "CREATE TABLE dbo." & Tabela & " (PK_AlteracaoCriteriosCopiarPara INT IDENTITY(1,1) NOT NULL PRIMARY KEY, " &
                  "CreatedBy NVARCHAR(100) NULL, CreatedOn DATETIME NOT NULL DEFAULT GETDATE(), IP NVARCHAR(50) NULL, " &
                  "Disciplina NVARCHAR(255) NULL, Descricao NVARCHAR(MAX) NULL)",
                  SQL.EmptyParam)
        End Sub

        ''' <summary>One copy recorded.</summary>
        Friend Class Entrada
            Implements I

            Public Property Disciplina As String
            Public Property Descricao As String
            Public Property CreatedBy As String Implements I.CreatedBy
            Public Property CreatedOn As Date Implements I.CreatedOn
            Public Property IP As String Implements I.IP

            Public Function FriendlyID() As String Implements I.FriendlyID
                Return $"Critérios copiados da disciplina {Disciplina}: {Descricao}"
            End Function

            Public Function PrettyPrint() As String Implements I.PrettyPrint
                Return Descricao
            End Function
        End Class

        ''' <summary>
        ''' The copies recorded for the application, filtered as AlteracaoCriteriosProfissional filters its entries: by
        ''' the subject (contained, after NormComp2) when one is asked for, and by the dates when both have a year after 1900.
        ''' </summary>
        Public Function GetLog(query As API.Data, app As AppItem) As IEnumerable(Of I)
            GaranteTabela(app)
            Dim porDatas As Boolean = query.DataDe.Year > 1900 AndAlso query.DataAte.Year > 1900
            Dim sqlText As String = "SELECT CreatedBy, CreatedOn, IP, Disciplina, Descricao FROM dbo." & Tabela &
                                    If(porDatas, " WHERE CreatedOn BETWEEN @de AND @ate", "")
            Dim dt As DataTable = SQL.Q(Bd(app), sqlText,
                                        SQL.Parameter("de", query.DataDe.Date), SQL.Parameter("ate", query.DataAte.Date))
            Dim o As New List(Of I)
            For Each r As DataRow In dt.Rows
                Dim disciplina As String = r.Try("Disciplina", "")
                If Not query.Disciplina.NullOrEmpty AndAlso
                   (disciplina.NullOrEmpty OrElse Not disciplina.NormComp2.Contains(query.Disciplina.NormComp2)) Then Continue For
                o.Add(New Entrada With {.CreatedBy = r.Try("CreatedBy", ""), .CreatedOn = r.Try("CreatedOn", Date.MinValue),
                                        .IP = r.Try("IP", ""), .Disciplina = disciplina, .Descricao = r.Try("Descricao", "")})
            Next
            Return o
        End Function

    End Class

End Namespace
