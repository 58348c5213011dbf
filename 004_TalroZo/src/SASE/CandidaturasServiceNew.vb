' Builds and checks school social-support (ASE) application records for a school year, and stores
' their attachments. Candidates come from enrolments in the basic-education database and the
' professional database; each enrolment's ASE band name is matched to a band record in the SASE
' database and turned into a DTOCandidatura. The caller passes that list to
' GravaListaCandidaturas, directly or through CriaFichasCandidaturaNoAnoLectivo, to save it in one
' batch. ValidateFichasCandidatura later rereads the source enrolments and returns only the
' records whose band, family-allowance band or NEE flag no longer agree. Attachment methods read,
' save and delete one document per application in the images database.
Imports InovarDal
Imports BriteRix
Imports TalroZo.DALDTOsSASE
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.ORM
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Extensions

Namespace SASE
    ''' <summary>
    ''' Holds no fields: every method creates the services it needs and works only on its arguments
    ''' and the databases.
    ''' </summary>
    Public Class CandidaturasServiceNew

        ''' <summary>
        ''' Returns unsaved records (primary key 0) for students in anolec with no application yet
        ''' that year, since their ids feed the NOT IN filter of both enrolment queries. The alunos
        ''' and prof flags pick the source databases, and continente picks which band table is
        ''' searched. If both sources return no rows, the result is an empty list and the progress
        ''' bar is never set.
        ''' </summary>
        Public Function GetFichasCandidaturaNoAnoLectivo_ParaCriar(anolec As Integer, alunos As Boolean, prof As Boolean, continente As Boolean, idescola As Integer, PBar As MilaLia.Core.Shared.ProgressReporter) As List(Of DTOCandidatura)
            Dim dtalunos As New DataTable
            Dim lDTO As New List(Of DTOCandidatura)

            ' GET DICIONARIOS ESCALA AS
            Dim DicEscolasProf As New Dictionary(Of Integer, String)
            Dim ES As New GLOBAL_.EscolaService
            Dim UtilServ As New UtilService
            Dim Mserv As New EnsinoBasico.MatriculaService
            Dim MservProf As New BriteRix.DAL.MatriculaService

            Dim Escserv As New EscaloesService

            ' GET Lista de Matriculas com esta info
            Dim Lalunosjacriados = DALSASE.DB.Select(DALSASE.Candidatura.Columns.Fk_Aluno).From(DALSASE.Candidatura.Schema) _
           .Where(DALSASE.Candidatura.Columns.AnoLectivo).IsEqualTo(anolec).ExecuteDataSet().Tables(0) _
           .Distinct(Of Integer)(DALSASE.Candidatura.Columns.Fk_Aluno).ToList

            ' GET Elementos Matriculas Ensino Basico
            If alunos = True Then

                Dim ssql As String
                ' The column aliases match those of the professional query so that both result
                ' sets can be merged into one table. The constant MatriculaAlunos = 1 marks the
                ' row as coming from basic education.
                ssql = DALENSINOBASICO.DB.Select( _
                           DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " matricula", _
                           DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " idaluno", _
                           DALENSINOBASICO.Matricula.Columns.EscalaoAse & " escalaoase", _
                           DALENSINOBASICO.Matricula.Columns.EscalaoAbonoFamilia & " escalaoabono", _
                           DALENSINOBASICO.Matricula.Columns.Fk_AnoNaTurma & " anonaturma", _
                           DALENSINOBASICO.Matricula.Columns.AlunoComNEE & " nee", _
                           DALENSINOBASICO.Turma.Columns.Pk_Turma & " idturma", _
                           DALENSINOBASICO.Turma.Columns.Designacao & " designacao", _
                           DALENSINOBASICO.Turma.Columns.Fk_Ano & " idano", _
                       DALENSINOBASICO.Turma.Columns.Fk_Escola & " idescola , 1 as MatriculaAlunos ") _
                       .From(DALENSINOBASICO.Matricula.Schema) _
                       .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                                       .BuildSqlStatement()
                ' Keeps only enrolments of anolec whose ASE band holds a real value: NULL, empty
                ' and the listed placeholder codes are dropped before any band lookup. The WHERE
                ' text is appended straight after the generated SELECT, so it relies on that text
                ' ending with a separator.
                ssql &= "WHERE (" & DALENSINOBASICO.Turma.Columns.AnoLectivo & ") = @anolec AND (" & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & ") not in " & UtilService.BuildIN(Lalunosjacriados, "") & " AND (" & DALENSINOBASICO.Matricula.Columns.EscalaoAse & ") is not NULL " & " AND (" & DALENSINOBASICO.Matricula.Columns.EscalaoAse & ")  not IN ('', '<S/D>', 'POPHS', 'POCHS') "
                Dim dtbasico = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, ssql, SQL.Parameter("anolec", anolec))
                dtbasico.UnNullify()

                ' The first Merge into the empty table takes on the columns of the result, and a
                ' later Merge adds the professional rows under the same aliased names.
                dtalunos.Merge(dtbasico)
            End If

            ' Professional enrolments reach the class through enrolment line, shift offer and
            ' curricular offer joins, so one enrolment can produce several joined rows. DISTINCT
            ' on the selected columns collapses them. The year id is also returned as anonaturma,
            ' and MatriculaAlunos is 0.
            If prof = True Then

                Dim sProf As String
                sProf = DAL.DB.Select( _
                "Distinct " & DAL.Matricula.Columns.Pk_Matricula & " matricula", _
                DAL.Matricula.Columns.Fk_Aluno & " idaluno", _
                            DAL.Matricula.Columns.EscalaoAse & " escalaoase", _
                            DAL.Matricula.Columns.EscalaoAbonoFamilia & " escalaoabono", _
                            DAL.Turma.Columns.Fk_Ano & " anonaturma", _
                            DAL.Matricula.Columns.AlunoComNEE & " nee", _
                            DAL.Turma.Columns.Pk_Turma & " idturma", _
                            DAL.Turma.Columns.Designacao & " designacao", _
                            DAL.Turma.Columns.Fk_Ano & " idano", _
                DAL.Turma.Columns.Fk_EscolaAgrupamento & " idescola", "0 MatriculaAlunos") _
            .From(DAL.Matricula.Schema) _
            .InnerJoin(DAL.LinhaMatricula.Fk_MatriculaColumn, DAL.Matricula.Pk_MatriculaColumn) _
            .InnerJoin(DAL.OfertaTurno.Pk_OfertaTurnoColumn, DAL.LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(DAL.Turma.Pk_TurmaColumn, DAL.OfertaCurricular.Fk_TurmaColumn).BuildSqlStatement()
                sProf &= "WHERE (" & DAL.Turma.Columns.AnoLectivo & ") = @anolec AND (" & DAL.Matricula.Columns.Fk_Aluno & ") not in " & UtilService.BuildIN(Lalunosjacriados, "") & " AND (" & DAL.Matricula.Columns.EscalaoAse & ") is not NULL " & " AND (" & DAL.Matricula.Columns.EscalaoAse & ") not IN ('', '<S/D>', 'POPHS', 'POCHS') "
                Dim dtaluno = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Profissional, sProf, SQL.Parameter("anolec", anolec))
                dtaluno.UnNullify()

                dtalunos.Merge(dtaluno)
            End If

            ' Nothing else is queried when there are no candidates.
            If dtalunos.Rows.Count = 0 Then Return lDTO
            ' The maximum is the row count plus one; the counter below only advances for rows that
            ' have an identity record.
            If PBar IsNot Nothing Then PBar.SetMinMax(1, dtalunos.Rows.Count + 1)


            ' School names are looked up by each row's idescola; a missing key yields an empty
            ' name.
            DicEscolasProf = ES.EscolasPeloIdTurmaProfissional()

            ' Preenche lista final
            Dim rows = dtalunos.Select
            ' Identity data (process number, name, household size, tax number) is fetched in one
            ' query for all distinct students instead of once per row.
            Dim Lalunos = rows.Distinct(Of Integer)("idaluno").ToList

            Dim dtidents = InovarDal.DALIDENT.DB.Select( _
                   InovarDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " id", InovarDal.DALIDENT.IdentAluno.Columns.NumeroProcesso & " nproc", InovarDal.DALIDENT.IdentAluno.Columns.Nome & " nome", InovarDal.DALIDENT.IdentAluno.Columns.NElementosAgregado & " nelementosag", InovarDal.DALIDENT.IdentAluno.Columns.NFiscal & " nif").From(InovarDal.DALIDENT.IdentAluno.Schema) _
                   .Where(InovarDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(Lalunos).ExecuteDataSet().Tables(0)

            ' Year names and the year-to-teaching-level map are built once from the distinct year
            ' ids; the level is the key used to pick the ASE band.
            Dim rowsanos = dtalunos.Select.Distinct(Of Integer)("idano").ToList
            Dim DicAnoEsc = UtilServ.DaDicionarioAnosEscolaresPorLista(rowsanos)
            Dim DicANoNivelEnsino As Dictionary(Of Integer, Integer) = UtilServ.DaDicionarioAnoNivelEnsino(rowsanos)

            ' Loads the available bands meant for students with special needs
            ' (EscalaoParaDeficientes <> 0) of the year and region. The year is written into the
            ' SQL text, and the named parameter is passed as well.
            Dim ssql2 As String = DALSASE.DB.Select( _
                DALSASE.Escalo.Columns.Pk_Escalao & " idesc", _
            DALSASE.Escalo.Columns.Abreviatura & " abvesc", _
            DALSASE.Escalo.Columns.Fk_NivelEnsino & " neesc", _
            DALSASE.Escalo.Columns.EscalaoAbonoFamilia & " eafesc") _
                .From(DALSASE.Escalo.Schema).BuildSqlStatement()

            ' continente = True keeps the bands with Continente <> 0, and False keeps those with
            ' Continente = 0.
            ssql2 &= " Where " & DALSASE.Escalo.Columns.AnoLectivo & " = " & anolec & " And " & _
            DALSASE.Escalo.Columns.EscalaoParaDeficientes & " <> 0 And " & DALSASE.Escalo.Columns.Disponivel & " <> 0 And " & DALSASE.Escalo.Columns.Continente & If(continente, " <> 0", " = 0")

            Dim dtescaloesDef As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, ssql2, SQL.Parameter("anolec", anolec))

            Dim ssql3 As String = DALSASE.DB.Select( _
                DALSASE.Escalo.Columns.Pk_Escalao & " idesc", _
            DALSASE.Escalo.Columns.Abreviatura & " abvesc", _
            DALSASE.Escalo.Columns.Fk_NivelEnsino & " neesc", _
            DALSASE.Escalo.Columns.EscalaoAbonoFamilia & " eafesc") _
                .From(DALSASE.Escalo.Schema).BuildSqlStatement()

            ' Same query for the regular bands (EscalaoParaDeficientes = 0); the two tables are
            ' searched in turn for NEE students.
            ssql3 &= " Where " & DALSASE.Escalo.Columns.AnoLectivo & " = " & anolec & " And " & _
           DALSASE.Escalo.Columns.EscalaoParaDeficientes & " = 0 And " & DALSASE.Escalo.Columns.Disponivel & " <> 0 And " & DALSASE.Escalo.Columns.Continente & If(continente, " <> 0", " = 0")
            Dim dtescaloesnDef As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, ssql3, SQL.Parameter("anolec", anolec))

            Dim i As Integer = 0
            ' A row is skipped without a record when its student has no identity row or its band
            ' name is blank after trimming.
            For Each row As DataRow In dtalunos.Rows
                Dim iduser As Integer = row.Try(Of Integer)(("idaluno"), 0)
                Dim matricula As Integer = row.Try(Of Integer)(("matricula"), 0)
                Dim r = dtidents.Select("id = " & iduser).FirstOrDefault
                If r Is Nothing Then Continue For

                Dim nproc = r.Try(Of Integer)(("nproc"), 0)
                Dim nome = r.Try(Of String)(("nome"), "")

                ' i counts only the rows reported, so it can stay below the maximum set earlier.
                i += 1
                If PBar IsNot Nothing Then PBar.ReportProgress(i, nproc & " » " & nome)
                ' get Dados
                Dim fkescola As Integer = row.Try(Of Integer)(("idescola"), 0)
                Dim nomeescola As String = If(DicEscolasProf.ContainsKey(fkescola), DicEscolasProf(fkescola), "")
                Dim fknivel As Integer = row.Try(Of Integer)(("idano"), 0)
                Dim nomeano As String = If(DicAnoEsc.ContainsKey(fknivel), DicAnoEsc(fknivel), "")
                Dim fkturma As Integer = row.Try(Of Integer)(("idturma"), 0)
                Dim fkanonat As Integer = row.Try(Of Integer)(("anonaturma"), 0)
                Dim nometurma As String = row.Try(Of String)(("designacao"), "")
                'positivas
                Dim FkEscNivel As Integer = If(DicANoNivelEnsino.ContainsKey(fknivel), DicANoNivelEnsino(fknivel), 0)

                Dim nameescalao As String = row.Try(Of String)(("escalaoase"), "")
                If Trim(nameescalao) = "" Then Continue For

                Dim fkeaf As Integer = row.Try(Of Integer)(("escalaoabono"), 0)

                Dim nee As Boolean = row.Try(Of Boolean)(("nee"), False)
                Dim nelementosag As Integer = r.Try(Of Integer)(("nelementosag"), 0)
                Dim NifEnc As Integer = r.Try(Of Integer)(("nif"), 0)
                ' Repetition is checked only for basic-education rows (MatriculaAlunos = 1);
                ' professional rows are never marked as repeating.
                Dim MatriculaAlunos As Integer = row.Try(Of Integer)(("MatriculaAlunos"), 0)
                'POSIÇÃO 0 - Verificar se é repetente
                Dim repetente As Boolean = False
                Dim fkescalao As Integer = 0
                Dim nomeescalao2 As String = ""
                ' calcular repetencia
                If MatriculaAlunos = 1 Then repetente = Mserv.VerificaAlunoRepetente(iduser, fkturma, anolec)

                'verificar se tem NEE
                Dim escSel() As DataRow

                ' A student is treated as NEE when the enrolment flag is set or the band name
                ' already contains NEE. Example: flag set and band "A" looks for "NEEA" among the
                ' special-needs bands; band "NEE A" is searched unchanged.
                If nee = True OrElse nameescalao.Contains("NEE") Then
                    Dim nomeComNEE As String = If(nameescalao.Contains("NEE"), "", "NEE") & nameescalao
                    ' se for deficiente vai com a sigla NEE rever
                    escSel = dtescaloesDef.Select("neesc = " & FkEscNivel & " and abvesc = '" & nomeComNEE & "'")
                    ' When no special-needs band matches, the unprefixed name is looked up among
                    ' the regular bands, so the record still gets a band.
                    If escSel.Length = 0 Then
                        'procurar escalao Normal
                        escSel = dtescaloesnDef.Select("neesc = " & FkEscNivel & " and abvesc = '" & nameescalao & "'")
                    End If
                Else
                    escSel = dtescaloesnDef.Select("neesc = " & FkEscNivel & " and abvesc = '" & nameescalao & "'")
                End If


                ' Only the first matching band is used: once nomeescalao2 is filled, later matches
                ' are skipped. If nothing matched, the band stays 0 with an empty name.
                For Each re In escSel
                    If nomeescalao2 <> "" Then Continue For

                    Dim fkesc = re.Try(Of Integer)(("idesc"), 0)
                    Dim NomeEsc = re.Try(Of String)(("abvesc"), "")

                    fkescalao = fkesc
                    nomeescalao2 = NomeEsc

                Next

                ' The record carries the caller's idescola, while the school name comes from the
                ' row's own school id. The last flags mark the source: basic when MatriculaAlunos
                ' = 1, professional otherwise, never EFA.
                lDTO.Add(New DTOCandidatura(0, matricula, iduser, nproc, nome, idescola, nomeescola, fknivel, nomeano, fkturma, fkanonat, nometurma, FkEscNivel, repetente, fkescalao, nomeescalao2, False, 0, nelementosag, False, nee, False, repetente, False, False, False, "", anolec, False, fkeaf, NifEnc, MatriculaAlunos = 1, MatriculaAlunos <> 1, False, Date.MinValue))
            Next
            Return lDTO
        End Function
        ''' <summary>
        ''' Saves the given records for the chosen school and year and returns a fixed completion
        ''' message; errors from the save are not caught here.
        ''' </summary>
        Public Function CriaFichasCandidaturaNoAnoLectivo(anolec As Integer, ldto As List(Of DTOCandidatura), idescola As Integer, UtilizadorLOG As String) As String

            ' cria Fichas no Ano lectivo Escolhido
            GravaListaCandidaturas(ldto, idescola, anolec, UtilizadorLOG)

            Return "Auxílio Concluído"
        End Function
        ''' <summary>
        ''' New records (PK_Candidatura = 0) are skipped when the student already has a record for
        ''' that year and school. Records with a key are always written, which updates the existing
        ''' row. Everything is saved in a single BatchSave at the end, so nothing is written until
        ''' the whole list has been walked.
        ''' </summary>
        Public Sub GravaListaCandidaturas(lD As List(Of DTOCandidatura), IDEscola As Integer, AnoLectivo As Integer, UtilizadorLOG As String)

            Dim Cserv = New CandidaturasService
            Dim listaGravar As New DALSASE.CandidaturaCollection

            For Each f In lD
                ' The duplicate check is made against the database only, so two new entries for
                ' the same student in one list are both kept.
                If f.PK_Candidatura = 0 AndAlso Cserv.VerificaJaTemFichaCriada(f.FK_Aluno, AnoLectivo, IDEscola) Then
                    Continue For
                Else

                    ' The school and year always come from the arguments, not from the DTO. All
                    ' other fields are copied from the DTO as they are.
                    Dim nC As New DALSASE.Candidatura(f.PK_Candidatura)
                    With nC
                        .Fk_Escola = IDEscola
                        .Fk_Aluno = f.FK_Aluno
                        .Fk_Matricula = f.FK_Matricula
                        .Fk_Ano = f.FK_AnoNaCandidatura
                        .Fk_Turma = f.FK_Turma
                        .NomeTurma = f.Nome_Turma
                        .Repetente = f.Aluno_Repetente
                        .AnoLectivo = AnoLectivo
                        .Fk_Escalao = f.FK_Escalao
                        .ValorCapitacao = f.Valor_Capitacao
                        .NumeroElementosAgregado = f.Elementos_Agregado
                        .MudouEscalaoManual = f.MudouEscalao_Manual
                        .FichaIncompleta = f.Ficha_Incompleta
                        .AlunoNEE = f.Aluno_NEE
                        .EmprestimoLivros = f.Emprestimo_Livros
                        .SemLivros = f.Sem_Livros
                        .Institucionalizado = f.Aluno_Institucionalizado
                        .Rsi = f.Aluno_RSI
                        .TemIrmaos = f.Tem_Irmaos
                        .Observacoes = f.Observacoes_Candidatura
                        .NaoAtribuirAse = f.NaoAtribuir_Ase
                        .EscAbonoFamilia = f.Escalao_AbonoFamilia
                        .MatriculaGalmelioAlunos = f.Matricula_GalmelioAlunos
                        .MatriculaGalmelioProfissional = f.Matricula_GalmelioProfissional
                        .MatriculaGalmelioEFA = f.Matricula_GalmelioEFA
                    End With
                    listaGravar.Add(nC)
                End If
            Next
            ' UtilizadorLOG is handed to the batch save for every record in the collection.
            listaGravar.BatchSave(UtilizadorLOG)
        End Sub
        ''' <summary>
        ''' Returns only the records whose enrolment can no longer be found or whose ASE data differ
        ''' from the enrolment now. Records without an enrolment id are ignored, and an empty list
        ''' is returned when no ids remain.
        ''' </summary>
        Public Function ValidateFichasCandidatura(LdtoFichas As List(Of DTOCandidatura), PBar As MilaLia.Core.Shared.ProgressReporter) As List(Of DTOCandidatura)

            Dim retorno As New List(Of DTOCandidatura)
            ' Distinct ids keep the IN lists short; 0 means no enrolment and is removed.
            Dim LidMatricula As List(Of Integer) = LdtoFichas.Select(Function(x) x.FK_Matricula).Distinct.ToList
            LidMatricula.RemoveAll(Function(x) x = 0)
            If LidMatricula.Count = 0 Then Return retorno

            If PBar IsNot Nothing Then PBar.SetMinMax(1, LidMatricula.Count + 1)

            ' The professional database is queried only when at least one record comes from a
            ' professional enrolment; otherwise its table stays empty.
            Dim InscontemProf = LdtoFichas.Exists(Function(x) x.Matricula_GalmelioProfissional = True)

            ' Recuperar dados Matricula
            Dim SqlEB = "SELECT " & DALENSINOBASICO.Matricula.Pk_MatriculaColumn.QualifiedName & ", " _
             & DALENSINOBASICO.Matricula.EscalaoAbonoFamiliaColumn.QualifiedName & ", " _
             & DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & ", " _
             & DALENSINOBASICO.Matricula.EscalaoAseColumn.QualifiedName & ", "
            SqlEB &= DALENSINOBASICO.Matricula.AlunoComNEEColumn.QualifiedName & " "
            SqlEB &= "FROM " & DALENSINOBASICO.Tables.Matricula & " "
            ' The same id list is used for both databases, and each record is matched only against
            ' the table for its source flag.
            SqlEB &= "WHERE (" & DALENSINOBASICO.Matricula.Pk_MatriculaColumn.QualifiedName & " IN " & UtilService.BuildIN(LidMatricula, "") & ") "
            ' Executa Query
            Dim dtMatriculasEB = SQL.Q(BdItem.Basico, SqlEB, SQL.EmptyParam)

            ' Recuperar dados Matricula
            Dim SqlProf = "SELECT " & DAL.Matricula.Pk_MatriculaColumn.QualifiedName & ", " _
             & DAL.Matricula.EscalaoAbonoFamiliaColumn.QualifiedName & ", " _
             & DAL.Matricula.Fk_AlunoColumn.QualifiedName & ", " _
             & DAL.Matricula.EscalaoAseColumn.QualifiedName & ", "
            SqlProf &= DAL.Matricula.AlunoComNEEColumn.QualifiedName & " "
            SqlProf &= "FROM " & DAL.Tables.Matricula & " "
            SqlProf &= "WHERE (" & DAL.Matricula.Pk_MatriculaColumn.QualifiedName & " IN " & UtilService.BuildIN(LidMatricula, "") & ") "
            ' Executa Query
            Dim dtMatriculasProf As New DataTable
            If InscontemProf = True Then
                dtMatriculasProf = SQL.Q(BdItem.Profissional, SqlProf, SQL.EmptyParam)
            End If

            Dim slogsexistentes As New DataTable
            Dim i = 0
            For Each fm In LdtoFichas
                If fm.FK_Matricula = 0 Then Continue For

                i += 1
                If PBar IsNot Nothing Then PBar.ReportProgress(i, fm.Numero_Processo & " » " & fm.Nome_Aluno)

                ' Verifica se esta desatualizado ?
                Dim dr As DataRow() = Nothing
                ' A record with neither flag set leaves dr as Nothing and is reported as not
                ' found. EFA records are reported the same way.
                If fm.Matricula_GalmelioAlunos = True Then
                    dr = dtMatriculasEB.Select("PK_Matricula = " & fm.FK_Matricula & " AND FK_Aluno = " & fm.FK_Aluno & "")
                ElseIf fm.Matricula_GalmelioProfissional = True Then
                    dr = dtMatriculasProf.Select("PK_Matricula = " & fm.FK_Matricula & " AND FK_Aluno = " & fm.FK_Aluno & "")
                End If

                Dim logs = fm.Observacoes_Candidatura

                ' Not-found records get key -1 and a note placed before their existing notes, so
                ' the caller can tell them apart from the mismatch records (key 0).
                If dr Is Nothing OrElse dr.Count = 0 Then
                    logs = "Registo não encontrado. " & vbCrLf & fm.Observacoes_Candidatura
                    ' Any NIF value is replaced by an empty string here.
                    retorno.Add(New DTOCandidatura(-1, fm.FK_Matricula, fm.FK_Aluno, fm.Numero_Processo, fm.Nome_Aluno, 0, "--", 0, fm.Nome_Ano, 0, 0, fm.Nome_Turma, 0, fm.Aluno_Repetente, fm.FK_Escalao, fm.Nome_Escalao, fm.MudouEscalao_Manual, 0, 0, False, fm.Aluno_NEE, False, False, False, False, False, logs, fm.Ano_Lectivo, fm.NaoAtribuir_Ase, fm.Escalao_AbonoFamilia, "", fm.Matricula_GalmelioAlunos, fm.Matricula_GalmelioProfissional, fm.Matricula_GalmelioEFA, Date.MinValue))
                    Continue For
                End If
                ' vai buscar info da matricula
                Dim EscNomeParaComparar As String = dr(0).Try(Of String)("EscalaoAse", "")
                Dim FkEscAFParaComparar As Integer = dr(0).Try(Of Integer)("EscalaoAbonoFamilia", 0)
                Dim NeeParaComparar As Boolean = dr(0).Try(Of Boolean)("AlunoComNEE", False)

                ' Correto is True when a difference is found; False means the record still matches
                ' and is left out of the result.
                Dim Correto As Boolean = False

                ' Band names are compared after trimming and upper-casing: " a " and "A" count as
                ' the same band.
                If Trim(EscNomeParaComparar).ToUpper <> Trim(fm.Nome_Escalao).ToUpper Then Correto = True
                If FkEscAFParaComparar <> fm.Escalao_AbonoFamilia Then Correto = True
                ' Verificar nota da NEE
                If NeeParaComparar = True Then
                    ' An enrolment flagged NEE needs a band whose name contains NEE; only this
                    ' case adds a note.
                    If fm.Nome_Escalao.ToUpper.Contains("NEE") = False Then
                        Correto = True
                        logs = "Falha condição NEE. " & vbCrLf & fm.Observacoes_Candidatura
                    End If
                End If
                ' Tratamentos: Se Correto = False continue

                If Correto = False Then Continue For
                ' Preencher a variável Dto
                retorno.Add(New DTOCandidatura(0, fm.FK_Matricula, fm.FK_Aluno, fm.Numero_Processo, fm.Nome_Aluno, 0, EscNomeParaComparar, FkEscAFParaComparar, fm.Nome_Ano, 0, 0, fm.Nome_Turma, 0, fm.Aluno_Repetente, fm.FK_Escalao, fm.Nome_Escalao, fm.MudouEscalao_Manual, 0, 0, False, fm.Aluno_NEE, False, False, False, False, False, logs, fm.Ano_Lectivo, fm.NaoAtribuir_Ase, fm.Escalao_AbonoFamilia, "", fm.Matricula_GalmelioAlunos, fm.Matricula_GalmelioProfissional, fm.Matricula_GalmelioEFA, Date.MinValue))
            Next

            ' For mismatches, the enrolment's current band name and family-allowance band go in
            ' the constructor slots that the creation method uses for school name and year id. The
            ' stored values stay in the band fields.
            Return retorno
        End Function

        ''' <summary>
        ''' Returns an empty DTO (key 0, no document) for a non-positive key or when no attachment
        ''' exists. If several exist, only the first row returned is used.
        ''' </summary>
        Public Function GetAnexosCandidatura(PKCandidatura As Integer) As DTOAnexoGenerico
            Dim dto As New DTOAnexoGenerico(0, 0, "", "", Nothing)
            If PKCandidatura > 0 Then
                Dim ssql As String = "SELECT * "
                ssql &= "FROM " & DALIMAGENS.Tables.DocumentosSaseCandidatura & " "
                ssql &= "WHERE (" & DALIMAGENS.DocumentosSaseCandidatura.Fk_CandidaturaColumn.QualifiedName & " = @FK) "
                Dim dt = SQL.Q(BdItem.Images, ssql, SQL.Parameter("FK", PKCandidatura))
                If dt.Rows.Count > 0 Then
                    dto._PKAnexo = dt.Rows(0).Try(Of Integer)("PK_DocumentosSaseCandidaturas", 0)
                    dto._FKRegistoOrigem = dt.Rows(0).Try(Of Integer)("FK_Candidatura", 0)
                    dto._NomeFicheiro = dt.Rows(0).Try(Of String)("NomeFicheiro", "")
                    dto._Descricao = dt.Rows(0).Try(Of String)("Descricao", "")
                    ' The document bytes are cast directly from the column, with no default as the
                    ' fields above have.
                    dto._Documento = CType(dt.Rows(0)("Documento"), Byte())
                End If
            End If
            Return dto
        End Function

        ''' <summary>
        ''' The DTO key goes to the record constructor: 0 gives a new attachment, and another value
        ''' refers to an existing one. All four fields are overwritten before the save, which is
        ''' logged under UtilizadorLog.
        ''' </summary>
        Public Sub SaveAnexoCandidatura(DTO As DTOAnexoGenerico, UtilizadorLog As String)
            Dim Anx As New DALIMAGENS.DocumentosSaseCandidatura(DTO._PKAnexo)
            Anx.Fk_Candidatura = DTO._FKRegistoOrigem
            Anx.NomeFicheiro = DTO._NomeFicheiro
            Anx.Descricao = DTO._Descricao
            Anx.Documento = DTO._Documento
            Anx.Save(UtilizadorLog)
        End Sub
        ''' <summary>
        ''' Attachments without a key were never stored, so nothing is logged or deleted for them.
        ''' </summary>
        Public Sub DeleteAnexoCandidatura(dto As DTOAnexoGenerico, AnoLetivo As String, UtilizadorLOG As String)
            If dto._PKAnexo = 0 Then Return

            Dim logServ As New LogsService
            ' The log entry is written before the delete, so it exists even if the delete then
            ' fails. It records the calendar year and the given school year.
            logServ.SaveLog("APAGOU ANEXO CANDIDATURA", dto._PKAnexo,
                           "PK_Candidatura:" & dto._FKRegistoOrigem & "",
                           "Apagou o Anexo PK:" & dto._PKAnexo & " Nome:" & dto._NomeFicheiro & "",
                           Date.Now.Year, AnoLetivo, UtilizadorLOG)
            DALIMAGENS.DocumentosSaseCandidatura.Delete(dto._PKAnexo)
        End Sub
    End Class
End Namespace
