' Three log types read entries back from LogService, turn each one into a DTOLog that records who
' wrote it, when and from which IP, and return the list for a query. Two of the types also write
' entries. Their SetLog serializes a DTO to JSON and stores it under a fixed key, and GetLog
' parses that JSON back into the same DTO and keeps only the entries that match the query's
' filters. The deleted-transfer type also reads entries stored as SubSonic objects and fills them
' in from related enrolment, student and class records. Each DTOLog renders its data as a one-line
' summary and as a dump.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions
Imports ServiceStack.Text
Imports ServiceStack

Namespace EnsinoBasico.Log


    ''' <summary>
    ''' Merges two sources of deleted enrolment transfers: object snapshots under the keys listed
    ''' for ApagaTransferenciaMatricula, and the JSON entries written by SetLog.
    ''' </summary>
    Class MatriculaTransferidaApagada
        Implements ILogType

        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.ApagaTransferenciaMatricula
            End Get
        End Property

        ''' <summary>
        ''' Of the two sources, only the JSON entries are compared with these filters in GetLog.
        ''' </summary>
        Public ReadOnly Property Filters As API.Filtro()
            Get
                Return {
                    API.Filtro.NumeroProcesso,
                    API.Filtro.NomeAluno,
                    API.Filtro.Turma,
                    API.Filtro.AnoTurma
                }
            End Get
        End Property

        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim l As New List(Of I)
            Dim log As New LogService("", "")
            ' Loaded once before the loops, so each transfer finds its enrolment in memory by
            ' Pk_Matricula instead of reading the log again for every item.
            Dim itemsMatricula = log.GetLogAsSubSonicWithDetails(Of Matricula)("59D36377-1E0F-4DD0-8CC8-F9383DBCF37C")
            For Each item In API.ListarTipos(Me.LogType)
                For Each itemRaw As LogService.LogItem In log.GetLogAsSubSonicWithDetails(Of MatriculaTransferida)(item)
                    Dim obj = CType(itemRaw.Obj, MatriculaTransferida)
                    Dim dto As New DTOLog With {.CreatedBy = itemRaw.CreatedBy, .CreatedOn = itemRaw.CreatedOn, .IP = itemRaw.IP}
                    ' FirstOrDefault yields Nothing when no logged enrolment has this key. The
                    ' student and class fields then stay empty, while the school code and name
                    ' still come from the transfer itself.
                    Dim matriculaItem = itemsMatricula.
                        FirstOrDefault(Function(x) CType(x.Obj, Matricula).Pk_Matricula = obj.Fk_Matricula)
                    Dim matricula As Matricula = If(matriculaItem Is Nothing, Nothing, CType(matriculaItem.Obj, Matricula))
                    dto.Data.CodigoEscola = obj.CodigoEscola
                    dto.Data.NomeEscola = obj.NomeEscola
                    If matricula IsNot Nothing Then
                        ' Student details come from an object built from the enrolment's Fk_Aluno.
                        ' Class details come from Fk_Turma, and the year label comes from that
                        ' class's Fk_Ano.
                        Dim aluno As New DALIDENT.IdentAluno(matricula.Fk_Aluno)
                        dto.Data.NumeroProcesso = aluno.NumeroProcesso
                        dto.Data.NomeAluno = aluno.Nome
                        Dim turma As New Turma(matricula.Fk_Turma)
                        dto.Data.AnoTurma = New DALIDENT.NomeAnoEscolar(turma.Fk_Ano).NomeAbreviadoParaTurma
                        dto.Data.DesignacaoTurma = turma.Designacao
                        dto.Data.AnoLetivo = turma.AnoLectivo
                    End If
                    ' Entries from the snapshot keys are added without being compared with the
                    ' query, unlike the JSON entries in the next loop.
                    l.Add(dto)
                Next itemRaw
            Next item
            For Each itemRaw As LogService.LogItem In log.GetLogWithDetails("5D739DF8-3AEE-4C40-A990-EB5920467398")
                ' Entries under this key hold the JSON that SetLog writes, so they parse back into
                ' DTO.
                Dim obj = itemRaw.Obj.ToString().FromJson(Of DTO)
                ' Zero means no filter. For example, NumeroProcesso 1234 keeps only entries with
                ' 1234, and a negative value matches nothing because both operands are false.
                Dim numeroProcessoMatch = (query.NumeroProcesso > 0 AndAlso obj.NumeroProcesso = query.NumeroProcesso) Or query.NumeroProcesso = 0
                ' Each text filter checks that the query value, after NormComp2, is contained in
                ' the entry value, also after NormComp2. An empty query field matches everything,
                ' and a set query field never matches an entry whose own field is empty.
                Dim nomeMacth = ((Not query.NomeAluno.NullOrEmpty AndAlso Not obj.NomeAluno.NullOrEmpty) AndAlso obj.NomeAluno.NormComp2.Contains(query.NomeAluno.NormComp2)) Or query.NomeAluno.NullOrEmpty
                Dim turmaMacth = ((Not query.Turma.NullOrEmpty AndAlso Not obj.DesignacaoTurma.NullOrEmpty) AndAlso obj.DesignacaoTurma.NormComp2.Contains(query.Turma.NormComp2)) Or query.Turma.NullOrEmpty
                Dim anoTurmaMacth = ((Not query.AnoTurma.NullOrEmpty AndAlso Not obj.AnoTurma.NullOrEmpty) AndAlso obj.AnoTurma.NormComp2.Contains(query.AnoTurma.NormComp2)) Or query.AnoTurma.NullOrEmpty

                ' An entry is kept only when all four tests pass.
                If Not numeroProcessoMatch OrElse Not nomeMacth OrElse Not turmaMacth OrElse Not anoTurmaMacth Then Continue For
                l.Add(New DTOLog With {.CreatedBy = itemRaw.CreatedBy, .CreatedOn = itemRaw.CreatedOn, .IP = itemRaw.IP, .Data = obj})
            Next
            Return l
        End Function

        Friend Class DTO
            Public Property NumeroProcesso As Integer
            Public Property NomeAluno As String
            Public Property DesignacaoTurma As String
            Public Property AnoTurma As String
            Public Property AnoLetivo As Integer
            Public Property CodigoEscola As String
            Public Property NomeEscola As String
        End Class

        ''' <summary>
        ''' Writes the entries that the second loop of GetLog reads. Both use the same key, and DTO
        ''' property names must stay stable for older JSON to load.
        ''' </summary>
        Public Sub SetLog(data As DTO, ByVal user As String, ByVal ip As String)
            Dim log As New LogService(user, ip)
            Dim sData = data.ToJson
            log.SetLog("5D739DF8-3AEE-4C40-A990-EB5920467398", sData, Nothing, "")
        End Sub

        Public Class DTOLog
            Implements I

            Public Property CreatedBy As String Implements I.CreatedBy
            Public Property CreatedOn As Date Implements I.CreatedOn

            ''' <summary>
            ''' Joins the fields into one comma-separated line. For transfers without a matched
            ''' enrolment, the student and class labels still appear, followed by empty or zero
            ''' values.
            ''' </summary>
            Public Function FriendlyID() As String Implements I.FriendlyID
                Return String.Join(", ",
                                   {"Nº processo: " & Me.Data.NumeroProcesso,
                                    "Aluno: " & Me.Data.NomeAluno,
                                    "Ano-Turma: " & Me.Data.AnoTurma & " - " & Me.Data.DesignacaoTurma,
                                    "Codigo escola: " & Me.Data.CodigoEscola,
                                    "Nome escola: " & Me.Data.NomeEscola,
                                    "Ano letivo: " & Me.Data.AnoLetivo
                                    })
            End Function

            Public Function PrettyPrint() As String Implements I.PrettyPrint
                Return _Data.Dump()
            End Function

            ''' <summary>
            ''' Starts as a new DTO, so GetLog can set fields on it directly without creating one
            ''' first.
            ''' </summary>
            Friend Property Data As New DTO
            Public Property IP As String Implements I.IP
        End Class
    End Class

    ''' <summary>
    ''' Reads snapshots of deleted vocational qualification modules and filters them by the date of
    ''' the module's grade.
    ''' </summary>
    Class ModuloDaHabilitacaoVocacionalApagado
        Implements ILogType

        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.ApagaModuloDaHabilitacaoDoVocacional
            End Get
        End Property

        Public ReadOnly Property Filters As API.Filtro()
            Get
                Return {API.Filtro.IntervaloDatas}
            End Get
        End Property

        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim l As New List(Of I)
            Dim log As New LogService("", "")
            For Each item In API.ListarTipos(Me.LogType)
                For Each itemRaw As LogService.LogItem In log.GetLogAsSubSonicWithDetails(Of DALIDENT.HabilitacaoVocacionalModulo)(item)
                    Dim obj As DALIDENT.HabilitacaoVocacionalModulo = CType(itemRaw.Obj, DALIDENT.HabilitacaoVocacionalModulo)
                    Dim dto As New DTOLog With {.CreatedBy = itemRaw.CreatedBy, .CreatedOn = itemRaw.CreatedOn, .IP = itemRaw.IP}
                    ' The module copy is built before the date test, so a rejected entry just
                    ' discards it.
                    dto.Data.OModulo = New DTO.Modulo() With {
                        .IdHabilitacaoVocacionalDisciplina = obj.Fk_HabilitacaoVocacionalDisciplina,
                        .IdModulo = obj.Fk_Modulo,
                        .NomeModulo = obj.NomeModulo,
                        .NotaModulo = obj.NotaModulo,
                        .DataNotaModulo = obj.DataNotaModulo,
                        .IdAno = obj.Fk_Ano,
                        .Ano = obj.Ano,
                        .RegistoManual = obj.RegistoManual}
                    ' 1900-01-01 is the fallback when DataNotaModulo does not parse as a date. In
                    ' the query, a year of 1900 or earlier marks a bound as unset.
                    Dim dt As Date = New Date(1900, 1, 1)
                    If (IsDate(obj.DataNotaModulo)) Then
                        dt = CDate(obj.DataNotaModulo)
                    End If
                    ' The grade date decides only when both bounds are set. With DataDe 2020-01-01
                    ' and DataAte 2020-12-31, a grade dated 2021-03-05 is dropped. If only DataDe
                    ' is set, the inner If yields DataAte.Year <= 1900, which is True, and with no
                    ' DataDe it yields True, so every entry is kept in those cases.
                    Dim dateMacth = If(
                       (query.DataDe.Year > 1900 AndAlso query.DataAte.Year > 1900 AndAlso dt.Date.IsBetween(query.DataDe.Date, query.DataAte.Date)),
                       True,
                       If(
                            query.DataDe.Year > 1900, query.DataAte.Year <= 1900, True
                        )
                    )

                    If Not dateMacth Then Continue For

                    l.Add(dto)
                Next
            Next
            Return l
        End Function

        Friend Class DTO
            Public Property OModulo As Modulo = New Modulo

            Public Class Modulo
                Inherits BaseDTO
                Public Property IdHabilitacaoVocacionalDisciplina As Integer
                Public Property IdModulo As Integer
                Public Property NomeModulo As String
                Public Property NotaModulo As String
                Public Property DataNotaModulo As String
                Public Property RegistoManual As Boolean
                Public Property IdAno As Integer
                Public Property Ano As String
            End Class
        End Class

        Public Class DTOLog
            Implements I

            Public Property CreatedBy As String Implements I.CreatedBy
            Public Property CreatedOn As Date Implements I.CreatedOn
            ''' <summary>
            ''' Joins the module fields into one comma-separated line for listing.
            ''' </summary>
            Public Function FriendlyID() As String Implements I.FriendlyID
                Return String.Join(", ",
                            {
                            "Id módulo: " & Me.Data.OModulo.IdModulo,
                            "Módulo: " & Me.Data.OModulo.NomeModulo,
                            "Data da nota ao módulo: " & Me.Data.OModulo.DataNotaModulo,
                            "Nota do módulo" & Me.Data.OModulo.NotaModulo,
                            "Resgisto manual: " & Me.Data.OModulo.RegistoManual
                            })
            End Function
            Public Function PrettyPrint() As String Implements I.PrettyPrint
                Return _Data.Dump()
            End Function

            ''' <summary>
            ''' Backing field for the read-only Data property, which PrettyPrint dumps directly.
            ''' </summary>
            Private _Data As DTO = New DTO
            Friend ReadOnly Property Data As DTO
                Get
                    Return _Data
                End Get
            End Property

            Public Property IP As String Implements I.IP
        End Class
    End Class

    ''' <summary>
    ''' Lists changes of level and year on enrolments, written by SetLog as JSON and filtered by
    ''' class designation and year.
    ''' </summary>
    Class NiveisEAnosAlteradosNaMatricula
        Implements ILogType

        Public ReadOnly Property Filters As API.Filtro()
            Get
                Return {API.Filtro.AnoTurma, API.Filtro.Turma}
            End Get
        End Property

        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.AlteraNiveisEAnosNasMatriculas
            End Get
        End Property

        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim l As New List(Of I)
            Dim log As New LogService("", "")
            For Each item In API.ListarTipos(Me.LogType)
                For Each itemRaw As LogService.LogItem In log.GetLogWithDetails(item)
                    ' Every key for this type is read as JSON text and parsed into DTO, so entries
                    ' must have been written in this shape.
                    Dim obj = itemRaw.Obj.ToString().FromJson(Of DTO)
                    Dim turmaMacth = ((Not query.Turma.NullOrEmpty AndAlso Not obj.DesignacaoTurma.NullOrEmpty) AndAlso obj.DesignacaoTurma.NormComp2.Contains(query.Turma.NormComp2)) Or query.Turma.NullOrEmpty
                    ' The AnoTurma query field is compared with the entry's Ano. It uses the same
                    ' rule as the class filter: an empty query matches all, otherwise a substring
                    ' match after NormComp2.
                    Dim anoTurmaMacth = ((Not query.AnoTurma.NullOrEmpty AndAlso Not obj.Ano.NullOrEmpty) AndAlso obj.Ano.NormComp2.Contains(query.AnoTurma.NormComp2)) Or query.AnoTurma.NullOrEmpty
                    If Not turmaMacth OrElse Not anoTurmaMacth Then Continue For
                    l.Add(New DTOLog With {.CreatedBy = itemRaw.CreatedBy, .CreatedOn = itemRaw.CreatedOn, .IP = itemRaw.IP, .Data = obj})
                Next
            Next
            Return l
        End Function

        ''' <summary>
        ''' Stores the DTO as JSON. GetLog reads it back with FromJson(Of DTO), so renaming DTO
        ''' properties would leave older entries' fields empty.
        ''' </summary>
        Public Sub SetLog(data As DTO, ByVal user As String, ByVal ip As String)
            Dim log As New LogService(user, ip)
            Dim sData = data.ToJson
            log.SetLog("3C9D57F9-4C02-4F8C-9F0E-953210683021", sData, Nothing, "")
        End Sub

        Friend Class DTO
            Public Property IdTurma As Integer
            Public Property DesignacaoTurma As String
            Public Property IdAno As Integer
            Public Property Ano As String
        End Class

        Friend Class DTOLog
            Implements I

            Public Property CreatedBy As String Implements I.CreatedBy
            Public Property CreatedOn As Date Implements I.CreatedOn

            Public Sub New()

            End Sub

            ''' <summary>
            ''' Puts the class id, the year-and-designation label and the year id on one
            ''' comma-separated line.
            ''' </summary>
            Public Function FriendlyID() As String Implements I.FriendlyID
                Return String.Join(", ", {
                    "Id turma: " & Me.Data.IdTurma,
                    "Ano-Turma: " & Me.Data.Ano & " - " & Me.Data.DesignacaoTurma,
                    "Id ano: " & Me.Data.IdAno
                })
            End Function

            Public Function PrettyPrint() As String Implements I.PrettyPrint
                Return _Data.Dump
            End Function

            ''' <summary>
            ''' Replaced by the parsed DTO through the object initializer in GetLog.
            ''' </summary>
            Friend Property Data As New DTO
            Public Property IP As String Implements I.IP
        End Class
    End Class
End Namespace
