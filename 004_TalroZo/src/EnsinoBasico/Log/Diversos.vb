Imports InovarDal
Imports ServiceStack.Text
Imports InovarDal.DALENSINOBASICO
Imports System.Collections.Generic
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico.Log

    ''' <summary>
    ''' Plain-text log entry: FriendlyID and PrettyPrint both return Data unchanged, so whatever
    ''' text the producer builds is exactly what the viewer shows.
    ''' </summary>
    Public Class DTOLogSimples
        Implements I
        Public Property Data As String
        Public Property CreatedBy As String Implements I.CreatedBy
        Public Property CreatedOn As Date Implements I.CreatedOn

        Public Function FriendlyID() As String Implements I.FriendlyID
            Return Data
        End Function

        Public Function PrettyPrint() As String Implements I.PrettyPrint
            Return Me.Data
        End Function

        Public Property IP As String Implements I.IP
    End Class

    Friend Class DisciplinasGravadasDaTurma
        Implements ILogType

        ''' <summary>
        ''' Log entry for one class-subject record; its DTO is created together with the entry, and
        ''' GetLog fills it in place through the read-only Data property.
        ''' </summary>
        Public Class DTOLog
            Implements I

            Private _Data As New DTO
            Friend ReadOnly Property Data As DTO
                Get
                    Return _Data
                End Get
            End Property

            Public Property CreatedBy As String Implements I.CreatedBy
            Public Property CreatedOn As Date Implements I.CreatedOn


            ''' <summary>
            ''' Builds a one-line summary such as "Ano-Turma: &lt;year&gt; - &lt;designation&gt;,
            ''' &lt;subject&gt;, Carga Horária Semanal: &lt;hours&gt;, Máximo Faltas: &lt;max&gt;";
            ''' ATurma and ADisciplina must both be set before this is called, or the member access
            ''' fails.
            ''' </summary>
            Public Function FriendlyID() As String Implements I.FriendlyID
                Return String.Join(", ", New String() {"Ano-Turma: " & _Data.ATurma.Ano & " - " & _Data.ATurma.DesignacaoTurma, _Data.ADisciplina.NomeDisciplina, "Carga Horária Semanal: " & _Data.ADisciplina.CargaHorariaSemanal, "Máximo Faltas: " & _Data.ADisciplina.MaximoFaltas})
            End Function

            ''' <summary>
            ''' Full detail view: the whole DTO serialized with ServiceStack's TypeSerializer.Dump.
            ''' </summary>
            Public Function PrettyPrint() As String Implements I.PrettyPrint
                Return TypeSerializer.Dump(_Data)
            End Function

            Public Property IP As String Implements I.IP
        End Class

        ''' <summary>
        ''' Snapshot of the logged class and subject; Disciplina inherits BaseDTO so it can also
        ''' carry the audit fields copied from the OfertaCurricular record.
        ''' </summary>
        Friend Class DTO
            Public Class Turma
                Public Property IdTurma As Integer
                Public Property IdAno As Integer
                Public Property DesignacaoTurma As String
                Public Property Ano As String
                Public Property AnoLectivo As Integer
            End Class
            Public Class Disciplina
                Inherits BaseDTO
                Public Property IdDisciplina As Integer
                Public Property NomeDisciplina As String
                Public Property MaximoFaltas As Double
                Public Property CargaHorariaSemanal As Double
            End Class
            Public Property ATurma As Turma
            Public Property ADisciplina As Disciplina
        End Class

        ''' <summary>
        ''' Declares the three text filters that GetLog honours through query.Disciplina,
        ''' query.Turma and query.AnoTurma.
        ''' </summary>
        Public ReadOnly Property Filters As API.Filtro()
            Get
                Return New API.Filtro() {API.Filtro.Disciplina, API.Filtro.Turma, API.Filtro.AnoTurma}
            End Get
        End Property

        ''' <summary>
        ''' Loads every logged OfertaCurricular for each type returned by API.ListarTipos and
        ''' resolves class, school-year name and subject through separate DAL lookups. It keeps an
        ''' entry only if all three text filters pass; the lookups run before filtering, so each
        ''' record costs them even when it is discarded.
        ''' </summary>
        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim Res As New List(Of I)

            Dim LogService = New LogService("", "")
            For Each Item In API.ListarTipos(Me.LogType)


                For Each AddLog In LogService.GetLogAsSubSonicWithDetails(Of OfertaCurricular)(Item)
                    Dim ThisOfertaCurricular = CType(AddLog.Obj, OfertaCurricular)
                    Dim LogObj = New DTOLog With
                                    {
                                        .CreatedBy = AddLog.CreatedBy,
                                        .CreatedOn = AddLog.CreatedOn,
                                        .IP = AddLog.IP
                                    }



                    ' The class comes from the offer's Fk_Turma, and its school-year name comes
                    ' from the class's Fk_Ano.
                    Dim TurmaId = ThisOfertaCurricular.Fk_Turma
                    Dim ThisTurma = New Turma(ThisOfertaCurricular.Fk_Turma)
                    Dim TurmaAno = New InovarDal.DALIDENT.NomeAnoEscolar(ThisTurma.Fk_Ano)
                    LogObj.Data.ATurma = New DTO.Turma
                    With LogObj.Data.ATurma

                        .IdTurma = TurmaId
                        .DesignacaoTurma = ThisTurma.Designacao
                        .AnoLectivo = ThisTurma.AnoLectivo
                        .Ano = TurmaAno.NomeAbreviadoParaTurma
                        .IdAno = ThisTurma.Fk_Ano
                    End With

                    'Disciplina
                    Dim MatrizCurricularID = ThisOfertaCurricular.Fk_MatrizCurricular

                    ' The subject is not on the offer itself: the offer points to a curriculum
                    ' matrix entry, whose Fk_Disciplina gives the subject id.
                    Dim DisciplinaId = New MatrizCurricular(MatrizCurricularID).Fk_Disciplina
                    Dim Disciplina = New Disciplina(DisciplinaId)
                    LogObj.Data.ADisciplina = New DTO.Disciplina
                    With LogObj.Data.ADisciplina
                        .IdDisciplina = DisciplinaId
                        .NomeDisciplina = Disciplina.NomeExtenso
                        ' Absence limit and weekly hours come from the offer record, not from the
                        ' Disciplina record.
                        .MaximoFaltas = ThisOfertaCurricular.MaximoFaltas
                        .CargaHorariaSemanal = ThisOfertaCurricular.CargaHorariaSemanal
                        .CreatedBy = ThisOfertaCurricular.CreatedBy
                        .CreatedOn = ThisOfertaCurricular.CreatedOn
                        .ModifiedBy = ThisOfertaCurricular.ModifiedBy
                        .ModifiedOn = ThisOfertaCurricular.ModifiedOn
                    End With

                    ' Each filter flag is True when its query text is empty, or when the stored
                    ' value is non-empty and, after NormComp2 is applied to both sides, contains
                    ' the query text; a non-empty query against an empty stored value fails.
                    Dim bDisciplina As Boolean = (Not ((query.Disciplina.NullOrEmpty OrElse Disciplina.NomeExtenso.NullOrEmpty) OrElse Not Disciplina.NomeExtenso.NormComp2.Contains(query.Disciplina.NormComp2)) OrElse query.Disciplina.NullOrEmpty)
                    Dim bTurma As Boolean = (Not ((query.Turma.NullOrEmpty OrElse ThisTurma.Designacao.NullOrEmpty) OrElse Not ThisTurma.Designacao.NormComp2.Contains(query.Turma.NormComp2)) OrElse query.Turma.NullOrEmpty)
                    Dim bAnoTurma As Boolean = (Not ((query.AnoTurma.NullOrEmpty OrElse TurmaAno.NomeAbreviadoParaTurma.NullOrEmpty) OrElse Not TurmaAno.NomeAbreviadoParaTurma.NormComp2.Contains(query.AnoTurma.NormComp2)) OrElse query.AnoTurma.NullOrEmpty)

                    ' An entry is kept only when all three flags are True; the two separate checks
                    ' together act as a single And.
                    If Not (bDisciplina AndAlso bTurma) Then
                        Continue For
                    End If

                    If Not (bAnoTurma) Then Continue For

                    Res.Add(LogObj)
                Next

            Next

            Return Res
        End Function

        ''' <summary>
        ''' Type key that API.ListarTipos expands into the stored log types read in GetLog.
        ''' </summary>
        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.GravaDisciplinasDaTurma
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Entries for SIGE export interactions, with process numbers and class names recovered from
    ''' the free-text RegistoLog column.
    ''' </summary>
    Public Class ExportacaoSIGE
        Implements ILogType
        Public ReadOnly Property Filters As API.Filtro()
            Get
                Return New API.Filtro() {API.Filtro.NumeroProcesso, API.Filtro.IntervaloDatas}
            End Get
        End Property

        ''' <summary>
        ''' Reads the active year's rows and fills the Processo and Turma columns in three passes:
        ''' explicit process text, student-id lookup and class names. It then applies the
        ''' process-number and date filters while building the entries.
        ''' </summary>
        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim res = New List(Of I)

            ' Only rows of the currently active regular school year are read; Processo and Turma
            ' start as placeholder columns so the later passes can fill them in the same
            ' DataTable.
            Dim AnoLetivoBasico As Integer = GLOBAL_.AnoLetivoService.GetAnoLectivoAtivo(1, ModalidadeDeEnsino.Regular, AppItem.Inovar)
            Dim SqlText = "SELECT 'REG-' + CAST(PK_InteracaoSIGELOG AS VARCHAR(50)) AS PK_InteracaoSIGELOG, DataInteracao, Utilizador, EnderecoIP, RegistoLog, CAST(0 AS INT) AS Processo, CAST('' AS VARCHAR(8000)) AS Turma "
            SqlText += "FROM D_InteracaoSIGELOG "
            SqlText += "WHERE (AnoLectivo = @AnoLetivo ) "

            Dim Dt = SQL.Q(BdItem.Inovar, SqlText, SQL.Parameter("AnoLetivo", AnoLetivoBasico))


            If query.TemProfissional Then
                Dim AnoLetivoProfissional As Integer = GLOBAL_.AnoLetivoService.GetAnoLectivoAtivo(1, ModalidadeDeEnsino.Profissional, AppItem.Inovar)
                ' Keys are prefixed 'REG-' and 'PROF-' so rows from the two databases stay
                ' distinct in the dictionaries keyed by PK below, e.g. 'REG-5' and 'PROF-5'.
                SqlText = "SELECT 'PROF-' + CAST(PK_InteracaoSIGELOG AS VARCHAR(50)) AS PK_InteracaoSIGELOG, DataInteracao, Utilizador, EnderecoIP, RegistoLog "
                SqlText += "FROM D_InteracaoSIGELOG "
                SqlText += "WHERE (AnoLectivo = @AnoLetivo) "

                Dim Dt2 = SQL.Q(BdItem.Profissional, SqlText, SQL.Parameter("AnoLetivo", AnoLetivoProfissional))
                For Each Row As DataRow In Dt2.Rows
                    ' This query lacks the placeholder columns, so values are added by position in
                    ' the first table's column order, with 0 and an empty string for Processo and
                    ' Turma.
                    Dt.Rows.Add(Row("PK_InteracaoSIGELOG"), Row("DataInteracao"), Row("Utilizador"), Row("EnderecoIP"), Row("RegistoLog"), 0, "")
                Next
            End If

            ' Unlocked so the passes below can assign Processo and Turma values.
            Dt.Columns("Processo").ReadOnly = False
            Dt.Columns("Turma").ReadOnly = False

            'Identifica os registos que possuem processo
            Dim MatriculaProcessos As New Dictionary(Of String, Integer)

            ' Three text patterns are recognised. ', Processo:' gives the number directly. The
            ' horários message and 'PKAluno:' give a student PK instead, which is stored in
            ' MatriculaProcessos under the log key for a later lookup.
            For Each Row As DataRow In Dt.Rows
                Dim LogValue As String = DataRows.Try(Row, "RegistoLog", "")

                If LogValue.Contains(", Processo:") Then
                    Dim lista = Split(LogValue, ", ")
                    For Each Item In lista
                        If Item.StartsWith("Processo:") Then
                            ' E.g. 'Exportou, Processo: 456, Turma' splits into a piece 'Processo:
                            ' 456', which becomes 456; a non-numeric value leaves Processo at 0.
                            Dim NumProc = Trim(Replace(Item, "Processo:", ""))
                            If IsNumeric(NumProc) Then
                                Row("Processo") = CInt(NumProc)
                            End If
                        End If
                    Next

                ElseIf LogValue.Contains("Actualizou os horários dos alunos com os Pk_IdentAluno:") Then
                    ' The remainder after the message text is recorded only if IsNumeric accepts
                    ' it as a whole.
                    Dim NumProc = Replace(LogValue, "Actualizou os horários dos alunos com os Pk_IdentAluno:", "")
                    If IsNumeric(NumProc) Then
                        MatriculaProcessos.Add(DataRows.Try(Row, "PK_InteracaoSIGELOG", ""), CInt(NumProc))
                    End If
                Else
                    'Caso tenho apenas Pk do aluno
                    Dim lista = Split(LogValue, " ")
                    ' Tokens are space-separated; for 'PKAluno:789' the id 789 is recorded, and
                    ' only the first such token per row is kept because of the ContainsKey check.
                    For Each Item In lista
                        If Item.Contains("PKAluno:") Then
                            Dim NumPKAluno = Replace(Item, "PKAluno:", "")
                            If IsNumeric(NumPKAluno) AndAlso Not MatriculaProcessos.ContainsKey(DataRows.Try(Row, "PK_InteracaoSIGELOG", "")) Then
                                MatriculaProcessos.Add(DataRows.Try(Row, "PK_InteracaoSIGELOG", ""), CInt(NumPKAluno))
                            End If
                        End If
                    Next
                End If
            Next

            'Neste ponto já temos nas linhas que têm processo o número do processo, para as restantes podemos usar o identAluno obter o numero de processo
            If MatriculaProcessos.Count > 0 Then
                ' Distinct student PKs are resolved to process numbers in one query; only rows
                ' still at Processo = 0 are updated, so a process number written in the text takes
                ' precedence.
                Dim IdsAlunos As List(Of Integer) = MatriculaProcessos.Values.Distinct().ToList

                SqlText = "select distinct pk_identaluno, numeroprocesso from i_identaluno where pk_identaluno in " & GLOBAL_.UtilService.BuildIN(IdsAlunos, "") & ""
                Dim AlunosProcessos = SQL.Q(BdItem.Ident, SqlText, SQL.EmptyParam)
                Dim DictIDAlunosProcessos As Dictionary(Of Integer, Integer) = AlunosProcessos.ToDictionary(Of Integer, Integer)("PK_IdentAluno", "NumeroProcesso")

                For Each Dr As DataRow In Dt.Select("Processo = 0")
                    Dim LogKey0 = DataRows.Try(Dr, "PK_InteracaoSIGELOG", "")
                    If MatriculaProcessos.ContainsKey(LogKey0) Then
                        ' A student PK not found in i_identaluno leaves the row's Processo at 0.
                        If DictIDAlunosProcessos.ContainsKey(MatriculaProcessos(LogKey0)) Then
                            Dr("Processo") = DictIDAlunosProcessos(MatriculaProcessos(LogKey0))
                        End If
                    End If
                Next
            End If

            Dim DictTurmas As New Dictionary(Of Integer, String) 'Mantém uma lista de nomenclaturas de turmas para permitir reaproveitá-las
            Dim DictTurmas_Prof As New Dictionary(Of Integer, String) 'Mantém uma lista de nomeclaturas de turmas do ensino profissional para permitir reaproveitá-las
            Dim DictTurmas_Efa As New Dictionary(Of Integer, String) 'Mantém uma lista de nomeclaturas de turmas do ensino Efa para permitir reaproveitá-las
            Dim DicPKsTurmas As New Dictionary(Of String, String) ' Mantém a ligação entre PKs de log e turmas para ser possível exibir turmas
            ' Class names: for log texts starting with a section prefix, each CRLF-separated line
            ' is split on '; '. Each piece, with its 'PKTurma:' prefix removed, goes to
            ' TrataTurmas together with the name cache for that modality.
            For Each Dr As DataRow In Dt.Rows
                Dim RegistoLog = DataRows.Try(Dr, "RegistoLog", "")
                Dim Pk As String = DataRows.Try(Dr, "PK_InteracaoSIGELOG", "")
                If RegistoLog.StartsWith("ALUNOS - ") OrElse RegistoLog.StartsWith("PROFISSIONAL - ") OrElse RegistoLog.StartsWith("EFA - ") Then
                    Dim regs As String() = Split(RegistoLog, Chr(13) & Chr(10))
                    For Each Reg As String In regs
                        If Reg.StartsWith("ALUNOS - ") Then
                            Dim linhaLog = Split(Reg, "; ")
                            For Each Item In linhaLog
                                ' E.g. 'ALUNOS - PKTurma:12 ok; PKTurma:15 ok' yields the pieces
                                ' '12 ok' and '15 ok', so classes 12 and 15 are both linked to
                                ' this row.
                                If Item.StartsWith("ALUNOS - PKTurma:") Then
                                    Item = Replace(Item, "ALUNOS - PKTurma:", "")
                                ElseIf Item.StartsWith("PKTurma:") Then
                                    Item = Replace(Item, "PKTurma:", "")
                                End If

                                TrataTurmas(Pk, Item, DictTurmas, DicPKsTurmas, True, False, False)
                            Next Item
                        ElseIf Reg.StartsWith("PROFISSIONAL - ") Then
                            Dim linhaLog = Split(Reg, "; ")
                            For Each Item In linhaLog
                                If Item.StartsWith("PROFISSIONAL - PKTurma:") Then
                                    Item = Replace(Item, "PROFISSIONAL - PKTurma:", "")
                                Else
                                    If Item.StartsWith("PKTurma:") Then
                                        Item = Replace(Item, "PKTurma:", "")
                                    End If
                                End If

                                TrataTurmas(Pk, Item, DictTurmas_Prof, DicPKsTurmas, False, True, False)
                            Next Item
                        ElseIf Reg.StartsWith("EFA - ") Then
                            Dim linhaLog = Split(Reg, "; ")
                            For Each Item In linhaLog
                                If Item.StartsWith("EFA - PKTurma:") Then
                                    Item = Replace(Item, "EFA - PKTurma:", "")
                                Else
                                    If Item.StartsWith("PKTurma:") Then
                                        Item = Replace(Item, "PKTurma:", "")
                                    End If
                                End If

                                TrataTurmas(Pk, Item, DictTurmas_Efa, DicPKsTurmas, False, False, True)
                            Next Item
                        End If
                    Next Reg
                End If
            Next


            ' Final pass: rows with blank text are dropped, then the filters are applied and each
            ' remaining row becomes a DTOLogSimples.
            For Each Row As DataRow In Dt.Rows
                Dim Item As String = DataRows.Try(Row, "RegistoLog", "")
                Dim Data As Date = DataRows.Try(Row, "DataInteracao", New DateTime(1900, 1, 1, 0, 0, 0))

                If Trim(Item) = "" Then Continue For
                Dim Processo As Integer = DataRows.Try(Row, "Processo", 0)

                ' A nonzero query process number matches either the resolved Processo column or
                ' 'Processo:N' in the text not followed by another digit, so 12 matches
                ' 'Processo:12,' but not 'Processo:123'.
                If query.NumeroProcesso Then
                    If Not (Processo = query.NumeroProcesso OrElse System.Text.RegularExpressions.Regex.IsMatch(Item, "Processo:" & query.NumeroProcesso & "(?!\d)")) Then Continue For
                End If
                ' The date filter applies only when both bounds fall after 1900, the year of the
                ' default date used for missing values.
                If query.DataDe.Year > 1900 AndAlso query.DataAte.Year > 1900 Then
                    If Not Data.IsBetween(query.DataDe, query.DataAte) Then Continue For
                End If
                ' A nonzero process number is prefixed to the text, e.g. 'Processo: 456 » <text>'.
                If Processo Then
                    Item = "Processo: " & DataRows.Try(Row, "Processo", 0) & " » " & Item
                End If
                Dim RowKey = DataRows.Try(Row, "PK_InteracaoSIGELOG", "")
                ' When the row has linked classes, the shown text becomes the class summary
                ' instead of the log text and its prefix; Left keeps the stored Turma value within
                ' the 8000 characters of its CAST column.
                If DicPKsTurmas.ContainsKey(RowKey) Then
                    Row("Turma") = Left(DicPKsTurmas(RowKey), 8000)
                    Item = DicPKsTurmas(RowKey)
                End If

                res.Add(
                    New DTOLogSimples With
                               {
                                    .CreatedBy = DataRows.Try(Row, "Utilizador", ""),
                                    .IP = DataRows.Try(Row, "EnderecoIP", ""),
                                    .CreatedOn = Data,
                                    .Data = Item
                               }
                    )

            Next
            Return res
        End Function

        ''' <summary>
        ''' Handles one class piece, which is ignored unless its first space-separated token is
        ''' numeric. Each class code's name is looked up once and cached in DictTurmas. 'Turma »
        ''' name; PK_Turma: piece' is then appended to the row's entry in DicPKsTurmas, with '; '
        ''' between entries.
        ''' </summary>
        Private Sub TrataTurmas(PKInteracaoSIGELOG As String, RegistoLinha As String, DictTurmas As Dictionary(Of Integer, String), DicPKsTurmas As Dictionary(Of String, String), Regular As Boolean, Profissional As Boolean, Efa As Boolean)
            Dim Items = Split(RegistoLinha, " ")
            Dim FirstRow = Items(0)
            If IsNumeric(FirstRow) Then
                Dim CodTurma = CInt(FirstRow)
                Dim NomeTurma As String = ""
                If Not DictTurmas.ContainsKey(CodTurma) Then
                    ' Regular classes are named by TurmaService and vocational ones by the
                    ' BriteRix DAL service; when neither flag is set, an empty name is cached.
                    If Regular Then
                        NomeTurma = New TurmaService().DaNomeTurmaComAnoSimples(CodTurma)
                    ElseIf Profissional Then
                        NomeTurma = New BriteRix.DAL.TurmaService().DaNomeDaTurma(CodTurma, False)
                    End If
                    DictTurmas.Add(CodTurma, NomeTurma)
                Else
                    NomeTurma = DictTurmas(CodTurma)
                End If

                ' E.g. code 12 from the piece '12 ok' gives 'Turma » <name>; PK_Turma: 12 ok'.
                NomeTurma = "Turma » " & NomeTurma & "; PK_Turma: " & RegistoLinha
                If DicPKsTurmas.ContainsKey(PKInteracaoSIGELOG) Then
                    DicPKsTurmas(PKInteracaoSIGELOG) &= "; " & NomeTurma
                Else
                    DicPKsTurmas.Add(PKInteracaoSIGELOG, NomeTurma)
                End If
            End If
        End Sub
        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.ExportacaoSige
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Lists the permanent-log entries of one fixed type and ignores the query; it declares no
    ''' filters and leaves IP unset.
    ''' </summary>
    Public Class MatriculaComFaturasPorPagar
        Implements ILogType
        Public ReadOnly Property Filters As API.Filtro()
            Get
                Return New API.Filtro() {
               }
            End Get
        End Property

        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim res = New List(Of I)

            Dim dataSource = InovarDal.DataAcessFactorys.LogPermanenteFactory.GetAll("319926EC8CC74783B4BF3938A6E44D69")
            For Each item In dataSource
                ' Each entry's LogValue is shown under a fixed heading line, joined to it by CRLF.
                Dim value = "Números de processo que têm documentos por pagar:" & vbCrLf & item.LogValue
                res.Add(
                    New DTOLogSimples With
                               {
                                   .CreatedBy = item.CreatedBy,
                                   .CreatedOn = item.CreatedOn,
                                   .Data = value
                               }
                    )
            Next

            Return res
        End Function

        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.MatriculaComFaturasPorPagar
            End Get
        End Property

    End Class


End Namespace
