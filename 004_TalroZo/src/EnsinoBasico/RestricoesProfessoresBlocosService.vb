' Builds and saves per-block teacher restrictions for a school year, keyed by tax number (NIF) so
' that a teacher stored as several records appears once per block. GetProfessoresToRetricoes
' gathers the teachers: regular ones from the year's active basic-education offerings first, then
' professional ones, but only when ComProfissional is set and only if their NIF was not already
' taken. GetBlocoRestricoesProfessores reads the saved restriction rows for every saved block and
' prefers the application-code-1 row over a code-2 row with the same NIF. GetTable crosses the two
' results, and SaveRetricao and DeleteRestricao write single restrictions back.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs

Namespace EnsinoBasico

    Public Class RestricoesProfessoresBlocosService

        'Esta classe serve para inicializar as restrições dos professores para cada bloco

        Dim ComProfissional As Boolean

        ''' <summary>
        ''' The professional flag is read once per instance and decides whether the professional
        ''' name and ID maps are filled and whether the professional teacher query runs, so a change
        ''' to it needs a new instance.
        ''' </summary>
        Sub New()
            ComProfissional = SubSistema.TemProfissional(False)
        End Sub

        ''' <summary>
        ''' Dicionário com key = id do bloco e values = lista de professores, um por número de contribuinte (contribuintes iguais senpre mesmas propriedades para todos, portanto nrunca aparecerão dois do mesmo numero)
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetTable(anoLetivo As Integer) As Dictionary(Of Integer, List(Of DTOProfessoresBasicoEProfissional))

            'Getting Basic Tables
            Dim dicBasic As Dictionary(Of String, DTOProfessoresBasicoEProfissional) = GetProfessoresToRetricoes(anoLetivo)

            Dim rtService As New RestricoesTurmasBlocosService
            Dim hsBlocos As List(Of Integer) = rtService.GetSavedBlocos

            'Resultado
            Dim dicDicBlocoProf As New Dictionary(Of Integer, List(Of DTOProfessoresBasicoEProfissional))
            ' The dicTable(intBlocoID) lookups below rely on every block in hsBlocos having an
            ' entry here; GetBlocoRestricoesProfessores adds one dictionary per saved block, even
            ' an empty one, from its own GetSavedBlocos call.
            Dim dicTable As Dictionary(Of Integer, Dictionary(Of Integer, DTOProfessoresRestricoesBlocos)) = GetBlocoRestricoesProfessores(anoLetivo)


            ' Every block receives a copy of every teacher in dicBasic, so 3 saved blocks and 10
            ' teachers give 30 DTOs in total.
            For Each intBlocoID As Integer In hsBlocos

                Dim ListBlocoProfs As New List(Of DTOProfessoresBasicoEProfissional)

                'Carregar Lista com Todos os Professores
                For Each kvp As KeyValuePair(Of String, DTOProfessoresBasicoEProfissional) In dicBasic

                    'Verificar se já existe um professor criado, que tenha o mesmo numero de contribuinte, se existir, herdar as propriedades dele Qualquer que seja o regular ou profissional, porque os temporários terão sempre um regular na base de dados e o DTOProfessores Service dará alguma coerência para não dar temporarios e profissionais ao Regular
                    Dim ProfessorDTOBasic As DTOProfessoresBasicoEProfissional = kvp.Value.Clone

                    ' Used as an Integer key, matching the keys that GetBlocoRestricoesProfessores
                    ' builds from the NIF string.
                    Dim ContribuinteProfessor As Integer = kvp.Value.ContribuinteProfessor

                    'Questionar as restrições que já existem
                    If dicTable(intBlocoID).ContainsKey(ContribuinteProfessor) Then
                        'Professor Já Criado, atribuir o mesmo objecto
                        Dim rest_prof As DTOProfessoresRestricoesBlocos = dicTable(intBlocoID)(ContribuinteProfessor).Clone
                        ' The saved restriction is cloned as well as the teacher, so the object
                        ' set on this block's DTO is not the one held in dicTable.
                        ProfessorDTOBasic.RestricaoProfessorBloco = rest_prof
                    Else
                        ' No saved row for this NIF in this block: the restriction starts with key
                        ' 0 and carries the teacher's application id, regular flag and professor
                        ' id until SaveRetricao fills in the key.
                        Dim rst_prof As New DTOProfessoresRestricoesBlocos(0, intBlocoID, kvp.Value.FK_ProfessorAplicacao, kvp.Value.Regular, kvp.Value.FK_Professor)
                        ProfessorDTOBasic.RestricaoProfessorBloco = rst_prof
                    End If


                    ListBlocoProfs.Add(ProfessorDTOBasic)

                Next

                ' Item assignment means a block id that occurs twice in hsBlocos keeps only the
                ' last list built.
                dicDicBlocoProf.Item(intBlocoID) = ListBlocoProfs

            Next

            Return dicDicBlocoProf


        End Function

        ''' <summary>
        ''' Retorna o dicionário com número de contribuintes de professores que foram excluidos do bloco agrupado por id do Bloco que já não é feito na DAL ( As views têm professores de todos os contributes)
        ''' </summary>
        ''' <param name="anoLetivo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetDicBlocoProfessoresExcluidosDoBloco(anoLetivo As Integer) As Dictionary(Of Integer, List(Of Integer))

            ' Each list holds the tax numbers that have a saved restriction row in that block,
            ' taken from the keys of GetBlocoRestricoesProfessores; every saved block appears,
            ' with an empty list when it has no rows.
            Dim dicBlocoProfsIncluidas = GetBlocoRestricoesProfessores(anoLetivo)

            Dim dicBlocoProfsExcluidas As New Dictionary(Of Integer, List(Of Integer))

            For Each kvpBlocoProfs As KeyValuePair(Of Integer, Dictionary(Of Integer, DTOProfessoresRestricoesBlocos)) In dicBlocoProfsIncluidas

                Dim intBlocoID As Integer = kvpBlocoProfs.Key
                Dim dicProfsIncluidas = kvpBlocoProfs.Value

                Dim hsProfsExcluidas As New List(Of Integer)

                For Each kvpProf As KeyValuePair(Of Integer, DTOProfessoresRestricoesBlocos) In dicProfsIncluidas

                    Dim contribuinteIncluido As Integer = kvpProf.Key

                    ' The keys come from a dictionary and are already distinct, so each NIF is
                    ' added once, in enumeration order.
                    If Not hsProfsExcluidas.Contains(contribuinteIncluido) Then
                        hsProfsExcluidas.Add(contribuinteIncluido)
                    End If

                Next

                dicBlocoProfsExcluidas.Item(intBlocoID) = hsProfsExcluidas

            Next

            Return dicBlocoProfsExcluidas

        End Function


        ''' <summary>
        ''' Returns block id mapped to (NIF mapped to restriction) and holds at most one restriction
        ''' per NIF in each block.
        ''' </summary>
        Public Function GetBlocoRestricoesProfessores(anoLetivo As Integer) As Dictionary(Of Integer, Dictionary(Of Integer, DTOProfessoresRestricoesBlocos))
            Dim esService As New EscalonarReunioesService

            Dim dicTable As New Dictionary(Of Integer, Dictionary(Of Integer, DTOProfessoresRestricoesBlocos)) 'key = Bloco, values = key = Professor, Value =  restrição
            Dim rtService As New RestricoesTurmasBlocosService
            Dim hsBlocos As List(Of Integer) = rtService.GetSavedBlocos

            'Pai
            Dim dtPais As DataTable = DB.Select(Bloco.Columns.BlocoX, ProfessorAplicacao.Columns.Pk_ProfessorAplicacao, ProfessorAplicacao.Columns.Fk_Professor, Bloco.Columns.Pk_Blocos, RestricoesProfessorBloco.Columns.Pk_RestricoesProfessorBloco).From(RestricoesProfessorBloco.Schema).InnerJoin(ProfessorAplicacao.Pk_ProfessorAplicacaoColumn, RestricoesProfessorBloco.Fk_ProfessorAplicacaoColumn).InnerJoin(Bloco.Pk_BlocosColumn, RestricoesProfessorBloco.Fk_BlocoColumn).Where(ProfessorAplicacao.Columns.CodigoAplicacao).IsEqualTo(1).ExecuteDataSet.Tables(0)
            ' Code-1 (parent) rows map professor id to NIF through GetDicIDProfessorNIF and code-2
            ' (child) rows through GetDicIDProfessorNifPRo; both tables hold rows for all blocks
            ' and are filtered per block below.
            Dim DicPais As Dictionary(Of Integer, String) = esService.GetDicIDProfessorNIF(dtPais.Distinct(ProfessorAplicacao.Columns.Fk_Professor))
            'Filho
            Dim dtFilhos As DataTable = DB.Select(Bloco.Columns.BlocoX, ProfessorAplicacao.Columns.Pk_ProfessorAplicacao, ProfessorAplicacao.Columns.Fk_Professor, Bloco.Columns.Pk_Blocos, RestricoesProfessorBloco.Columns.Pk_RestricoesProfessorBloco).From(RestricoesProfessorBloco.Schema).InnerJoin(ProfessorAplicacao.Pk_ProfessorAplicacaoColumn, RestricoesProfessorBloco.Fk_ProfessorAplicacaoColumn).InnerJoin(Bloco.Pk_BlocosColumn, RestricoesProfessorBloco.Fk_BlocoColumn).Where(ProfessorAplicacao.Columns.CodigoAplicacao).IsEqualTo(2).ExecuteDataSet.Tables(0)
            Dim DicFilhos As Dictionary(Of Integer, String) = esService.GetDicIDProfessorNifPRo(dtFilhos.Distinct(ProfessorAplicacao.Columns.Fk_Professor))

            For Each intBlocoID As Integer In hsBlocos

                Dim dicBloco As New Dictionary(Of Integer, DTOProfessoresRestricoesBlocos)

                ' Rows are matched on the BlocoX column against the saved block value, while the
                ' DTO stores the Pk_Blocos value of the same row.
                Dim selectedRowsPais = dtPais.Select(Bloco.Columns.BlocoX & " = " & intBlocoID)
                Dim selectedRowsFilhos = dtFilhos.Select(Bloco.Columns.BlocoX & " = " & intBlocoID)


                For Each drPai As DataRow In selectedRowsPais

                    Dim intProfessorAplicacao As Integer = drPai.Try(ProfessorAplicacao.Columns.Pk_ProfessorAplicacao, 0)
                    Dim intBlocoID_ = drPai.Try(Bloco.Columns.Pk_Blocos, 0)
                    Dim intRestricaoID As Integer = drPai.Try(RestricoesProfessorBloco.Columns.Pk_RestricoesProfessorBloco, 0)
                    Dim ContribuinteID As Integer = drPai.Try(ProfessorAplicacao.Columns.Fk_Professor, 0)

                    ' A professor id with no NIF in DicPais yields "" and the row is skipped.
                    Dim ContribuinteProfessor As String = DicPais.Try(drPai.Try(ProfessorAplicacao.Columns.Fk_Professor, 0), "")

                    If ContribuinteProfessor = "" Then
                        Continue For
                    Else
                        ' The String NIF is converted implicitly to the Integer key, so it must be
                        ' numeric; a later parent row with the same NIF replaces the earlier one.
                        dicBloco.Item(ContribuinteProfessor) = New DTOProfessoresRestricoesBlocos(intRestricaoID, intBlocoID_, intProfessorAplicacao, True, ContribuinteID)
                    End If

                Next


                For Each drFilho As DataRow In selectedRowsFilhos

                    Dim intProfessorAplicacao As Integer = drFilho.Try(ProfessorAplicacao.Columns.Pk_ProfessorAplicacao, 0)
                    Dim intBlocoID_ = drFilho.Try(Bloco.Columns.Pk_Blocos, 0)
                    Dim intRestricaoID As Integer = drFilho.Try(RestricoesProfessorBloco.Columns.Pk_RestricoesProfessorBloco, 0)
                    Dim ContribuinteID As Integer = drFilho.Try(ProfessorAplicacao.Columns.Fk_Professor, 0)

                    Dim ContribuinteProfessor As String = DicFilhos.Try(ContribuinteID, "")

                    If ContribuinteProfessor = "" Then
                        Continue For
                    Else
                        ' Child rows never replace a parent: if professor 10 (code 1) and
                        ' professor 20 (code 2) share NIF 123456789 in block 5, one entry remains,
                        ' Regular = True, built from professor 10.
                        If Not dicBloco.ContainsKey(ContribuinteProfessor) Then
                            dicBloco.Item(ContribuinteProfessor) = New DTOProfessoresRestricoesBlocos(intRestricaoID, intBlocoID_, intProfessorAplicacao, False, ContribuinteID)
                        End If

                    End If

                Next


                ' The block is stored even when no row matched, which GetTable depends on.
                dicTable.Item(intBlocoID) = dicBloco

            Next

            Return dicTable

        End Function

        ''' <summary>
        ''' Dicionário com Nif como Keys e como valor um professor
        ''' </summary>
        ''' <param name="anoLetivo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetProfessoresToRetricoes(anoLetivo As Integer) As Dictionary(Of String, DTOProfessoresBasicoEProfissional)

            'Só vou querer saber do Regular para os blocos.

            'Para cada contribuinte, comparar se algum regular já foi criado
            Dim dicIDContribuinteNameRegular As Dictionary(Of Integer, String) = GetDicContribuinteNomeProfessorRegular()
            ' Regular names come from the basic-education database and professional names from
            ' DALIDENT; both maps are keyed by the integer NIF and leave out records whose NIF
            ' converts to 0.
            Dim dicIDContribuinteNameProfissional As Dictionary(Of Integer, String) = GetDicContribuinteNomeProfessorProfissional()
            Dim dicRegular As New Dictionary(Of String, DTOProfessoresBasicoEProfissional) ' O formato é diferente, para permitir que cada elemento seja verificado logo, e os elementos repetidos removidos

            'Instanciação prévia
            Dim dicID_Contr As Dictionary(Of Integer, Integer) = GetDicIDProfessorContribuinteProfissional()

            'Dico de professores com turma
            Dim strSql As String = DB.Select(OfertaProfessor.Columns.Fk_Professor, ProfessorAplicacao.Columns.Pk_ProfessorAplicacao, ProfessorAplicacao.Columns.CodigoAplicacao).From(OfertaProfessor.Schema).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).LeftOuterJoin(ProfessorAplicacao.Fk_ProfessorColumn, OfertaProfessor.Fk_ProfessorColumn).BuildSqlStatement & " Where " & Turma.Columns.AnoLectivo & " = @anoLetivo And " & OfertaProfessor.Columns.Activo & " <> 0 "

            ' Runs on the basic-education connection with the year as a parameter; the left join
            ' yields one row per active offering and per application row of that professor.
            Dim dtProfessores As DataTable = Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strSql, Parameter("anoLetivo", anoLetivo))

            dtProfessores.UnNullify()

            'Lista de IDs dos Professores para a Pesquisa de Contribuinte
            Dim hsIDProfessores As List(Of Integer) = dtProfessores.Distinct("fk_professor").ToList
            Dim ESService As New EscalonarReunioesService

            Dim dicContribuinte As Dictionary(Of Integer, String) = ESService.GetDicIDProfessorNIF(hsIDProfessores)
            Dim hs_Regular As New List(Of Integer)

            For Each intIDProfessor As Integer In hsIDProfessores

                Dim strNIF As String = ""

                If dicContribuinte.ContainsKey(intIDProfessor) Then
                    strNIF = dicContribuinte.Item(intIDProfessor)
                End If

                ' A missing or non-numeric NIF becomes "0", and since neither name map has key 0
                ' such teachers are never added.
                If Not IsNumeric(strNIF) Then
                    strNIF = "0"
                End If

                ' hs_Regular holds integers, so the string NIF is compared after implicit
                ' conversion; once one professor id has produced an entry for a NIF, other
                ' professor ids with that NIF are skipped.
                If hs_Regular.Contains(strNIF) Then
                    Continue For
                End If

                Dim rowProfessoresRegular() As DataRow = dtProfessores.Select(OfertaProfessor.Columns.Fk_Professor & " = " & intIDProfessor)

                For Each drProfessorRegular As DataRow In rowProfessoresRegular

                    If Not dicIDContribuinteNameRegular.ContainsKey(strNIF) Then
                        Continue For
                    Else

                        ' Code-2 rows give 0; for rows (code 2, pk 40) then (code 1, pk 33) the
                        ' first stores 0 and the second overwrites it with 33, while in the
                        ' reverse order 33 is stored and the code-2 row is skipped below, so the
                        ' result is 33 either way.
                        Dim intAplicacaoRegular As Integer = If(drProfessorRegular.Try(ProfessorAplicacao.Columns.CodigoAplicacao, 0) = 2, 0, drProfessorRegular.Try(ProfessorAplicacao.Columns.Pk_ProfessorAplicacao, 0))
                        If intAplicacaoRegular = 0 AndAlso dicRegular.ContainsKey(strNIF) Then
                            Continue For
                        End If
                        Dim ProfessorDto1 As New DTOProfessoresBasicoEProfissional(strNIF, drProfessorRegular.Try(OfertaProfessor.Columns.Fk_Professor, 0), True, dicIDContribuinteNameRegular(strNIF), intAplicacaoRegular)
                        ' The query returns one row per active offering and per matching
                        ' application row from the left join. Only a code-1 application id is
                        ' stored for the regular entry.
                        dicRegular(strNIF) = ProfessorDto1
                        ' hs_Regular also makes the professional pass drop any NIF already stored
                        ' here as regular.
                        hs_Regular.Add(strNIF)

                    End If

                Next

            Next

            Dim dtProfessoresProfissionais As DataTable

            ' Professional teachers are only added when the subsystem exists; otherwise only
            ' regular teachers are returned.
            If ComProfissional Then

                ' Active professional shift assignments for the year, with the professor id
                ' aliased IDProfessor so it can be read by that name below; a professor can appear
                ' once per class.
                dtProfessoresProfissionais = BriteRix.DAL.DB.Select(BriteRix.DAL.Turma.Columns.Pk_Turma, BriteRix.DAL.ProfessorTurno.Fk_ProfessorColumn.QualifiedName & " IDProfessor").From(BriteRix.DAL.ProfessorTurno.Schema).InnerJoin(BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn, BriteRix.DAL.ProfessorTurno.Fk_OfertaTurnoColumn).InnerJoin(BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(BriteRix.DAL.Turma.Pk_TurmaColumn, BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn).Where(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).And(BriteRix.DAL.ProfessorTurno.Columns.Activo).IsNotEqualTo(0).ExecuteDataSet.Tables(0)

                Dim drProdocentesAplicacao As DataTable = DB.Select(ProfessorAplicacao.Columns.Fk_Professor, ProfessorAplicacao.Columns.Pk_ProfessorAplicacao).From(ProfessorAplicacao.Schema).Where(ProfessorAplicacao.Columns.CodigoAplicacao).IsEqualTo(2).ExecuteDataSet.Tables(0)

                ' Maps NIF to the code-2 application id by translating each application's
                ' professor id through dicID_Contr; ids without a NIF are skipped, and a later row
                ' for the same NIF overwrites an earlier one.
                Dim dic_ID_Aplicacao As New Dictionary(Of Integer, Integer)

                For Each drProfessorEmAplicacao As DataRow In drProdocentesAplicacao.Rows

                    If dicID_Contr.Try(drProfessorEmAplicacao.Try(ProfessorAplicacao.Columns.Fk_Professor, 0), 0) = 0 Then
                        Continue For
                    End If

                    dic_ID_Aplicacao.Item(dicID_Contr(drProfessorEmAplicacao.Try(ProfessorAplicacao.Columns.Fk_Professor, 0))) = drProfessorEmAplicacao.Try(ProfessorAplicacao.Columns.Pk_ProfessorAplicacao, 0)

                Next

                For Each drProfessorProfissional As DataRow In dtProfessoresProfissionais.Rows

                    Dim intProfessorID As Integer = drProfessorProfissional.Try("IDProfessor", 0)

                    ' One record load per row; IsNew means no professor exists with that id, so
                    ' the row is ignored.
                    Dim ProfessorIdent As New InovarDal.DALIDENT.Professor(intProfessorID)

                    If ProfessorIdent.IsNew Then
                        Continue For
                    End If

                    Dim strNIF As String = ProfessorIdent.NumeroContribuinte

                    If Not IsNumeric(strNIF) Then
                        Continue For
                    End If
                    If hs_Regular.Contains(strNIF) Then
                        Continue For
                    End If
                    ' To be added, a NIF must be numeric, must not be regular already and must
                    ' have a professional name; CInt of a numeric NIF outside the Integer range
                    ' raises an overflow here.
                    If dicIDContribuinteNameProfissional.Try(CInt(strNIF), "") = "" Then
                        Continue For
                    Else

                        ' Regular = False; the application id is the code-2 id found above, or 0,
                        ' which makes SaveRetricao create one, and repeated rows for the same
                        ' professor rewrite the same entry.
                        Dim ProfessorResult As New DTOProfessoresBasicoEProfissional(strNIF, intProfessorID, False, dicIDContribuinteNameProfissional(strNIF), If(dic_ID_Aplicacao.ContainsKey(strNIF), dic_ID_Aplicacao(strNIF), 0))
                        dicRegular(strNIF) = ProfessorResult

                    End If

                Next

            End If

            Return dicRegular


        End Function


        ''' <summary>
        ''' Professor id mapped to NIF as Integer, read from DALIDENT; it is used only to build the
        ''' NIF to application map for professional teachers.
        ''' </summary>
        Private Function GetDicIDProfessorContribuinteProfissional() As Dictionary(Of Integer, Integer)
            'Inicializar para ser reutilizado futuramente.
            ' Dic com Key = ID Professor e Values = NumeroContribuinte
            Dim dicProfesresProfissional As New Dictionary(Of Integer, Integer)

            ' Without the professional subsystem the map is empty, so dic_ID_Aplicacao stays empty
            ' as well.
            If Not ComProfissional Then
                Return dicProfesresProfissional
            End If

            Dim dtIDsInDic As DataTable = DALIDENT.DB.Select(DALIDENT.Professor.Columns.Pk_Professor, DALIDENT.Professor.Columns.NumeroContribuinte).From(DALIDENT.Professor.Schema).ExecuteDataSet.Tables(0)
            dtIDsInDic.UnNullify()

            For Each drId As DataRow In dtIDsInDic.Rows

                ' Rows with id 0 or an empty NIF are dropped; the stored value is the NIF read as
                ' Integer.
                If drId.Try(DALIDENT.Professor.Columns.Pk_Professor, 0) = 0 OrElse drId.Try(DALIDENT.Professor.Columns.NumeroContribuinte) = "" Then
                    Continue For
                Else
                    dicProfesresProfissional.Item(drId.Try(DALIDENT.Professor.Columns.Pk_Professor, 0)) = drId.Try(DALIDENT.Professor.Columns.NumeroContribuinte, 0)
                End If

            Next

            Return dicProfesresProfissional

        End Function

        Private Function GetDicContribuinteNomeProfessorRegular() As Dictionary(Of Integer, String)

            'retorna um dicinario com Keys = ID do contribuinte, values = Nomes dos Professores Ultilizado para poder renombrar os Professores de regular e temporário, de Forma a que sejam os mesmos
            'Logo o nome que prevalece é o nome de ensino básico

            Dim dictContribuinteNome As New Dictionary(Of Integer, String)
            ' Reads through the basic-education DB object and leaves out records flagged Apagado =
            ' 1.
            Dim dtblProfessoresBasico As DataTable = DB.Select(DALIDENT.Professor.Columns.NumeroContribuinte, DALIDENT.Professor.Columns.Nome).From(DALIDENT.Professor.Schema).Where(DALIDENT.Professor.Columns.Apagado).IsNotEqualTo(1).ExecuteDataSet.Tables(0)

            dtblProfessoresBasico.UnNullify()

            For Each drProfessor As DataRow In dtblProfessoresBasico.Rows
                Dim NifProfessor As String
                Dim nomeProfessor As String
                NifProfessor = drProfessor.Try(Of String)(DALIDENT.Professor.Columns.NumeroContribuinte, "")
                nomeProfessor = drProfessor.Try(DALIDENT.Professor.Columns.Nome)
                Dim intNIF As Integer = UtilService.CInteger(NifProfessor)
                ' NIFs that CInteger turns into 0 are dropped; when two records share a NIF, the
                ' later row's name wins.
                If intNIF = 0 Then
                    Continue For
                Else
                    dictContribuinteNome.Item(intNIF) = nomeProfessor
                End If
            Next

            Return dictContribuinteNome


        End Function

        ''' <summary>
        ''' Union of both name maps keyed by NIF; when ComProfissional is off the professional map
        ''' is empty and only regular names are returned.
        ''' </summary>
        Function GetDicNIFNomeProfessor() As Dictionary(Of Integer, String)

            Dim dicNIFName As Dictionary(Of Integer, String)

            dicNIFName = GetDicContribuinteNomeProfessorRegular()

            Dim dicProfor = GetDicContribuinteNomeProfessorProfissional()

            For Each kvp In dicProfor

                ' For a tax number present in both maps, the regular name is kept.
                If Not dicNIFName.ContainsKey(kvp.Key) Then
                    dicNIFName(kvp.Key) = kvp.Value
                End If

            Next

            Return dicNIFName

        End Function

        Private Function GetDicContribuinteNomeProfessorProfissional() As Dictionary(Of Integer, String)

            'retorna um dicinario com Keys = ID do contribuinte, values = Nomes dos Professores Ultilizado para poder renombrar os Professores de regular e temporário, de Forma a que sejam os mesmos
            'Logo o nome que prevalece é o nome de ensino básico

            If Not ComProfissional Then
                ' Returning an empty map keeps the callers' lookups valid without querying
                ' DALIDENT.
                Return New Dictionary(Of Integer, String)
            End If

            Dim dictContribuinteNome As New Dictionary(Of Integer, String)

            ' Same shape as the regular map but read through the DALIDENT DB; the key is CInt of
            ' the NIF once CInteger shows it is non-zero.
            Dim dtblProfessoresBasico As DataTable = DALIDENT.DB.Select(DALIDENT.Professor.Columns.NumeroContribuinte, DALIDENT.Professor.Columns.Nome).From(DALIDENT.Professor.Schema).Where(DALIDENT.Professor.Columns.Apagado).IsNotEqualTo(1).ExecuteDataSet.Tables(0)

            dtblProfessoresBasico.UnNullify()

            For Each drProfessor As DataRow In dtblProfessoresBasico.Rows
                Dim NifProfessor As String
                Dim nomeProfessor As String
                NifProfessor = drProfessor.Try(Of String)(DALIDENT.Professor.Columns.NumeroContribuinte, "")
                nomeProfessor = drProfessor.Try(Of String)(DALIDENT.Professor.Columns.Nome, "")

                If UtilService.CInteger(NifProfessor) = 0 Then
                    Continue For
                Else
                    dictContribuinteNome.Item(CInt(NifProfessor)) = nomeProfessor
                End If

            Next

            Return dictContribuinteNome


        End Function


        ''' <summary>
        ''' Saves one block restriction and returns the same DTO with its keys filled. An
        ''' application id of 0 means the teacher has no application row yet, so one is created
        ''' first, with code 1 for regular teachers and 2 otherwise; these are the same codes that
        ''' GetBlocoRestricoesProfessores reads as parent and child.
        ''' </summary>
        Function SaveRetricao(d As DTOProfessoresBasicoEProfissional) As DTOProfessoresBasicoEProfissional

            If d.FK_ProfessorAplicacao = 0 Then
                'Criar uma aplicacao
                Dim pa As New ProfessorAplicacao(d.FK_ProfessorAplicacao)
                pa.Fk_Professor = d.FK_Professor
                Dim tipoAplicacao = If(d.Regular, 1, 2)

                pa.CodigoAplicacao = tipoAplicacao

                If pa.IsDirty Then
                    pa.Save()
                End If

                ' Written back so that the restriction row below, and later calls with this DTO,
                ' use the new application.
                d.FK_ProfessorAplicacao = pa.Pk_ProfessorAplicacao

            End If

            'Guardar a Retrição
            Dim rpb As New RestricoesProfessorBloco(0)
            ' A new restriction row is built on each call from the block and the application; the
            ' DTO's existing restriction key is overwritten afterwards, not checked first.
            rpb.Fk_Bloco = d.RestricaoProfessorBloco.FK_Bloco
            rpb.Fk_ProfessorAplicacao = d.FK_ProfessorAplicacao

            If rpb.IsDirty Then
                rpb.Save()
            End If

            ' After this the DTO's restriction key identifies the saved row that DeleteRestricao
            ' uses.
            d.RestricaoProfessorBloco.PK_RestricaoBloco = rpb.Pk_RestricoesProfessorBloco

            Return d

        End Function

        ''' <summary>
        ''' Deletes by the restriction key held in the DTO; entries that GetTable created without a
        ''' saved row carry key 0 until SaveRetricao sets it.
        ''' </summary>
        Sub DeleteRestricao(d As DTOProfessoresBasicoEProfissional)
            'Apagar a Retrição
            RestricoesProfessorBloco.Delete(d.RestricaoProfessorBloco.PK_RestricaoBloco)
        End Sub

    End Class

End Namespace
