' Records and searches log entries for a marked evaluation instrument. SetLog turns a DTO into
' JSON and writes it through LogService under a fixed identifier. GetLog reads every log name
' listed for this type and turns each entry back into a DTO. It keeps the entries that match the
' query's teacher, subject, year and class, and wraps each one in a DTOLog with its creator, time
' and IP. DTO holds the teacher, class, subject, instrument and per-student grades, and DTOLog
' formats that payload for display.
Imports MilaLia.Utilizadores
Imports MilaLia.Utilizadores.PerfilItem
Imports MilaLia.Core.Application.Messaging.ServiceStack
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Enums
Imports MilaLia.Avaliacoes.TiposAvaliacao.BaseCem
Imports MilaLia.Core.Extensions
Imports MilaLia.Avaliacoes
Imports ServiceStack.Text
Imports ServiceStack

Namespace EnsinoBasico.Log

    ''' <summary>
    ''' The class has no fields, and each call builds its own LogService, so nothing is shared
    ''' between calls or instances.
    ''' </summary>
    Friend Class InstrumentoDeAvaliacaoMarcado
        Implements ILogType

        ''' <summary>
        ''' These are the four query fields that GetLog filters on, and they should stay in step
        ''' with the ok1 to ok4 checks.
        ''' </summary>
        Public ReadOnly Property Filters() As API.Filtro()
            Get
                Return {API.Filtro.NomeProfessor, API.Filtro.Disciplina, API.Filtro.AnoTurma, API.Filtro.Turma}
            End Get
        End Property

        Public ReadOnly Property LogType() As API.Tipo
            Get
                ' GetLog passes this value to API.ListarTipos, so it decides which stored log
                ' names are read.
                Return API.Tipo.MarcaInstrumentoDeAvaliacao
            End Get
        End Property

        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim results = New List(Of I)
            ' The service gets empty user and IP strings because this path only reads, while
            ' SetLog passes the real caller values.
            Dim logService = New LogService("", "")
            ' Every log name for this type is scanned, and the matches from all of them go into
            ' one list in the order the service returns them.
            For Each log As String In API.ListarTipos(LogType)
                For Each logItem In logService.GetLogWithDetails(log)

                    ' Obj holds the JSON that SetLog wrote, and here it is read back into the same
                    ' DTO shape.
                    Dim LDTO As DTO = logItem.Obj.ToString.FromJson(Of DTO)()

                    ' Each check passes when the query field is empty. Otherwise the stored value
                    ' must be non-empty and, after NormComp2 on both sides, contain the query
                    ' text. So with an empty NomeProfessor query, ok1 is True even for an entry
                    ' with no teacher name.
                    Dim ok1 As Boolean = ((Not StringExt.NullOrEmpty(query.NomeProfessor) AndAlso
                        Not StringExt.NullOrEmpty(LDTO.OProfessor.NomeProfessor) AndAlso
                        StringExt.NormComp2(LDTO.OProfessor.NomeProfessor).Contains(StringExt.NormComp2(query.NomeProfessor))) _
                        OrElse StringExt.NullOrEmpty(query.NomeProfessor))

                    Dim ok2 As Boolean = ((Not StringExt.NullOrEmpty(query.Disciplina) AndAlso
                        Not StringExt.NullOrEmpty(LDTO.ADisciplina.Disciplina) AndAlso
                        StringExt.NormComp2(LDTO.ADisciplina.Disciplina).Contains(StringExt.NormComp2(query.Disciplina))) _
                        OrElse StringExt.NullOrEmpty(query.Disciplina))

                    ' Turma is compared with DesignacaoTurma, while AnoTurma (ok4) is compared
                    ' with Ano, so both can narrow the same class.
                    Dim ok3 As Boolean = ((Not StringExt.NullOrEmpty(query.Turma) AndAlso
                        Not StringExt.NullOrEmpty(LDTO.ATurma.DesignacaoTurma) AndAlso
                        StringExt.NormComp2(LDTO.ATurma.DesignacaoTurma).Contains(StringExt.NormComp2(query.Turma))) _
                        OrElse StringExt.NullOrEmpty(query.Turma))

                    Dim ok4 As Boolean = ((Not StringExt.NullOrEmpty(query.AnoTurma) AndAlso
                        Not StringExt.NullOrEmpty(LDTO.ATurma.Ano) AndAlso
                        StringExt.NormComp2(LDTO.ATurma.Ano).Contains(StringExt.NormComp2(query.AnoTurma))) _
                        OrElse StringExt.NullOrEmpty(query.AnoTurma))

                    ' An entry is kept only when all four checks pass, and the two Continue For
                    ' tests together act as one combined test.
                    If Not (ok1 AndAlso ok2 AndAlso ok3) Then Continue For
                    If Not ok4 Then Continue For

                    ' The creator, time and IP come from the stored log item, not from the
                    ' payload.
                    results.Add(New DTOLog() With {
                            .CreatedBy = logItem.CreatedBy,
                            .CreatedOn = logItem.CreatedOn,
                            .IP = logItem.IP,
                            .Data = LDTO
                        })
                Next
            Next
            Return results
        End Function


        Public Sub SetLog(data As DTO, user As String, ip As String)
            Dim logService = New LogService(user, ip)
            ' The whole DTO, including the OsAlunos grade list, is written as JSON, and GetLog
            ' later reads it back with FromJson.
            logService.SetLog("CAB551B4-0B6D-487A-A113-0ACB0F4D0662", data.ToJson, Nothing, "")
        End Sub

        ''' <summary>
        ''' Each nested object starts with New, so a DTO built in code never has Nothing in
        ''' OProfessor, ATurma, ADisciplina or OInstrumento. GetLog and FriendlyID dereference these
        ''' without checks.
        ''' </summary>
        Friend Class DTO
            Public Property OProfessor As New Professor
            Public Class Professor
                Public Property IdProfessor As Integer
                Public Property NomeProfessor As String
            End Class

            Public Property ATurma As New Turma
            Public Class Turma
                Public Property IdTurma As Integer
                Public Property IdAno As Integer
                Public Property DesignacaoTurma As String
                Public Property Ano As String
                Public Property AnoLectivo As Integer
                ''' <summary>
                ''' FriendlyID prints this Turma value as an integer under "Id Aplicacao", while the
                ''' copy on Disciplina is not shown there.
                ''' </summary>
                Public Property AplicacaoOrigem As AppItem = 2
            End Class

            Public Property ADisciplina As New Disciplina
            Public Class Disciplina
                Public Property IdDisciplina As Integer
                Public Property Disciplina As String
                Public Property TipoDisciplina As String
                Public Property GrupoOpcaoDisciplinar As String
                Public Property IdModulo As Integer
                Public Property AplicacaoOrigem As AppItem = 2
            End Class

            Public Property OInstrumento As New Instrumento
            Public Class Instrumento
                Public Property IDDominio As Integer
                Public Property CodigoInstrumento As Integer
                Public Property DescricaoInstrumento As String
                Public Property Data As Date
                Public Property Observacoes As String
                Public Property Peso As Double
                Public Property IdTipoAvaliacao As Integer
                Public Property IdAnoInstrumento As Integer
            End Class

            ''' <summary>
            ''' There is one entry per student with that student's grade for the instrument, and the
            ''' list starts empty.
            ''' </summary>
            Public Property OsAlunos As New List(Of AlunoENota)
            Public Class AlunoENota

                Public Property IDAluno As Integer
                Public Property Processo As Integer
                Public Property Nome As String
                Public Property ID As Integer
                Public Property IDInstrumentoAvaliar As Integer

                Public Property Numero As Integer
                Public Property DataSituacao As Date
                Public Property Situacao As String

                Public Property Ordem As Integer
                Public Property Nota As String
                Public Property Mencao As String
                Public Property Positiva As Boolean
                Public Property Descricao As String
                Public Property Base As Integer

                ''' <summary>
                ''' GetNotaBaseCem returns this start value for types other than Mencao and
                ''' Qualitativa, and no shown code reads the end value.
                ''' </summary>
                Public Property InicioIntervaloMensaoBaseCem As Double
                Public Property FimIntervaloMensaoBaseCem As Double

                ''' <summary>
                ''' Returns a 0–100 value. A Mencao instrument always gives 0, and a Qualitativa one
                ''' scales Nota (0 when Nota is not a number). Any other type takes the stored start
                ''' of the mention interval. For
                ''' example, Nota "15" in a 0–20 class gives 100 * 15 / 20 = 75.
                ''' </summary>
                Public Function GetNotaBaseCem(idTipoAvaliacao As Integer, turmaNotasZeroVinte As Boolean) As Double
                    If idTipoAvaliacao = TipoAvaliacaoInstrumentos.Mencao.ID Then
                        Return 0
                    ElseIf idTipoAvaliacao = TipoAvaliacaoInstrumentos.Qualitativa.ID Then
                        ' Nota is a String, so it is parsed first. A Nota that is empty or not
                        ' numeric, such as a student not yet graded, gives 0.
                        Dim valorNota As Double
                        If Not Double.TryParse(Nota, valorNota) Then Return 0
                        Return ConversorBaseCem(valorNota, If(turmaNotasZeroVinte, 20, 100))
                    Else
                        Return InicioIntervaloMensaoBaseCem
                    End If
                End Function

                ''' <summary>
                ''' The result is the value scaled to 100, so 8 in base 20 gives 100 * 8 / 20 = 40.
                ''' The zero check returns 0 instead of dividing, though GetNotaBaseCem only passes
                ''' 20 or 100.
                ''' </summary>
                Private Function ConversorBaseCem(ByVal valorConverter As Double, ByVal baseConverter As Integer) As Double
                    If baseConverter = 0 Then Return 0
                    Return (100 * valorConverter) / baseConverter
                End Function
            End Class

        End Class

        ''' <summary>
        ''' Each GetLog result is one of these objects: the stored metadata plus the decoded
        ''' payload.
        ''' </summary>
        Friend Class DTOLog
            Implements I

            Friend Property Data As New DTO
            Public Property CreatedBy As String Implements I.CreatedBy
            Public Property CreatedOn As Date Implements I.CreatedOn
            ''' <summary>
            ''' The text joins fourteen labelled fields with ", ". A Nothing string shows as empty
            ''' because &amp; treats it as "", and the student list is left out.
            ''' </summary>
            Public Function FriendlyID() As String Implements I.FriendlyID
                Return String.Join(", ",
                    {"Id Professor: " & Data.OProfessor.IdProfessor,
                    "Professor: " & Data.OProfessor.NomeProfessor,
                    "Id turma: " & Data.ATurma.IdTurma,
                    "Ano/Turma: " & Data.ATurma.Ano & " - " & Data.ATurma.DesignacaoTurma,
                    "Id disciplina: " & Data.ADisciplina.IdDisciplina,
                    "Disciplina: " & Data.ADisciplina.Disciplina,
                    "Id Modulo: " & Data.ADisciplina.IdModulo,
                    "Id domínio: " & Data.OInstrumento.IDDominio,
                    "Código instrumento: " & Data.OInstrumento.CodigoInstrumento,
                    "Descrição instrumento: " & Data.OInstrumento.DescricaoInstrumento,
                    "Data: " & Data.OInstrumento.Data,
                    "Observações: " & Data.OInstrumento.Observacoes,
                    "Peso: " & Data.OInstrumento.Peso,
                    "Id Aplicacao: " & CInt(Data.ATurma.AplicacaoOrigem)}
                )
            End Function
            Public Function PrettyPrint() As String Implements I.PrettyPrint
                ' Dump from ServiceStack.Text renders the whole DTO, so the OsAlunos grades that
                ' FriendlyID omits appear here.
                Return Data.Dump
            End Function
            Public Property IP As String Implements I.IP

        End Class

    End Class

End Namespace
