' Reads the change log of students' supplementary enrolment data and turns each entry into an ILog
' record that can be filtered by student. GetLog first narrows the students with one SQL query,
' then reads the regular-schooling log for those ids. When the vocational subsystem is present, it
' also reads the vocational log. Each entry becomes a DTOLog whose nested DTO holds the student
' identity and the supplementary fields. DTOLog then shows that data as a short one-line summary
' or as a full dump.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.[Shared]
Imports InovarDal
Imports ILog = TalroZo.EnsinoBasico.Log.I


Namespace EnsinoBasico.Log

''' <summary>
''' Log type for saved supplementary enrolment data. GetLog uses the LogType code to pick which log
''' lists to read, and each result is a DTOLog.
''' </summary>
Friend Class DadosSuplementaresDaMatriculaGravados
    Implements ILogType


    ''' <summary>
    ''' GetLog passes this code to API.ListarTipos to get the log type names it reads.
    ''' </summary>
    Public ReadOnly Property LogType() As API.Tipo
        Get
            Return API.Tipo.GravaDadosSuplementaresDaMatricula
        End Get
    End Property


    ''' <summary>
    ''' VB array bounds are inclusive, so this returns a one-element array whose single slot stays
    ''' at its default value.
    ''' </summary>
    Public ReadOnly Property Filters() As API.Filtro()
        Get
            Return New API.Filtro(0) {}
        End Get
    End Property

''' <summary>
''' Builds the result in two passes over the same query: regular enrolments first, then vocational
''' enrolments. Within each pass, entries keep the order the log service returns them. An entry is
''' added only if its student matches both the process number and the name criteria.
''' </summary>
Public Function GetLog(ByVal query As API.Data) As System.Collections.Generic.IEnumerable(Of ILog) Implements ILogType.GetLog
    Dim result = New List(Of ILog)()
    Dim logSvc = New LogService("", "")
    Dim idsAluno = New List(Of String)


    ' The key is cast to VARCHAR(50) so the ids can be collected as strings, which is the form the
    ' log service takes as its id list.
    Dim strsql = "SELECT CAST(" & DALIDENT.IdentAluno.Pk_IdentAlunoColumn.QualifiedName & " AS VARCHAR(50)) AS PK_IdentAluno" & " FROM " & DALIDENT.Tables.IdentAluno & " "
    ' Only one criterion reaches SQL: the process number when it is non-blank and numeric,
    ' otherwise a name LIKE. The other criterion is applied later, in memory.
    If Not Trim(query.NumeroProcesso) = "" AndAlso IsNumeric(query.NumeroProcesso) Then
        strsql = strsql & "WHERE (" & DALIDENT.IdentAluno.NumeroProcessoColumn.QualifiedName & " = @NumeroProcesso) "
    Else
        strsql = strsql & "WHERE (" & DALIDENT.IdentAluno.NomeColumn.QualifiedName & " like @NomeAluno) "
    End If

    ' Both parameters are always supplied, but only the one named in the WHERE clause is used. The
    ' name is wrapped for a substring LIKE, so "Ana" becomes "%Ana%".
    Dim dtFilt As DataTable = SQL.Q(BdItem.IDENT, strsql, SQL.Parameter(Of Integer)("NumeroProcesso", query.NumeroProcesso), SQL.Parameter(Of String)("NomeAluno", "%" & query.NomeAluno & "%"))
    ' If no row matches, idsAluno stays as the empty list created above and is passed to the log
    ' service unchanged.
    If dtFilt.Rows.Count > 0 Then idsAluno = Extensions.Data.DataTables.Distinct(Of String)(dtFilt, "PK_IdentAluno").ToList()


    For Each L As String In API.ListarTipos(LogType)
        ' Each log item carries a deserialized regular Matricula in Obj, which is cast and read
        ' field by field below.
        For Each item As LogService.LogItem In logSvc.GetLogAsSubSonicWithDetails(Of DALENSINOBASICO.Matricula)(L, idsAluno)
            Dim dl = DirectCast(item.Obj, DALENSINOBASICO.Matricula)
            Dim cur = New DTOLog() With {
                .CreatedBy = item.CreatedBy,
                .CreatedOn = item.CreatedOn,
                .IP = item.IP}

            ' The student's current name and process number come from the identity record, not
            ' from the logged row. The summary therefore shows today's identity values.
            Dim alunoIdent = New DALIDENT.IdentAluno(dl.Fk_Aluno)
            cur.Data.OAluno = New DTO.Aluno() With {
                .IdAluno = dl.Fk_Aluno,
                .NomeAluno = alunoIdent.Nome,
                .NumeroProcesso = alunoIdent.NumeroProcesso}
            ' Both tests pass when their criterion is absent: a process number of 0 or a
            ' null/empty name. For example, with NumeroProcesso 1234 and no name, only students
            ' with process 1234 pass. With process 0 and the name "Silva", a student passes if the
            ' NormComp2 form of their name contains the NormComp2 form of "Silva".
            Dim NumProcAux As Boolean = (query.NumeroProcesso > 0 AndAlso alunoIdent.NumeroProcesso = query.NumeroProcesso) OrElse query.NumeroProcesso = 0
            Dim NomeAux As Boolean = (Not query.NomeAluno.NullOrEmpty AndAlso Not alunoIdent.Nome.NullOrEmpty AndAlso alunoIdent.Nome.NormComp2().Contains(query.NomeAluno.NormComp2())) OrElse query.NomeAluno.NullOrEmpty
            If NumProcAux AndAlso NomeAux Then


                ' Copies the logged enrolment values into the DTO. Foreign keys are renamed on the
                ' way, for example Fk_MotivoNaoSujeitoAvaliacao becomes
                ' IdMotivoNaoSujeitoAvaliacao.
                cur.Data.OSuplementar.AutorizaSairLivre = dl.AutorizaSairLivre
                cur.Data.OSuplementar.AutorizaSairAlmoco = dl.AutorizaSairAlmoco
                cur.Data.OSuplementar.AutorizaSairTempo = dl.AutorizaSairTempo
                cur.Data.OSuplementar.TrabalhadorEstudante = dl.TrabalhadorEstudante
                cur.Data.OSuplementar.AlunoComNEE = dl.AlunoComNEE
                cur.Data.OSuplementar.EscalaoAse = dl.EscalaoAse
                cur.Data.OSuplementar.UsaTransporte = dl.UsaTransporte
                cur.Data.OSuplementar.Zona = dl.Zona
                cur.Data.OSuplementar.NaoSujeitoAvaliacao = dl.NaoSujeitoAvaliacao
                cur.Data.OSuplementar.IdMotivoNaoSujeitoAvaliacao = dl.Fk_MotivoNaoSujeitoAvaliacao
                cur.Data.OSuplementar.Despacho50_2005 = dl.Despacho50_2005
                cur.Data.OSuplementar.EscalaoAbonoFamilia = dl.EscalaoAbonoFamilia
                cur.Data.OSuplementar.EscalaoEIniciativas = dl.EscalaoEIniciativas
                cur.Data.OSuplementar.CurriculoAlternativo = dl.CurriculoAlternativo
                cur.Data.OSuplementar.AlunoPIEF = dl.AlunoPIEF
                cur.Data.OSuplementar.IdTipoContratoME = dl.Fk_TipoContratoME
                cur.Data.OSuplementar.EncaminhadoOrganismoEstatal = dl.EncaminhadoOrganismoEstatal
                cur.Data.OSuplementar.EncaminhadoEncEdc = dl.EncaminhadoEncEdc
                cur.Data.OSuplementar.Extra = dl.Extra
                cur.Data.OSuplementar.EncaminhadoInicio = dl.EncaminhadoInicio
                cur.Data.OSuplementar.EncaminhadoValidade = dl.EncaminhadoValidade
                cur.Data.OSuplementar.CapitacaoAgregadoFamiliar = dl.CapitacaoAgregadoFamiliar
                cur.Data.OSuplementar.DelegadoTurma = dl.DelegadoTurma
                cur.Data.OSuplementar.AdmitidoExameCasosEspeciais = dl.AdmitidoExameCasosEspeciais
                cur.Data.OSuplementar.Cei = dl.Cei
                cur.Data.OSuplementar.ExportaAlunoMISI = dl.ExportaAlunoMISI
                cur.Data.OSuplementar.EnsinoArtisticoIntegrado = dl.EnsinoArtisticoIntegrado
                cur.Data.OSuplementar.AlunoComEnsinoArticulado = dl.AlunoComEnsinoArticulado
                cur.Data.OSuplementar.ReduzTurma = dl.ReduzTurma
                cur.Data.OSuplementar.AEC = dl.Aec
                cur.Data.OSuplementar.NivelPIEF = dl.NivelPIEF
                cur.Data.OSuplementar.AutorizaSairAcompanhado = dl.AutorizaSairAcompanhado
                cur.Data.OSuplementar.AutorizaSairFuros = dl.AutorizaSairFuros
                cur.Data.OSuplementar.AutorizaSairIntervalos = dl.AutorizaSairIntervalos
                cur.Data.OSuplementar.DataAlteracaoEscalao = dl.DataAlteracaoEscalao
                cur.Data.OSuplementar.EnsinoArtisticoSupletivo = dl.EnsinoArtisticoSupletivo
                cur.Data.OSuplementar.FK_Instrumento = dl.Fk_Instrumento
                cur.Data.OSuplementar.FK_EscolaRegular = dl.Fk_EscolaRegular
                cur.Data.OSuplementar.FK_TipoEnsino = dl.Fk_TipoEnsino
                cur.Data.OSuplementar.FK_AnoRegular = dl.Fk_AnoRegular
                cur.Data.OSuplementar.TurmaRegular = dl.TurmaRegular
                result.Add(cur)
            Else
                Continue For
            End If
        Next
    Next


    ' PROFISSIONAL
    If SubSistema.TemProfissional(False) Then
        ' This pass does not use idsAluno; its entries are filtered only by the in-memory checks
        ' below. Each item is passed back to the service to obtain its vocational Matricula
        ' object.
        For Each item As LogService.LogItem In logSvc.GetLogWithDetails_Profissional("3CA1299D-5CC0-4B08-B4EE-C9BBEF5F903D")
            Dim logitemOBJ = logSvc.GetLogAsSubSonicWithDetails_Profissional(Of BriteRix.DAL.Matricula)(item)
            Dim dl = DirectCast(logitemOBJ.Obj, BriteRix.DAL.Matricula)
            Dim cur = New DTOLog() With {
                .CreatedBy = item.CreatedBy,
                .CreatedOn = item.CreatedOn,
                .IP = item.IP}

            Dim alunoIdent = New DALIDENT.IdentAluno(dl.Fk_Aluno)
            cur.Data.OAluno = New DTO.Aluno() With {
                .IdAluno = dl.Fk_Aluno,
                .NomeAluno = alunoIdent.Nome,
                .NumeroProcesso = alunoIdent.NumeroProcesso}
            ' Same match rule as the regular pass, so both passes filter students in the same way.
            Dim NumProcAux As Boolean = (query.NumeroProcesso > 0 AndAlso alunoIdent.NumeroProcesso = query.NumeroProcesso) OrElse query.NumeroProcesso = 0
            Dim NomeAux As Boolean = (Not query.NomeAluno.NullOrEmpty AndAlso Not alunoIdent.Nome.NullOrEmpty AndAlso alunoIdent.Nome.NormComp2().Contains(query.NomeAluno.NormComp2())) OrElse query.NomeAluno.NullOrEmpty
            If NumProcAux AndAlso NomeAux Then


                ' Vocational enrolments map a smaller set of fields, and several columns have
                ' other names, for example Capitacao_Desenvolvimento becomes
                ' CapitacaoAgregadoFamiliar and Inicio_Cooperacao becomes EncaminhadoInicio.
                ' Suplementar properties not assigned here keep their defaults (False, 0,
                ' Nothing).
                cur.Data.OSuplementar.AutorizaSairLivre = dl.AutorizaSairLivre
                cur.Data.OSuplementar.AutorizaSairAlmoco = dl.AutorizaSairAlmoco
                cur.Data.OSuplementar.AutorizaSairTempo = dl.AutorizaSairTempo
                cur.Data.OSuplementar.TrabalhadorEstudante = dl.TrabalhadorEstudante
                cur.Data.OSuplementar.AlunoComNEE = dl.AlunoComNEE
                cur.Data.OSuplementar.EscalaoAse = dl.EscalaoAse
                cur.Data.OSuplementar.UsaTransporte = dl.UsaTransporte
                cur.Data.OSuplementar.Zona = dl.Zona
                cur.Data.OSuplementar.Despacho50_2005 = dl.Despacho50_2005
                cur.Data.OSuplementar.EscalaoAbonoFamilia = dl.EscalaoAbonoFamilia
                cur.Data.OSuplementar.EscalaoEIniciativas = dl.EscalaoEIniciativas
                cur.Data.OSuplementar.IdTipoContratoME = dl.Fk_ContratoME
                cur.Data.OSuplementar.Extra = dl.Extra
                cur.Data.OSuplementar.CapitacaoAgregadoFamiliar = dl.Capitacao_Desenvolvimento
                cur.Data.OSuplementar.EncaminhadoInicio = dl.Inicio_Cooperacao
                cur.Data.OSuplementar.EncaminhadoValidade = dl.Validade_Cooperacao
                cur.Data.OSuplementar.DelegadoTurma = dl.DelegadoTurma
                cur.Data.OSuplementar.ExportaAlunoMISI = dl.ExportarMISI
                cur.Data.OSuplementar.AutorizaSairAcompanhado = dl.AutorizaSairAcompanhado
                cur.Data.OSuplementar.AutorizaSairFuros = dl.AutorizaSairFuros
                cur.Data.OSuplementar.AutorizaSairIntervalos = dl.AutorizaSairIntervalo
                cur.Data.OSuplementar.DataAlteracaoEscalao = dl.DataAlteracaoEscalao

                ' Only this pass fills the audit fields inherited from BaseDTO; regular entries
                ' leave them at their defaults.
                cur.Data.OSuplementar.CreatedOn = dl.CreatedOn
                cur.Data.OSuplementar.CreatedBy = dl.CreatedBy
                cur.Data.OSuplementar.ModifiedOn = dl.ModifiedOn
                cur.Data.OSuplementar.ModifiedBy = dl.ModifiedBy

                result.Add(cur)
            Else
                Continue For
            End If
        Next
    End If

    Return result
