' Rebuilds an audit history of saved assessment-proposal lock dates per class from the log service
' and filters it by the caller's query. GetLog walks every log type that API.ListarTipos returns
' for this record's type and unwraps each stored record. It then looks up the class and its school
' year, copies everything into a DTOLog, and keeps the entry only when the class-name, year-name
' and date-range filters all pass. DTOLog wraps a nested DTO, which FriendlyID and PrettyPrint
' turn into text.
Imports MilaLia.Core.Extensions
Imports TalroZo.ApiServices
Imports MilaLia.Core

Namespace EnsinoBasico.Log

    Friend Class DataBloqueamentoPropostaAvaliacao
        Implements ILogType


        ''' <summary>
        ''' GetLog passes this value to API.ListarTipos to get the log types it scans.
        ''' </summary>
        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.GravaDataBloqueamentoPropostasAvaliação
            End Get
        End Property

        ''' <summary>
        ''' Names the filters a caller can set on the query: date range, class and class year,
        ''' matching the query fields that GetLog reads.
        ''' </summary>
        Public ReadOnly Property Filters As API.Filtro()
            Get
                Return New API.Filtro() {API.Filtro.IntervaloDatas, API.Filtro.Turma,
                                         API.Filtro.AnoTurma}
            End Get
        End Property

        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim list As New List(Of I)

            Dim servicoLog As New LogService("", "")

            ' Each type returned for LogType is scanned, so the results can mix entries from
            ' several underlying log types.
            For Each tipo In API.ListarTipos(LogType)
                'ADD
                For Each item In servicoLog.GetLogAsSubSonicWithDetails(Of GalmelioDal.DALENSINOBASICO.DatasBloqueamentoPropostasAvaliacao)(tipo)
                    Dim x As GalmelioDal.DALENSINOBASICO.DatasBloqueamentoPropostasAvaliacao = item.Obj

                    ' Only the audit fields of the log entry are copied here; the class and period
                    ' data are filled into log_data.Data below.
                    Dim log_data = New DTOLog With {.CreatedBy = item.CreatedBy,
                                                     .CreatedOn = item.CreatedOn,
                                                     .IP = item.IP}


                    ' Each log entry loads its class and that class's school year by key, which
                    ' means two lookups per entry.
                    Dim turma = New GalmelioDal.DALENSINOBASICO.Turma(x.Fk_Turma)
                    Dim ano = New GalmelioDal.DALIDENT.NomeAnoEscolar(turma.Fk_Ano)

                    log_data.Data.ATurma = New DTO.Turma With {.IdTurma = x.Fk_Turma,
                                                               .DesignacaoTurma = turma.Designacao,
                                                               .Ano = ano.NomeAbreviadoParaTurma,
                                                               .IdAno = turma.Fk_Ano,
                                                               .AnoLectivo = turma.AnoLectivo}

                    log_data.Data.AAvaliacao = New DTO.Avaliacao With {.Data1Periodo = x.Data1Periodo,
                                                                               .Data2Periodo = x.Data2Periodo,
                                                                               .Data3Periodo = x.Data3Periodo,
                                                                       .CreatedBy = x.CreatedBy, .CreatedOn = x.CreatedOn, .ModifiedBy = x.ModifiedBy, .ModifiedOn = x.ModifiedOn}

                    '-------------- funcao auxiliar---INI

                    Dim match_turma = (Not query.Turma.NullOrEmpty() AndAlso Not turma.Designacao.NullOrEmpty() AndAlso turma.Designacao.NormComp2().Contains(query.Turma.NormComp2())) OrElse query.Turma.NullOrEmpty()
                    ' An empty filter matches every entry. A non-empty filter needs a non-empty
                    ' name that contains the filter text after NormComp2 is applied to both, so an
                    ' entry with no name fails any filter that is set.
                    Dim match_anoturma = (Not query.AnoTurma.NullOrEmpty() AndAlso Not ano.NomeAbreviadoParaTurma.NullOrEmpty() AndAlso ano.NomeAbreviadoParaTurma.NormComp2().Contains(query.AnoTurma.NormComp2())) OrElse query.AnoTurma.NullOrEmpty()

                    Dim datas = {x.Data1Periodo, x.Data2Periodo, x.Data3Periodo}.ToList()
                    ' Period dates with a year of 1900 or earlier are treated as unset and
                    ' dropped, so they cannot decide the earliest or latest date.
                    datas.RemoveAll(New Predicate(Of Date)(Function(d) d.Year <= 1900))
                    '-------------- funcao auxiliar---FIM
                    Dim data_min = datas.GetMin(query.DataDe)
                    ' A query date with a year of 1900 or earlier also counts as no lower bound.
                    Dim match_datami As Boolean = query.DataDe.Year <= 1900 OrElse data_min.Date >= query.DataDe.Date
                    Dim data_max = datas.GetMax(query.DataAte)
                    Dim match_datama As Boolean = query.DataAte.Year <= 1900 OrElse data_max.Date <= query.DataAte.Date
                    ' Both bounds must hold. For example, with periods 10 Jan and 5 Apr and a
                    ' query from 1 Jan to 30 Jun, an earliest date of 10 Jan and a latest of 5 Apr
                    ' pass both checks.
                    Dim match_data As Boolean = If(Not match_datami, False, match_datama)
                    If match_turma AndAlso match_anoturma AndAlso match_data Then

                        list.Add(log_data)
                    End If

                Next

            Next

            Return list
        End Function

#Region "DTO"
        ''' <summary>
        ''' ATurma and AAvaliacao are created with the DTO, so GetLog can assign them through
        ''' log_data.Data without null checks.
        ''' </summary>
        Friend Class DTO
            Public Property ATurma As New Turma
            Public Property AAvaliacao As New Avaliacao

            Public Class Turma
                Public Property IdTurma As Integer
                Public Property IdAno As Integer
                Public Property DesignacaoTurma As String
                Public Property Ano As String
                Public Property AnoLectivo As Integer
            End Class

            ''' <summary>
            ''' Inherits BaseDTO, which holds the audit fields that GetLog sets from the stored
            ''' record.
            ''' </summary>
            Public Class Avaliacao
                Inherits BaseDTO
                Public Property Data1Periodo As Date
                Public Property Data2Periodo As Date
                Public Property Data3Periodo As Date
            End Class

        End Class


        Public Class DTOLog
            Implements I
            Private _CreatedBy As String
            Private _CreatedOn As Date
            Private _Data As DTO

            ''' <summary>
            ''' Creating the DTO here keeps Data non-null, which both GetLog and FriendlyID rely on.
            ''' </summary>
            Sub New()
                _Data = New DTO
            End Sub

            Friend ReadOnly Property Data As DTO
                Get
                    Return _Data
                End Get
            End Property

            Public Property CreatedBy As String Implements I.CreatedBy
                Get
                    Return _CreatedBy
                End Get
                Set(value As String)
                    _CreatedBy = value
                End Set
            End Property

            Public Property CreatedOn As Date Implements I.CreatedOn
                Get
                    Return _CreatedOn
                End Get
                Set(value As Date)
                    _CreatedOn = value
                End Set
            End Property

            Public Function FriendlyID() As String Implements I.FriendlyID
                ' The dates are joined with &, so they use the default Date-to-String conversion
                ' of the current culture.
                Dim s As String() = {"Ano-Turma: " & _Data.ATurma.Ano & " - " & _Data.ATurma.DesignacaoTurma, "Data 1º P: " & Data.AAvaliacao.Data1Periodo, "Data 2º P: " & Data.AAvaliacao.Data2Periodo, "Data 3º P: " & Data.AAvaliacao.Data3Periodo}
                Return String.Join(", ", s)
            End Function

            Public Function PrettyPrint() As String Implements I.PrettyPrint
                ' Only the nested DTO is dumped, so CreatedBy, CreatedOn and IP do not appear in
                ' the output.
                Return ServiceStack.Text.TypeSerializer.Dump(_Data)
            End Function

            ''' <summary>
            ''' Set by GetLog from the IP of the log entry.
            ''' </summary>
            Public Property IP As String Implements I.IP
        End Class

#End Region

    End Class
End Namespace
