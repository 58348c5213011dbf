' Lists the entries of one fixed permanent-log type. GetLog reads every matching LogPermanente row
' from the Ident database, newest first, and wraps each one as a DTOLogSimples. No filters are
' declared and the query argument is not used.
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico.Log

    Public Class SalasAlteradas
        Implements ILogType
        Public ReadOnly Property Filters As API.Filtro()
            Get
                Return New API.Filtro() {}
            End Get
        End Property


        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim res = New List(Of I)

            Dim SqlText = "SELECT * FROM LogPermanente WHERE (TipoLog = 'cdd6f9a3-2d94-4d34-b6c8-c9f40e9d4515') ORDER BY CreatedOn DESC"

            Dim Dt = SQL.Q(BdItem.Ident, SqlText, SQL.EmptyParam)
            For Each Row As DataRow In Dt.Rows
                ' A missing CreatedOn falls back to the 1900 default and passes through
                ' To_ddmmyyyyhhmmss before it is assigned; a row without LogValue shows an empty
                ' text.
                res.Add(
                    New DTOLogSimples With
                               {
                                    .CreatedBy = DataRows.Try(Row, "CreatedBy", ""),
                                    .CreatedOn = DataRows.Try(Row, "CreatedOn", New DateTime(1900, 1, 1, 0, 0, 0)).To_ddmmyyyyhhmmss,
                                    .Data = DataRows.Try(Row, "LogValue", "")
                               }
                    )
            Next

            Return res
        End Function


        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.SalasAlteradas
            End Get
        End Property

    End Class

End Namespace
