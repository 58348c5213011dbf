' Service code for student support applications (candidaturas) in one school and academic year. It
' deletes applications that have no enrolment, reads and saves special-needs (NEE) benefit data,
' and checks whether an application may be deleted. It also looks up application keys and escalão
' tiers, copies an escalão abbreviation into the Profissional and EFA enrolment stores, and builds
' dictionaries of communiqué observations. Most methods run a fluent DALSASE.DB select and read
' only the first returned row. The file import parses semicolon-separated lines into a dictionary
' keyed by process number, resolves students, computes an escalão, creates any missing application
' and then calls ActualizaMatriculasCandidaturas for it.
Imports TalroZo.GLOBAL_.UtilService
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Imports InovarDal
Imports InovarDal.DALCLIENTES
Imports InovarDal.DALCANTINA
Imports InovarDal.DALRECBANCOALIMENTAR
Imports InovarDal.DALOPT
Imports InovarDal.DALSTAFF
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALAVALIACOES
Imports InovarDal.DALSSE
Imports InovarDal.DALCOMUM
Imports InovarDal.DALSASE
Imports InovarDal.DALBALCOMSOCIAL
Imports InovarDal.DALDocumentacao
Imports InovarDal.DALENSINOESPECIAL
Imports MilaLia.Auxilio

