' Records and reads changes to a course module's assessment-instrument criteria. SetLog stores a
' DTO as JSON under a fixed key. GetLog reads each stored record back into a DTO and filters it by
' discipline and date range. It then fills in course names in one batch and merges in entries from
' AlteracaoCriteriosCopiarPara. DTOLog wraps each DTO with who, when and from which IP, and
' renders it as a readable summary.
Imports TalroZo.EnsinoBasico.Log
Imports ServiceStack.Text
Imports ServiceStack
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico.Log
Public Class AlteracaoCriteriosProfissional
    Implements ILogType
    ''' <summary>
    ''' Key under which SetLog writes every record of this type.
    ''' </summary>
    Friend Const LogTypeKey As String = "B42E8556-5BBB-4794-93F4-8370B0868C2C"

    Public ReadOnly Property LogType As API.Tipo
        Get
            Return API.Tipo.AlteracaoCriteriosProfissional
        End Get
    End Property

    Public ReadOnly Property Filters As API.Filtro()
        Get
            Return New API.Filtro() {API.Filtro.Disciplina, API.Filtro.IntervaloDatas}
        End Get
    End Property

    Public Class DTO

        Public Sub New()
            ' New instances start with an empty list rather than Nothing, so callers can add
            ' entries straight away.
            Logs = New List(Of LogDominio)
        End Sub

        Public Property Disciplina As String
        Public Property Ano As String
        Public Property IDAno As Integer
        Public Property IDTipoDisciplina As Integer
        Public Property IDGrupoOpcaoDisciplinar As Integer
        Public Property IDDisciplina As Integer
        Public Property Curso As String
        Public Property IDOfertaCursoSelecionado As Integer
        Public Property IDModulo As Integer
        Public Property Modulo As String
        Public Property CodigoModulo As String
        Public Property AnoLectivo As Integer
        Public Property Logs As List(Of LogDominio)

        Public Class LogDominio
            Public Property TimeStamp As DateTime
            Public Property IDDominio As Integer
            Public Property Dominio As String
            Public Property Accao As AccaoDominio
            Public Property CodigoIntrumento As Integer
            Public Property Instrumento As String
            Public Property DescricaoExtra As String

            Public Function PrettyPrint() As String
                ' TrimEnd drops the trailing space left when DescricaoExtra is empty.
                Return $" » {TimeStamp.To_ddmmyyyyhhmmss}, no domínio {Dominio} (id: {IDDominio}): {Enums.GetDescription(Accao)} '{Instrumento}' (id: {CodigoIntrumento}) {DescricaoExtra}".TrimEnd
            End Function

            ''' <summary>
            ''' Shadows hides Object.ToString instead of overriding it, so a call made through an
            ''' Object reference still uses the base implementation.
            ''' </summary>
            Public Shadows Function ToString() As String
                Return PrettyPrint()
            End Function
        End Class

        Public Enum AccaoDominio
            <ComponentModel.Description("Adicionou instrumento")> Adicionou = 0
            <ComponentModel.Description("Apagou instrumento")> Apagou = 1
        End Enum

    End Class

    Friend Class DTOLog
        Implements I

        Friend Property Data As New DTO

        Public Property CreatedBy As String Implements I.CreatedBy
        Public Property CreatedOn As Date Implements I.CreatedOn

        Public Function FriendlyID() As String Implements I.FriendlyID
            ' A header naming the year, discipline, module and course offering comes first. Then
            ' each domain entry follows on its own line, oldest timestamp first.
            Dim s = $"Alterações feitas na disciplina {Data.Ano} » {Data.Disciplina}, módulo {Data.CodigoModulo} » {Data.Modulo} da oferta curso '{Data.Curso}' com o pk {Data.IDOfertaCursoSelecionado}:"
            Return $"{s}{Environment.NewLine}" &
                   $"{String.Join(Environment.NewLine, (From x In Data.Logs Order By x.TimeStamp Select x.PrettyPrint))}"
        End Function

        Public Function PrettyPrint() As String Implements I.PrettyPrint
            ' Dumps the whole DTO, including every entry in Logs, rather than the summary that
            ' FriendlyID builds.
            Return TypeSerializer.Dump(_Data)
        End Function

        Property IP As String Implements I.IP
    End Class

    Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
        Dim o As List(Of I) = New List(Of I)
        Dim s = New LogService("", "")
        Dim listaNova As New List(Of DTO)
        For Each l In API.ListarTipos(Me.LogType)
            For Each j In s.GetLogWithDetails(l)
                ' Obj holds the JSON that SetLog wrote, so it parses back into the same DTO shape.
                Dim js = j.Obj.ToString.FromJson(Of DTO)()
                ' When the query has no discipline, this is True. Otherwise it is True only if the
                ' record has a discipline whose NormComp2 form contains the query's NormComp2
                ' form. A record with an empty discipline is therefore dropped whenever a
                ' discipline filter is given.
                Dim disciplina_ok As Boolean = _
                    If(Not (query.Disciplina.NullOrEmpty OrElse js.Disciplina.NullOrEmpty OrElse
                       Not js.Disciplina.NormComp2.Contains(query.Disciplina.NormComp2)),
                       True, query.Disciplina.NullOrEmpty)
                ' The date filter applies only when both query dates have a year above 1900. For
                ' example, a default DataDe (year 1) disables it. When it applies, at least one
                ' entry in Logs must fall between the two dates.
                Dim data_ok As Boolean = If(query.DataDe.Year > 1900 AndAlso
                                            query.DataAte.Year > 1900 AndAlso js.Logs.Any(Function(x) _
                                            x.TimeStamp.Date.IsBetween(query.DataDe.Date, query.DataAte.Date)),
                                            True, query.DataDe.Year <= 1900 OrElse query.DataAte.Year <= 1900)
                If Not (disciplina_ok AndAlso data_ok) Then
                    Continue For
                End If


                ' Data points to the same js object that goes into listaNova. The Curso values
                ' assigned below therefore appear in this entry's FriendlyID.
                o.Add(New DTOLog With {
                      .CreatedBy = j.CreatedBy,
                      .CreatedOn = j.CreatedOn,
                      .IP = j.IP,
                      .Data = js
                      })
                listaNova.Add(js)
            Next
        Next

        If listaNova.Any Then
            ' Course names are resolved in a single call over the distinct offering ids, not one
            ' call per record.
            Dim listaHash = GLOBAL_.Profissional.ProfissionalCursoService.GetHashNomesCursosNumeroOfertaCurso(listaNova.Select(Function(x) x.IDOfertaCursoSelecionado).Distinct())
            For Each j In listaNova
                j.Curso = listaHash.Try(j.IDOfertaCursoSelecionado, "")
            Next
        End If

        'Adicionar as que estão numa tabela nova
        Dim novos = New AlteracaoCriteriosCopiarPara().GetLog(query, MilaLia.Core.Shared.AppItem.Profissional)
        ' These entries were never run through the filters above, so they are added as GetLog
        ' returned them.
        If novos.Any Then o.AddRange(novos)

        ' Entries from both sources are merged into one list, newest CreatedOn first.
        Return o.OrderByDescending(Function(x) x.CreatedOn)
    End Function

    Public Sub SetLog(data As DTO, user As String, ip As String)
        Dim s = New LogService(user, ip)
        ' The whole DTO, including its Logs list, is stored as one JSON payload.
        s.SetLog(LogTypeKey, data.ToJson, Nothing, "")
    End Sub

End Class
End Namespace
