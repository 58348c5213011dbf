' Reconstructs the audit trail of benefit-tier (escalão) changes on student enrolments and exposes
' it through the ILogType contract. GetLog merges three record sources into DTOLog entries:
' SubSonic log entries holding a serialized Matricula, JSON entries in the permanent log table
' written by SaveLog, and, when SubSistema.TemProfissional(False) is true, raw D_Log rows whose
' Descricao text is parsed field by field. Every source is filtered by the same process-number and
' student-name rules before it reaches BuildDTOLog. SaveLog and the permanent-log reader share the
' LogAlteracaoEscalaoPermanente shape and the TipoLogMatricula key, so the two must change
' together.
Imports System.Linq
Imports i9.Services.Models
Imports InovarDal
Imports InovarDal.DataAcessFactorys
Imports InovarDal.DTOs
Imports InovarDal.IdentOrmModel
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.Extensions.StringExt
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Web
Imports MilaLia.E360WsProxy
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico.Log.API
Imports TalroZo.GLOBAL_
Imports ServiceStack.Text
Imports ServiceStack

Namespace EnsinoBasico.Log
    ''' <summary>
    ''' One log type in the log viewer: LogType identifies it, Filters lists the query fields GetLog
    ''' honours, and GetLog/SaveLog read and write its records.
    ''' </summary>
    Public Class EscalaoAlteradoNaMatricula
        Implements ILogType


#Region "context"

        ''' <summary>
        ''' Type key shared by SaveLog, by the permanent-log read in GetLog, and by the D_Log query.
        ''' </summary>
        Private Const TipoLogMatricula = "7B9317EA-92C4-4720-97E0-3AFDC4920121"

        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.GravaEscalaoNaMatricula
            End Get
        End Property

        ''' <summary>
        ''' Advertises exactly the two query fields that GetLog's match tests use. A filter added
        ''' here has no effect until GetLog checks it too.
        ''' </summary>
        Public ReadOnly Property Filters As API.Filtro()
            Get
                Return {Filtro.NumeroProcesso, Filtro.NomeAluno}
            End Get
        End Property

        ''' <summary>
        ''' Snapshot shown for one log entry. Each part starts as an empty instance, so FriendlyID
        ''' and PrettyPrint never see Nothing parts even before BuildDTOLog fills them.
        ''' </summary>
        Public Class DTO
            Public Property OAluno As Aluno = New Aluno
            Public Property AMatricula As Matricula = New Matricula
            Public Property ATurma As Turma = New Turma

            Public Class Aluno
                Public Property IdAluno As Integer
                Public Property NomeAluno As String
                Public Property NumeroProcesso As Integer
            End Class

            Public Class Matricula
                Public Property IdMatricula As Integer
                Public Property EscalaoAse As String
                Public Property EscalaoAbonoFamilia As Integer
            End Class

            Public Class Turma
                Public Property IdTurma As Integer
                Public Property IdAno As Integer
                Public Property DesignacaoTurma As String
                Public Property Ano As String
                Public Property AnoLectivo As Integer
            End Class
        End Class

        Public Class DTOLog
            Implements I

            Private _CreatedBy As String
            Private _CreatedOn As DateTime
            Private _IP As String
            Private _Data As DTO = New DTO

            Public ReadOnly Property Data As DTO
                Get
                    Return _Data
                End Get
            End Property

            Public Property CreatedBy As String Implements I.CreatedBy
                Get
                    Return _CreatedBy
                End Get
                Set(ByVal value As String)
                    _CreatedBy = value
                End Set
            End Property

            Public Property CreatedOn As Date Implements I.CreatedOn
                Get
                    Return Me._CreatedOn
                End Get
                Set(ByVal value As Date)
                    Me._CreatedOn = value
                End Set
            End Property

            ''' <summary>
            ''' Joins the student name, process number and "year - class" label with commas. For
            ''' example, name "Ana", process 345, year "Y" and class "T" give "Ana, 345, Y - T".
            ''' </summary>
            Public Function FriendlyID() As String Implements I.FriendlyID
                Return String.Join(", ", {_Data.OAluno.NomeAluno, _Data.OAluno.NumeroProcesso, _Data.ATurma.Ano & " - " & _Data.ATurma.DesignacaoTurma})
            End Function

            ''' <summary>
            ''' Uses ServiceStack.Text's Dump to render the whole DTO as readable text.
            ''' </summary>
            Public Function PrettyPrint() As String Implements I.PrettyPrint
                Return _Data.Dump
            End Function

            Public Property IP As String Implements I.IP
                Get
                    Return _IP
                End Get
                Set(ByVal value As String)
                    _IP = value
                End Set
            End Property

        End Class

