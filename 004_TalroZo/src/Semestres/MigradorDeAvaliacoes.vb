' Moves one school year's evaluation data from term-numbered tables and columns (Nota1P,
' Sintese2Periodo and similar) into a structure keyed by organization period Ids. Run is the entry
' point. For each of the three source terms it may call MigraIntercalar and Migra. For each class,
' these find the target period Id in the ConfigTurmaAvaliacaoSemestres that DadosExtraTurmaService
' returns, then copy proposals, grades, descriptive notes, syntheses, team notes, parameter notes
' and class counts under that Id. MigradorDeConfguracoesTurma builds a ConfigAvaliacoesSemestres
' entry inside each class's dadosextra JSON from its ConfigAvaliacoes entry, and Run skips any
' class without a semester configuration, so configuration must exist before grades move.
Imports InovarDal
Imports InovarDal.IdentOrmModel
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports ServiceStack.Text
Imports ServiceStack

Namespace Semestres
''' <summary>
''' The class keeps no fields. Each method creates its own services, API clients and collections, so
''' one instance can run several migrations without sharing state between them.
''' </summary>
Public Class MigradorDeAvaliacoes


    ''' <summary>
    ''' The True argument makes any call to this method a compile error. The body copies 2018
    ''' assessment criteria, per course and school year, into the semester criteria types and stamps
    ''' them with the colegio organization Id.
    ''' </summary>
    <Obsolete("Os critérios já foram migrados pela actualização Ident_2019.009", True)>
    Public Sub MigraConfiguracaoCriterios()
        ' Gives one row per course and school year that has a 2018 class with a curricular offer.
        ' Each pair gets one criteria read and one Save call below.
        Dim dt = SQL.Q(BdItem.EnsinoBasico, "select distinct fk_curso, anolectivo from m_turma join m_ofertacurricular on pk_turma = fk_turma join c_matrizcurricular on fk_matrizcurricular = pk_matrizcurricular where anolectivo = 2018", SQL.EmptyParam)

        Dim org = DataAcessFactorys.OrganizacaoFactory.GetByAnoLetivo(2018)
        ' The first organization of type Colegio for 2018 supplies the IDOrganizacao written on
        ' every copied record, in place of the source criterion's organization.
        Dim colegio = org.FirstOrDefault(Function(x) x.Tipo = Organizacao.TipoOrganizacao.Colegio)
        For Each dr As DataRow In dt.Rows
            ' Both Ids fall back to 0, and that 0 is passed on to the criteria read as it stands.
            Dim idCurso As Integer = DataRows.Try(dr, "fk_curso", 0)
            Dim anoLetivo As Integer = DataRows.Try(dr, "anolectivo", 0)

            Dim l = CriteriosDeAvaliacao.Service.Get(idCurso, anoLetivo, 3, AppItem.NOTUMWEB)
            ' The four Ids projected here (discipline, year, option group, discipline type) are
            ' the key the lookup below matches on.
            Dim dupls = l.Select(Function(o) New With {.IDDisciplina = o.IDDisciplina, .IDAno = o.IDAno, .IDGrupoOpcaoDisciplinar = o.IDGrupoOpcaoDisciplinar, .IDTipoDisciplina = o.IDTipoDisciplina}).Distinct

            Dim anosCriterios As New List(Of CriteriosSemestre.AnosCriteriosAvaliacaoSemestres)
            For Each item In dupls
                ' For each key the first matching criterion in l is copied. Any other criterion
                ' with the same four Ids is not read.
                Dim ano = l.FirstOrDefault(Function(x) x.IDDisciplina = item.IDDisciplina And x.IDAno = item.IDAno And x.IDGrupoOpcaoDisciplinar = item.IDGrupoOpcaoDisciplinar And x.IDTipoDisciplina = item.IDTipoDisciplina)

                If ano Is Nothing Then Continue For

                Dim anoSemestres As New CriteriosSemestre.AnosCriteriosAvaliacaoSemestres
                anoSemestres.Ano = ano.Ano
                anoSemestres.AnoLetivo = ano.AnoLetivo
                anoSemestres.AplicacaoOrigem = ano.AplicacaoOrigem
                anoSemestres.Customizado = ano.Customizado
                anoSemestres.Disciplina = ano.Disciplina
                anoSemestres.IDAno = ano.IDAno
                anoSemestres.IDCurriculo = ano.IDCurriculo
                anoSemestres.IDDisciplina = ano.IDDisciplina
                anoSemestres.IDGrupoOpcaoDisciplinar = ano.IDGrupoOpcaoDisciplinar
                anoSemestres.IDModulo = ano.IDModulo
                ' The organization comes from colegio, not from ano, so every record saved for a
                ' course carries the same organization Id.
                anoSemestres.IDOrganizacao = colegio.Id
                anoSemestres.IDTipoDisciplina = ano.IDTipoDisciplina
                anoSemestres.OrdemAno = ano.OrdemAno
                anoSemestres.OrdemDisciplina = ano.OrdemDisciplina
                anoSemestres.Visivel = ano.Visivel

                ' The domain, instrument and weight levels are rebuilt as new lists of the
                ' semester types in source order. Each weight keeps its Periodo value unchanged,
                ' so term-numbered periods survive inside the weights.
                anoSemestres.Dominios = New List(Of CriteriosSemestre.DominiosCriteriosAvaliacaoSemestres)

                For Each domino In ano.Dominios
                    Dim dominoSemestre As New CriteriosSemestre.DominiosCriteriosAvaliacaoSemestres
                    dominoSemestre.Dominio = domino.Dominio
                    dominoSemestre.IDDominio = domino.IDDominio
                    dominoSemestre.Peso = domino.Peso
                    dominoSemestre.RemaningPeriodoDoisDois = domino.RemaningPeriodoDoisDois
                    dominoSemestre.RemaningPeriodoDoisUm = domino.RemaningPeriodoDoisUm
                    dominoSemestre.RemaningPeriodoTresDois = domino.RemaningPeriodoTresDois
                    dominoSemestre.RemaningPeriodoTresTres = domino.RemaningPeriodoTresTres
                    dominoSemestre.RemaningPeriodoTresUm = domino.RemaningPeriodoTresUm
                    dominoSemestre.RemaningPeriodoUm = domino.RemaningPeriodoUm
                    dominoSemestre.Instrumentos = New List(Of CriteriosSemestre.InstrumentosCriteriosSemestre)
                    For Each inst In domino.Instrumentos
                        Dim instrumentoSemestre As New CriteriosSemestre.InstrumentosCriteriosSemestre
                        instrumentoSemestre.CodigoIntrumento = inst.CodigoIntrumento
                        instrumentoSemestre.DataFim = inst.DataFim
                        instrumentoSemestre.DataInico = inst.DataInico
                        instrumentoSemestre.Instrumento = inst.Instrumento
                        instrumentoSemestre.Pesos = New List(Of CriteriosSemestre.PesoIntrumentoPeridoSemestre)
                        ' Each instrument's weights are copied one to one, so an instrument with
                        ' three period weights yields three PesoIntrumentoPeridoSemestre entries.
                        For Each peso In inst.Pesos
                            Dim p As New CriteriosSemestre.PesoIntrumentoPeridoSemestre
                            p.Periodo = peso.Periodo
                            p.Peso = peso.Peso
                            instrumentoSemestre.Pesos.Add(p)
                        Next

                        dominoSemestre.Instrumentos.Add(instrumentoSemestre)
                    Next

                    anoSemestres.Dominios.Add(dominoSemestre)
                Next
                anosCriterios.add(anoSemestres)
            Next
            ' Save runs once per course and year with that pair's whole list, and it runs even
            ' when the list is empty.
            DataAcessFactorys.CriteriosFactory.Save(anosCriterios)
        Next
    End Sub

    ''' <summary>
    ''' Takes one source flag and one destination number per term and kind, all applied to the same
    ''' class list and school year. A destination is a PeriodoClassico value looked up in each
    ''' class's semester configuration, not a period Id.
    ''' </summary>
    Public Sub Run(lIdsTurmas As List(Of Integer), p1 As Boolean, p1i As Boolean, p2 As Boolean, p2i As Boolean, p3 As Boolean, p3i As Boolean, anoLetivo As Integer, p1Destino As Integer, p1iDestino As Integer, p2Destino As Integer, p2iDestino As Integer, p3Destino As Integer, p3iDestino As Integer)
        ' Intercalar data for all three terms moves first, then end-of-term data. A step runs only
        ' when its flag is True and its destination is nonzero. Example: p2i True with p2iDestino
        ' 1 calls MigraIntercalar(2, 1, ...), which copies term-2 intercalar values into the
        ' intercalar period attached to the class's non-intercalar period whose PeriodoClassico is
        ' 1.
        If p1i And p1iDestino <> 0 Then MigraIntercalar(1, p1iDestino, lIdsTurmas, anoLetivo)
        If p2i And p2iDestino <> 0 Then MigraIntercalar(2, p2iDestino, lIdsTurmas, anoLetivo)
        If p3i And p3iDestino <> 0 Then MigraIntercalar(3, p3iDestino, lIdsTurmas, anoLetivo)
        If p1 And p1Destino <> 0 Then Migra(1, p1Destino, lIdsTurmas, anoLetivo)
        If p2 And p2Destino <> 0 Then Migra(2, p2Destino, lIdsTurmas, anoLetivo)
        If p3 And p3Destino <> 0 Then Migra(3, p3Destino, lIdsTurmas, anoLetivo)
    End Sub

    ''' <summary>
    ''' Copies one term's intercalar values for the given classes into one intercalar period of each
    ''' class's semester configuration. The target is the intercalar child of the non-intercalar
    ''' period numbered numPeriodoDestino. Copied syntheses attach to the LinhaMatriculaNota record
    ''' of each enrolment line.
    ''' </summary>
    Private Sub MigraIntercalar(numPeriodo As Integer, numPeriodoDestino As Integer, lIdTurmas As List(Of Integer), anoLetivo As Integer)
        ' {0} becomes the source term number inside column names and in the pp.Periodo fallback,
        ' and {1} becomes the class Id list. The left join yields one row per domain synthesis,
        ' and isnull keeps note lines with none: with numPeriodo 2, a row whose pp.Periodo is null
        ' compares 2 with @numPeriodo and stays. A note line is kept only when at least one listed
        ' term or synthesis value is not null.
        Dim sqltp As String = "   select pk_turma,
   M_Matricula.FK_Aluno,
   M_Matricula.FK_Nivel,
   lmni.PK_LinhaMatriculaNotasIntercalares,
	lmni.FK_LinhaMatricula, 
	lmni.FK_Alinea{0}Periodo, 
	lmni.Nota{0}P,
lmni.Nota{0}PDescricao,
lmni.Nota{0}PFantasia,
lmni.Nota{0}PPositiva, 
	lmni.NotaProposta{0}P,
	lmni.NotaProposta{0}PDescricao,
	lmni.NotaProposta{0}PFantasia,
	lmni.NotaProposta{0}PPositiva,
	lmni.Sintese{0}Periodo,
	pp.*,  
 FK_Disciplina, FK_GrupoOpcaoDisciplinar, Fk_TipoDisciplina from M_Turma
join M_Matricula on PK_Turma = FK_Turma
join M_LinhaMatricula on PK_Matricula = FK_Matricula
join M_OfertaTurno on fk_ofertaturno = pk_ofertaturno 
		   join m_ofertacurricular oc on FK_OfertaCurricular = PK_OfertaCurricular
		   join C_MatrizCurricular on oc.FK_MatrizCurricular = PK_MatrizCurricular
		   left join C_CorrespondenciaTipoDisciplinasSecundario cc on PK_MatrizCurricular = cc.Fk_MatrizCurricular
join M_LinhaMatriculaNotasIntercalares lmni on PK_LinhaMatricula = FK_LinhaMatricula
left join p_ProfessorSintesesDominiosAvaliacaoIntercalar pp on PK_LinhaMatriculaNotasIntercalares = pp.FK_LinhaMatriculaNotasIntercalares
where pk_turma in ({1})
and
isnull(pp.Periodo, {0}) = @numPeriodo
and (
	lmni.FK_Alinea{0}Periodo is not null
or
	lmni.Nota{0}P is not null
or
   lmni.Nota{0}PDescricao is not null
or
   lmni.Nota{0}PFantasia is not null
or
   lmni.Nota{0}PPositiva is not null
or
	lmni.NotaProposta{0}P is not null
or
	lmni.NotaProposta{0}PDescricao is not null
or
	lmni.NotaProposta{0}PFantasia is not null
or
	lmni.NotaProposta{0}PPositiva is not null
or
	lmni.Sintese{0}Periodo is not null
or
	pp.Nota is not null
or
	pp.NotaDescricao is not null
or
	pp.NotaPositiva is not null)"
        ' The term number and the class Ids go into the text through String.Format. Only
        ' @numPeriodo travels as a parameter.
        Dim sqlQuery = String.Format(sqltp, numPeriodo.ToString, lIdTurmas.ToCsv)

        ' One query covers all requested classes, and its rows are split per class in memory
        ' below.
        Dim dt = SQL.Q(BdItem.EnsinoBasico, sqlQuery, SQL.Parameter("numPeriodo", numPeriodo.ToString))

        Dim _service = New DadosExtraTurmaService
        For Each idTurma In lIdTurmas
            ' The configuration read here decides the target period. A class without one keeps its
            ' term-numbered data untouched.
            Dim cnf = _service.Get(Of DataStructRegular.ConfigTurmaAvaliacaoSemestres)(idTurma)
            If cnf Is Nothing Then Continue For

            If cnf.Periodos Is Nothing OrElse cnf.Periodos.Any = False Then Continue For

            ' The destination number is matched against PeriodoClassico of non-intercalar periods.
            ' The first match wins, and no match skips the class.
            Dim periodo = cnf.Periodos.FirstOrDefault(Function(x) x.Intercalar = False AndAlso x.PeriodoClassico = numPeriodoDestino)
            If periodo Is Nothing Then Continue For

            ' Among intercalar periods whose IdOrganizacaoPeriodoBase is that period's Id, any
            ' ending in year 1900 is left out and the one with the earliest Fim is chosen.
            ' Example: of two children, one ending in 1900 and one not, only the second can be
            ' chosen.
            Dim pInter = cnf.Periodos.Where(Function(x) x.Intercalar AndAlso x.IdOrganizacaoPeriodoBase = periodo.Id AndAlso x.Fim.Year <> 1900).OrderBy(Function(x) x.Fim).FirstOrDefault
            If pInter Is Nothing Then Continue For
            If pInter.Fim.Year = 1900 Then Continue For

            ' Every record written for this class uses this intercalar period Id as its Momento or
            ' Periodo.
            Dim idPeriodo As Integer = pInter.Id

            ' DataTable.Select filters the shared result down to this class. The filter text
            ' appends the integer Id.
            Dim drs() As DataRow = dt.Select("pk_turma = " & idTurma)

            ' Domain syntheses and line syntheses collect here during the row loop and are written
            ' by batch saves after it.
            Dim scSinteses As New ProfessorSintesesDominiosAvaliacaoCollection
            Dim scAvaliacao As New ProfessorSintesesAvaliacaoCollection


            ' A new API client is built for each class. It serves both the descriptive writes
            ' inside the loop and the grade batch after it.
            Dim apiService As New MilaLia.Avaliacoes.V3.API(EnsinoBasico.UtilService.BuildBySubSonic("", "", 255), AppItem.NOTUMWEB)
            ' A note line repeats once per joined synthesis row. HashSet.Add returns True only the
            ' first time an Id is added, so proposal, grade, descriptive and alinea records come
            ' once per note line. Example: note line Id 40 with three domain syntheses gives three
            ' rows: the first sees True and the next two see False, yet all three syntheses are
            ' still collected.
            Dim linhasMigradas As New HashSet(Of Integer)

            ' Grade records for the class accumulate here and go to the API in a single
            ' GravarAvaliacoes call after the loop.
            Dim avaliacoesInsert = New List(Of MilaLia.Avaliacoes.V3.Avaliacao)

            ' The term number as text builds the column names read below, for example
            ' FK_Alinea3Periodo when numPeriodo is 3.
            Dim sNumPeriodo As String = numPeriodo.ToString
            For Each drw In drs

                Dim idAluno As Integer = DataRows.Try(drw, "FK_Aluno", 0)
                Dim idNivel As Integer = DataRows.Try(drw, "FK_Nivel", 0)

                Dim idDisciplinaBase As Integer = DataRows.Try(drw, "FK_Disciplina", 0)
                Dim IDGrupoOpcaoDisciplinar As Integer = DataRows.Try(drw, "FK_GrupoOpcaoDisciplinar", 0)
                Dim IdTipoDisciplina As Integer = DataRows.Try(drw, "Fk_TipoDisciplina", 0)


                ' Keyed by the intercalar note line Id, which every row of the same line shares.
                Dim idLinhaMatriculaNota As Integer = DataRows.Try(drw, "PK_LinhaMatriculaNotasIntercalares", 0)
                Dim idLinhaMatricula As Integer = DataRows.Try(drw, "FK_LinhaMatricula", 0)
                Dim primeiraLinha As Boolean = linhasMigradas.Add(idLinhaMatriculaNota)


                Dim idAlinea As Integer = DataRows.Try(drw, String.Format("FK_Alinea{0}Periodo", sNumPeriodo), 0)


                Dim notaP As String = DataRows.Try(drw, String.Format("Nota{0}P", sNumPeriodo))
                Dim notaPDescricao As String = DataRows.Try(drw, String.Format("Nota{0}PDescricao", sNumPeriodo))
                Dim notaPFantasia As String = DataRows.Try(drw, String.Format("Nota{0}PFantasia", sNumPeriodo))
                ' Boolean columns fall back to False.
                Dim notaPPositiva As Boolean = DataRows.Try(Of Boolean)(drw, String.Format("Nota{0}PPositiva", sNumPeriodo), False)

                Dim notaP_Proposta As String = DataRows.Try(drw, String.Format("NotaProposta{0}P", sNumPeriodo))
                Dim notaP_PropostaDescricao As String = DataRows.Try(drw, String.Format("NotaProposta{0}PDescricao", sNumPeriodo))
                Dim notaP_PropostaFantasia As String = DataRows.Try(drw, String.Format("NotaProposta{0}PFantasia", sNumPeriodo))
                Dim notaP_PropostaPositiva As Boolean = DataRows.Try(Of Boolean)(drw, String.Format("NotaProposta{0}PPositiva", sNumPeriodo), False)

                ' The term's synthesis text becomes the Descricao of the descriptive note.
                Dim adNota = DataRows.Try(drw, String.Format("Sintese{0}Periodo", sNumPeriodo))


                ' These columns come from pp.*. When the left join found no synthesis, the Id
                ' reads as 0 and the synthesis branch below is skipped.
                Dim idsinteseDominio As Integer = DataRows.Try(drw, "PK_ProfessorSinteseDominioAvaliacaoIntercalar", 0)
                Dim idADP As Integer = DataRows.Try(drw, "FK_AreaParametroCurriculoDisciplina", 0)
                Dim idAvaTotal As Integer = DataRows.Try(drw, "FK_Avaliacao", 0)
                Dim nota As String = DataRows.Try(drw, "Nota")
                Dim notaDescricao As String = DataRows.Try(drw, "NotaDescricao")
                Dim notaPositiva As Boolean = DataRows.Try(Of Boolean)(drw, "NotaPositiva", False)

                ' Discipline, option group and type form the discipline key, and its JSON goes
                ' into each record's Disciplina field.
                Dim disciplina As New DTODisciplina(idDisciplinaBase, IDGrupoOpcaoDisciplinar, IdTipoDisciplina)

                ' Only the first row of a note line creates API records. Later rows of the same
                ' line go straight to synthesis handling.
                If primeiraLinha Then
                Dim at As New MilaLia.Avaliacoes.V3.Avaliacao
                ' Every note line adds both a proposal record and a grade record, even when only
                ' one of them, or neither, holds a value. The line may have been kept for its
                ' synthesis alone.
                at.Actividade = TiposDeAvaliacaoAPI.Proposta.ToString
                ' Aluno and Ano are sent as text in these records, while the descriptive note
                ' below takes them as integers.
                at.Aluno = idAluno.ToString
                at.Ano = idNivel.ToString
                at.AnoLectivo = anoLetivo
                at.AplicacaoOrigem = AppItem.NOTUMWEB
                ' Data is the moment of migration, not a date taken from the source row.
                at.Data = Date.Now
                at.Disciplina = disciplina.ToJson
                at.Escola = 1
                ' Momento holds the intercalar period Id, which replaces the term number that was
                ' part of the column name.
                at.Momento = idPeriodo
                ' The proposal takes the NotaProposta columns. The grade record below takes the
                ' Nota columns of the same row.
                at.NotaValor = notaP_Proposta
                at.NotaDescricao = notaP_PropostaDescricao
                at.Professor = ""
                at.Turma = idTurma
                ' The first argument is the constant 5 here, while Migra passes the scale type
                ' read from DistribuicaoCurricular. The returned pair fills MinimoBase100 from
                ' Item1 and MaximoBase100 from Item2.
                Dim regraConversao = TipoAvaliacaoService.GetMinimoBase100_MaximoBase100(5, notaP_Proposta, notaP_PropostaPositiva)
                at.MinimoBase100 = regraConversao.Item1
                at.MaximoBase100 = regraConversao.Item2
                avaliacoesInsert.Add(at)

                Dim atNota As New MilaLia.Avaliacoes.V3.Avaliacao
                atNota.Actividade = TiposDeAvaliacaoAPI.Avaliacao.ToString
                atNota.Aluno = idAluno.ToString
                atNota.Ano = idNivel.ToString
                atNota.AnoLectivo = anoLetivo
                atNota.AplicacaoOrigem = AppItem.NOTUMWEB
                atNota.Data = Date.Now
                atNota.Disciplina = disciplina.ToJson
                atNota.Escola = 1
                atNota.Momento = idPeriodo
                atNota.NotaValor = notaP
                atNota.NotaDescricao = notaPDescricao
                atNota.Professor = ""
                atNota.Turma = idTurma
                ' The grade's conversion uses its own value and positive flag, so proposal and
                ' grade can get different base-100 ranges.
                Dim regraConversaoNota = TipoAvaliacaoService.GetMinimoBase100_MaximoBase100(5, notaP, notaPPositiva)
                atNota.MinimoBase100 = regraConversaoNota.Item1
                atNota.MaximoBase100 = regraConversaoNota.Item2
                avaliacoesInsert.Add(atNota)

                Dim atDescritiva As New MilaLia.Avaliacoes.V3.AvaliacaoDescritiva
                atDescritiva.Aluno = idAluno
                atDescritiva.Ano = idNivel
                atDescritiva.AnoLectivo = anoLetivo
                atDescritiva.Disciplina = disciplina.ToJson
                atDescritiva.Turma = idTurma
                atDescritiva.Professor = ""
                atDescritiva.Actividade = 2
                atDescritiva.Momento = idPeriodo
                atDescritiva.Descricao = adNota
                ' Descriptive notes are written at once, one call per note line. Grades and syntheses
                ' wait for the class's batch saves after the loop.
                apiService.GravarAvaliacaoDescritiva(atDescritiva, True)

                ' A null alinea reads as 0 and adds no record. Otherwise NotaValor holds the
                ' alinea Id and NotaDescricao its Valor, which costs one read per note line.
                If idAlinea > 0 Then
                    ' Loads the alinea row by its Id so its Valor can go into NotaDescricao.
                    Dim ta = New TabelaAvaliacaoAlinea(idAlinea)

                    Dim av As New MilaLia.Avaliacoes.V3.Avaliacao
                    av.Actividade = TiposDeAvaliacaoAPI.AvaliacaoAlinea.ToString
                    av.Aluno = idAluno.ToString
                    av.Ano = idNivel.ToString
                    av.AnoLectivo = anoLetivo
                    av.AplicacaoOrigem = AppItem.NOTUMWEB
                    av.Data = Date.Now
                    av.Disciplina = disciplina.ToJson
                    av.Escola = 1
                    av.Momento = idPeriodo
                    av.NotaValor = idAlinea
                    av.NotaDescricao = ta.Valor
                    av.Professor = ""
                    av.Turma = idTurma
                    avaliacoesInsert.Add(av)
                End If
                End If

                ' Runs on every row, repeated rows included, and loads the LinhaMatriculaNota of
                ' the enrolment line. Its Pk is the target of both synthesis copies, and a Pk of 0
                ' skips both.
                Dim ln As New LinhaMatriculaNota(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, idLinhaMatricula)
                ' An Integer tested by If counts as True when nonzero. This branch runs only for
                ' rows that joined a domain synthesis, and only when the LinhaMatriculaNota was
                ' found.
                If idsinteseDominio Then
                    If ln.Pk_LinhaMatriculaNota Then
                        'tenho que guardar a sintese

                        Dim spsd As New ProfessorSintesesDominiosAvaliacao()
                        ' The copy points at the LinhaMatriculaNota record and stores the
                        ' intercalar period Id. It goes into the synthesis type that Migra reads
                        ' for end-of-term data.
                        spsd.Fk_LinhaMatriculaNota = ln.Pk_LinhaMatriculaNota
                        spsd.Fk_AreaParametroCurriculoDisciplina = idADP
                        spsd.Fk_Avaliacao = idAvaTotal
                        spsd.Nota = nota
                        spsd.NotaDescricao = notaDescricao
                        spsd.NotaPositiva = notaPositiva
                        spsd.Periodo = idPeriodo
                        scSinteses.Add(spsd)
                    End If
                End If


                ' One query per row. Each old intercalar line synthesis of term numPeriodo is copied
                ' with the new period Id onto the end-of-term note line.
                Dim scLinhaSinteses = New ProfessorSintesesAvaliacaoIntercalarCollection().Where(ProfessorSintesesAvaliacaoIntercalar.Columns.Fk_LinhaMatriculaNotasIntercalares, idLinhaMatriculaNota).Where(ProfessorSintesesAvaliacaoIntercalar.Columns.Periodo, numPeriodo).Load().GetList()
                ' The lookup above runs on every row, but its result is used only on a note line's
                ' first row and only when a LinhaMatriculaNota exists.
                If primeiraLinha AndAlso ln.Pk_LinhaMatriculaNota Then
                    For Each spl As ProfessorSintesesAvaliacaoIntercalar In scLinhaSinteses
                        Dim spnew As New ProfessorSintesesAvaliacao()
                        spnew.Fk_LinhaMatriculaNota = ln.Pk_LinhaMatriculaNota
                        spnew.Periodo = idPeriodo
                        spnew.Fk_ParametroCurriculoDisciplina = spl.Fk_ParametroCurriculoDisciplina
                        spnew.Nota = spl.Nota
                        spnew.NotaDescricao = spl.NotaDescricao
                        spnew.NotaPositiva = spl.NotaPositiva
                        scAvaliacao.Add(spnew)
                    Next
                End If

            Next


            ' Saves run per class after its rows, in this order: line syntheses, domain syntheses,
            ' then the grade batch. Descriptive notes were already written inside the loop.
            scAvaliacao.BatchSave()
            scSinteses.BatchSave()
            apiService.GravarAvaliacoes(avaliacoesInsert)

            'Aqui conjunto com esta função migraria apenas os dados de um dado periodo.. passando a estrutura para e nova para o semestre informadom
            'devido a estrutura antiga nos prof sinteses por aluno servir para soros os periodos normalmente vamos apprenes migrar os campos de texto desta tabela


            Dim dtEp = SQL.Q(BdItem.EnsinoBasico, "select FK_Matricula, ApreciacaoGlobal, MedidasApoio, PK_Turma from M_Turma join M_Matricula on PK_Turma = FK_Turma join m_EquipaPedagogicaSintesesIntercalares on PK_Matricula = FK_Matricula where Periodo = @numPeriodo and pk_turma = @idturma", SQL.Parameter("numPeriodo", numPeriodo), SQL.Parameter("idturma", idTurma))
            ' The term's team syntheses are read from the intercalar table and copied per
            ' enrolment with the intercalar period Id. Only global appreciation and support
            ' measures carry over.
            Dim col As New EquipaPedagogicaSinteseCollection
            For Each dr As DataRow In dtEp.Rows
                Dim idmatricula = DataRows.Try(dr, "FK_Matricula", 0)
                Dim ApreciacaoGlobal As String = DataRows.Try(dr, "ApreciacaoGlobal")
                Dim MedidasApoio As String = DataRows.Try(dr, "MedidasApoio")

                Dim cursemestres As New EquipaPedagogicaSintese
                cursemestres.Fk_Matricula = idmatricula
                cursemestres.ApreciacaoGlobal = ApreciacaoGlobal
                cursemestres.MedidasApoio = MedidasApoio
                cursemestres.Periodo = idPeriodo
                col.Add(cursemestres)
            Next

            col.BatchSave()

            ' Parameter notes are matched on MomentoAvaliacao equal to the term number and
            ' rewritten with the period Id in MomentoAvaliacao.
            Dim dtParametros = SQL.Q(BdItem.EnsinoBasico, "select FK_ParametroAvaliacao, Parametro, FK_Matricula, MomentoAvaliacao, FK_Nota, Nota, NotaDescricao, NotaPositiva, PK_Turma from M_Turma join M_Matricula on PK_Turma = FK_Turma join M_ParametroAvaliacaoNotaIntercalar on PK_Matricula = FK_Matricula where MomentoAvaliacao = @numPeriodo and pk_turma = @idturma", SQL.Parameter("numPeriodo", numPeriodo), SQL.Parameter("idturma", idTurma))
            Dim pc As New ParametroAvaliacaoNotumCollection
            For Each dr As DataRow In dtParametros.Rows
                Dim idparametro As Integer = DataRows.Try(dr, "FK_ParametroAvaliacao", 0)
                Dim parametro As String = DataRows.Try(dr, "Parametro")
                Dim idMatr As Integer = DataRows.Try(dr, "FK_Matricula", 0)
                Dim Nota As String = DataRows.Try(dr, "Nota")
                Dim NotaDescricao As String = DataRows.Try(dr, "NotaDescricao")
                Dim NotaPositiva As Boolean = DataRows.Try(Of Boolean)(dr, "NotaPositiva", False)

                Dim p As New ParametroAvaliacaoNotum
                p.Fk_ParametroAvaliacao = idparametro
                p.Fk_Matricula = idMatr
                p.Parametro = parametro
                p.Nota = Nota
                p.NotaDescricao = NotaDescricao
                p.NotaPositiva = NotaPositiva
                p.MomentoAvaliacao = idPeriodo
                pc.Add(p)
            Next
            ' All parameter notes of the class go in one batch.
            pc.BatchSave()

            ' Planned and given class counts per enrolment come from the intercalar table and are
            ' saved one row at a time with Save, not batched.
            Dim dtPrevistasDadas = SQL.Q(BdItem.EnsinoBasico, "select P_PrevistasDadasPrePriCicloIntercalares.* from M_Matricula join P_PrevistasDadasPrePriCicloIntercalares on PK_Matricula = FK_Matricula where FK_Turma = @idturma and Periodo = @numPeriodo", SQL.Parameter("idturma", idTurma), SQL.Parameter("numPeriodo", numPeriodo))
            For Each dr As DataRow In dtPrevistasDadas.Rows
                Dim idmatricula As Integer = DataRows.Try(dr, PrevistasDadasPrePriCicloIntercalare.Columns.Fk_Matricula, 0)

                Dim aulasPrevistas As Integer = DataRows.Try(dr, PrevistasDadasPrePriCicloIntercalare.Columns.AulasPrevistas, 0)
                Dim aulasDadas As Integer = DataRows.Try(dr, PrevistasDadasPrePriCicloIntercalare.Columns.AulasDadas, 0)

                Dim semPreviDadas As New PrevistasDadasPrePriCiclo
                semPreviDadas.Fk_Matricula = idmatricula
                semPreviDadas.AulasPrevistas = aulasPrevistas
                semPreviDadas.AulasDadas = aulasDadas
                semPreviDadas.Periodo = idPeriodo
                semPreviDadas.Save()
            Next

            ' Counts per enrolment line follow the same pattern, keyed by FK_LinhaMatricula.
            Dim dtPrevistasDadasCurriculares = SQL.Q(BdItem.EnsinoBasico, "select P_PrevistasDadasIntercalares.* from M_Matricula join M_LinhaMatricula on PK_Matricula = FK_Matricula join P_PrevistasDadasIntercalares on PK_LinhaMatricula = FK_LinhaMatricula where FK_Turma = @idturma and Periodo = @numPeriodo", SQL.Parameter("idturma", idTurma), SQL.Parameter("numPeriodo", numPeriodo))
            For Each dr As DataRow In dtPrevistasDadasCurriculares.Rows
                Dim idlinhaMatricula As Integer = DataRows.Try(dr, PrevistasDadasIntercalare.Columns.Fk_LinhaMatricula, 0)

                Dim aulasPrevistas As Integer = DataRows.Try(dr, PrevistasDadasIntercalare.Columns.AulasPrevistas, 0)
                Dim aulasDadas As Integer = DataRows.Try(dr, PrevistasDadasIntercalare.Columns.AulasDadas, 0)

                Dim pd As New PrevistasDada
                pd.Fk_LinhaMatricula = idlinhaMatricula
                pd.Periodo = idPeriodo
                pd.AulasDadas = aulasDadas
                pd.AulasPrevistas = aulasPrevistas
                pd.Save()
            Next
        Next
    End Sub

    ''' <summary>
    ''' Copies one term's end-of-term values for the given classes into the non-intercalar period
    ''' numbered numPeriodoDestino. It follows MigraIntercalar step by step, with three differences:
    ''' it reads M_LinhaMatriculaNotas and the end-of-term synthesis, team, parameter and count
    ''' tables; it targets the period itself, not an intercalar child; and it takes the conversion
    ''' scale per row from the curricular matrix.
    ''' </summary>
    Private Sub Migra(numPeriodo As Integer, numPeriodoDestino As Integer, lIdTurmas As List(Of Integer), anoLetivo As Integer)
        ' Same shape as the intercalar query, with the note and synthesis tables swapped and
        ' pk_matrizcurricular added for the scale lookup. The isnull fallback again keeps note
        ' lines without domain syntheses.
        Dim sqlTemplate As String = "   select pk_matrizcurricular, pk_turma,
   M_Matricula.FK_Aluno,
   M_Matricula.FK_Nivel,
   lmni.PK_LinhaMatriculaNota,
	lmni.FK_LinhaMatricula, 
	lmni.FK_Alinea{0}Periodo, 
	lmni.Nota{0}P,
lmni.Nota{0}PDescricao,
lmni.Nota{0}PFantasia,
lmni.Nota{0}PPositiva, 
	lmni.NotaProposta{0}P,
	lmni.NotaProposta{0}PDescricao,
	lmni.NotaProposta{0}PFantasia,
	lmni.NotaProposta{0}PPositiva,
	lmni.Sintese{0}Periodo,
	pp.*,  
 FK_Disciplina, FK_GrupoOpcaoDisciplinar, Fk_TipoDisciplina from M_Turma
join M_Matricula on PK_Turma = FK_Turma
join M_LinhaMatricula on PK_Matricula = FK_Matricula
join M_OfertaTurno on fk_ofertaturno = pk_ofertaturno 
join m_ofertacurricular oc on FK_OfertaCurricular = PK_OfertaCurricular
join C_MatrizCurricular on oc.FK_MatrizCurricular = PK_MatrizCurricular
left join C_CorrespondenciaTipoDisciplinasSecundario cc on PK_MatrizCurricular = cc.Fk_MatrizCurricular
join M_LinhaMatriculaNotas lmni on PK_LinhaMatricula = FK_LinhaMatricula
left join P_ProfessorSintesesDominiosAvaliacao pp on PK_LinhaMatriculaNota = pp.FK_LinhaMatriculaNota
where pk_turma in ({1})
and
isnull(pp.Periodo, {0}) = @numPeriodo
and (
	lmni.FK_Alinea{0}Periodo is not null
or
	lmni.Nota{0}P is not null
or
   lmni.Nota{0}PDescricao is not null
or
   lmni.Nota{0}PFantasia is not null
or
   lmni.Nota{0}PPositiva is not null
or
	lmni.NotaProposta{0}P is not null
or
	lmni.NotaProposta{0}PDescricao is not null
or
	lmni.NotaProposta{0}PFantasia is not null
or
	lmni.NotaProposta{0}PPositiva is not null
or
	lmni.Sintese{0}Periodo is not null
or
	pp.Nota is not null
or
	pp.NotaDescricao is not null
or
	pp.NotaPositiva is not null)"


        Dim sql1 = String.Format(sqlTemplate, numPeriodo.ToString(), lIdTurmas.ToCsv())

        ' One query serves all classes, split per class by DataTable.Select below.
        Dim dt = SQL.Q(BdItem.EnsinoBasico, sql1, SQL.Parameter("numPeriodo", numPeriodo.ToString()))

        Dim _service = New DadosExtraTurmaService
        For Each idTurma In lIdTurmas


            Dim cnf = _service.Get(Of DataStructRegular.ConfigTurmaAvaliacaoSemestres)(idTurma)
            If cnf Is Nothing Then Continue For
            If cnf.Periodos Is Nothing OrElse cnf.Periodos.Any = False Then
                Continue For

            End If

            ' There is no intercalar step here. The Id of the first non-intercalar period with
            ' that PeriodoClassico is the target, whatever its dates.
            Dim periodo = cnf.Periodos.FirstOrDefault(Function(x) x.Intercalar = False AndAlso x.PeriodoClassico = numPeriodoDestino)

            If periodo Is Nothing Then
                Continue For
            End If

            Dim idPeriodo As Integer = periodo.Id

            Dim drs() As DataRow = dt.Select("pk_turma = " & idTurma)

            Dim scSinteses As New ProfessorSintesesDominiosAvaliacaoCollection
            Dim scAvaliacao As New ProfessorSintesesAvaliacaoCollection


            Dim apiService As New MilaLia.Avaliacoes.V3.API(EnsinoBasico.UtilService.BuildBySubSonic("", "", 255), AppItem.NOTUMWEB)
            ' Same once-per-note-line guard as in MigraIntercalar, keyed here by
            ' PK_LinhaMatriculaNota.
            Dim linhasMigradas As New HashSet(Of Integer)

            Dim avaliacoesInsert = New List(Of MilaLia.Avaliacoes.V3.Avaliacao)

            Dim sNumPeriodo As String = numPeriodo.ToString
            For Each drw In drs

                Dim idAluno As Integer = DataRows.Try(drw, "FK_Aluno", 0)
                Dim idNivel As Integer = DataRows.Try(drw, "FK_Nivel", 0)

                Dim idDisciplinaBase As Integer = DataRows.Try(drw, "FK_Disciplina", 0)
                Dim IDGrupoOpcaoDisciplinar As Integer = DataRows.Try(drw, "FK_GrupoOpcaoDisciplinar", 0)
                Dim IdTipoDisciplina As Integer = DataRows.Try(drw, "Fk_TipoDisciplina", 0)


                Dim idLinhaMatriculaNota As Integer = DataRows.Try(drw, "PK_LinhaMatriculaNota", 0)
                Dim primeiraLinha As Boolean = linhasMigradas.Add(idLinhaMatriculaNota)
                Dim idLinhaMatricula As Integer = DataRows.Try(drw, "FK_LinhaMatricula", 0)


                Dim idAlinea As Integer = DataRows.Try(drw, String.Format("FK_Alinea{0}Periodo", sNumPeriodo), 0)


                Dim notaP As String = DataRows.Try(drw, String.Format("Nota{0}P", sNumPeriodo))
                Dim notaPDescricao As String = DataRows.Try(drw, String.Format("Nota{0}PDescricao", sNumPeriodo))
                Dim notaPFantasia As String = DataRows.Try(drw, String.Format("Nota{0}PFantasia", sNumPeriodo))
                Dim notaPPositiva As Boolean = DataRows.Try(Of Boolean)(drw, String.Format("Nota{0}PPositiva", sNumPeriodo), False)

                Dim notaP_Proposta As String = DataRows.Try(drw, String.Format("NotaProposta{0}P", sNumPeriodo))
                Dim notaP_PropostaDescricao As String = DataRows.Try(drw, String.Format("NotaProposta{0}PDescricao", sNumPeriodo))
                Dim notaP_PropostaFantasia As String = DataRows.Try(drw, String.Format("NotaProposta{0}PFantasia", sNumPeriodo))
                Dim notaP_PropostaPositiva As Boolean = DataRows.Try(Of Boolean)(drw, String.Format("NotaProposta{0}PPositiva", sNumPeriodo), False)


                Dim adNota = DataRows.Try(drw, String.Format("Sintese{0}Periodo", sNumPeriodo))


                ' The end-of-term synthesis Id. Zero means the left join found none.
                Dim idsinteseDominio As Integer = DataRows.Try(drw, "PK_ProfessorSinteseDominioAvaliacao", 0)
                Dim idADP As Integer = DataRows.Try(drw, "FK_AreaParametroCurriculoDisciplina", 0)
                Dim idAvaTotal As Integer = DataRows.Try(drw, "FK_Avaliacao", 0)
                Dim nota As String = DataRows.Try(drw, "Nota")
                Dim notaDescricao As String = DataRows.Try(drw, "NotaDescricao")
                Dim notaPositiva As Boolean = DataRows.Try(Of Boolean)(drw, "NotaPositiva", False)

                ' One DistribuicaoCurricular load per row, by the row's matrix Id, gives
                ' Fk_TipoAvaliacao. The two conversions below take it as their first argument.
                Dim id_MatrizCurricular As Integer = DataRows.Try(drw, "pk_matrizcurricular", 0)
                Dim tipoAvaliacaoMC = New DALENSINOBASICO.DistribuicaoCurricular(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_MatrizCurricular, id_MatrizCurricular)
                Dim idTipoEscalaAvaliacao As Integer = tipoAvaliacaoMC.Fk_TipoAvaliacao

                Dim disciplina As New DTODisciplina(idDisciplinaBase, IDGrupoOpcaoDisciplinar, IdTipoDisciplina)

                If primeiraLinha Then
                Dim at As New MilaLia.Avaliacoes.V3.Avaliacao
                at.Actividade = TiposDeAvaliacaoAPI.Proposta.ToString
                at.Aluno = idAluno.ToString
                at.Ano = idNivel.ToString
                at.AnoLectivo = anoLetivo
                at.AplicacaoOrigem = AppItem.NOTUMWEB
                at.Data = Date.Now
                at.Disciplina = disciplina.ToJson
                at.Escola = 1
                at.Momento = idPeriodo
                at.NotaValor = notaP_Proposta
                at.NotaDescricao = notaP_PropostaDescricao
                at.Professor = ""
                at.Turma = idTurma
                ' Proposal and grade share the scale type but each passes its own value and
                ' positive flag.
                Dim regraConversao = TipoAvaliacaoService.GetMinimoBase100_MaximoBase100(idTipoEscalaAvaliacao, notaP_Proposta, notaP_PropostaPositiva)
                at.MinimoBase100 = regraConversao.Item1
                at.MaximoBase100 = regraConversao.Item2
                avaliacoesInsert.Add(at)

                Dim atNota As New MilaLia.Avaliacoes.V3.Avaliacao
                atNota.Actividade = TiposDeAvaliacaoAPI.Avaliacao.ToString
                atNota.Aluno = idAluno.ToString
                atNota.Ano = idNivel.ToString
                atNota.AnoLectivo = anoLetivo
                atNota.AplicacaoOrigem = AppItem.NOTUMWEB
                atNota.Data = Date.Now
                atNota.Disciplina = disciplina.ToJson
                atNota.Escola = 1
                atNota.Momento = idPeriodo
                atNota.NotaValor = notaP
                atNota.NotaDescricao = notaPDescricao
                atNota.Professor = ""
                atNota.Turma = idTurma
                Dim regraConversaoNota = TipoAvaliacaoService.GetMinimoBase100_MaximoBase100(idTipoEscalaAvaliacao, notaP, notaPPositiva)
                atNota.MinimoBase100 = regraConversaoNota.Item1
                atNota.MaximoBase100 = regraConversaoNota.Item2
                avaliacoesInsert.Add(atNota)

                Dim atDescritiva As New MilaLia.Avaliacoes.V3.AvaliacaoDescritiva
                atDescritiva.Aluno = idAluno
                atDescritiva.Ano = idNivel
                atDescritiva.AnoLectivo = anoLetivo
                atDescritiva.Disciplina = disciplina.ToJson
                atDescritiva.Turma = idTurma
                atDescritiva.Professor = ""
                atDescritiva.Actividade = 2
                atDescritiva.Momento = idPeriodo
                atDescritiva.Descricao = adNota
                ' Descriptive notes are written at once, one call per note line, as in
                ' MigraIntercalar.
                apiService.GravarAvaliacaoDescritiva(atDescritiva, True)

                If idAlinea > 0 Then
                    Dim ta = New TabelaAvaliacaoAlinea(idAlinea)

                    Dim av As New MilaLia.Avaliacoes.V3.Avaliacao
                    av.Actividade = TiposDeAvaliacaoAPI.AvaliacaoAlinea.ToString
                    av.Aluno = idAluno.ToString
                    av.Ano = idNivel.ToString
                    av.AnoLectivo = anoLetivo
                    av.AplicacaoOrigem = AppItem.NOTUMWEB
                    av.Data = Date.Now
                    av.Disciplina = disciplina.ToJson
                    av.Escola = 1
                    av.Momento = idPeriodo
                    av.NotaValor = idAlinea
                    av.NotaDescricao = ta.Valor
                    av.Professor = ""
                    av.Turma = idTurma
                    avaliacoesInsert.Add(av)
                End If
                End If

                ' Source and target note lines come from the same table here. New domain syntheses
                ' attach to the LinhaMatriculaNota of the enrolment line with the semester period
                ' Id. The source rows, which carry the term number, are not changed by this code.
                Dim ln As New LinhaMatriculaNota(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, idLinhaMatricula)
                If idsinteseDominio Then
                    If ln.Pk_LinhaMatriculaNota Then
                        'tenho que guardar a sintese

                        Dim spsd As New ProfessorSintesesDominiosAvaliacao()
                        spsd.Fk_LinhaMatriculaNota = ln.Pk_LinhaMatriculaNota
                        spsd.Fk_AreaParametroCurriculoDisciplina = idADP
                        spsd.Fk_Avaliacao = idAvaTotal
                        spsd.Nota = nota
                        spsd.NotaDescricao = notaDescricao
                        spsd.NotaPositiva = notaPositiva
                        spsd.Periodo = idPeriodo
                        scSinteses.Add(spsd)
                    End If
                End If


                ' The lookup filters by note line and by the old term number in Periodo, and reads
                ' the same collection type it then adds to. Only syntheses of numPeriodo for that
                ' line are copied into the new period.
                Dim scLinhaSinteses = New ProfessorSintesesAvaliacaoCollection().Where(ProfessorSintesesAvaliacao.Columns.Fk_LinhaMatriculaNota, idLinhaMatriculaNota).Where(ProfessorSintesesAvaliacao.Columns.Periodo, numPeriodo).Load().GetList()
                ' The copies are new objects carrying idPeriodo, so saving them adds records
                ' beside the term-numbered ones.
                If primeiraLinha AndAlso ln.Pk_LinhaMatriculaNota Then
                    For Each spl As ProfessorSintesesAvaliacao In scLinhaSinteses
                        Dim spnew As New ProfessorSintesesAvaliacao()
                        spnew.Fk_LinhaMatriculaNota = ln.Pk_LinhaMatriculaNota
                        spnew.Periodo = idPeriodo
                        spnew.Fk_ParametroCurriculoDisciplina = spl.Fk_ParametroCurriculoDisciplina
                        spnew.Nota = spl.Nota
                        spnew.NotaDescricao = spl.NotaDescricao
                        spnew.NotaPositiva = spl.NotaPositiva
                        scAvaliacao.Add(spnew)
                    Next
                End If

            Next


            ' Same order as in MigraIntercalar: line syntheses, domain syntheses, then the API
            ' grade batch.
            scAvaliacao.BatchSave()
            scSinteses.BatchSave()
            apiService.GravarAvaliacoes(avaliacoesInsert)

            'Aqui conjunto com esta função migraria apenas os dados de um dado periodo.. passando a estrutura para e nova para o semestre informadom
            'devido a estrutura antiga nos prof sinteses por aluno servir para soros os periodos normalmente vamos apprenes migrar os campos de texto desta tabela


            Dim dtEp = SQL.Q(BdItem.EnsinoBasico, "select FK_Matricula, ApreciacaoGlobal, MedidasApoio, PK_Turma from M_Turma join M_Matricula on PK_Turma = FK_Turma join m_EquipaPedagogicaSinteses on PK_Matricula = FK_Matricula where Periodo = @numPeriodo and pk_turma = @idturma", SQL.Parameter("numPeriodo", numPeriodo), SQL.Parameter("idturma", idTurma))
            ' End-of-term team syntheses from m_EquipaPedagogicaSinteses are copied per enrolment,
            ' with the semester period Id in Periodo.
            Dim col As New EquipaPedagogicaSinteseCollection
            For Each dr As DataRow In dtEp.Rows
                Dim idmatricula = DataRows.Try(dr, "FK_Matricula", 0)
                Dim ApreciacaoGlobal As String = DataRows.Try(dr, "ApreciacaoGlobal")
                Dim MedidasApoio As String = DataRows.Try(dr, "MedidasApoio")

                Dim cursemestres As New EquipaPedagogicaSintese
                cursemestres.Fk_Matricula = idmatricula
                cursemestres.ApreciacaoGlobal = ApreciacaoGlobal
                cursemestres.MedidasApoio = MedidasApoio
                cursemestres.Periodo = idPeriodo
                col.Add(cursemestres)
            Next

            col.BatchSave()

            ' Parameter notes from M_ParametroAvaliacaoNota whose MomentoAvaliacao equals the term
            ' number are rewritten with the period Id.
            Dim dtParametros = SQL.Q(BdItem.EnsinoBasico, "select FK_ParametroAvaliacao, Parametro, FK_Matricula, MomentoAvaliacao, FK_Nota, Nota, NotaDescricao, NotaPositiva, PK_Turma from M_Turma join M_Matricula on PK_Turma = FK_Turma join M_ParametroAvaliacaoNota on PK_Matricula = FK_Matricula where MomentoAvaliacao = @numPeriodo and pk_turma = @idturma", SQL.Parameter("numPeriodo", numPeriodo), SQL.Parameter("idturma", idTurma))
            Dim pc As New ParametroAvaliacaoNotumCollection
            For Each dr As DataRow In dtParametros.Rows
                Dim idparametro As Integer = DataRows.Try(dr, "FK_ParametroAvaliacao", 0)
                Dim parametro As String = DataRows.Try(dr, "Parametro")
                Dim idMatr As Integer = DataRows.Try(dr, "FK_Matricula", 0)
                Dim Nota As String = DataRows.Try(dr, "Nota")
                Dim NotaDescricao As String = DataRows.Try(dr, "NotaDescricao")
                Dim NotaPositiva As Boolean = DataRows.Try(Of Boolean)(dr, "NotaPositiva", False)

                Dim p As New ParametroAvaliacaoNotum
                p.Fk_ParametroAvaliacao = idparametro
                p.Parametro = parametro
                p.Fk_Matricula = idMatr
                p.Nota = Nota
                p.NotaDescricao = NotaDescricao
                p.NotaPositiva = NotaPositiva
                p.MomentoAvaliacao = idPeriodo
                pc.Add(p)
            Next
            pc.BatchSave()

            ' Rows read from P_PrevistasDadasPrePriCiclo with the term number are saved as new
            ' PrevistasDadasPrePriCiclo objects carrying the period Id, one Save each.
            Dim dtPrevistasDadas = SQL.Q(BdItem.EnsinoBasico, "select P_PrevistasDadasPrePriCiclo.* from M_Matricula join P_PrevistasDadasPrePriCiclo on PK_Matricula = FK_Matricula where FK_Turma = @idturma and Periodo = @numPeriodo", SQL.Parameter("idturma", idTurma), SQL.Parameter("numPeriodo", numPeriodo))
            For Each dr As DataRow In dtPrevistasDadas.Rows
                Dim idmatricula As Integer = DataRows.Try(dr, PrevistasDadasPrePriCiclo.Columns.Fk_Matricula, 0)
                Dim aulasPrevistas As Integer = DataRows.Try(dr, PrevistasDadasPrePriCiclo.Columns.AulasPrevistas, 0)
                Dim aulasDadas As Integer = DataRows.Try(dr, PrevistasDadasPrePriCiclo.Columns.AulasDadas, 0)

                Dim semPreviDadas As New PrevistasDadasPrePriCiclo
                semPreviDadas.Fk_Matricula = idmatricula
                semPreviDadas.AulasPrevistas = aulasPrevistas
                semPreviDadas.AulasDadas = aulasDadas
                semPreviDadas.Periodo = idPeriodo
                semPreviDadas.Save()
            Next

            ' Counts per enrolment line from P_PrevistasDadas follow the same pattern, keyed by
            ' FK_LinhaMatricula.
            Dim dtPrevistasDadasCurriculares = SQL.Q(BdItem.EnsinoBasico, "select P_PrevistasDadas.* from M_Matricula join M_LinhaMatricula on PK_Matricula = FK_Matricula join P_PrevistasDadas on PK_LinhaMatricula = FK_LinhaMatricula where FK_Turma = @idturma and Periodo = @numPeriodo", SQL.Parameter("idturma", idTurma), SQL.Parameter("numPeriodo", numPeriodo))
            For Each dr As DataRow In dtPrevistasDadasCurriculares.Rows
                Dim idlinhaMatricula As Integer = DataRows.Try(dr, PrevistasDada.Columns.Fk_LinhaMatricula, 0)
                Dim aulasPrevistas As Integer = DataRows.Try(dr, PrevistasDada.Columns.AulasPrevistas, 0)
                Dim aulasDadas As Integer = DataRows.Try(dr, PrevistasDada.Columns.AulasDadas, 0)

                Dim pd As New PrevistasDada
                pd.Fk_LinhaMatricula = idlinhaMatricula
                pd.Periodo = idPeriodo
                pd.AulasDadas = aulasDadas
                pd.AulasPrevistas = aulasPrevistas
                pd.Save()
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds the semester evaluation config for every class of a year from its term-based
    ''' ConfigAvaliacoes entry. A class is left alone if it already has ConfigAvaliacoesSemestres,
    ''' lacks ConfigAvaliacoes, or fails to parse, so a rerun touches only classes not yet
    ''' converted.
    ''' </summary>
    Public Shared Sub MigradorDeConfguracoesTurma(anoLetivo As Integer)

        Dim org = DataAcessFactorys.OrganizacaoFactory.GetByAnoLetivo(anoLetivo)
        Dim colegio = org.FirstOrDefault(Function(x) x.Tipo = Organizacao.TipoOrganizacao.Colegio)
        ' Without a Colegio organization for the year, nothing is written.
        If colegio Is Nothing Then Return

        ' The template shared by all classes holds the colegio's periods, intercalar ones
        ' included, and an empty ConfigExtra list.
        Dim nc As New DataStructRegular.ConfigTurmaAvaliacaoSemestres()
        nc.IdOrganizacao = colegio.ID
        nc.Periodos = DataAcessFactorys.OrganizacaoFactory.GetAllPeriodos(New List(Of Integer) From {colegio.Id})
        nc.ConfigExtra = New List(Of DataStructRegular.ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos)

        If colegio IsNot Nothing Then
            ' Every class of the year is read together with its raw dadosextra text.
            Dim dt = SQL.Q(BdItem.EnsinoBasico, "select pk_turma, dadosextra from m_turma where anolectivo = @anoLetivo", SQL.Parameter("anoLetivo", anoLetivo))

            Dim lSql As New List(Of String)
            For Each dr As DataRow In dt.Rows
                Dim idTurma As Integer = DataRows.Try(dr, "Pk_Turma", 0)
                Dim dadosExtra As String = DataRows.Try(dr, "DadosExtra")

                ' dadosextra is parsed as a flat string-to-string map. A Nothing result skips the
                ' class.
                Dim dadosExtraDic = dadosExtra.FromJson(Of Dictionary(Of String, String))
                If dadosExtraDic Is Nothing Then
                    Continue For
                End If

                ' The new key marks a class as done, which makes a second run skip it.
                If dadosExtraDic.ContainsKey("ConfigAvaliacoesSemestres") Then
                    Continue For
                End If

                If Not dadosExtraDic.ContainsKey("ConfigAvaliacoes") Then
                    Continue For
                End If

                ' The ConfigAvaliacoes value is itself JSON text. It is parsed a second time into
                ' the term-based ConfigTurmaAvaliacao.
                Dim NomeKeyAvaliacao As String = dadosExtraDic("ConfigAvaliacoes")

                Dim NomeConfig As String = NomeKeyAvaliacao

                Dim cnf = NomeConfig.FromJson(Of DataStructRegular.ConfigTurmaAvaliacao)
                If cnf Is Nothing Then
                    Continue For
                End If

                ' Each class starts from DeepClone of the template, and the loop below edits the
                ' result's periods and ConfigExtra.
                Dim ConfigActualizar = nc.DeepClone

                ' The proposal setting carries over as is. The other settings are spread over
                ' periods below.
                ConfigActualizar.UsaProposta = cnf.UsaProposta
                ' Only non-intercalar periods drive the loop. A period numbered 1, 2 or 3 takes
                ' Inicio and Fim from the matching cnf fields plus a ConfigExtra entry with its
                ' publish and lock flags. Its first intercalar child, found by
                ' IdOrganizacaoPeriodoBase, gets Fim from IntercalarNP and an entry with the
                ' intercalar flags, but its Inicio is not set. Example: period 17 numbered 2 with
                ' child 21 gets Inicio2P/Fim2P on 17, Intercalar2P as Fim of 21, and ConfigExtra
                ' entries for 17 and 21.
                For Each p As OrganizacaoPeriodo In ConfigActualizar.Periodos
                    If p.Intercalar Then
                        Continue For
                    End If

                    ' Copied into a local for the lambdas below. It equals p.Id.
                    Dim idPeriodoClassico = p.Id
                    If p.PeriodoClassico = 1 Then
                        p.Inicio = cnf.Inicio1P
                        p.Fim = cnf.Fim1P

                        ' Find-or-create keeps one ConfigExtra entry per period Id even if the
                        ' same Id comes up more than once.
                        Dim tmppRE = ConfigActualizar.ConfigExtra.FirstOrDefault(Function(x) x.IdPeriodo = idPeriodoClassico)
                        If tmppRE Is Nothing Then
                            tmppRE = New DataStructRegular.ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos
                            ConfigActualizar.ConfigExtra.Add(tmppRE)
                        End If
                        tmppRE.IdPeriodo = p.Id
                        tmppRE.Publicar = cnf.Publicar1P
                        tmppRE.Bloquear = cnf.Bloquear1P
                        tmppRE.PublicarSinteses = cnf.PublicarSinteses1P
                        tmppRE.BloquearSinteses = cnf.BloquearSinteses1P


                        ' Only the first child is updated. FirstOrDefault ignores any further
                        ' intercalar period with the same base.
                        Dim tmpP = ConfigActualizar.Periodos.FirstOrDefault(Function(x) x.IdOrganizacaoPeriodoBase = idPeriodoClassico)
                        If Not tmpP Is Nothing Then
                            tmpP.Fim = cnf.Intercalar1P

                            Dim tmpRE = ConfigActualizar.ConfigExtra.FirstOrDefault(Function(x) x.IdPeriodo = tmpP.Id)
                            If tmpRE Is Nothing Then
                                tmpRE = New DataStructRegular.ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos
                                ConfigActualizar.ConfigExtra.Add(tmpRE)
                            End If
                            tmpRE.IdPeriodo = tmpP.Id
                            tmpRE.Publicar = cnf.Publicar1PIntercalar
                            tmpRE.Bloquear = cnf.Bloquear1PIntercalar
                            tmpRE.PublicarSinteses = cnf.PublicarSintesesIntercalares1P
                            tmpRE.BloquearSinteses = cnf.BloquearSinteses1PIntercalar
                        End If
                    End If

                    ' Same steps for the second term, using the 2P fields.
                    If p.PeriodoClassico = 2 Then
                        p.Inicio = cnf.Inicio2P
                        p.Fim = cnf.Fim2P

                        Dim tmppRE = ConfigActualizar.ConfigExtra.FirstOrDefault(Function(x) x.IdPeriodo = idPeriodoClassico)
                        If tmppRE Is Nothing Then
                            tmppRE = New DataStructRegular.ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos
                            ConfigActualizar.ConfigExtra.Add(tmppRE)
                        End If
                        tmppRE.IdPeriodo = p.Id
                        tmppRE.Publicar = cnf.Publicar2P
                        tmppRE.Bloquear = cnf.Bloquear2P
                        tmppRE.PublicarSinteses = cnf.PublicarSinteses2P
                        tmppRE.BloquearSinteses = cnf.BloquearSinteses2P

                        Dim tmpP = ConfigActualizar.Periodos.FirstOrDefault(Function(x) x.IdOrganizacaoPeriodoBase = idPeriodoClassico)
                        If Not tmpP Is Nothing Then
                            tmpP.Fim = cnf.Intercalar2P

                            Dim tmpRE = ConfigActualizar.ConfigExtra.FirstOrDefault(Function(x) x.IdPeriodo = tmpP.Id)
                            If tmpRE Is Nothing Then
                                tmpRE = New DataStructRegular.ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos
                                ConfigActualizar.ConfigExtra.Add(tmpRE)
                            End If
                            tmpRE.IdPeriodo = tmpP.Id
                            tmpRE.Publicar = cnf.Publicar2PIntercalar
                            tmpRE.Bloquear = cnf.Bloquear2PIntercalar
                            tmpRE.PublicarSinteses = cnf.PublicarSintesesIntercalares2P
                            tmpRE.BloquearSinteses = cnf.BloquearSinteses2PIntercalar
                        End If

                    End If

                    ' Same steps for the third term, using the 3P fields.
                    If p.PeriodoClassico = 3 Then
                        p.Inicio = cnf.Inicio3P
                        p.Fim = cnf.Fim3P

                        Dim tmppRE = ConfigActualizar.ConfigExtra.FirstOrDefault(Function(x) x.IdPeriodo = idPeriodoClassico)
                        If tmppRE Is Nothing Then
                            tmppRE = New DataStructRegular.ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos
                            ConfigActualizar.ConfigExtra.Add(tmppRE)
                        End If
                        tmppRE.IdPeriodo = p.Id
                        tmppRE.Publicar = cnf.Publicar3P
                        tmppRE.Bloquear = cnf.Bloquear3P
                        tmppRE.PublicarSinteses = cnf.PublicarSinteses3P
                        tmppRE.BloquearSinteses = cnf.BloquearSinteses3P

                        Dim tmpP = ConfigActualizar.Periodos.FirstOrDefault(Function(x) x.IdOrganizacaoPeriodoBase = idPeriodoClassico)
                        If Not tmpP Is Nothing Then
                            tmpP.Fim = cnf.Intercalar3P

                            Dim tmpRE = ConfigActualizar.ConfigExtra.FirstOrDefault(Function(x) x.IdPeriodo = tmpP.Id)
                            If tmpRE Is Nothing Then
                                tmpRE = New DataStructRegular.ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos
                                ConfigActualizar.ConfigExtra.Add(tmpRE)
                            End If
                            tmpRE.IdPeriodo = tmpP.Id
                            tmpRE.Publicar = cnf.Publicar3PIntercalar
                            tmpRE.Bloquear = cnf.Bloquear3PIntercalar
                            tmpRE.PublicarSinteses = cnf.PublicarSintesesIntercalares3P
                            tmpRE.BloquearSinteses = cnf.BloquearSinteses3PIntercalar
                        End If

                    End If

                Next

                ' The semester config is stored as JSON text under a new key, and the
                ' ConfigAvaliacoes entry stays in the map.
                dadosExtraDic("ConfigAvaliacoesSemestres") = ConfigActualizar.ToJson()
                ' The whole map is serialized again and embedded as a string literal, with single
                ' quotes doubled so any quote in the JSON stays inside the literal. Example: a
                ' value containing it's is written as it''s.
                lSql.Add("update m_turma set dadosextra = '" + dadosExtraDic.ToJson().Replace("'", "''") + "' where pk_turma = " + idTurma.ToString)

            Next
            ' If no class needed an update, no statement is sent.
            If lSql.Count = 0 Then Return

            ' All updates go in one SQL.X call joined by semicolons, so nothing is written until
            ' every class of the year has been examined.
            SQL.X(BdItem.EnsinoBasico, String.Join(";", lSql), SQL.EmptyParam)

        End If
    End Sub
End Class
End Namespace
