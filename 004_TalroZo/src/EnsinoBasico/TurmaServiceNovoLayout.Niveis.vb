' Classifies a school year, turma, matrícula or aluno into a set of NivelEnsino flags, and builds
' per-turma student lists for PAF and CEF/ECT projects. The entry points by aluno, matrícula,
' turma and year each resolve their key to a year key and then to a level key, and all end in
' VerificaNivel. VerificaNivel does the actual classification. The list builders follow one
' pattern: load the turma's rows in a few batched queries, load the identities in bulk, then join
' the results in memory into DTOs.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports System.Runtime.CompilerServices
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico

Partial Public Class TurmaServiceNovoLayout

#Region "Nivel"

    ''' <summary>
    ''' Goes from aluno to its matrícula key, then reuses the matrícula chain, so the result depends
    ''' on which matrícula GetPKMatricula chooses for the aluno.
    ''' </summary>
    Public Function VerificaNivelPeloAluno(pkAluno As Integer) As Dictionary(Of NivelEnsino, Boolean)
        Dim mservice As New MatriculaService
        Dim pkMatricula = mservice.GetPKMatricula(pkAluno)
        Return VerificaNivelPelaMatricula(pkMatricula)
    End Function

    ''' <summary>
    ''' Matricula.Fk_Nivel holds a NomeAnoEscolar key, the year, not a level key. That is why the
    ''' value goes to VerificaNivelPeloAno and not straight to VerificaNivel.
    ''' </summary>
    Public Function VerificaNivelPelaMatricula(pkMatricula As Integer) As Dictionary(Of NivelEnsino, Boolean)

        Dim pkAno = GalmelioDal.DALENSINOBASICO.DB.Select(Matricula.Columns.Fk_Nivel) _
                        .From(Matricula.Schema) _
                        .Where(Matricula.Columns.Pk_Matricula).IsEqualTo(pkMatricula).ExecuteScalar(Of Integer)()

        Return VerificaNivelPeloAno(pkAno)
    End Function

    ''' <summary>
    ''' Turns a NomeAnoEscolar key into its Fk_NivelEnsino, so that several years share one level
    ''' classification.
    ''' </summary>
    Public Function VerificaNivelPeloAno(pkAno As Integer) As Dictionary(Of NivelEnsino, Boolean)

        Dim nivelEnsinoPK = GalmelioDal.DALIDENT.DB.Select(NomeAnoEscolar.Columns.Fk_NivelEnsino) _
                                .From(NomeAnoEscolar.Schema) _
                                .Where(NomeAnoEscolar.Columns.Pk_NomeAnoEscolar).IsEqualTo(pkAno).ExecuteScalar(Of Integer)()
        Return VerificaNivel(nivelEnsinoPK)

    End Function

    ''' <summary>
    ''' Gives the same result as VerificaAnoTurmaPelaTurma, since both go through DaPKAnoTurma and
    ''' VerificaNivelPeloAno.
    ''' </summary>
    Public Function VerificaNivelPelaTurma(pkTurma As Integer) As Dictionary(Of NivelEnsino, Boolean)
        Return VerificaNivelPeloAno(DaPKAnoTurma(pkTurma))
    End Function

    ''' <summary>
    ''' The returned dictionary always has a key for every NivelEnsino value, so callers can index
    ''' any flag without checking it exists. At most one base flag is set by the Select Case. The
    ''' group flags after it are then derived from the base flags. A key matching no case, such as 0
    ''' or 47, leaves every entry False.
    ''' </summary>
    Public Function VerificaNivel(pkNivelEnsino As Integer) As Dictionary(Of NivelEnsino, Boolean)
        Dim lista As New Dictionary(Of NivelEnsino, Boolean)

        ' The Integer loop variable converts back to NivelEnsino when used as a key. This seeds
        ' every flag, the derived ones included, as False.
        For Each nEnsino As Integer In [Enum].GetValues(GetType(NivelEnsino))
            lista(nEnsino) = False
        Next

        Select Case pkNivelEnsino
            Case 1  'Pre
                lista(NivelEnsino.Pre) = True
            Case 2  '"1ºCiclo"
                lista(NivelEnsino.PriCiclo) = True
            Case 3  '"2ºCiclo"
                lista(NivelEnsino.SegCiclo) = True
            Case 4  '"3ºCiclo"
                lista(NivelEnsino.TerCiclo) = True
            Case 5 '"Secundário"
                lista(NivelEnsino.Secundario) = True
            Case 7 '"Ensino Cidadão - SocioEducativo Recuperação"
                lista(NivelEnsino.CidadaniaSocioEducativo) = True
            Case 16 '"CEF2"
                lista(NivelEnsino.CEF_2) = True
            Case 17 '"CEF3"
                lista(NivelEnsino.CEF_3) = True
            Case 14 '"CEF1A"
                lista(NivelEnsino.CEF_1A) = True
            Case 15 '"CEF1B"
                lista(NivelEnsino.CEF_1B) = True
            Case 23 '"CEF5"
                lista(NivelEnsino.CEF_5) = True
            Case 24 '"CEF6"
                lista(NivelEnsino.CEF_6) = True
            Case 25 '"CEF CFC"
                lista(NivelEnsino.CEF_CFC) = True
            Case 27 '"CEF4"
                lista(NivelEnsino.CEF_4) = True
            Case 6 '"Oportunidade I"
                lista(NivelEnsino.OportunidadeI) = True
            Case 11 '"Oportunidade II"
                lista(NivelEnsino.OportunidadeII) = True
            Case 12 '"Oportunidade III"
                lista(NivelEnsino.OportunidadeIII) = True
            Case 8 '"Ensino Cidadao-Subprograma Despiste e Orientação Vocacional"
                lista(NivelEnsino.CidadaniaSubprogramaDespisteOrientacaoVocacional) = True
            Case 9 '"Ensino Cidadao-Subprograma Pré-Profissionalização"
                lista(NivelEnsino.CidadaniaPreProfissionalizacao) = True
            Case 10 '"Ensino Cidadao-Subprograma Ocupacional"
                lista(NivelEnsino.CidadaniaOcupacional) = True
            ' Four consecutive level keys, 18 through 21, all map to the one Profij flag.
            Case 18 To 21 '"Profij ISCO"
                lista(NivelEnsino.Profij) = True
            Case 22
                lista(NivelEnsino.Creche) = True
            Case 13
                lista(NivelEnsino.OportunidadeProfissionalizante) = True
            Case 26
                lista(NivelEnsino.Uneca) = True
            Case 28, 30 '"Vocacional ISCO 3 Ciclo - 8 ano","Vocacional ISCO 3 Ciclo - 9 ano"
                lista(NivelEnsino.Voc_2Ciclo) = True
            Case 29, 31, 32 '"Vocacional ISCO 10 ano","Vocacional ISCO 11 ano","Vocacional ISCO 12 ano"
                lista(NivelEnsino.Voc_3Ciclo) = True
            Case 33 To 35    '"Vocacional Secundário 10ºAno", "Vocacional Secundário 11ºAno", "Vocacional Secundário 12ºAno"
                lista(NivelEnsino.Voc_Sec) = True
            Case 36
                lista(NivelEnsino.Pre_Angola) = True
            Case 37
                lista(NivelEnsino.Primario_Angola) = True
            Case 38
                lista(NivelEnsino.PriCicloSec_Angola) = True
            Case 39
                lista(NivelEnsino.SegCicloSec_Angola) = True
            Case 40
                lista(NivelEnsino.Pre_Mexico) = True
            Case 41
                lista(NivelEnsino.Primaria_Mexico) = True
            Case 42
                lista(NivelEnsino.Sec_Mexico) = True
            Case 43, 44
                lista(NivelEnsino.Profissionalizante) = True
            Case 45
                lista(NivelEnsino.Licenciatura) = True
            Case 46
                lista(NivelEnsino.Profissional) = True
            Case 48
                lista(NivelEnsino.CursoLivre) = True

        End Select

        ' The order of these assignments matters, because each group reads flags set above it.
        ' CEF_Basico needs CEF_2Ciclo and CEF_3Ciclo first, and CEF and Basico need the lines
        ' before them. For example, key 14 sets CEF_1A, then CEF_2Ciclo, then CEF_Basico, and then
        ' both CEF and Basico become True.
        lista(NivelEnsino.CEF_2Ciclo) = lista(NivelEnsino.CEF_1A) OrElse lista(NivelEnsino.CEF_1B)
        lista(NivelEnsino.CEF_3Ciclo) = lista(NivelEnsino.CEF_2) OrElse lista(NivelEnsino.CEF_3)
        lista(NivelEnsino.CEF_Basico) = lista(NivelEnsino.CEF_3Ciclo) OrElse lista(NivelEnsino.CEF_2Ciclo)
        ' CEF_4 counts as secondary CEF here, not basic, so key 27 makes CEF and CEF_Secundario
        ' True but leaves Basico False.
        lista(NivelEnsino.CEF_Secundario) = (lista(NivelEnsino.CEF_5) = True OrElse lista(NivelEnsino.CEF_6) = True OrElse lista(NivelEnsino.CEF_CFC) = True) OrElse lista(NivelEnsino.CEF_4)

        lista(NivelEnsino.CEF) = lista(NivelEnsino.CEF_Basico) OrElse lista(NivelEnsino.CEF_Secundario)
        lista(NivelEnsino.Oportunidade) = (lista(NivelEnsino.OportunidadeI) OrElse lista(NivelEnsino.OportunidadeII) OrElse lista(NivelEnsino.OportunidadeIII)) OrElse lista(NivelEnsino.OportunidadeProfissionalizante)
        lista(NivelEnsino.Cidadania) = (lista(NivelEnsino.CidadaniaOcupacional) OrElse lista(NivelEnsino.CidadaniaPreProfissionalizacao) OrElse lista(NivelEnsino.CidadaniaSocioEducativo)) OrElse lista(NivelEnsino.CidadaniaSubprogramaDespisteOrientacaoVocacional)
        ' Basico covers Pre, the three ciclos, basic CEF, Creche, all Oportunidade and all
        ' Cidadania levels. Secundario, Vocacional and the Angola and Mexico levels are not
        ' included.
        lista(NivelEnsino.Basico) = ((((((lista(NivelEnsino.Pre) OrElse lista(NivelEnsino.PriCiclo) OrElse lista(NivelEnsino.SegCiclo) OrElse lista(NivelEnsino.TerCiclo)) OrElse lista(NivelEnsino.CEF_Basico)) OrElse lista(NivelEnsino.Creche)) OrElse lista(NivelEnsino.Oportunidade)) OrElse lista(NivelEnsino.Cidadania)))

        lista(NivelEnsino.Vocacional) = (lista(NivelEnsino.Voc_2Ciclo) OrElse lista(NivelEnsino.Voc_3Ciclo)) OrElse lista(NivelEnsino.Voc_Sec)
        ' Voc_Basico leaves out Voc_Sec, while Vocacional above includes it. Key 33 therefore
        ' gives Vocacional True and Voc_Basico False.
        lista(NivelEnsino.Voc_Basico) = lista(NivelEnsino.Voc_2Ciclo) OrElse lista(NivelEnsino.Voc_3Ciclo)
        lista(NivelEnsino.Angola) = (lista(NivelEnsino.Pre_Angola) OrElse lista(NivelEnsino.Primario_Angola) OrElse lista(NivelEnsino.PriCicloSec_Angola)) OrElse lista(NivelEnsino.SegCicloSec_Angola)
        lista(NivelEnsino.Mexico) = (lista(NivelEnsino.Pre_Mexico) OrElse lista(NivelEnsino.Primaria_Mexico)) OrElse lista(NivelEnsino.Sec_Mexico)

        Return lista
    End Function

    Public Function VerificaAnoTurmaPelaTurma(pkTurma As Integer) As Dictionary(Of NivelEnsino, Boolean)
        Return VerificaNivelPeloAno(DaPKAnoTurma(pkTurma))
    End Function

    ''' <summary>
    ''' Each of these helpers runs the full turma-to-level lookup, with two queries, and reads one
    ''' flag. Callers that need several flags should call VerificaAnoTurmaPelaTurma once.
    ''' </summary>
    Public Function VerificaTurmaPre(pkTurma As Integer) As Boolean
        Dim resultados = VerificaAnoTurmaPelaTurma(pkTurma)
        Return resultados(NivelEnsino.Pre)
    End Function

    Public Function VerificaTurmaCEF(pkTurma As Integer) As Boolean
        Dim resultados = VerificaAnoTurmaPelaTurma(pkTurma)
        Return resultados(NivelEnsino.CEF)
    End Function

    Public Function VerificaTurmaVoc(pkTurma As Integer) As Boolean
        Dim resultados = VerificaAnoTurmaPelaTurma(pkTurma)
        Return resultados(NivelEnsino.Vocacional)
    End Function

    ''' <summary>
    ''' The Obsolete attribute has its error flag set, so any call to this method fails to compile,
    ''' and only the shown year list is left in it.
    ''' </summary>
    <Obsolete("Usar GetPKsAnosNiveisEscolares(NivelEnsino.Vocacional) em  EnsinoBasico.UtilService", True)>
    Public Function VerificaTurmaVoc_AnosMartelados(fkAno As Integer) As Boolean
        Return fkAno.IsIn({48, 49, 50, 51, 52, 53, 54, 55, 56, 57, 58, 59, 60, 61, 62})
    End Function

    ''' <summary>
    ''' Keys are turma keys. A turma not found by DaListaPKAnoTurmas is left out of the result
    ''' instead of mapping to all-False flags.
    ''' </summary>
    Public Function VerificaAnoTurmaPelasTurmas(pksTurma As IEnumerable(Of Integer)) As Dictionary(Of Integer, Dictionary(Of NivelEnsino, Boolean))
        Dim lista = New Dictionary(Of Integer, Dictionary(Of NivelEnsino, Boolean))

        For Each pair In DaListaPKAnoTurmas(pksTurma)
            lista(pair.Key) = VerificaNivelPeloAno(pair.Value)
        Next

        Return lista
    End Function

    ''' <summary>
    ''' An empty input returns an empty dictionary. A repeated level key is classified again and
    ''' overwrites its own entry.
    ''' </summary>
    Public Function VerificaNiveis(pksNivelEnsino As IEnumerable(Of Integer)) As Dictionary(Of Integer, Dictionary(Of NivelEnsino, Boolean))
        Dim lista As New Dictionary(Of Integer, Dictionary(Of NivelEnsino, Boolean))

        If Not pksNivelEnsino.HasItems Then Return lista

        For Each pk In pksNivelEnsino.ToList
            lista(pk) = VerificaNivel(pk)
        Next

        Return lista
    End Function

    ''' <summary>
    ''' Uses a single IN query for all turmas. The returned map goes from Pk_Turma to Fk_Ano, and
    ''' the Object cells are converted implicitly to Integer keys and values.
    ''' </summary>
    Public Function DaListaPKAnoTurmas(pksTurmas As IEnumerable(Of Integer)) As Dictionary(Of Integer, Integer)
        Dim result As New Dictionary(Of Integer, Integer)

        Dim qSelect = GalmelioDal.DALENSINOBASICO.DB.Select(Turma.Columns.Fk_Ano, Turma.Columns.Pk_Turma) _
                        .From(Turma.Schema) _
                        .Where(Turma.Columns.Pk_Turma).In(pksTurmas)

        Dim dt = qSelect.ExecuteDataSet.Tables.Item(0)
        Dim row As DataRow

        For Each row In dt.Rows
            result(row.Item(Turma.Columns.Pk_Turma)) = row.Item(Turma.Columns.Fk_Ano)
        Next

        Return result
    End Function

    ''' <summary>
    ''' Builds one DTO per matrícula of the turma, whatever its situation. The PAF rows, the
    ''' professor identities and the aluno identities are each loaded in one batch, while the PAF
    ''' grade is fetched per matrícula. A matrícula with no PAF row keeps 0 and empty strings for
    ''' the PAF, project, professor and date fields.
    ''' </summary>
    Public Function DaListaAlunosPAF(pkTurma As Integer) As List(Of DTOAlunosPAF)
        Dim hservice As New HabilitacaoService
        Dim dtos As New List(Of DTOAlunosPAF)

        Dim matsCollection = New MatriculaCollection().Where(Matricula.Columns.Fk_Turma, pkTurma).Load
        ' Loads the PAF rows for every matrícula of the turma at once, so the loop below filters
        ' them in memory and makes no query per student.
        Dim pafsCollection As MatriculaAlunoPAFCollection = GalmelioDal.DALENSINOBASICO.DB.Select().From(MatriculaAlunoPAF.Schema).Where(MatriculaAlunoPAF.Columns.Fk_Matricula).In(From x In matsCollection Select x.Pk_Matricula).ExecuteAsCollection(Of MatriculaAlunoPAFCollection)()

        Dim pksProfs = From linha In pafsCollection Select linha.Fk_ProfessorOrientador
        Dim profs = UtilService.DaIdentProfs(pksProfs)

        Dim pksAlunos = From linha In matsCollection Select linha.Fk_Aluno
        Dim alunos = UtilService.DaIdentAlunos(pksAlunos)

        For Each mat As Matricula In matsCollection
            ' alunos is a Dictionary, so Item expects every matrícula's Fk_Aluno to be among the
            ' identities DaIdentAlunos returned.
            Dim linha = alunos.Item(mat.Fk_Aluno)
            Dim pkPAF As Integer = 0
            Dim projecto As String = ""
            Dim pkProfOrientador As Integer = 0
            Dim numeroProf As String = ""
            Dim nomeReduzido As String = ""
            Dim dataNota As String = ""

            Dim pafs = From x As MatriculaAlunoPAF In pafsCollection Where x.Fk_Matricula = mat.Pk_Matricula

            ' When a matrícula has more than one PAF row, only the first one in pafsCollection
            ' order is used.
            If pafs.Count > 0 Then
                pkPAF = pafs(0).Pk_MatriculaAlunoPAF
                projecto = pafs(0).Projecto
                pkProfOrientador = pafs(0).Fk_ProfessorOrientador
                ' Every PAF row's orientador was in pksProfs, so the lookup expects DaIdentProfs
                ' to have returned that professor.
                Dim prof = profs.Item(pkProfOrientador)
                nomeReduzido = prof.NomeReduzido
                ' numeroProf gets the professor's Nome, and it goes into the DTO in that slot.
                numeroProf = prof.Nome

                If pafs(0).DataNotaHasValue Then
                    dataNota = CDate(pafs(0).DataNota).To_ddmmyyyy_ZeroPadded
                End If
            End If

            Dim habs = hservice.DaNotaPAFAlunoTurma(mat.Pk_Matricula)

            Dim newDTO = New DTOAlunosPAF(pkPAF, linha.NumeroProcesso, mat.NumeroOrdemTurma, linha.Pk_IdentAluno, linha.Nome, projecto, pkProfOrientador, numeroProf, nomeReduzido, habs, dataNota, mat.Pk_Matricula)
            dtos.Add(newDTO)
        Next

        Return dtos
    End Function

    ''' <summary>
    ''' Returns False when the turma's year designation matches ultimoAno exactly, as a string
    ''' comparison, and True otherwise.
    ''' </summary>
    Public Function VerificaTurmaUltimoAnoCurso(idTurma As Integer, ultimoAno As String) As Boolean
        Dim turma As New Turma(idTurma)
        Dim ano As New NomeAnoEscolar(turma.Fk_Ano) 'No 1ºCiclo temos anos que nao sao NomeAnoEscola mas sao grupos da Kg
        If ano.Designacao = ultimoAno Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' A zero key on either side returns False before the Turma is loaded. Otherwise a match with
    ''' either the director or the subdirector counts.
    ''' </summary>
    Public Function VerificaDirectorTumaDaTurma(pkTurma As Integer, pkProfessor As Integer) As Boolean
        If pkProfessor = 0 Then Return False
        If pkTurma = 0 Then Return False
        Dim turmaObj = New Turma(pkTurma)

        Return turmaObj.Fk_ProfessorDirectorTurma = pkProfessor OrElse turmaObj.Fk_ProfessorSubDirectorTurma = pkProfessor

    End Function

    ''' <summary>
    ''' Lists the CEF/ECT project rows in the turma that the given professor orients. The join is on
    ''' Fk_Aluno, not on the matrícula, so one project row pairs with every matrícula its aluno has
    ''' in the turma. The aliases let the loop read the columns by name.
    ''' </summary>
    Public Function DaListaAlunosCEFECT_DoProfessor(pkTurma As Integer, pkProfessor As Integer) As List(Of DTOAlunosCEFECT)
        Dim dtos As New List(Of DTOAlunosCEFECT)
        Dim prof = New GalmelioDal.DALIDENT.Professor(pkProfessor)

        'Array com as Empresas dos Projectos CEF_ECT
        Dim _dt = GalmelioDal.DALENSINOBASICO.DB.Select("DISTINCT " & MatriculaAlunoCEFECT.Fk_EmpresaColumn.QualifiedName & " Fk_Empresa", Matricula.Fk_AlunoColumn.QualifiedName & " Fk_Aluno", MatriculaAlunoCEFECT.Pk_MatriculaAlunoCEFECTColumn.QualifiedName & " Pk_MatriculaAlunoCEFECT", Matricula.Pk_MatriculaColumn.QualifiedName & " Pk_Matricula").From(MatriculaAlunoCEFECT.Schema).InnerJoin(Matricula.Fk_AlunoColumn, MatriculaAlunoCEFECT.Fk_AlunoColumn).Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma).And(MatriculaAlunoCEFECT.Columns.Fk_ProfessorOrientador).IsEqualTo(pkProfessor).ExecuteDataSet.Tables(0)

        'Coleccao das Empresas dos Projectos CEF_ECT
        Dim _empresaColl = GalmelioDal.DALENSINOBASICO.DB.Select().From(Empresa.Schema).Where(Empresa.Columns.Pk_Empresa).In(_dt.Distinct("Fk_Empresa")).ExecuteAsCollection(Of EmpresaCollection)()

        'Colecção dos Pks dos alunos dos Projectos CEF_ECT
        Dim alunos = UtilService.DaIdentAlunos(_dt.Distinct("Fk_Aluno"))

        ' For each result row, the company comes from the preloaded collection and the aluno from
        ' the preloaded identities, so the loop makes no per-row query.
        Dim utilServiceGlobal As New TalroZo.GLOBAL_.UtilService
        For Each dr As DataRow In _dt.Rows
            Dim pkEmpresaLinha = utilServiceGlobal.TryGetValue(dr.Item("Fk_Empresa"), 0)

            Dim pkEmpresa As Integer = 0
            Dim designacaoSocialEmp As String = ""
            Dim emp = From e In _empresaColl Where e.Pk_Empresa = pkEmpresaLinha
            ' A company key with no Empresa record leaves pkEmpresa at 0 and the social
            ' designation empty instead of failing.
            If emp.Count > 0 Then
                pkEmpresa = emp(0).Pk_Empresa
                designacaoSocialEmp = emp(0).DesignacaoSocial
            End If
            ' Looks up the aluno by Fk_Aluno, defaulting to 0. A row whose aluno is missing from
            ' the dictionary would have no entry under that key.
            Dim aln = alunos.Item(dr.Try("Fk_Aluno", 0))


            ' Fields this list does not load, such as the order number and the other professor
            ' fields, are passed as 0 or empty strings. The orienting professor's name always
            ' comes from pkProfessor.
            dtos.Add(New DTOAlunosCEFECT(dr.Try("Pk_MatriculaAlunoCEFECT", 0), aln.NumeroProcesso, 0, aln.Pk_IdentAluno, aln.Nome, pkEmpresa, designacaoSocialEmp, 0, "", "", 0, prof.Nome, "", dr.Try("Pk_Matricula", 0)))
        Next
        Return dtos
    End Function

    ''' <summary>
    ''' Builds the list of students whose CEF/ECT assessment can be recorded. Non-admin users get
    ''' only the alunos of their own projects in the turma, and admins get every aluno with an
    ''' active matrícula. In both cases an aluno must hold an active matrícula in the turma to
    ''' appear.
    ''' </summary>
    Public Function DaListaAlunosParaAvaliacaoCEFECT(pkTurma As Integer, pkEscola As Integer, anoLectivo As Integer, admin As Boolean, pkProfessor As Integer) As List(Of DTOAlunoParaAvaliacaoCEFECT)
        Dim utilServiceGlobal As New TalroZo.GLOBAL_.UtilService
        Dim dtos As New List(Of DTOAlunoParaAvaliacaoCEFECT)

        'Colecção dos Pks dos alunos que vão fazer o Registo das Avaliações CEF_PIEF
        Dim pksAlunosAddRegisto As New List(Of Integer)

        '3.2.1. Carregar em memoria as matriculas activas (1- Confirmada e 6- Transferida da turma) da turma
        Dim dt = GalmelioDal.DALENSINOBASICO.DB.Select(Matricula.Columns.Pk_Matricula, Matricula.Columns.Fk_Aluno).From(Matricula.Schema).Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma).And(Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 6).ExecuteDataSet.Tables.Item(0)
        ' Maps aluno to matrícula. If an aluno had two active matrículas in the turma, the last
        ' row read wins.
        Dim matsPKAluno_PKMat As New Dictionary(Of Integer, Integer)
        Dim row As DataRow
        For Each row In dt.Rows
            matsPKAluno_PKMat(row.Try(Matricula.Columns.Fk_Aluno, 0)) = row.Try(Matricula.Columns.Pk_Matricula, 0)
        Next

        If Not admin Then
            'Pega nos Projecto CEF_PIEF do Profissional
            Dim alunosCEFECTProf = DaListaAlunosCEFECT_DoProfessor(pkTurma, pkProfessor)

            'Colecção dos Pks dos alunos dos Projectos CEF_PIEF
            pksAlunosAddRegisto = (From x In alunosCEFECTProf Select x.FK_Aluno).ToList

        Else
            ' Admin mode takes every distinct aluno from the active matrículas, so no project
            ' filtering applies.
            pksAlunosAddRegisto.AddRange(dt.Distinct(Matricula.Columns.Fk_Aluno))
        End If

        '3.3.0 Obter Habilitações - Buscar TODAS as habilitacoes das matriculas em causa
        Dim matService = New MatriculasNovoLayoutService
        ' Habilitações are loaded for all active matrículas, even when the professor filter keeps
        ' only some of them, so one query covers both modes.
        Dim habs As Dictionary(Of Integer, Habilitacao) = matService.DaHabiticacoesMatriculas(matsPKAluno_PKMat.Values.Select(Function(x) x))

        '3.1.  IdentAluno de Todos os Alunos X   
        Dim alunos As Dictionary(Of Integer, IdentAluno) = UtilService.DaIdentAlunos(pksAlunosAddRegisto)

        '4    Agrupamento final => LISTA FINAL - Popular o DTO
        For Each kvpAluno In alunos
            Dim pkAluno = kvpAluno.Key
            ' An aluno taken from the professor's projects may have no active matrícula here, and
            ' then the lookup yields 0.
            Dim pkMat = matsPKAluno_PKMat.Try(pkAluno, 0)
            If pkMat = 0 Then
                'não tem matricula nesta turma, embora tenha projecto na turma
            Else
                Dim habilitacao = habs.Try(pkMat, Nothing)
                ' Ect is read straight from the looked-up Habilitacao, so each active matrícula is
                ' expected to have one in habs.
                Dim Ect = habilitacao.Ect

                dtos.Add(New DTOAlunoParaAvaliacaoCEFECT(pkAluno, kvpAluno.Value.Nome, kvpAluno.Value.NumeroProcesso, Ect, pkMat))
            End If
        Next

        Return dtos
    End Function

    ''' <summary>
    ''' Passes the key to ECTService.GetMatricula and returns the CEF/ECT record key. It returns 0
    ''' when the record IsNew, which is how the code marks that no stored record exists.
    ''' </summary>
    Public Function DaPKMatriculaAlunosCEFECT(pkMatricula As Integer) As Integer
        Dim mat = ECTService.GetMatricula(pkMatricula)

        If mat.IsNew Then Return 0 Else Return mat.Pk_MatriculaAlunoCEFECT
    End Function

#End Region

End Class

End Namespace
