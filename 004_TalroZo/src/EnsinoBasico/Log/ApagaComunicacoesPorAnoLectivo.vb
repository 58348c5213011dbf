' Lists entries of the ApagaComunicacoesPorAnoLectivo log, filtered by a date interval. GetLog
' reads the detailed log of each type that API.ListarTipos returns for this log type. It turns
' each item into a DTOLog by splitting its stored text into a summary and details. It keeps an
' item only when IsMatch accepts its creation date against the query range.
Imports MilaLia.Core.Extensions

Namespace EnsinoBasico.Log
    Friend Class ApagaComunicacoesPorAnoLectivo
        Implements ILogType

        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.ApagaComunicacoesPorAnoLectivo
            End Get
        End Property

        Public ReadOnly Property Filters As API.Filtro()
            Get
                Return {API.Filtro.IntervaloDatas}
            End Get
        End Property

        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim res = New List(Of I)()

            Dim logService As New LogService("", "")

            For Each tipo In API.ListarTipos(Me.LogType)
                For Each log As LogService.LogItem In logService.GetLogWithDetails(tipo)

                    Dim dto = New DTOLog() With {
                        .CreatedBy = log.CreatedBy,
                        .CreatedOn = log.CreatedOn,
                        .IP = log.IP
                    }
                    ' The stored text holds the summary and the details separated by the literal
                    ' "\::\". Text without the separator yields one part, so Details becomes
                    ' empty.
                    With log.Obj.ToString().Split(New String() {"\::\"}, StringSplitOptions.None)
                        dto.Data = (If(.Length >= 1, .ElementAt(0), "")).Trim(""""c)
                        dto.Details = If(.Length > 1, .ElementAt(1), "")
                    End With

                    Dim match As Boolean
                    ' Only the creation date is checked, so the end date is passed as Nothing.
                    match = IsMatch(query.DataDe, query.DataAte, log.CreatedOn, Nothing)

                    If (Not match) Then
                        Continue For
                    End If

                    res.Add(dto)
                Next
            Next

            Return res
        End Function

        ''' <summary>
        ''' Returns True when either query date has year 1900 or earlier, so no range is applied.
        ''' Otherwise it returns True when a log date falls inside the range, compared by day only,
        ''' or when a full log start and end pair spans the range. For example, a query of
        ''' 2020-01-01 to 2020-12-31 accepts a log created 2020-05-03 14:00.
        ''' </summary>
        Private Function IsMatch(queryDe As DateTime, queryAte As DateTime, logDe As Date?, logAte As Date?) As Boolean
            Dim hasAnyDate As Boolean = queryDe.Year > 1900 AndAlso queryAte.Year > 1900
            Dim isInQuery = Function(data As Date?) data.HasValue AndAlso data.Value.Date.IsBetween(queryDe.Date, queryAte.Date)

            If hasAnyDate AndAlso (isInQuery(logDe) OrElse
                                   isInQuery(logAte) OrElse
                                   (logDe.HasValue AndAlso logAte.HasValue AndAlso
                                    (logDe.Value.Date < queryAte.Date AndAlso logAte.Value.Date > queryDe.Date))) Then
                Return True
            End If

            Return Not (hasAnyDate)
        End Function

        Public Class DTOLog
            Implements I
            Public Property CreatedBy As String Implements I.CreatedBy
            Public Property CreatedOn As Date Implements I.CreatedOn
            Public Property IP As String Implements I.IP
            Friend Property Data As String
            Friend Property Details As String

            Public Function FriendlyID() As String Implements I.FriendlyID
                Return [Data]
            End Function

            Public Function PrettyPrint() As String Implements I.PrettyPrint
                ' A blank line separates the summary from the details.
                Return [Data] & Environment.NewLine & Environment.NewLine & [Details]
            End Function
        End Class
    End Class
End Namespace
