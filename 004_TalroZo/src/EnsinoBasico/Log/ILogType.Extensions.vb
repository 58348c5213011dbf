Imports System.Runtime.CompilerServices

Namespace EnsinoBasico.Log
    ''' <summary>
    ''' The log type and filters of a log class, read through ILogType: every class declares them as its own
    ''' LogType and Filters properties.
    ''' </summary>
    Friend Module ILogTypeExtensions

        <Extension()>
        Friend Function LogType(log As ILogType) As API.Tipo
            Return CType(CallByName(log, "LogType", CallType.Get), API.Tipo)
        End Function

        <Extension()>
        Friend Function Filters(log As ILogType) As API.Filtro()
            Return CType(CallByName(log, "Filters", CallType.Get), API.Filtro())
        End Function

    End Module
End Namespace
