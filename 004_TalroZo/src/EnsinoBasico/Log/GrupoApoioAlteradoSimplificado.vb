' Lists changes to support groups without any filtering. Every LogService item, for each type
' string of this log type, becomes a DTOLog whose Data is the item's Obj turned into text.
' FriendlyID and PrettyPrint both return that text unchanged.
Imports MilaLia.Core.Extensions
Imports ApiFiltro = TalroZo.EnsinoBasico.Log.API.Filtro
Imports ApiTipo = TalroZo.EnsinoBasico.Log.API.Tipo
Imports ApiData = TalroZo.EnsinoBasico.Log.API.Data
Namespace EnsinoBasico.Log

    Class GrupoApoioAlteradoSimplificado
        Implements ILogType

        ReadOnly Property LogType() As ApiTipo
            Get
                Return ApiTipo.GrupoApoioAlterado
            End Get
        End Property

        ReadOnly Property Filters() As ApiFiltro()
            Get
                ' No filters are offered, and GetLog never reads query, so every logged item is
                ' returned.
                Return New ApiFiltro() {}
            End Get
        End Property

        Function GetLog(query As ApiData) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim lstResult As New List(Of I)
            Dim svc As New LogService("", "")

            For Each v As String In API.ListarTipos(LogType)
                For Each o As LogService.LogItem In svc.GetLogWithDetails(v)
                    ' ToString is called on Obj directly, so an item with a null Obj would throw a
                    ' NullReferenceException and end the whole listing.
                    Dim d As String = o.Obj.ToString()
                    lstResult.Add(New DTOLog With {.CreatedBy = o.CreatedBy, .CreatedOn = o.CreatedOn, .IP = o.IP, .Data = d})
                Next
            Next

            Return lstResult
        End Function
        Public Class DTOLog
            Implements I

            Public Property CreatedBy As String Implements I.CreatedBy
            Public Property CreatedOn As DateTime Implements I.CreatedOn

            Public Function FriendlyID() As String Implements I.FriendlyID
                Return _Data
            End Function

            Public Function PrettyPrint() As String Implements I.PrettyPrint
                Return _Data
            End Function

            ''' <summary>
            ''' Plain text, not a structured DTO, so the same string serves as both the short and
            ''' the detailed view.
            ''' </summary>
            Friend Property Data As String

            Public Property IP As String Implements I.IP

        End Class

    End Class

End Namespace