Namespace SASE
Partial Public Class CandidaturasService

    ''' <summary>
    ''' Deletes applications for the school and year whose Fk_Matricula is 0. Each application is
    ''' first checked with VerificaPodeApagarCandidatura, then gets its own per-student log entry,
    ''' and is then removed through ApagaCandidaturaAluno.
    ''' </summary>
    Public Sub ApagaCandidaturasSemMatriculasAssociadas(ByVal AnoLectivo As Integer, ByVal IDEscola As Integer, ByVal UtilizadorLOG As String)
        Dim SrvAux As New AuxiliosGalmelioService
        ' This summary log entry is written once, before the query runs, so it is recorded even
        ' when no application matches.
        SrvAux.SaveLog("APAGOU CANDIDATURAS SEM MATRICULAS", 0, "", "Apagou Candidaturas do ano " & AnoLectivo & "", 0, AnoLectivo, UtilizadorLOG)

        Dim ds As DataSet = DALSASE.DB.Select().From(Candidatura.Schema).Where(Candidatura.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                .And(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                .And(Candidatura.Columns.Fk_Matricula).IsEqualTo(0) _
                .ExecuteDataSet()


        For Each r As DataRow In ds.Tables(0).Rows
            Dim _ID As Integer = r.Try(Candidatura.Columns.Pk_Candidatura, 0)

            ' Applications referenced by a BolsaMerito row are kept and skipped silently.
            If VerificaPodeApagarCandidatura(_ID) = False Then Continue For

            Dim matriculaInovarProfissional As Boolean = r.Try(Candidatura.Columns.MatriculaInovarProfissional, False)
            Dim pkMat As Integer = r.Try(Candidatura.Columns.Fk_Matricula, 0)

            'log
            Me.SaveCandidaturaLOG(r.Try(Candidatura.Columns.Fk_Aluno, 0), AnoLectivo, "APAGOU", _ID, Nothing, Nothing, UtilizadorLOG)
            'apaga candidatura
            Me.ApagaCandidaturaAluno(_ID)
        Next

    End Sub

    ''' <summary>
    ''' Deletes only the first CandidaturasAlinea row that links this application to the alínea with
    ''' key 25. If there is no such row, or its key is null, nothing is deleted.
    ''' </summary>
    Private Sub RemoveAlineaMudouManual(ByVal IDCandidatura As Integer)
        Dim ds As DataSet = DALSASE.DB.Select(CandidaturasAlinea.Columns.Pk_CandidaturaAlinea) _
                .From(CandidaturasAlinea.Schema).Where(CandidaturasAlinea.Columns.Fk_Candidatura).IsEqualTo(IDCandidatura) _
                .And(CandidaturasAlinea.Columns.Fk_Alinea).IsEqualTo(25) _
                .ExecuteDataSet
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        If Not ds.Tables(0).Rows(0)(0) Is DBNull.Value Then
            CandidaturasAlinea.Delete(CInt(ds.Tables(0).Rows(0)(0)))
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 when the school has no AnoLectivo row for that year. Otherwise it returns the
    ''' stored ValorMinimoRendimentoSASE, converted implicitly to Double.
    ''' </summary>
    Public Function DaValorMinimoRendimentoSase(IDEscola As Integer, Ano As Integer) As Double
        Dim ds As DataSet = DALSASE.DB.Select(DALSASE.AnoLectivo.Columns.ValorMinimoRendimentoSASE) _
                .From(DALSASE.AnoLectivo.Schema).Where(DALSASE.AnoLectivo.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                .And(DALSASE.AnoLectivo.Columns.Ano).IsEqualTo(Ano) _
                .ExecuteDataSet
        If ds.Tables(0).Rows.Count = 0 Then
            Return 0
        Else
            Return ds.Tables(0).Rows(0)(0)
        End If
    End Function

    ''' <summary>
    ''' The DTO starts with neutral defaults (key 0, no material, no transport). An application
    ''' without a CandidaturasNEE row therefore yields a DTO whose key is 0, and
    ''' GravaCandidaturaBeneficioNEE can take that DTO as is.
    ''' </summary>
    Public Function DaDadosCandidaturaBeneficioNEE(IDCandidatura As Integer) As DALDTOsSASE.DTOCandidaturaBeneficioNEE
        Dim DADOS As New DALDTOsSASE.DTOCandidaturaBeneficioNEE(0, False, "", False, 0, "")
        Dim C As InovarDal.DALSASE.CandidaturasNEE = New InovarDal.DALSASE.CandidaturasNEE(DALSASE.CandidaturasNEE.Columns.Fk_Candidatura, IDCandidatura)

        If Not C.IsNew Then
            DADOS.PK_CandidaturaBeneficioNEE = C.Pk_CandidaturaNEE
            If C.BeneficiaMaterialEspecificoHasValue Then
                DADOS.Beneficia_Material = C.BeneficiaMaterialEspecifico
            End If
            DADOS.Descricao_Material = C.DescricaoMaterial

            ' Transport is inferred from its code. For example, code 3 gives Beneficia_Transporte
            ' True and Tipo_Transporte 3, while code 0 gives False and 0. If the code is null, the
            ' default values are kept.
            If C.CodTransporteMEHasValue Then
                DADOS.Beneficia_Transporte = C.CodTransporteME <> 0
                DADOS.Tipo_Transporte = C.CodTransporteME
            End If
            DADOS.Descricao_Transporte = C.DescricaoTransporte
        End If

        Return DADOS

    End Function

    ''' <summary>
    ''' Loads the row by the DTO's key, so a DTO that came from DaDadosCandidaturaBeneficioNEE
    ''' updates the same record. Beneficia_Transporte is not stored: only Tipo_Transporte is
    ''' written, and the flag is derived from it again on read.
    ''' </summary>
    Public Sub GravaCandidaturaBeneficioNEE(IDCandidatura As Integer, C As DALDTOsSASE.DTOCandidaturaBeneficioNEE)
        Dim BEN As New InovarDal.DALSASE.CandidaturasNEE(C.PK_CandidaturaBeneficioNEE)
        BEN.Fk_Candidatura = IDCandidatura
        BEN.BeneficiaMaterialEspecifico = C.Beneficia_Material
        BEN.DescricaoMaterial = C.Descricao_Material
        BEN.CodTransporteME = C.Tipo_Transporte
        BEN.DescricaoTransporte = C.Descricao_Transporte
        BEN.Save()
    End Sub

    Public Sub ApagaCandidaturaBeneficioNEE(IDCandidatura As Integer)
        ' Deletes by the Fk_Candidatura column rather than by primary key, so every NEE row of the
        ' application matches.
        CandidaturasNEE.Delete(DALSASE.CandidaturasNEE.Columns.Fk_Candidatura, IDCandidatura)

    End Sub

    ''' <summary>
    ''' Key 0 means no saved application and is always deletable. Otherwise deletion is blocked as
    ''' soon as a BolsaMerito row references the application.
    ''' </summary>
    Public Function VerificaPodeApagarCandidatura(IDCandidatura As Integer) As Boolean
        If IDCandidatura = 0 Then Return True


        Dim C1 As New BolsaMerito(BolsaMerito.Columns.Fk_Candidatura, IDCandidatura)
        If Not C1.IsNew Then Return False

        Return True
    End Function
    ''' <summary>
    ''' Same rule as VerificaPodeApagarCandidatura, but the blocker is any current-account movement
    ''' (MovimentosContaCorrente) linked to the application.
    ''' </summary>
    Public Function VerificaPodeApagarCandidaturaContaCorrente(IDCandidatura As Integer) As Boolean
        If IDCandidatura = 0 Then Return True


        Dim C1 As New MovimentosContaCorrente(MovimentosContaCorrente.Columns.Fk_Candidatura, IDCandidatura)
        If Not C1.IsNew Then Return False

        Return True
    End Function

    ''' <summary>
    ''' True only when an application row exists for this student, school and year and its key is
    ''' not null. ImportaFicheiroEscaloes uses this to avoid creating a second application.
    ''' </summary>
    Public Function VerificaJaTemFichaCriada(IDAluno As Integer, AnoLectivo As Integer, IDEscola As Integer) As Boolean
        Dim ds As DataSet = DALSASE.DB.Select(Candidatura.Columns.Pk_Candidatura) _
                    .From(Candidatura.Schema).Where(Candidatura.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                    .And(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                    .And(Candidatura.Columns.Fk_Aluno).IsEqualTo(IDAluno) _
                    .ExecuteDataSet()

        If ds.Tables(0).Rows.Count = 0 Then Return False
        If ds.Tables(0).Rows(0)(0) Is DBNull.Value Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Fills the DTO from the first class and enrolment pair found for the student in the year. The
    ''' query is not filtered by school and has no ordering, so with several enrolments the row used
    ''' is whichever the database returns first. With no rows, the DTO comes back unchanged.
    ''' </summary>
    Public Function PreencheDTOAlunoTurmaMatricula(dto As DALDTOs.DTOAlunoTurmaMatricula, anolectivo As Integer) As DALDTOs.DTOAlunoTurmaMatricula
        Dim dt As DataTable = DALENSINOBASICO.DB.Select(Turma.Columns.Pk_Turma, Turma.Columns.Designacao, Turma.Columns.Fk_Ano, Matricula.Columns.Pk_Matricula, Turma.Columns.Fk_Escola) _
           .From(Turma.Schema) _
           .InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
           .Where(Turma.Columns.AnoLectivo).IsEqualTo(anolectivo) _
           .And(Matricula.Columns.Fk_Aluno).IsEqualTo(dto.FK_Aluno) _
           .ExecuteDataSet.Tables(0)
        If dt.Rows.Count = 0 Then
            Return dto
        End If
        dto.FK_Ano = dt.Rows(0).Try(Turma.Columns.Fk_Ano, 0)
        dto.FK_EscolaAgrupamento = dt.Rows(0).Try(Turma.Columns.Fk_Escola, 0)
        dto.FK_Matricula = dt.Rows(0).Try(Matricula.Columns.Pk_Matricula, 0)
        dto.FK_Turma = dt.Rows(0).Try(Turma.Columns.Pk_Turma, 0)
        dto.Nome_Turma = dt.Rows(0).Try(Turma.Columns.Designacao, "")
        ' The school name comes from loading the Escola entity with the class's Fk_Escola value
        ' read directly from the row.
        Dim escola As String = New InovarDal.DALIDENT.Escola(dt.Rows(0)(Turma.Columns.Fk_Escola)).NomeEscola
        dto.Nome_Escola = escola
        Return dto
    End Function
    ''' <summary>
    ''' Writes the escalão abbreviation to the Profissional enrolment. The abbreviation comes from
    ''' the escalão record, or is an empty string when pkEscalao is 0, which clears it. Nothing
    ''' happens when the enrolment does not exist.
    ''' </summary>
    Public Sub UpdateEscalaoInovarProfissional(pkMatricula As Integer, pkEscalao As Integer, AbonoFamilia As Integer, user As String, DataAlteracaoEscalao As Date)
        Dim matInovarPro As New BriteRix.DAL.Matricula(pkMatricula)
        If matInovarPro.IsNew Then Exit Sub

        'tipo_escalao
        Dim tipo As String = ""
        If pkEscalao <> 0 Then
            Dim escalao As New DALSASE.Escalo(pkEscalao)
            tipo = escalao.Abreviatura
            ' Abbreviations containing "POPH" are translated through EscaloesService for the
            ' escalão's own academic year before being stored.
            If tipo.Contains("POPH") Then
                tipo = New EscaloesService().GetConversionTipoEscalaoPOPH(escalao.AnoLectivo, tipo)
            End If
        End If

        'se existe alteração de escalao: data de alteraçao recebe data de criação do escalao
        If matInovarPro.EscalaoAse <> tipo Then
            ' Only the date part is kept. The change date is touched only when the abbreviation
            ' actually changes, so saving the same escalão again keeps the earlier date.
            matInovarPro.DataAlteracaoEscalao = DataAlteracaoEscalao.Date
        End If

        matInovarPro.EscalaoAse = tipo
        matInovarPro.EscalaoAbonoFamilia = AbonoFamilia
        ' The user name is cut to its first 50 characters before saving.
        matInovarPro.Save(Mid(user, 1, 50))
    End Sub

    ''' <summary>
    ''' Uses the same abbreviation and POPH conversion as UpdateEscalaoInovarProfissional, but on
    ''' the EFA enrolment, where only EscalaoASE is written.
    ''' </summary>
    Public Sub UpdateEscalaoInovarEFA(pkMatricula As Integer, pkEscalao As Integer, AbonoFamilia As Integer, user As String, DataAlteracaoEscalao As Date)
        Dim matEFA As InovarDal.EFAOrmModel.Matricula = InovarDal.DataAcessFactorys.EFAFactory.GetMatriculaById(pkMatricula)
        If matEFA.IsNew Then Exit Sub

        'tipo_escalao
        Dim tipo As String = ""
        If pkEscalao <> 0 Then
            Dim escalao As New DALSASE.Escalo(pkEscalao)
            tipo = escalao.Abreviatura
            If tipo.Contains("POPH") Then
                tipo = New EscaloesService().GetConversionTipoEscalaoPOPH(escalao.AnoLectivo, tipo)
            End If
        End If

        matEFA.EscalaoASE = tipo
        InovarDal.DataAcessFactorys.EFAFactory.Save(matEFA)
    End Sub
    ''' <summary>
    ''' Returns a two-element list of strings: the escalão key, then its abbreviation. The left join
    ''' still returns an application that has no escalão. UnNullify is applied to the table before
    ''' CStr reads the cells. Only the first application of the year is used, whatever its school.
    ''' With none, the result is {"0", ""}.
    ''' </summary>
    Public Function GetEscalaoAluno(idaluno As Integer, anolectivo As Integer) As List(Of String)
        Dim dt As DataTable = DALSASE.DB.Select(Candidatura.Columns.Fk_Escalao & " idescalao",
                                                     DALSASE.Escalo.Columns.Abreviatura & " abv") _
            .From(Candidatura.Schema) _
            .LeftOuterJoin(Escalo.Pk_EscalaoColumn, Candidatura.Fk_EscalaoColumn) _
            .Where(Candidatura.Columns.Fk_Aluno).IsEqualTo(idaluno) _
            .And(Candidatura.Columns.AnoLectivo).IsEqualTo(anolectivo) _
            .ExecuteDataSet().Tables(0)
        UnNullify(dt)
        If dt.Rows.Count > 0 Then
            Dim dr As DataRow = dt.Rows(0)
            Return {CStr(dr("idescalao")), CStr(dr("abv"))}.ToList
        Else
            Return {"0", ""}.ToList
        End If

    End Function
    ''' <summary>
    ''' Maps each student in the list to the Fk_Escalao of their applications in the year, built
    ''' from DISTINCT student and escalão pairs. Students without an application are absent from the
    ''' dictionary.
    ''' </summary>
    Public Function GetDicEscaloesAlunos(lalunos As List(Of Integer), anolectivo As Integer) As Dictionary(Of Integer, Integer)
        Return DALSASE.DB.Select("DISTINCT " & Candidatura.Columns.Fk_Aluno, Candidatura.Columns.Fk_Escalao) _
            .From(Candidatura.Schema) _
            .Where(Candidatura.Columns.Fk_Aluno).In(lalunos) _
            .And(Candidatura.Columns.AnoLectivo).IsEqualTo(anolectivo) _
            .ExecuteDataSet().Tables(0).ToDictionary(Of Integer, Integer)(Candidatura.Columns.Fk_Aluno, Candidatura.Columns.Fk_Escalao)

    End Function
    ''' <summary>
    ''' Returns 0 when the student has no application at that school in that year. Otherwise it
    ''' returns the first row's key.
    ''' </summary>
    Public Function Get_PKCandidatura(IDEscola As Integer, AnoLetivo As Integer, IDAluno As Integer) As Integer
        Dim dt As DataSet = DALSASE.DB.Select(Candidatura.Columns.Pk_Candidatura) _
                   .From(Candidatura.Schema) _
                   .Where(Candidatura.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                   .And(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLetivo) _
                   .And(Candidatura.Columns.Fk_Aluno).IsEqualTo(IDAluno) _
                   .ExecuteDataSet()

        If dt.Tables(0).Rows.Count = 0 Then
            Return 0
        End If

        Return dt.Tables(0).Rows(0)(0)


    End Function
    ''' <summary>
    ''' Overload without the school filter: it takes the first application of the student in the
    ''' year from any school and reads the key by column name, with 0 as fallback.
    ''' </summary>
    Public Function Get_PKCandidatura(AnoLetivo As Integer, IDAluno As Integer) As Integer
        Dim dt As DataSet = DALSASE.DB.Select(Candidatura.Columns.Pk_Candidatura) _
                   .From(Candidatura.Schema) _
                   .Where(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLetivo) _
                   .And(Candidatura.Columns.Fk_Aluno).IsEqualTo(IDAluno) _
                   .ExecuteDataSet()

        If dt.Tables(0).Rows.Count = 0 Then
            Return 0
        End If

        Return dt.Tables(0).Rows(0).Try("Pk_Candidatura", 0)


    End Function


    ''' <summary>
    ''' Imports a semicolon-separated escalão file and returns how many new applications were
    ''' created. Field order per line: process number; abono tier; school year; class name;
    ''' capitação; institutionalised; NEE; RSI; rule type. School year and class name are read only
    ''' when at least four fields are present.
    ''' </summary>
    Public Function ImportaFicheiroEscaloes(ByVal File As System.IO.StreamReader, ByVal AnoLetivo As Integer, ByVal IDEscola As Integer, ByVal EscolaContinente As Boolean, ByVal UsaInovarAlunos As Boolean, ByVal UsaInovarProfissional As Boolean, ByVal NomeTipoUtilizadorPrograma As String, ByVal LogUtilizadorIP As String, ByVal UsaRecorrente As Boolean, ByVal EnderecoIP As String) As Integer
        Dim servGLOBAL_ As New TalroZo.GLOBAL_.UtilService
        Dim ServiceEsc As New EscaloesService
        Dim DicAlunosEscaloes As Dictionary(Of Integer, Tuple(Of Integer, Integer, String, Double, Boolean, Boolean, String)) = New Dictionary(Of Integer, Tuple(Of Integer, Integer, String, Double, Boolean, Boolean, String))
        Dim NumRegistosAdicionados As Integer = 0
        ' Maps the school-year text from the file (for example "7") to an internal year key, using
        ' the continent or non-continent set of years.
        Dim dicAnos As Dictionary(Of String, Integer) = TalroZo.EnsinoBasico.UtilService.DaDicionarioAnosEscolares(EscolaContinente)

        While File.Peek <> -1
            Dim sline As String = File.ReadLine
            If Trim(sline) = "" Then Continue While
            Dim n() As String = sline.Split(";"c)
            ' A line needs at least the process number and the tier; shorter lines and blank lines
            ' are skipped.
            If n.Length < 2 Then Continue While
            ' Embedded LF and CR characters are stripped from each field before trimming.
            Dim numproc As String = Trim(Replace(Replace(n(0), vbLf, ""), vbCr, ""))
            Dim escal As String = Trim(Replace(Replace(n(1), vbLf, ""), vbCr, ""))
            Dim ab As Integer = 0
            Dim anoAbrev As String = ""
            Dim nometurma As String = ""
            Dim Capita As Double = 0
            Dim Instit As Boolean = False
            Dim AlunoNEE As Boolean = False
            Dim Rsi As Boolean = False
            Dim TipoRegraPovoa As String = ""
            If n.Length >= 4 Then
                anoAbrev = Trim(Replace(Replace(n(2), vbLf, ""), vbCr, ""))
                nometurma = Trim(Replace(Replace(n(3), vbLf, ""), vbCr, ""))
            End If
            If n.Length >= 5 Then
                Dim vcap As String = Trim(Replace(Replace(n(4), vbLf, ""), vbCr, ""))
                If Trim(vcap) <> "" Then
                    ' Capitação is converted implicitly from the text, so a non-numeric value
                    ' raises an exception and stops the import instead of skipping the line.
                    Capita = vcap
                End If

            End If
            If n.Length >= 6 Then
                ' These flags are also converted implicitly from text, so they need values that VB
                ' accepts as Boolean, such as "True", "False" or numbers.
                Instit = Trim(Replace(Replace(n(5), vbLf, ""), vbCr, ""))
            End If
            If n.Length >= 7 Then
                AlunoNEE = Trim(Replace(Replace(n(6), vbLf, ""), vbCr, ""))
            End If
            If n.Length >= 8 Then
                Rsi = Trim(Replace(Replace(n(7), vbLf, ""), vbCr, ""))
            End If
            If n.Length >= 9 Then
                TipoRegraPovoa = Trim(Replace(Replace(n(8), vbLf, ""), vbCr, ""))
            End If
            ' RSI and the rule type travel in one string split on "##" later on. For example, True
            ' and "A" become "True##A", which later yields obs(0)="True" and obs(1)="A".
            Dim campoOBSTemp As String = Rsi & "##" & TipoRegraPovoa

            Dim IDAno As Integer = 0
            ' Lines whose process number or tier is not numeric are dropped.
            If IsNumeric(numproc) = False Then Continue While
            If IsNumeric(escal) = False Then Continue While
            ' Only years 1 to 12 are looked up. For example, "13" or a non-numeric year leaves
            ' IDAno at 0, and a value missing from dicAnos also gives 0.
            If IsNumeric(anoAbrev) Then
                If CInt(anoAbrev) < 1 Or CInt(anoAbrev) > 12 Then
                    IDAno = 0
                Else
                    IDAno = dicAnos.Try(anoAbrev, 0)
                End If
            End If

            If Trim(escal) = "" Then escal = "0"
            ab = CInt(escal)
            ' For repeated process numbers, only the first line is used and later ones are
            ' ignored.
            If DicAlunosEscaloes.ContainsKey(CInt(numproc)) = False Then
                DicAlunosEscaloes.Add(CInt(numproc), Tuple.Create(ab, IDAno, nometurma, Capita, Instit, AlunoNEE, campoOBSTemp))
            End If

        End While

        ' Returns without touching the database when no line was accepted.
        If DicAlunosEscaloes.Count = 0 Then Return 0

        Dim CandidatosNumProc As List(Of Integer) = DicAlunosEscaloes.Keys.ToList
        Dim SQL As String = ""
        SQL = "SELECT " & IdentAluno.Columns.Pk_IdentAluno & ", " & IdentAluno.Columns.NumeroProcesso & " "
        SQL = SQL & "FROM " & InovarDal.DALIDENT.Tables.IdentAluno & " "
        ' Only students whose process number appears in the file are returned. Process numbers
        ' with no matching student are dropped without notice.
        SQL = SQL & "WHERE (" & IdentAluno.Columns.NumeroProcesso & " IN " & BuildIN(CandidatosNumProc.OfType(Of Integer), "") & ")"

        Dim Ds As DataTable = Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, SQL, EmptyParam)

        For Each r As DataRow In Ds.Rows
            Dim N__NumProcesso As Integer = r.Try("NumeroProcesso", 0)
            Dim IDAluno As Integer = r.Try("Pk_IdentAluno", 0)
            Dim Capita As Double
            Dim EscAbonoFamilia As Integer
            Dim instit As Boolean
            Dim IDAno As Integer
            Dim NomeTurma As String
            Dim Rsi As Boolean
            Dim AlunoNEE As Boolean
            Dim IDescalao As Integer = 0

            ' The row's NumeroProcesso always exists in the dictionary because the IN list was
            ' built from its keys.
            EscAbonoFamilia = DicAlunosEscaloes(N__NumProcesso).Item1
            IDAno = DicAlunosEscaloes(N__NumProcesso).Item2
            NomeTurma = DicAlunosEscaloes(N__NumProcesso).Item3
            Capita = DicAlunosEscaloes(N__NumProcesso).Item4
            instit = DicAlunosEscaloes(N__NumProcesso).Item5
            AlunoNEE = DicAlunosEscaloes(N__NumProcesso).Item6
            Dim obs() As String = Split(DicAlunosEscaloes(N__NumProcesso).Item7, "##")

            Rsi = obs(0)
            Dim TipoEscalao As String = obs(1)


            ' For continent schools, the escalão is computed only when the year is known, and is
            ' then forced to 0 unless the abono tier is 1 or 2. For example, tier 3 gives 0, and
            ' tier 1 with IDAno 0 also gives 0.
            If EscolaContinente Then

                If IDAno > 0 Then
                    IDescalao = CalculaIDEscalaoContinente(EscAbonoFamilia, False, False, IDAno, AnoLetivo, 1, False)
                End If

                If EscAbonoFamilia > 2 Or EscAbonoFamilia < 1 Then
                    IDescalao = 0
                End If

            Else
                ' For other schools, a rule type from the file selects the escalão directly by
                ' type and education level. Without one, the escalão is calculated from capitação,
                ' institutionalised, RSI and NEE.
                If Trim(TipoEscalao) <> "" Then
                    IDescalao = ServiceEsc.DaIdEscalaoPeloTipo_Nivel(1, AnoLetivo, TipoEscalao, servicoUtil.DaIDNivelEnsinoPeloIDAno(IDAno))
                Else
                    IDescalao = CalculaIDEscalao(Capita, instit, False, Rsi, AlunoNEE, IDAno, AnoLetivo, 1)
                End If

            End If

            ' A student who already has an application at this school for the year is left
            ' unchanged: the file's values are not applied and the student is not counted.
            If VerificaJaTemFichaCriada(IDAluno, AnoLetivo, IDEscola) = False Then

                Dim C As New Candidatura(0)
                C.Fk_Aluno = IDAluno
                C.AnoLectivo = AnoLetivo
                C.Fk_Escola = IDEscola
                C.MudouEscalaoManual = False
                C.EscAbonoFamilia = EscAbonoFamilia
                C.Fk_Ano = IDAno
                C.NomeTurma = NomeTurma
                C.Fk_Escalao = IDescalao
                C.AlunoNEE = AlunoNEE
                C.Rsi = Rsi
                C.Institucionalizado = instit
                C.ValorCapitacao = Capita
                C.Save("AUXILIO CRIAR CANDIDATURAS FICHEIRO CSV")
                ' Runs after Save so that C.Pk_Candidatura holds the new key, which scopes the
                ' enrolment update to this one application. The user name is cut to 50 characters.
                Me.ActualizaMatriculasCandidaturas(AnoLetivo, IDEscola, EscolaContinente, UsaInovarAlunos, UsaInovarProfissional, Mid(NomeTipoUtilizadorPrograma, 1, 50), Tuple.Create(False, True), C.Pk_Candidatura, LogUtilizadorIP, UsaRecorrente, Date.Now.Date, EnderecoIP)

                NumRegistosAdicionados = NumRegistosAdicionados + 1
            End If



        Next


        Return NumRegistosAdicionados

    End Function


    ''' <summary>
    ''' Loads the observations of every academic year into a dictionary keyed by primary key. The
    ''' function's own name serves as the result variable, and the last DTO field is left empty.
    ''' </summary>
    Function DevDicionarioObservacoesComunicado() As Dictionary(Of Integer, DTOObsComunicado)

        Dim lista As List(Of InovarDal.DALSASE.ObservacoesComunicado) = New InovarDal.DALSASE.ObservacoesComunicadoCollection().Load.ToList
        DevDicionarioObservacoesComunicado = New Dictionary(Of Integer, DTOObsComunicado)
        For Each item As InovarDal.DALSASE.ObservacoesComunicado In lista
            DevDicionarioObservacoesComunicado.Add(item.Pk_ObservacoesComunicado, New DTOObsComunicado(item.Pk_ObservacoesComunicado, item.Titulo, item.Descricao, item.Fk_AnoLectivo, ""))
        Next

        Return DevDicionarioObservacoesComunicado
    End Function
    ''' <summary>
    ''' Same dictionary limited to one academic year. Each DTO takes its year from the parameter
    ''' rather than from the row, and missing titles or descriptions become empty strings.
    ''' </summary>
    Public Function DevDicionarioObservacoesComunicado(Fk_AnoLectivo As Integer) As Dictionary(Of Integer, DTOObsComunicado)

        Dim dt As DataTable = DALSASE.DB.Select().From(InovarDal.DALSASE.ObservacoesComunicado.Schema).Where(InovarDal.DALSASE.ObservacoesComunicado.Columns.Fk_AnoLectivo).IsEqualTo(Fk_AnoLectivo) _
           .ExecuteDataSet().Tables(0)

        DevDicionarioObservacoesComunicado = New Dictionary(Of Integer, DTOObsComunicado)
        For Each r As DataRow In dt.Rows
            Dim Pk_ObservacoesComunicado As Integer = r.Try("Pk_ObservacoesComunicado", 0)
            Dim Titulo As String = r.Try("Titulo", "")
            Dim Descricao As String = r.Try("Descricao", "")
            DevDicionarioObservacoesComunicado.Add(Pk_ObservacoesComunicado, New DTOObsComunicado(Pk_ObservacoesComunicado, Titulo, Descricao, Fk_AnoLectivo, ""))
        Next

        Return DevDicionarioObservacoesComunicado
    End Function
End Class
End Namespace
