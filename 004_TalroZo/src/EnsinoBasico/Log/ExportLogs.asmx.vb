' Builds filtered log listings for two log types, each class reporting its API.Tipo, the filters
' it honours, and a GetLog that turns LogService entries into DTOLog objects implementing I.
' CargaHorariaDoCursoGravadaNasTurmas merges three sources into one list: OfertaCurricular records
' from the log service, JSON entries written by its own SetLog under a fixed key, and, when the
' query sets TemProfissional, free-text rows read from D_Log and parsed by splitting on text
' markers. CargosProfessorApagados matches each stored text as a whole against the professor
' filter. In every source, an empty filter lets all entries through.
Imports System.Collections.Generic
Imports InovarDal
Imports System.Web.HttpContext
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports ServiceStack.Text
Imports ServiceStack

Namespace EnsinoBasico.Log

    ''' <summary>
    ''' Reads the log entries for weekly course hours per class and writes new ones; entries from
    ''' all sources share DTOLog, so the caller sees one shape.
    ''' </summary>
    Class CargaHorariaDoCursoGravadaNasTurmas

        Implements ILogType

        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.GravaCargaHorariaDoCursoNasTurmas
            End Get
        End Property

        ''' <summary>
        ''' Only these three query fields are read by GetLog's filters; TemProfissional only
        ''' switches the D_Log source on.
        ''' </summary>
        Public ReadOnly Property Filters As API.Filtro()
            Get
                Return {API.Filtro.AnoTurma, API.Filtro.Turma, API.Filtro.Disciplina}
            End Get
        End Property

        ''' <summary>
        ''' Entries are appended source by source, so the list is not sorted by date overall.
        ''' </summary>
        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim l As New List(Of I)

            Dim service As New LogService()

            ' ListarTipos can return several keys for one LogType, and each one is read in turn.
            For Each s In API.ListarTipos(LogType)
                ' The generic call returns entries whose Obj is an OfertaCurricular, which the
                ' DirectCast below depends on; any other object type would throw.
                For Each item As LogService.LogItem In service.GetLogAsSubSonicWithDetails(Of DALENSINOBASICO.OfertaCurricular)(s)
                    Dim oferta = DirectCast(item.Obj, DALENSINOBASICO.OfertaCurricular)
                    Dim logito As New DTOLog With {
                        .CreatedBy = item.CreatedBy,
                        .CreatedOn = item.CreatedOn,
                        .IP = item.IP
                    }
                    ' Discipline, class and year names are loaded from current records by foreign
                    ' key, so each entry costs several extra loads and shows today's names, not
                    ' those at logging time.
                    Dim mc As New DALENSINOBASICO.MatrizCurricular(oferta.Fk_MatrizCurricular)
                    Dim d As New DALENSINOBASICO.Disciplina(mc.Fk_Disciplina)

                    logito.Data.ADisciplina = New DTO.Disciplina With {
                        .IdDisciplina = mc.Fk_Disciplina,
                        .NomeDisciplina = d.NomeExtenso,
                        .IdGrupoOpcaoDisciplinar = mc.Fk_GrupoOpcaoDisciplinar
                    }
                    Dim t As New DALENSINOBASICO.Turma(oferta.Fk_Turma)
                    Dim na As New DALIDENT.NomeAnoEscolar(t.Fk_Ano)
                    logito.Data.ATurma = New DTO.Turma With {
                        .IdTurma = oferta.Fk_Turma,
                        .DesignacaoTurma = t.Designacao,
                        .Ano = na.NomeAbreviadoParaTurma,
                        .IdAno = t.Fk_Ano
                    }
                    ' AlteracaoHoras stays empty here, so FriendlyID shows the numeric
                    ' CargaHorariaSemanal for these entries.
                    logito.Data.ACargaSemanal = New DTO.CargaSemanal With {
                        .CargaHorariaSemanal = oferta.CargaHorariaSemanal,
                        .AlteracaoHoras = "",
                        .CreatedBy = oferta.CreatedBy,
                        .CreatedOn = oferta.CreatedOn,
                        .ModifiedBy = oferta.ModifiedBy,
                        .ModifiedOn = oferta.ModifiedOn
                    }
                    ' Each predicate is true when its filter is empty; otherwise the record's name
                    ' must be non-empty and contain the filter, both compared through NormComp2.
                    ' With Disciplina empty, a discipline with no name still passes.
                    Dim aDisciplinaP As Boolean = (Not query.Disciplina.NullOrEmpty AndAlso Not d.NomeExtenso.NullOrEmpty AndAlso d.NomeExtenso.NormComp2.Contains(query.Disciplina.NormComp2)) OrElse query.Disciplina.NullOrEmpty
                    Dim aTurmaP As Boolean = (Not query.Turma.NullOrEmpty AndAlso Not t.Designacao.NullOrEmpty AndAlso t.Designacao.NormComp2.Contains(query.Turma.NormComp2)) OrElse query.Turma.NullOrEmpty
                    Dim aAnoTurmaP As Boolean = (Not query.AnoTurma.NullOrEmpty AndAlso Not na.NomeAbreviadoParaTurma.NullOrEmpty AndAlso na.NomeAbreviadoParaTurma.NormComp2.Contains(query.AnoTurma.NormComp2)) OrElse query.AnoTurma.NullOrEmpty
                    ' The entry is kept only if all three predicates hold; the two separate checks
                    ' have the same effect as one combined test.
                    If Not (aDisciplinaP AndAlso aAnoTurmaP) Then
                        Continue For
                    End If
                    If Not aTurmaP Then
                        Continue For
                    End If
                    l.Add(logito)
                Next
            Next

            ' APLICAR AS MESMAS REGRAS
            For Each item As LogService.LogItem In service.GetLogWithDetails("6CAA5310-BB1A-437C-9C80-5AC135C5A263")
                ' These entries hold the DTO serialized by SetLog, so the filters run on the names
                ' stored when the entry was written, not on reloaded records.
                Dim d = item.Obj.ToString.FromJson(Of DTO)
                Dim aDisciplinaP As Boolean = (Not query.Disciplina.NullOrEmpty AndAlso Not d.ADisciplina.NomeDisciplina.NullOrEmpty AndAlso d.ADisciplina.NomeDisciplina.NormComp2.Contains(query.Disciplina.NormComp2)) OrElse query.Disciplina.NullOrEmpty
                Dim aTurmaP As Boolean = (Not query.Turma.NullOrEmpty AndAlso Not d.ATurma.DesignacaoTurma.NullOrEmpty AndAlso d.ATurma.DesignacaoTurma.NormComp2.Contains(query.Turma.NormComp2)) OrElse query.Turma.NullOrEmpty
                Dim aAnoTurmaP As Boolean = (Not query.AnoTurma.NullOrEmpty AndAlso Not d.ATurma.Ano.NullOrEmpty AndAlso d.ATurma.Ano.NormComp2.Contains(query.AnoTurma.NormComp2)) OrElse query.AnoTurma.NullOrEmpty
                If Not (aDisciplinaP AndAlso aAnoTurmaP) Then
                    Continue For
                End If
                If Not aTurmaP Then
                    Continue For
                End If
                ' Data is replaced by the deserialized DTO, so the three nested parts come
                ' straight from the stored JSON.
                l.Add(New DTOLog With {
                      .CreatedBy = item.CreatedBy,
                      .CreatedOn = item.CreatedOn,
                      .IP = item.IP,
                      .Data = d
                     })
            Next

            ' pesquisar APENAS com profissional
            ' ALTEROU CARGAS HORARIAS MODULOS
            ' buscar o que foi alterado no profissional
            If query.TemProfissional Then
                ' This third source runs only when the query asks for it, and it reads the log
                ' table directly with its own text parsing.
                Dim sSQL As String = ""
                Dim sCondi As String = ""
                Dim us As New GLOBAL_.UtilService
                ' sCondi only records whether any filter is set: with none, the query is capped at
                ' the 600 most recent rows; with any filter, all rows are read, because filtering
                ' happens in code after the read.
                If Not query.Disciplina.NullOrEmpty Then sCondi += "1"
                If Not query.AnoTurma.NullOrEmpty Then sCondi += "2"
                If Not query.Turma.NullOrEmpty Then sCondi += "3"
                If sCondi = "" Then
                    sSQL = "SELECT TOP(600) IP, Descricao, CreatedOn, CreatedBy "
                Else
                    sSQL = "SELECT IP, Descricao, CreatedOn, CreatedBy "
                End If
                sSQL += "FROM D_Log "
                sSQL += "WHERE (Tipo = 'ALTEROU CARGAS HORARIAS MODULOS') "
                sSQL += "ORDER BY CreatedON Desc "
                ' Only the Tipo text is matched in SQL; discipline, year and class filtering
                ' happen per piece below.
                Dim dt As DataTable = SQL.Q(BdItem.AtlanticoSC, sSQL)
                For Each row As DataRow In dt.Rows
                    Dim sDescri As String = row.Try("Descricao", "")
                    ' One Descricao can hold several changes separated by "#"; blank pieces are
                    ' skipped.
                    Dim sCargaHorariaModulo() As String = Split(sDescri, "#")
                    For Each sDados0 As String In sCargaHorariaModulo.Where(Function(x) Trim(x) <> "")
                        ' Each piece must contain all three markers, since indexes 1 to 3 are
                        ' read. Example: "Alterou IDTurma: '12' Disciplina: 'X' Modulo: '3' de '2'
                        ' para '4'" splits into "Alterou IDTurma: '12'", "'X'", "'3" and "2' para
                        ' '4'", giving discipline X, module 3 and hours text "2' para '4'".
                        Dim sDados1 As String = Replace(sDados0, " Disciplina: ", "##")
                        sDados1 = Replace(sDados1, " Modulo: ", "##")
                        sDados1 = Replace(sDados1, "' de '", "##")
                        Dim sDados2() As String = Split(sDados1, "##")
                        Dim sDisciplinaModulo As String = Replace(sDados2(1), "'", "")
                        Dim sDeHoras As String = Replace(sDados2(2), "'", "")
                        Dim sHorasNovasParaValor As String = sDados2(3)
                        ' This source compares with ToUpper and Contains, not NormComp2 as the
                        ' other two sources do, so matches can differ for the same filter.
                        If Not query.Disciplina.NullOrEmpty AndAlso Not sDisciplinaModulo.ToUpper().Contains(query.Disciplina.ToUpper()) Then
                            Continue For
                        End If
                        Dim dTurma As Double = 0
                        ' From the first part, "Alterou IDTurma: '12'" becomes "12'", the first
                        ' space-separated token loses its quote, and "12" is the class id.
                        Dim sAlterou As String = Replace(sDados2(0), "Alterou IDTurma: '", "")
                        Dim s As String() = Split(sAlterou, " ")
                        If s.Length = 0 Then
                            Continue For
                        End If
                        Dim sTurma As String = Replace(s(0), "'", "")
                        ' A piece whose class id is not numeric is dropped without error.
                        If Not IsNumeric(sTurma) Then
                            Continue For
                        End If

                        Dim dTurmaP As Integer = CInt(sTurma)
                        ' The class is loaded through BriteRix.DAL here, not through
                        ' DALENSINOBASICO as in the first loop.
                        Dim t As New BriteRix.DAL.Turma(dTurmaP)
                        Dim sAnoTurma As String = ""
                        ' Only Fk_Ano 14, 15 and 16 get a year label; any other year leaves it
                        ' empty, so such rows never pass a non-empty AnoTurma filter.
                        Select Case t.Fk_Ano
                            Case 14
                                sAnoTurma = "1(10)"
                            Case 15
                                sAnoTurma = "2(11)"
                            Case 16
                                sAnoTurma = "3(12)"
                        End Select
                        Dim sDesignacaoTurma As String = ""
                        If Not t.Designacao.NullOrEmpty Then
                            sDesignacaoTurma = t.Designacao
                        End If
                        If Not query.AnoTurma.NullOrEmpty Then
                            If Not sAnoTurma.ToUpper().Contains(query.AnoTurma.ToUpper()) Then
                                Continue For
                            End If
                        End If
                        If Not query.Turma.NullOrEmpty Then
                            If Not sDesignacaoTurma.ToUpper().Contains(query.Turma.ToUpper()) Then
                                Continue For
                            End If
                        End If

                        ' Missing columns fall back to the defaults passed to row.Try, so an
                        ' absent CreatedOn yields that fixed date rather than failing.
                        Dim l1 = New DTOLog With {
                            .CreatedBy = row.Try("CreatedBy", ""),
                            .CreatedOn = row.Try("CreatedOn", New DateTime(1900, 1, 1, 0, 0, 0)),
                            .IP = row.Try("IP", "")
                        }

                        ' Text rows carry no discipline record, so the ids are 0 and the name
                        ' joins discipline and module text, for example "X, Módulo: 3".
                        l1.Data.ADisciplina = New DTO.Disciplina With {
                            .IdDisciplina = 0,
                            .NomeDisciplina = sDisciplinaModulo & ", Módulo: " & sDeHoras & "", '<< MODULO
                            .IdGrupoOpcaoDisciplinar = 0
                        }
                        l1.Data.ATurma = New DTO.Turma With {
                            .IdTurma = dTurmaP,
                            .DesignacaoTurma = sDesignacaoTurma,
                            .Ano = sAnoTurma,
                            .IdAno = t.Fk_Ano
                        }
                        ' CargaHorariaSemanal is 0 and AlteracaoHoras is set, so FriendlyID shows
                        ' the change text; with the example above it reads "Alterou de 2 para 4".
                        ' The modified fields repeat the row's creator and time.
                        l1.Data.ACargaSemanal = New DTO.CargaSemanal With {
                            .CargaHorariaSemanal = 0,
                            .AlteracaoHoras = "Alterou de " & Replace(sHorasNovasParaValor, "'", ""), '<<VALOR
                            .CreatedBy = row.Try("CreatedBy", ""),
                            .CreatedOn = row.Try("CreatedOn", New DateTime(1900, 1, 1, 0, 0, 0)),
                            .ModifiedBy = row.Try("CreatedBy", ""),
                            .ModifiedOn = row.Try("CreatedOn", New DateTime(1900, 1, 1, 0, 0, 0))
                        }
                        l.Add(l1)
                    Next
                Next

            End If

            Return l
        End Function

        ''' <summary>
        ''' Writes under the same key that GetLog's second loop reads, so any DTO saved here comes
        ''' back through the JSON path with the same filters.
        ''' </summary>
        Public Sub SetLog(data As DTO, user As String, ip As String)
            Dim service As New LogService(user, ip)
            service.SetLog("6CAA5310-BB1A-437C-9C80-5AC135C5A263", data.ToJson)
        End Sub

        ''' <summary>
        ''' One listing entry; Data stays Friend, so only the log details surface through I's
        ''' members.
        ''' </summary>
        Public Class DTOLog : Implements I

            ''' <summary>
            ''' Data starts as a new DTO with its nested parts already created, so the first and
            ''' third sources can assign those parts directly.
            ''' </summary>
            Friend Property Data As New DTO()
            Public Property CreatedBy As String Implements I.CreatedBy
            Public Property CreatedOn As Date Implements I.CreatedOn

            ''' <summary>
            ''' Joins class, discipline and either the change text or the weekly hours, for example
            ''' "Ano - Turma: 1(10) - A, Disciplina: X, Alterou de 2 para 4".
            ''' </summary>
            Public Function FriendlyID() As String Implements I.FriendlyID
                Dim l As New List(Of String)
                l.Add("Ano - Turma: " & Data.ATurma.Ano & " - " & Data.ATurma.DesignacaoTurma)
                l.Add("Disciplina: " & Data.ADisciplina.NomeDisciplina)
                If Data.ACargaSemanal.AlteracaoHoras <> "" Then
                    l.Add(Data.ACargaSemanal.AlteracaoHoras)
                Else
                    l.Add("Carga horária semanal: " & Data.ACargaSemanal.CargaHorariaSemanal)
                End If
                Return String.Join(", ", l)
            End Function

            ''' <summary>
            ''' Uses ServiceStack's Dump to render the whole DTO as readable text.
            ''' </summary>
            Public Function PrettyPrint() As String Implements I.PrettyPrint
                Return Data.Dump
            End Function
            Public Property IP As String Implements I.IP
        End Class

        ''' <summary>
        ''' SetLog stores this shape as JSON and GetLog reads it back by property name, so renaming
        ''' a property stops older entries from filling it.
        ''' </summary>
        Friend Class DTO

            Public Property ATurma As New DTO.Turma()
            Public Property ADisciplina As New DTO.Disciplina()
            Public Property ACargaSemanal As New DTO.CargaSemanal()

            Public Class Disciplina
                Public Property IdDisciplina As Integer
                Public Property NomeDisciplina As String
                Public Property IdGrupoOpcaoDisciplinar As Integer
            End Class

            Public Class Turma
                Public Property IdTurma As Integer
                Public Property IdAno As Integer
                Public Property DesignacaoTurma As String
                Public Property Ano As String
            End Class

            ''' <summary>
            ''' The creator and modifier fields set in GetLog are not declared here, so they come
            ''' from BaseDTO.
            ''' </summary>
            Public Class CargaSemanal : Inherits BaseDTO
                Public Property CargaHorariaSemanal As Double
                Public Property AlteracaoHoras As String

            End Class

        End Class

    End Class

    ''' <summary>
    ''' Reads entries whose details are plain text and filters them only by professor name.
    ''' </summary>
    Class CargosProfessorApagados
        Implements ILogType

        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.ApagaCargosProfessorNoHorario
            End Get
        End Property

        Public ReadOnly Property Filters As API.Filtro()
            Get
                Return {API.Filtro.NomeProfessor}
            End Get
        End Property

        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim l As New List(Of I)

            Dim service As New LogService()

            For Each s In API.ListarTipos(LogType)
                For Each item As LogService.LogItem In service.GetLogWithDetails(s)
                    ' The detail object is used only as text, and that whole text is both what is
                    ' shown and what is searched.
                    Dim dd As String = item.Obj.ToString
                    Dim logito As New DTOLog With {
                        .CreatedBy = item.CreatedBy,
                        .CreatedOn = item.CreatedOn,
                        .IP = item.IP
                    }
                    logito.Data = dd
                    ' True when NomeProfessor is empty; otherwise the text must be non-empty and
                    ' contain the name, both compared through NormComp2.
                    Dim pesquisaP As Boolean = (Not query.NomeProfessor.NullOrEmpty AndAlso Not dd.NullOrEmpty AndAlso dd.NormComp2.Contains(query.NomeProfessor.NormComp2)) OrElse query.NomeProfessor.NullOrEmpty
                    If Not pesquisaP Then
                        Continue For
                    End If
                    l.Add(logito)
                Next
            Next

            Return l
        End Function

        Public Class DTOLog : Implements I

            Friend Property Data As String
            Public Property CreatedBy As String Implements I.CreatedBy
            Public Property CreatedOn As Date Implements I.CreatedOn

            ''' <summary>
            ''' FriendlyID and PrettyPrint both return the raw stored text unchanged.
            ''' </summary>
            Public Function FriendlyID() As String Implements I.FriendlyID
                Return Data
            End Function

            Public Function PrettyPrint() As String Implements I.PrettyPrint
                Return Data
            End Function
            Public Property IP As String Implements I.IP
        End Class

    End Class

End Namespace