End Function


    ''' <summary>
    ''' Payload of one log entry. Both nested objects are created with their owner, so GetLog can
    ''' assign to Data.OAluno's and Data.OSuplementar's properties without checking for Nothing.
    ''' </summary>
    Friend Class DTO
        Public Property OAluno() As New Aluno
        Public Property OSuplementar As New Suplementar

        Public Class Aluno
            Public Property IdAluno() As Integer
            Public Property NomeAluno() As String
            Public Property NumeroProcesso() As Integer
        End Class
        ''' <summary>
        ''' Flat copy of one enrolment's supplementary fields, shared by the regular and vocational
        ''' mappings. Audit fields come from BaseDTO.
        ''' </summary>
        Public Class Suplementar
            Inherits BaseDTO
            Public Property AutorizaSairLivre() As Boolean
            Public Property AutorizaSairAlmoco() As Boolean
            Public Property AutorizaSairTempo() As Boolean
            Public Property TrabalhadorEstudante() As Boolean
            Public Property AlunoComNEE() As Boolean
            Public Property EscalaoAse() As String
            Public Property UsaTransporte() As Boolean
            Public Property Zona() As Integer
            Public Property NaoSujeitoAvaliacao() As Boolean
            Public Property IdMotivoNaoSujeitoAvaliacao() As Integer
            Public Property Despacho50_2005() As Integer
            Public Property EscalaoAbonoFamilia() As Integer
            Public Property EscalaoEIniciativas() As String
            Public Property CurriculoAlternativo() As Boolean
            Public Property AlunoPIEF() As Boolean
            Public Property IdTipoContratoME() As Integer
            Public Property EncaminhadoOrganismoEstatal() As Boolean
            Public Property EncaminhadoEncEdc As Boolean
            Public Property Extra As String
            Public Property EncaminhadoInicio As Date
            Public Property EncaminhadoValidade As Date
            ''' <summary>
            ''' Filled from CapitacaoAgregadoFamiliar for regular enrolments and from
            ''' Capitacao_Desenvolvimento for vocational ones.
            ''' </summary>
            Public Property CapitacaoAgregadoFamiliar As Double
            Public Property DelegadoTurma As Boolean
            Public Property SubdelegadoTurma As Boolean
            Public Property AdmitidoExameCasosEspeciais As Boolean
            Public Property Cei As Boolean
            Public Property ExportaAlunoMISI As Boolean
            Public Property EnsinoArtisticoIntegrado As Boolean
            Public Property AlunoComEnsinoArticulado As Boolean
            Public Property ReduzTurma As Integer
            Public Property AEC As Boolean
            Public Property NivelPIEF As Integer
            Public Property AutorizaSairAcompanhado As Boolean
            Public Property AutorizaSairFuros As Boolean
            Public Property AutorizaSairIntervalos As Boolean
            Public Property DataAlteracaoEscalao As Date
            Public Property EnsinoArtisticoSupletivo As Boolean
            Public Property FK_Instrumento As Integer
            Public Property FK_EscolaRegular As Integer
            Public Property FK_TipoEnsino As Integer
            Public Property FK_AnoRegular As Integer
            Public Property TurmaRegular As String

        End Class
    End Class


    ''' <summary>
    ''' ILog view of one log entry. CreatedBy, CreatedOn and IP come from the log item, and the
    ''' enrolment details live in Data.
    ''' </summary>
    Public Class DTOLog
        Implements ILog

        Private _CreatedBy As String
        Private _CreatedOn As Date
        Private _IP As String
        Private _Data As DTO

        ''' <summary>
        ''' Creating the DTO here keeps Data from ever being Nothing. FriendlyID and PrettyPrint
        ''' depend on this.
        ''' </summary>
        Public Sub New()
            _Data = New DTO()
        End Sub

        ''' <summary>
        ''' Read-only reference: callers cannot replace the DTO but fill its contents in place, as
        ''' GetLog does.
        ''' </summary>
        Friend ReadOnly Property Data() As DTO
            Get
                Return _Data
            End Get
        End Property

        Public Property CreatedBy() As String Implements ILog.CreatedBy
            Get
                Return _CreatedBy
            End Get
            Set(ByVal value As String)
                _CreatedBy = value
            End Set
        End Property

        Public Property CreatedOn() As Date Implements ILog.CreatedOn
            Get
                Return _CreatedOn
            End Get
            Set(ByVal value As Date)
                _CreatedOn = value
            End Set
        End Property

        ''' <summary>
        ''' Joins six labelled values with ", ". Booleans are turned into strings with CStr, giving
        ''' for example "Nº processo: 1234, Aluno: Ana, Delegado de Turma: True, …".
        ''' </summary>
        Public Function FriendlyID() As String Implements ILog.FriendlyID
            Return String.Join(", ", New String() {"Nº processo: " & CStr(_Data.OAluno.NumeroProcesso), "Aluno: " & _Data.OAluno.NomeAluno, "Delegado de Turma: " & CStr(_Data.OSuplementar.DelegadoTurma), "Escalão Ase: " & _Data.OSuplementar.EscalaoAse, "Escalão abono de família: " & CStr(_Data.OSuplementar.EscalaoAbonoFamilia), "Trabalhador/Estudante: " & CStr(_Data.OSuplementar.TrabalhadorEstudante)})
        End Function

        ''' <summary>
        ''' Dumps the whole DTO with ServiceStack's TypeSerializer, so both nested objects appear,
        ''' including fields left at their defaults.
        ''' </summary>
        Public Function PrettyPrint() As String Implements ILog.PrettyPrint
            Return ServiceStack.Text.TypeSerializer.Dump(Of DTO)(_Data)
        End Function

        Public Property IP() As String Implements ILog.IP
            Get
                Return _IP
            End Get
            Set(ByVal value As String)
                _IP = value
            End Set
        End Property
    End Class

End Class
End Namespace
