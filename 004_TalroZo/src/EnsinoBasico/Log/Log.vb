' Turns stored audit-log entries for changed Horario records and saved RegistoExame records into
' display objects that a log viewer can filter and print. Each outer class names its log category
' and the query filters it honours. Its GetLog asks a LogService for every logged record snapshot
' under each type code from API.ListarTipos, and loads the related records named by the snapshot's
' foreign keys. It copies the values into a nested DTO held by a DTOLog, and keeps the entry only
' when it passes every filter set in the query. The DTOLog gives callers a one-line summary
' through FriendlyID and a full text dump through PrettyPrint.
Imports Newtonsoft.Json
Imports MilaLia.Core.Extensions
Imports SubSonic
Imports DTable = InovarDal

Namespace EnsinoBasico.Log

    ''' <summary>
    ''' Horário
    ''' </summary>
    Friend Class EventosAlterados
        Implements ILogType

        ''' <summary>
        ''' Log category read by this class; GetLog passes it to API.ListarTipos and queries the
        ''' service once per resulting type code.
        ''' </summary>
        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.AlteraEvento
            End Get
        End Property

        ''' <summary>
        ''' GetLog reads exactly these four query fields (NomeProfessor, AnoTurma, Turma,
        ''' Disciplina) and ignores the rest of the query.
        ''' </summary>
        Public ReadOnly Property Filters As API.Filtro()
            Get
                Return {API.Filtro.NomeProfessor, API.Filtro.AnoTurma, API.Filtro.Turma, API.Filtro.Disciplina}
            End Get
        End Property

        ''' <summary>
        ''' Each logged Horario snapshot becomes a DTOLog carrying the log item's author, time and
        ''' IP plus names resolved from the snapshot's foreign keys. The lookups run for every item
        ''' before filtering, because the filters compare resolved names rather than stored ids.
        ''' </summary>
        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim Lista As New List(Of I)
            Dim serv As New LogService("", "")

            For Each TYP In API.ListarTipos(LogType)
                ' Each item pairs the stored record (Obj) with the log metadata copied into the
                ' entry just below.
                For Each item In serv.GetLogAsSubSonicWithDetails(Of DTable.DALIDENT.Horario)(TYP)
                    Dim ia As DTable.DALIDENT.Horario = item.Obj

                    Dim entrada As New DTOLog()
                    entrada.CreatedBy = item.CreatedBy
                    entrada.CreatedOn = item.CreatedOn
                    entrada.IP = item.IP

                    'Professor
                    Dim op As New DTable.DALIDENT.Professor(ia.Fk_Professor)
                    ' The id comes from the snapshot but the name from the Professor record loaded
                    ' now, so old entries show the professor's current name.
                    entrada.Data.OProfessor.IdProfessor = ia.Fk_Professor
                    entrada.Data.OProfessor.NomeProfessor = op.Nome

                    'Turma e Ano
                    Dim t As New DTable.DALENSINOBASICO.Turma(ia.Fk_Turma)
                    ' The school-year name is reached through the Turma's Fk_Ano, which is why the
                    ' Turma is loaded first.
                    Dim nae As New DTable.DALIDENT.NomeAnoEscolar(t.Fk_Ano)
                    entrada.Data.ATurma.IdTurma = ia.Fk_Turma
                    entrada.Data.ATurma.DesignacaoTurma = t.Designacao
                    entrada.Data.ATurma.Ano = nae.NomeAbreviadoParaTurma

                    'Disciplina
                    Dim dis As New DTable.DALENSINOBASICO.Disciplina(ia.Fk_Disciplina)
                    entrada.Data.ADisciplina.IdDisciplina = ia.Fk_Disciplina
                    entrada.Data.ADisciplina.NomeDisciplina = dis.NomeExtenso

                    ' Each filter has the form (query field set and related value set and
                    ' normalized value contains normalized query) or query field empty. An empty
                    ' field lets every entry through, while a set field also rejects entries whose
                    ' related value is empty. The empty Then branch lets matching entries fall
                    ' through to the code after End If.
                    If ((Not query.NomeProfessor.NullOrEmpty() AndAlso Not op.Nome.NullOrEmpty() AndAlso op.Nome.NormComp2().Contains(query.NomeProfessor.NormComp2())) OrElse query.NomeProfessor.NullOrEmpty()) _
                        AndAlso ((Not query.Turma.NullOrEmpty() AndAlso Not t.Designacao.NullOrEmpty() AndAlso t.Designacao.NormComp2().Contains(query.Turma.NormComp2())) OrElse query.Turma.NullOrEmpty()) _
                        AndAlso ((Not query.AnoTurma.NullOrEmpty() AndAlso Not nae.NomeAbreviadoParaTurma.NullOrEmpty() AndAlso nae.NomeAbreviadoParaTurma.NormComp2().Contains(query.AnoTurma.NormComp2())) OrElse query.AnoTurma.NullOrEmpty()) _
                        AndAlso ((Not query.Disciplina.NullOrEmpty() AndAlso Not dis.NomeExtenso.NullOrEmpty() AndAlso dis.NomeExtenso.NormComp2().Contains(query.Disciplina.NormComp2())) OrElse query.Disciplina.NullOrEmpty()) Then
                    Else
                        ' Skips to the next log item, so the Horario fields below are filled only
                        ' for entries that are kept.
                        Continue For
                    End If

                    'Horario
                    entrada.Data.OHorario.Dia = ia.Dia
                    entrada.Data.OHorario.HoraInicio = ia.HoraInicio
                    entrada.Data.OHorario.HoraTermo = ia.HoraTermo
                    entrada.Data.OHorario.IdSala = ia.Fk_Sala
                    ' These are the record's own audit fields from BaseDTO, kept apart from the
                    ' entry's CreatedBy and CreatedOn, which come from the log item.
                    entrada.Data.OHorario.CreatedBy = ia.CreatedBy
                    entrada.Data.OHorario.CreatedOn = ia.CreatedOn
                    entrada.Data.OHorario.ModifiedBy = ia.ModifiedBy
                    entrada.Data.OHorario.ModifiedOn = ia.ModifiedOn

                    Lista.Add(entrada)

                Next
            Next

            ' Entries stay in the order the type codes and the service yield them; nothing here
            ' sorts them.
            Return Lista
        End Function

        ''' <summary>
        ''' Display shape of one snapshot; every child object is created with its parent, so GetLog
        ''' assigns into them directly.
        ''' </summary>
        Friend Class DTO
            Public Property OHorario As New DTO.Horario()
            Public Property OProfessor As New DTO.Professor()
            Public Property ATurma As New DTO.Turma()
            Public Property ADisciplina As New DTO.Disciplina()

            Public Class Professor
                Public Property IdProfessor As Integer
                Public Property NomeProfessor As String
            End Class

            Public Class Turma
                Public Property IdTurma As Integer
                Public Property DesignacaoTurma As String
                Public Property Ano As String
            End Class

            Public Class Disciplina
                Public Property IdDisciplina As Integer
                Public Property NomeDisciplina As String
            End Class

            Public Class Horario
                Inherits BaseDTO
                Public Property Dia As Date
                Public Property HoraInicio As String
                Public Property HoraTermo As String
                Public Property IdSala As Integer
            End Class
        End Class

        ''' <summary>
        ''' Entry handed back through interface I; its DTO exists from construction and is only
        ''' filled in place through Data.
        ''' </summary>
        Public Class DTOLog
            Implements I

            Private _Data As New DTO()

            Friend ReadOnly Property Data As DTO
                Get
                    Return _Data
                End Get
            End Property

            Public Property CreatedBy As String Implements I.CreatedBy
            Public Property CreatedOn As Date Implements I.CreatedOn

            ''' <summary>
            ''' Joins labelled fields with ", "; Dia and IdSala are turned into text by the &amp;
            ''' operator, so the date's format follows VB's Date-to-String conversion.
            ''' </summary>
            Public Function FriendlyID() As String Implements I.FriendlyID
                Return [String].Join(", ",
                                     "Professor: " & _Data.OProfessor.NomeProfessor,
                                     "Ano-Turma: " & _Data.ATurma.Ano & " - " & _Data.ATurma.DesignacaoTurma,
                                     "Disciplina: " & _Data.ADisciplina.NomeDisciplina,
                                     "Dia: " & _Data.OHorario.Dia,
                                     "Hora início: " & _Data.OHorario.HoraInicio,
                                     "Hora termo: " & _Data.OHorario.HoraTermo,
                                     "Id da sala: " & _Data.OHorario.IdSala)
            End Function

            Public Function PrettyPrint() As String Implements I.PrettyPrint
                ' ServiceStack's TypeSerializer.Dump renders the whole nested DTO as readable
                ' text, so properties added to the DTO show up here without changes.
                Return ServiceStack.Text.TypeSerializer.Dump(_Data)
            End Function

            Public Property IP As String Implements I.IP
        End Class
    End Class

    ''' <summary>
    ''' Same pipeline as EventosAlterados, applied to logged RegistoExame snapshots: it resolves
    ''' aluno, disciplina and nível de ensino, then filters by process number, student name,
    ''' discipline and date range.
    ''' </summary>
    Friend Class ExameGravado
        Implements ILogType

        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.GravaExame
            End Get
        End Property

        Public ReadOnly Property Filters As API.Filtro()
            Get
                ' IntervaloDatas corresponds to the DataDe and DataAte fields that GetLog tests.
                Return {API.Filtro.NumeroProcesso, API.Filtro.NomeAluno, API.Filtro.Disciplina, API.Filtro.IntervaloDatas}
            End Get
        End Property

        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim Lista As New List(Of I)
            Dim serv As New LogService("", "")

            For Each TYP In API.ListarTipos(LogType)
                For Each item In serv.GetLogAsSubSonicWithDetails(Of DTable.DALENSINOBASICO.RegistoExame)(TYP)
                    Dim ia As DTable.DALENSINOBASICO.RegistoExame = item.Obj

                    Dim entrada As New DTOLog()
                    entrada.CreatedBy = item.CreatedBy
                    entrada.CreatedOn = item.CreatedOn
                    entrada.IP = item.IP

                    'Aluno
                    Dim oa As New DTable.DALIDENT.IdentAluno(ia.Fk_Aluno)
                    entrada.Data.OAluno.IdAluno = ia.Fk_Aluno
                    entrada.Data.OAluno.NomeAluno = oa.Nome
                    entrada.Data.OAluno.AlunoExterno = ia.AlunoExterno
                    ' The process-number filter compares against this value, taken from the
                    ' IdentAluno record loaded now rather than from the snapshot.
                    entrada.Data.OAluno.NumeroProcesso = oa.NumeroProcesso

                    'Disciplina
                    Dim oDisc As New DTable.DALENSINOBASICO.Disciplina(ia.Fk_Disciplina)
                    entrada.Data.ADisciplina.IdDisciplina = ia.Fk_Disciplina
                    entrada.Data.ADisciplina.NomeDisciplina = oDisc.NomeExtenso

                    'Nivelo de Ensino
                    Dim nil As New DTable.DALMISI.NivelEnsino(ia.Fk_NivelEnsino)

                    'Exame
                    entrada.Data.OExame.AnoLectivo = ia.AnoLectivo
                    entrada.Data.OExame.DataExame = ia.DataExame
                    entrada.Data.OExame.IdNivelEnsino = ia.Fk_NivelEnsino
                    entrada.Data.OExame.NotaExame1Fase = ia.NotaExame1Fase
                    entrada.Data.OExame.NotaExame2Fase = ia.NotaExame2Fase
                    ' Only the Designacao of the NivelEnsino loaded from Fk_NivelEnsino is kept,
                    ' next to its id.
                    entrada.Data.OExame.NivelEnsino = nil.Designacao
                    entrada.Data.OExame.CreatedBy = ia.CreatedBy
                    entrada.Data.OExame.CreatedOn = ia.CreatedOn
                    entrada.Data.OExame.ModifiedBy = ia.ModifiedBy
                    entrada.Data.OExame.ModifiedOn = ia.ModifiedOn


                    ' NumeroProcesso 0 disables that test, a positive value needs an exact match,
                    ' and a negative value matches nothing. Name and discipline use the same
                    ' set-or-empty containment test as EventosAlterados. For dates, a year of 1900
                    ' or earlier counts as unset; a default Date has year 1. With both bounds
                    ' unset, or only one set, the date test passes. Only with both set is
                    ' DataExame's date checked by IsBetween against the two bound dates, times
                    ' dropped.
                    If ((query.NumeroProcesso > 0 AndAlso oa.NumeroProcesso = query.NumeroProcesso) OrElse query.NumeroProcesso = 0) _
                            AndAlso ((Not query.NomeAluno.NullOrEmpty() AndAlso Not oa.Nome.NullOrEmpty() AndAlso oa.Nome.NormComp2().Contains(query.NomeAluno.NormComp2())) OrElse query.NomeAluno.NullOrEmpty()) _
                            AndAlso ((Not query.Disciplina.NullOrEmpty() AndAlso Not oDisc.NomeExtenso.NullOrEmpty() AndAlso oDisc.NomeExtenso.NormComp2().Contains(query.Disciplina.NormComp2())) OrElse query.Disciplina.NullOrEmpty()) _
                            AndAlso ((query.DataDe.Year > 1900 AndAlso query.DataAte.Year <= 1900 OrElse query.DataAte.Year > 1900 AndAlso query.DataDe.Year <= 1900 OrElse ia.DataExame.Date.IsBetween(query.DataDe.Date, query.DataAte.Date)) OrElse (query.DataDe.Year <= 1900 AndAlso query.DataAte.Year <= 1900)) Then
                    Else
                        ' Rejected entries are dropped even though their exam fields were already
                        ' filled above.
                        Continue For
                    End If

                    Lista.Add(entrada)

                Next
            Next

            ' Entries stay in the order the type codes and the service yield them.
            Return Lista
        End Function

        ''' <summary>
        ''' Display shape of one exam snapshot; child objects are created with the parent so GetLog
        ''' can assign into them directly.
        ''' </summary>
        Friend Class DTO
            Public Property OAluno As New DTO.Aluno()
            Public Property ADisciplina As New DTO.Disciplina()
            Public Property OExame As New DTO.Exame()

            Public Class Aluno
                Public Property IdAluno As Integer
                Public Property NomeAluno As String
                Public Property AlunoExterno As Boolean
                Public Property NumeroProcesso As Integer
            End Class

            Public Class Disciplina
                Public Property IdDisciplina As Integer
                Public Property NomeDisciplina As String
            End Class

            Public Class Exame
                Inherits BaseDTO
                Public Property NotaExame1Fase As Integer
                Public Property NotaExame2Fase As Integer
                Public Property DataExame As Date
                Public Property AnoLectivo As Integer
                Public Property IdNivelEnsino As Integer
                Public Property NivelEnsino As String
            End Class
        End Class

        Public Class DTOLog
            Implements I

            Private _Data As New DTO()

            Friend ReadOnly Property Data As DTO
                Get
                    Return _Data
                End Get
            End Property

            Public Property CreatedBy As String Implements I.CreatedBy
            Public Property CreatedOn As Date Implements I.CreatedOn

            Public Function FriendlyID() As String Implements I.FriendlyID
                ' Only the two grades get labels, with no space after the colon, e.g. "1ª fase:3".
                ' AnoLectivo and the grades become text through String.Join's object overload and
                ' the & operator.
                Return [String].Join(", ", _Data.OAluno.NomeAluno, _Data.OExame.AnoLectivo,
                                     _Data.OExame.NivelEnsino, _Data.ADisciplina.NomeDisciplina,
                                     "1ª fase:" & _Data.OExame.NotaExame1Fase, "2ª fase:" & _Data.OExame.NotaExame2Fase)
            End Function

            Public Function PrettyPrint() As String Implements I.PrettyPrint
                ' Dumps the whole nested exam DTO as readable text, so new DTO properties appear
                ' without edits here.
                Return ServiceStack.Text.TypeSerializer.Dump(_Data)
            End Function

            Public Property IP As String Implements I.IP
        End Class
    End Class
End Namespace
