' Turns logged deletions of user–teacher links into log rows. GetLog walks each log type returned
' by API.ListarTipos for this class's LogType and reads every entry's stored link object. It loads
' the teacher the link points to and keeps the entry only if the teacher's name passes the name
' filter. Each kept entry becomes a DTOLog whose nested DTO holds the teacher and the resolved
' user name, which FriendlyID and PrettyPrint then render.
Imports InovarDal
Imports MilaLia.Core.Extensions

Namespace EnsinoBasico.Log
    Friend Class LigacaoUtilizadorProfessorApagada
        Implements ILogType


        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.ApagaLigacaoUtilizadorProfessor
            End Get
        End Property

        Public ReadOnly Property Filters As API.Filtro()
            Get
                Return {
                            API.Filtro.NomeProfessor
                        }
            End Get
        End Property

        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim lst_res = New List(Of I)
            Dim ls_service As LogService = New LogService("", "")
            Dim ls_entries As IEnumerable(Of LogService.LogItem)
            Dim lUltilizadorServices As New GLOBAL_.UtilizadorService
            ' One LogType can map to several stored log types, and the results from all of them
            ' are appended to the same list in that order.
            For Each s_log_type In API.ListarTipos(Me.LogType)
                ls_entries = ls_service.GetLogAsSubSonicWithDetails(Of DALIDENT.LigacaoUtilizadorProfessor)(s_log_type)
                For Each s_item In ls_entries
                    'se se quiser filtrar
                    Dim lOLigacaoUtilizadorProfessor = CType(s_item.Obj, DALIDENT.LigacaoUtilizadorProfessor)
                    Dim lO = New DTOLog With {.CreatedBy = s_item.CreatedBy, .CreatedOn = s_item.CreatedOn, .IP = s_item.IP}
                    ' The link carries only the teacher's key, so the teacher is loaded to get the
                    ' name used both in the row and in the filter.
                    Dim lOProfessor = New DALIDENT.Professor(lOLigacaoUtilizadorProfessor.Fk_Professor)
                    lO.Data.OProfessor = New DTO.Professor With {.IdProfessor = lOLigacaoUtilizadorProfessor.Fk_Professor, .NomeProfessor = lOProfessor.Nome}
                    ' An empty query name keeps every entry. Otherwise both names go through
                    ' NormComp2 and the teacher's must contain the query's. A teacher with an
                    ' empty name is then dropped.
                    Dim lFiltroNomeProfessor = (Not query.NomeProfessor.NullOrEmpty AndAlso Not lOProfessor.Nome.NullOrEmpty AndAlso lOProfessor.Nome.NormComp2.Contains(query.NomeProfessor.NormComp2)) OrElse query.NomeProfessor.NullOrEmpty
                    If Not lFiltroNomeProfessor Then
                        Continue For
                    End If

                    ' The user name is resolved only after the filter, so skipped entries cost no
                    ' user lookup.
                    lO.Data.OUtilizador = New DTO.Utilizador With {.NomeUtilizador = lUltilizadorServices.GetRealUserName(lOLigacaoUtilizadorProfessor.Fk_Utilizador)}
                    lst_res.Add(lO)
                Next
            Next
            Return lst_res
        End Function

        Public Class DTOLog

            Implements I

            Private _CreatedBy As String

            Public Property CreatedBy As String Implements I.CreatedBy
                Get
                    Return Me._CreatedBy
                End Get
                Set(value As String)
                    Me._CreatedBy = value
                End Set
            End Property

            Private _CreatedOn As DateTime

            Public Property CreatedOn As Date Implements I.CreatedOn
                Get
                    Return Me._CreatedOn
                End Get
                Set(value As Date)
                    Me._CreatedOn = value
                End Set
            End Property

            ''' <summary>
            ''' Gives, for example, "Nome Professor: X, Nome Utilizador: Y". It relies on both
            ''' nested objects being non-null, which the DTO initialisers ensure.
            ''' </summary>
            Public Function FriendlyID() As String Implements I.FriendlyID
                Dim lsFriendlyID As Generic.List(Of String) = New Generic.List(Of String)
                lsFriendlyID.Add("Nome Professor: " & Me._Data.OProfessor.NomeProfessor)
                lsFriendlyID.Add("Nome Utilizador: " & Me._Data.OUtilizador.NomeUtilizador)

                Return String.Join(", ", lsFriendlyID)
            End Function

            Public Function PrettyPrint() As String Implements I.PrettyPrint
                ' Dumps the whole nested DTO with ServiceStack's TypeSerializer, so any property
                ' added to DTO also appears in this output.
                Return ServiceStack.Text.TypeSerializer.Dump(Of DTO)(Me._Data)
            End Function

            Private _IP As String

            Public Property IP As String Implements I.IP
                Get
                    Return Me._IP
                End Get
                Set(value As String)
                    Me._IP = value
                End Set
            End Property

            ''' <summary>
            ''' Created eagerly so GetLog can assign Data.OProfessor right after constructing the
            ''' DTOLog.
            ''' </summary>
            Private _Data As DTO = New DTO

            Friend ReadOnly Property Data As DTO
                Get
                    Return Me._Data
                End Get
            End Property
        End Class

        Friend Class DTO

            ''' <summary>
            ''' Both nested objects start non-null, so FriendlyID can read their names even when one
            ''' was never assigned.
            ''' </summary>
            Public Property OProfessor As Professor = New Professor

            Public Property OUtilizador As Utilizador = New Utilizador

            Public Class Professor
                Public Property IdProfessor As Integer
                Public Property NomeProfessor As String
            End Class

            Public Class Utilizador
                Public Property IdUtilizador As Integer
                Public Property NomeUtilizador As String
            End Class

        End Class
    End Class

End Namespace
