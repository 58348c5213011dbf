' Turns the log entries stored under each type that API.ListarTipos gives for
' API.Tipo.ApagaFichaApoio into DTOLog objects. For each entry, GetLog takes the FichaApoio record
' it carries and looks up the student, support teacher and subject from that record's foreign
' keys. It copies all of this into a DTO snapshot and then filters it against the query. DTOLog
' then exposes the event's author, time and IP through interface I, with FriendlyID giving a
' one-line summary and PrettyPrint a full dump of the snapshot.
Imports System.Web
Imports MilaLia.Core.Extensions
Imports ServiceStack.Text
Imports TalroZo.EnsinoBasico.Log

Namespace EnsinoBasico.Log
    Friend Class FichaApoioApagada
        Implements ILogType

#Region "Interface Methods"
        ''' <summary>
        ''' Qual o tipo de log ?
        ''' </summary>
        Public ReadOnly Property LogType() As API.Tipo
            Get
                Return API.Tipo.ApagaFichaApoio
            End Get
        End Property

        ''' <summary>
        ''' Quais os filtros que este log suporta
        ''' </summary>
        Public ReadOnly Property Filters() As API.Filtro()
            Get
                ' These are the four query fields GetLog checks, and each is compared with data
                ' looked up for the record, not with the log entry's own fields.
                Return {API.Filtro.NumeroProcesso, API.Filtro.NomeAluno, API.Filtro.NomeProfessor, API.Filtro.Disciplina}
            End Get
        End Property

        ''' <summary>
        ''' Obtem os logs
        ''' </summary>
        ''' <param name="query">Os filtros aplicados à procura desta informação</param>
        ''' <returns>Uma coleção de :I</returns>
        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim resultado As New List(Of I)
            Dim ls As New LogService("", "")
            ' There is one pass per type string, and nothing removes an entry that comes back
            ' under more than one type.
            For Each type As String In API.ListarTipos(LogType)
                'primeiro vemos as logs no sistema de logs
                For Each item As LogService.LogItem In ls.GetLogAsSubSonicWithDetails(Of GalmelioDal.DALENSINOBASICO.FichaApoio)(type)
                    ' DirectCast throws if an item's Obj is not a FichaApoio, which ends the whole
                    ' call instead of skipping that entry.
                    Dim objApoio = DirectCast(item.Obj, GalmelioDal.DALENSINOBASICO.FichaApoio)

                    ' Author, time and IP come from the log event; the ficha's own
                    ' CreatedBy/ModifiedOn are copied separately into AFicha below.
                    Dim logDto = New DTOLog With {.CreatedBy = (item.CreatedBy), .CreatedOn = (item.CreatedOn), .IP = (item.IP)}


                    ' Three DAL objects are built per entry from the ficha's foreign keys, and
                    ' their names feed both the DTO and the filters further down.
                    Dim identAluno As New GalmelioDal.DALIDENT.IdentAluno(objApoio.Fk_Aluno)
                    logDto.Data.OAluno = New DTO.Aluno With {.IdAluno = objApoio.Fk_Aluno, .NumeroProcesso = identAluno.NumeroProcesso, .NomeAluno = identAluno.Nome}


                    Dim idProfessorApoio As New GalmelioDal.DALIDENT.Professor(objApoio.Fk_ProfessorApoio)
                    logDto.Data.OProfessor = New DTO.Professor With {.idProfessorApoio = objApoio.Fk_ProfessorApoio, .NomeProfessorApoio = idProfessorApoio.Nome}

                    Dim objDisciplina As New GalmelioDal.DALENSINOBASICO.Disciplina(objApoio.Fk_Disciplina)
                    logDto.Data.ADisciplina = New DTO.Disciplina With {.IdDisciplina = objApoio.Fk_Disciplina, .NomeDisciplina = objDisciplina.NomeExtenso}

                    ' Each nullable date is copied only when its HasValue flag is set and is
                    ' otherwise stored as Nothing, so an unset date does not show up as a default
                    ' DateTime.
                    logDto.Data.AFicha = New DTO.FichaApoio With {.IdFichaApoio = (objApoio.Pk_FichaApoio), .AnoLectivo = (objApoio.AnoLectivo), .EstadoFicha = (objApoio.EstadoFicha),
                                                                .PropostoEm = If(objApoio.PropostoEmHasValue, objApoio.PropostoEm, CType(Nothing, DateTime?)),
                                                                .AvaliadoEm = If(objApoio.AvaliadoEmHasValue, objApoio.AvaliadoEm, CType(Nothing, DateTime?)),
                                                                .AceiteEm = If(objApoio.AceiteEmHasValue, objApoio.AceiteEm, CType(Nothing, DateTime?)),
                                                                .IniciadoEm = If(objApoio.IniciadoEmHasValue, objApoio.IniciadoEm, CType(Nothing, DateTime?)),
                                                                .TerminadoEm = If(objApoio.TerminadoEmHasValue, objApoio.TerminadoEm, CType(Nothing, DateTime?)),
                                                                .JustifcacaoProfessor = (objApoio.JustifcacaoProfessor),
                                                                .JustifcacaoDirectorTurma = (objApoio.JustifcacaoDirectorTurma), .JustifcacaoExecutivo = (objApoio.JustifcacaoExecutivo), .CreatedBy = (objApoio.CreatedBy), .CreatedOn = (objApoio.CreatedOn), .ModifiedBy = (objApoio.ModifiedBy), .ModifiedOn = (objApoio.ModifiedOn)}

                    ' A query number of 0 turns this filter off, a positive one must equal the
                    ' student's number exactly (123 keeps only number 123), and a negative one
                    ' matches nothing.
                    Dim validoNumeroProcesso As Boolean = (query.NumeroProcesso > 0 AndAlso identAluno.NumeroProcesso = query.NumeroProcesso) OrElse query.NumeroProcesso = 0
                    ' For text filters, an empty query value passes; otherwise both strings go
                    ' through StringExt.NormComp2 and the record passes when the looked-up name
                    ' contains the query as a substring. A record with an empty name fails any
                    ' non-empty query.
                    Dim validoNomeAluno As Boolean = ((Not StringExt.NullOrEmpty(query.NomeAluno) AndAlso Not StringExt.NullOrEmpty(identAluno.Nome) AndAlso StringExt.NormComp2(identAluno.Nome).Contains(StringExt.NormComp2(query.NomeAluno))) OrElse StringExt.NullOrEmpty(query.NomeAluno))
                    ' The same text rule, applied to the support teacher's name.
                    Dim validoNomeProfessor As Boolean = ((Not StringExt.NullOrEmpty(query.NomeProfessor) AndAlso Not StringExt.NullOrEmpty(idProfessorApoio.Nome) AndAlso StringExt.NormComp2(idProfessorApoio.Nome).Contains(StringExt.NormComp2(query.NomeProfessor))) OrElse StringExt.NullOrEmpty(query.NomeProfessor))
                    ' The same text rule, applied to the subject's full name (NomeExtenso).
                    Dim validoDisciplina As Boolean = ((Not StringExt.NullOrEmpty(query.Disciplina) AndAlso Not StringExt.NullOrEmpty(objDisciplina.NomeExtenso) AndAlso StringExt.NormComp2(objDisciplina.NomeExtenso).Contains(StringExt.NormComp2(query.Disciplina))) OrElse StringExt.NullOrEmpty(query.Disciplina))

                    ' All four filters must pass, and kept entries stay in the order the log
                    ' service returned them within each type.
                    If ((validoNumeroProcesso AndAlso validoNomeAluno) AndAlso validoNomeProfessor) AndAlso validoDisciplina Then
                        resultado.Add(logDto)
                    End If
                Next
            Next
            Return resultado
        End Function
#End Region

#Region "DTOS"
        ''' <summary>
        ''' This is the snapshot payload held in DTOLog.Data and dumped by PrettyPrint. Every nested
        ''' object starts non-null, so FriendlyID can read its fields without null checks.
        ''' </summary>
        Friend Class DTO
            Public Property OAluno As DTO.Aluno = New DTO.Aluno
            Public Property OProfessor As DTO.Professor = New DTO.Professor
            Public Property ADisciplina As DTO.Disciplina = New DTO.Disciplina
            Public Property AFicha As DTO.FichaApoio = New DTO.FichaApoio

            Public Class Aluno
                Public Property IdAluno As Integer
                Public Property NumeroProcesso As Integer
                Public Property NomeAluno As String
            End Class

            Public Class Professor
                Public Property idProfessorApoio As Integer
                Public Property NomeProfessorApoio As String
            End Class

            Public Class Disciplina
                Public Property IdDisciplina As Integer
                Public Property NomeDisciplina As String
            End Class

            ''' <summary>
            ''' This is a copy of the FichaApoio record's fields, with dates nullable to match the
            ''' record's HasValue flags.
            ''' </summary>
            Public Class FichaApoio
                Inherits BaseDTO

                'Estado da ficha
                Public Property IdFichaApoio As Integer
                Public Property AnoLectivo As Integer
                Public Property EstadoFicha As String
                'Datas
                Public Property PropostoEm As DateTime?
                Public Property AvaliadoEm As DateTime?
                Public Property AceiteEm As DateTime?

                'Justificações
                Public Property JustifcacaoProfessor As String
                Public Property JustifcacaoDirectorTurma As String
                Public Property JustifcacaoExecutivo As String

                Public Property TerminadoEm As DateTime?
                Public Property AprovadoExecutivo As String

                Public Property IniciadoEm() As DateTime?
            End Class
        End Class
#End Region

        ''' <summary>
        ''' This is the entry type returned through interface I, where CreatedBy, CreatedOn and IP
        ''' describe the log event and Data describes the ficha.
        ''' </summary>
        Public Class DTOLog
            Implements I

            ''' <summary>
            ''' A DTO instance is created once per DTOLog; GetLog fills its sub-objects through this
            ''' property, while FriendlyID and PrettyPrint read the backing field _Data.
            ''' </summary>
            Friend ReadOnly Property Data As New DTO
            Private _CreatedBy As String
            Public Property CreatedBy As String Implements I.CreatedBy
                Get
                    Return _CreatedBy
                End Get
                Set(ByVal value As String)
                    Me._CreatedBy = value
                End Set
            End Property

            Private _CreatedOn As Date
            Public Property CreatedOn As Date Implements I.CreatedOn
                Get
                    Return _CreatedOn
                End Get
                Set(ByVal value As Date)
                    _CreatedOn = value
                End Set
            End Property

            Public Function FriendlyID() As String Implements I.FriendlyID
                ' This joins five labelled values with ", ", e.g. "Nº Processo: 123, Aluno: …,
                ' Estado da ficha: …". A Nothing value leaves just its label, because & treats
                ' Nothing as an empty string.
                Return String.Join(", ",
                                              "Nº Processo: " & _Data.OAluno.NumeroProcesso,
                                              "Aluno: " & _Data.OAluno.NomeAluno,
                                              "Professor: " & _Data.OProfessor.NomeProfessorApoio,
                                              "Disciplina: " & _Data.ADisciplina.NomeDisciplina,
                                              "Estado da ficha: " & _Data.AFicha.EstadoFicha)
            End Function

            Public Function PrettyPrint() As String Implements I.PrettyPrint
                ' Dump is the ServiceStack.Text extension that renders the whole Data object graph
                ' as readable text.
                Return _Data.Dump
            End Function

            Private _IP As String
            Public Property IP As String Implements I.IP
                Get
                    Return _IP
                End Get
                Set(value As String)
                    _IP = value
                End Set
            End Property
        End Class

    End Class
End Namespace
