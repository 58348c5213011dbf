' Records and lists deletions of joint-class groups that also separate the lesson summaries.
' SetLog serialises a DTO to JSON and writes it under a fixed identifier. GetLog reads the items
' for each type string, parses each Obj text back into a DTO with FromJson and keeps those
' matching four text filters. The round trip depends on DTO property names staying unchanged,
' because they are the JSON keys both ways.
Imports MilaLia.Core.Extensions
Imports ServiceStack.Text
Imports ServiceStack
Imports ApiFiltro = TalroZo.EnsinoBasico.Log.API.Filtro
Imports ApiTipo = TalroZo.EnsinoBasico.Log.API.Tipo
Imports ApiData = TalroZo.EnsinoBasico.Log.API.Data

Namespace EnsinoBasico.Log

    Class GrupoAulaConjuntaApagadoESeparaSumarios
        Implements ILogType

        ReadOnly Property Filters() As ApiFiltro()
            Get
                Return New ApiFiltro() {ApiFiltro.NomeProfessor, ApiFiltro.Disciplina, ApiFiltro.AnoTurma, ApiFiltro.Turma}
            End Get
        End Property

        ReadOnly Property LogType() As ApiTipo
            Get
                Return ApiTipo.ApagaGrupoDeAulaConjuntaESeparaSumarios

            End Get
        End Property

        Public Function GetLog(query As ApiData) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim result As New List(Of I)
            Dim svc As New LogService("", "")
            For Each v As String In API.ListarTipos(LogType)
                For Each o As LogService.LogItem In svc.GetLogWithDetails(v)
                    ' Every stored item is parsed before any filter runs, so malformed JSON makes
                    ' the whole call fail.
                    Dim d As DTO = o.Obj.ToString().FromJson(Of DTO)()

                    ' Each filter follows the same rule. An empty query field passes everything;
                    ' otherwise the stored value must be non-empty and contain the query after
                    ' both go through NormComp2.
                    Dim nomeProf As Boolean = (Not query.NomeProfessor.NullOrEmpty() AndAlso Not d.OProfessor.NomeProfessor.NullOrEmpty() AndAlso (d.OProfessor.NomeProfessor).NormComp2().Contains(query.NomeProfessor.NormComp2())) OrElse (query.NomeProfessor.NullOrEmpty())
                    Dim disciplina As Boolean = (Not query.Disciplina.NullOrEmpty() AndAlso Not d.ADisciplina.aydn.NullOrEmpty() AndAlso (d.ADisciplina.aydn).NormComp2().Contains(query.Disciplina.NormComp2())) OrElse (query.Disciplina.NullOrEmpty())
                    Dim turma As Boolean = (Not query.Turma.NullOrEmpty() AndAlso Not d.ATurma.aydm.NullOrEmpty() AndAlso (d.ATurma.aydm).NormComp2().Contains(query.Turma.NormComp2())) OrElse (query.Turma.NullOrEmpty())
                    ' Ano is matched as text by substring, not by numeric equality.
                    Dim anoTurma As Boolean = (Not query.AnoTurma.NullOrEmpty() AndAlso Not d.ATurma.Ano.NullOrEmpty() AndAlso (d.ATurma.Ano).NormComp2().Contains(query.AnoTurma.NormComp2())) OrElse (query.AnoTurma.NullOrEmpty())

                    ' The four filters are combined with AND.
                    If nomeProf AndAlso disciplina AndAlso turma AndAlso anoTurma Then
                        result.Add(New DTOLog With {.CreatedBy = o.CreatedBy, .CreatedOn = o.CreatedOn, .IP = o.IP, .Data = d})
                    End If

                Next
            Next
            Return result
        End Function

        ''' <summary>
        ''' No buffer and an empty comment are passed along with the JSON, and user and ip go to the
        ''' LogService constructor.
        ''' </summary>
        Sub SetLog(data As DTO, user As String, ip As String)
            Dim l As New LogService(user, ip)
            Dim asubuffer As Byte() = Nothing
            Dim comentario As String = ""
            ' GetLog never uses this literal. It reads whatever type strings API.ListarTipos
            ' returns for LogType.
            l.SetLog("F7A02D16-2A58-4E14-BFDF-91535666328E", data.ToJson(), asubuffer, comentario)
        End Sub

        ''' <summary>
        ''' The nested parts start as New instances, so a freshly built DTO can be filled field by
        ''' field before SetLog.
        ''' </summary>
        Friend Class DTO
            Public Property OProfessor As New Professor
            Public property ATurma as New Turma
            public property ADisciplina as New Disciplina
            Class Professor
                Public Property IdProfessor As Integer
                Public Property NomeProfessor As String
            End Class
            Public Class Turma
                Public Property IdTurma As Integer
                Public Property aydm As String
                Public Property Ano As String
            End Class
            Public Class Disciplina
                Public Property IdDisciplina As Integer
                Public Property aydn As String
                Public Property Turno As Integer
                Public Property GrupoOpcaoDisciplinar As String
                Public Property Grupo As Integer
            End Class
        End Class
        Friend Class DTOLog
            Implements I

            Public Property CreatedBy As String Implements I.CreatedBy
            Public Property CreatedOn As DateTime Implements I.CreatedOn

            Public Function FriendlyID() As String Implements I.FriendlyID
                ' Ano and aydm are joined with " - ", and the integer ids are turned into text by
                ' the & operator.
                Return String.Join(", ", New String() {"IdProfessor: " & _Data.OProfessor.IdProfessor, "Professor: " & _Data.OProfessor.NomeProfessor, "Ano-Turma: " & _Data.ATurma.Ano & " - " & _Data.ATurma.aydm, "Id da Disciplina: " & _Data.ADisciplina.IdDisciplina, "Disciplina: " & _Data.ADisciplina.aydn})

            End Function

            Public Function PrettyPrint() As String Implements I.PrettyPrint
                Return TypeSerializer.Dump(Of DTO)(_Data)

            End Function

            Private _Data As New DTO
            ''' <summary>
            ''' Unlike the deleted-exams log, Data has a setter, because GetLog replaces the whole
            ''' DTO with the one parsed from JSON.
            ''' </summary>
            Friend Property Data As DTO
                Get
                    Return _Data
                End Get
                Set(ByVal value As DTO)
                    _Data = value
                End Set
            End Property

            Public Property IP As String Implements I.IP

        End Class

    End Class

End Namespace