#End Region

#Region "getter"


        ''' <summary>
        ''' Builds the result by appending entries in source order: SubSonic logs, then permanent
        ''' logs, then D_Log rows. No sorting or de-duplication is done. A record is dropped when
        ''' its student fails the process or name filter.
        ''' </summary>
        Public Function GetLog(ByVal query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim o As New List(Of I)
            Dim ret As LogService = New LogService("", "")
            ' ListarTipos can map this LogType to several type strings. Each one is fetched
            ' separately, and the loop variable also decides the CreatedBy suffix.
            For Each LogTypeStr In ListarTipos(LogType)
                For Each item In ret.GetLogAsSubSonicWithDetails(Of GalmelioDal.DALENSINOBASICO.Matricula)(LogTypeStr)
                    Dim m = DirectCast(item.Obj, GalmelioDal.DALENSINOBASICO.Matricula)
                    Dim alt = ""
                    ' Entries from these two type strings get " (alteração SASE)" appended to
                    ' CreatedBy, so the author column tells them apart. The D_Log branch below
                    ' applies the same rule.
                    If LogTypeStr = "8C9EDED2-BE85-40FE-9F22-5CF7966EE0CC" OrElse LogTypeStr = "5675357E-ABFF-41C6-B8E7-00975A7712B4" Then
                        alt = " (alteração SASE)"
                    End If
                    Dim logEntry = CheckMatchAndBuildDTOLogRegular(query, item.CreatedBy & alt, item.CreatedOn, item.IP, m.Fk_Aluno, m.Pk_Matricula, m.Fk_Turma, m.EscalaoAbonoFamilia, m.EscalaoAse)
                    If (logEntry IsNot Nothing) Then o.Add(logEntry)
                Next
            Next

            ' Records written by SaveLog. They hold only ids and tiers, so the names are looked up
            ' again during CheckMatchAndBuildDTOLogRegular.
            Dim listaEstrutura = GalmelioDal.DataAcessFactorys.LogPermanenteFactory.GetAll(TipoLogMatricula)
            For Each item In listaEstrutura
                Dim itemAux = TryCast(item, LogPermanente)
                ' Deserialises into the same class SaveLog serialises. Renaming a property there
                ' breaks reading of records already stored.
                Dim valor = itemAux.LogValue.FromJson(Of LogAlteracaoEscalaoPermanente)()
                Dim logEntry = CheckMatchAndBuildDTOLogRegular(query, itemAux.CreatedBy, itemAux.CreatedOn.Value, valor.IP, valor.IdAluno, valor.IdMatricula, valor.IdTurma, valor.EscalaoAbonoFamilia, valor.EscalaoASE)
                If (logEntry IsNot Nothing) Then o.Add(logEntry)
            Next

            ' ========= EscalaoAseSase
            If SubSistema.TemProfissional(False) Then
                ' The permanent-log key plus the two type strings that get the suffix. These are
                ' the only D_Log types read in this branch.
                Dim ConsultarLogsDAL = {
                    TipoLogMatricula,
                    "8C9EDED2-BE85-40FE-9F22-5CF7966EE0CC",
                    "5675357E-ABFF-41C6-B8E7-00975A7712B4"
                }.ToList()
                Dim sql = "SELECT IP, Descricao, FK_RegistoTabelaOrigem, CreatedOn, CreatedBy, Tipo FROM D_Log WHERE (Tipo IN " & GLOBAL_.UtilService.BuildIN(ConsultarLogsDAL) & ")"
                ' Runs with no parameters. The IN list is embedded in the text by BuildIN.
                Dim table As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.DalModulos, sql, MilaLia.Core.SQL.EmptyParam)
                For Each row As DataRow In table.Rows
                    Dim tipo = row.Try("Tipo", "")
                    Dim alt = ""
                    If tipo = "8C9EDED2-BE85-40FE-9F22-5CF7966EE0CC" OrElse tipo = "5675357E-ABFF-41C6-B8E7-00975A7712B4" Then
                        alt = " (alteração SASE)"
                    End If

                    Dim RegistoTabelaID As Integer = row.Try("FK_RegistoTabelaOrigem", 0)
                    ' Descricao must be semicolon-separated key:value segments, with at least 11
                    ' segments. A missing segment or a segment without ':' makes the indexing
                    ' below throw, which stops the whole GetLog call.
                    Dim partes = Split(row.Try("Descricao", ""), ";")

                    ' Split(...)(1) keeps only the text between the first and second colon. "k:12"
                    ' yields 12, and a value that itself contains ':' is cut short. The Integer
                    ' targets convert implicitly, so the text must be numeric.
                    Dim IdAluno As Integer = Split(partes(0), ":")(1)
                    Dim NomeAluno = Split(partes(1), ":")(1)
                    Dim Processo As Integer = Split(partes(2), ":")(1)
                    ' Segment 3 is skipped. Segments 4 to 10 hold the tiers, class and year data
                    ' in fixed positions.
                    Dim EscalaoAbonoFamilia As Integer = Split(partes(4), ":")(1)
                    Dim Escalao = Split(partes(5), ":")(1)
                    Dim FK_Turma As Integer = Split(partes(6), ":")(1)
                    Dim NomeTurma = Split(partes(7), ":")(1)
                    Dim Ano = Split(partes(8), ":")(1)
                    Dim IdAno As Integer = Split(partes(9), ":")(1)
                    Dim AnoLectivo As Integer = Split(partes(10), ":")(1)


                    ' A query number of 0 matches every record, and 345 matches only process 345.
                    ' For the name, an empty query matches all, and otherwise the stored name,
                    ' after NormComp2, must contain the NormComp2 form of the query. Unlike the
                    ' other sources, this uses the name stored in the description and does not
                    ' look up the current one.
                    Dim matchProcesso = (query.NumeroProcesso > 0 AndAlso Processo = query.NumeroProcesso) OrElse query.NumeroProcesso = 0
                    Dim matchNomeAluno = ((Not NullOrEmpty(query.NomeAluno) AndAlso Not NullOrEmpty(NomeAluno) AndAlso NormComp2(NomeAluno).Contains(NormComp2(query.NomeAluno))) OrElse (NullOrEmpty(query.NomeAluno)))

                    If Not (matchProcesso AndAlso matchNomeAluno) Then Continue For

                    ' CreatedOn goes through To_ddmmyyyyhhmmss and back through CDate. A missing
                    ' value uses the Try default. The tier is turned back into a String because
                    ' BuildDTOLog takes it as text.
                    Dim logEntry As DTOLog = BuildDTOLog(row.Try("CreatedBy", "") & alt, CDate(row.Try("CreatedOn", New Date(1900, 1, 1, 0, 0, 0)).To_ddmmyyyyhhmmss), row.Try("IP", ""), IdAluno, RegistoTabelaID, FK_Turma, CStr(EscalaoAbonoFamilia), Escalao, NomeAluno, Processo, NomeTurma, Ano, IdAno, AnoLectivo)
                    If logEntry IsNot Nothing Then o.Add(logEntry)
                Next
            End If


            Return o
        End Function

        ''' <summary>
        ''' Looks up the student's current name and process number by id and applies the same
        ''' filters used for D_Log rows. It returns Nothing for a mismatch, and the callers skip
        ''' Nothing.
        ''' </summary>
        Private Function CheckMatchAndBuildDTOLogRegular(ByVal query As API.Data, ByVal createdBy As String, ByVal createdOn As Date, ByVal ip As String, ByVal idAluno As Integer, ByVal idMatric As Integer, ByVal idTurma As Integer, ByVal escAbono As String, ByVal escASE As String) As DTOLog
            Dim logEntry = New DTOLog
            logEntry.CreatedBy = createdBy
            logEntry.CreatedOn = createdOn
            logEntry.IP = ip

            Dim aluno As DTOAlunoIdentSimples = New AlunoService().GetIdentificacaoSimples(idAluno)
            logEntry.Data.OAluno = New DTO.Aluno With {
                .IdAluno = idAluno,
                .NomeAluno = aluno.Nome,
                .NumeroProcesso = aluno.Processo
            }

            ' Filtering before the Turma and NomeAnoEscolar loads means non-matching records cost
            ' only the student lookup.
            Dim matchProcesso = (query.NumeroProcesso > 0 AndAlso aluno.Processo = query.NumeroProcesso) OrElse query.NumeroProcesso = 0
            Dim matchNomeAluno = ((Not NullOrEmpty(query.NomeAluno) AndAlso Not NullOrEmpty(aluno.Nome) AndAlso NormComp2(aluno.Nome).Contains(NormComp2(query.NomeAluno))) OrElse (NullOrEmpty(query.NomeAluno)))

            If Not (matchProcesso AndAlso matchNomeAluno) Then Return Nothing

            ' The class, year label and school year are read from the current data for idTurma,
            ' not from the values at logging time.
            Dim oTurma As New GalmelioDal.DALENSINOBASICO.Turma(idTurma)
            Dim ano As New GalmelioDal.DALIDENT.NomeAnoEscolar(oTurma.Fk_Ano)
            Return BuildDTOLog(createdBy, createdOn, ip, idAluno, idMatric, idTurma, escAbono, escASE, aluno.Nome, aluno.Processo, oTurma.Designacao, ano.NomeAbreviadoParaTurma, oTurma.Fk_Ano, oTurma.AnoLectivo)
        End Function

        ''' <summary>
        ''' Pure assembly of a DTOLog from already resolved values. It does no lookups and no
        ''' filtering.
        ''' </summary>
        Private Function BuildDTOLog(ByVal createdBy As String, ByVal createdOn As Date, ByVal ip As String, ByVal idAluno As Integer, ByVal idMatric As Integer, ByVal idTurma As Integer, ByVal escAbono As String, ByVal escASE As String, ByVal nomeAluno As String, ByVal processo As Integer, ByVal nomeTurma As String, ByVal nomeAno As String, ByVal idAno As Integer, ByVal anoLetivo As Integer) As DTOLog
            Dim logEntry = New DTOLog
            logEntry.CreatedBy = createdBy
            logEntry.CreatedOn = createdOn
            logEntry.IP = ip

            logEntry.Data.OAluno = New DTO.Aluno With {
                .IdAluno = idAluno,
                .NomeAluno = nomeAluno,
                .NumeroProcesso = processo
            }

            ' CInt requires escAbono to be numeric text. A non-numeric value throws instead of
            ' producing an entry.
            logEntry.Data.AMatricula = New DTO.Matricula With {
                .IdMatricula = idMatric,
                .EscalaoAbonoFamilia = CInt(escAbono),
                .EscalaoAse = escASE
            }

            logEntry.Data.ATurma = New DTO.Turma With {
                .IdTurma = idTurma,
                .DesignacaoTurma = nomeTurma,
                .Ano = nomeAno,
                .IdAno = idAno,
                .AnoLectivo = anoLetivo
            }
            Return logEntry
        End Function

