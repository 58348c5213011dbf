' Builds log entries for the discipline-deletion log type. GetLog asks API.ListarTipos for the
' type names of LogType and reads the detailed entries for each name through LogService. Each
' entry becomes a DTOLog that keeps its author, time, IP and the text of its stored object.
Imports System.Web
Imports MilaLia.Core.Web.Services

Imports SubSonic
Imports SisoDb
Imports InovarDal

Namespace EnsinoBasico.Log
    Friend Class DisciplinaApagada
        Implements ILogType

        ''' <summary>
        ''' GetLog passes this value to API.ListarTipos to choose which type names to read.
        ''' </summary>
        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.ApagaDisciplina
            End Get
        End Property

        Public ReadOnly Property Filters As API.Filtro()
            Get
                Return New API.Filtro() {}
            End Get
        End Property

        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim list As New List(Of I)
            Dim lb As New LogService("", "")
            ' Results are grouped by type name, in the order ListarTipos returns them, and then in
            ' the order the entries come back.
            For Each tipo As String In API.ListarTipos(LogType)
                For Each detail As LogService.LogItem In lb.GetLogWithDetails(tipo)
                    ' Only the text form of the stored object is kept.
                    Dim str As String = detail.Obj.ToString
                    Dim o As New DTOLog With {.CreatedBy = detail.CreatedBy, .CreatedOn = detail.CreatedOn, .IP = detail.IP}
                    o.Data = str
                    list.Add(o)
                Next
            Next
            Return list
        End Function

        Public Class DTOLog
            Implements I

            ''' <summary>
            ''' FriendlyID and PrettyPrint both return the same Data text.
            ''' </summary>
            Public Function FriendlyID() As String Implements I.FriendlyID
                Return Me.Data
            End Function

            Public Function PrettyPrint() As String Implements I.PrettyPrint
                Return Me.Data
            End Function

            Public Property CreatedBy As String Implements I.CreatedBy

            Public Property CreatedOn As Date Implements I.CreatedOn

            Public Property IP As String Implements I.IP

            ''' <summary>
            ''' The Friend setter lets only code in this assembly, such as GetLog, fill Data.
            ''' </summary>
            Friend Property Data As String
        End Class
    End Class
End Namespace