#End Region

#Region "setter"

        ''' <summary>
        ''' Serialised form stored by SaveLog and read back by GetLog. Only ids, tiers and IP are
        ''' kept, and names are resolved at read time.
        ''' </summary>
        Private Class LogAlteracaoEscalaoPermanente
            Public Property IdAluno As Integer
            Public Property IdMatricula As Integer
            Public Property EscalaoAbonoFamilia As Integer
            Public Property EscalaoASE As String
            Public Property IdTurma As Integer
            Public Property IP As String
        End Class

        ''' <summary>
        ''' Records one tier change as a permanent-log entry under TipoLogMatricula, with user as
        ''' the author. The IP goes inside the JSON value, where GetLog reads it back.
        ''' </summary>
        Public Shared Sub SaveLog(ByVal idAluno As Integer,
                                  ByVal idMatric As Integer,
                                  ByVal idTurma As Integer,
                                  ByVal escAbono As Integer,
                                  ByVal escASE As String,
                                  ByVal user As String,
                                  ByVal ip As String)
            Dim objAuxLog As New LogAlteracaoEscalaoPermanente()
            objAuxLog.IdAluno = idAluno
            objAuxLog.IdMatricula = idMatric
            objAuxLog.IdTurma = idTurma
            objAuxLog.EscalaoAbonoFamilia = escAbono
            objAuxLog.EscalaoASE = escASE
            objAuxLog.IP = ip

            ' ToJson output is the LogValue that GetLog later parses with FromJson.
            GalmelioDal.DataAcessFactorys.LogPermanenteFactory.Save(user, objAuxLog.ToJson(), TipoLogMatricula)
        End Sub

#End Region

    End Class
End Namespace
