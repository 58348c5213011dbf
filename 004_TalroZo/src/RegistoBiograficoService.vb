' Assembles a RegistoBiografico for one student in one course. It takes identification and
' birthplace from IdentAluno and the location lookups in GLOBAL_.UtilService, course data from
' Curso and NivelEnsino, and year averages from the student's HabilitacoesProfij row.
' LoadRegistoBiograficoHab drives the work. DaDisciplinas and DaModulos turn habilitation lines
' into UnidadesCorriculares. CriaOrdemAnos and DaAnosAnoLetivo give each school-year id an ordinal
' and an academic year. DaFaltas, DaFaltasModulos and DaAulasModulos return counts keyed by
' "#"-joined strings, and the main method must rebuild those keys with exactly the same parts and
' order.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALMISI
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.DALIDENT
Imports MilaLia.Core
Imports InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers
Imports TalroZo.EnsinoBasico

Public Class RegistoBiograficoService

    ''' <summary>
    ''' One shared UtilService instance serves the birthplace code and name lookups in
    ''' LoadRegistoBiograficoHab.
    ''' </summary>
    Private sUtil As New GLOBAL_.UtilService

    Public Shared ComponentesPraticaTecnologica As String() = New String() {"Prática", "Técnologico"}

#Region "Hab"

    'matriz > Disciplina
    'IDDisciplina,IDAno,Nome,categ,nota1,nota2,nota3
    'ofertaModular > modulo
    'IDModulo ,IDAno ,ufcd,categ,media1,media2,media3

    Private Class UnidadesCorriculares

        ''' <summary>
        ''' Holds a discipline id for rows from DaDisciplinas, but a module id (Fk_Modulo, which is
        ''' also a Cursos_Ufcd key) for rows from DaModulos.
        ''' </summary>
        Public Property IDDisciplina As Integer

        ''' <summary>
        ''' Filled from Matricula.Fk_Nivel for enrolled disciplines and from Fk_AnoEscolar for
        ''' habilitation lines. This is the key that CriaOrdemAnos and DaAnosAnoLetivo map.
        ''' </summary>
        Public Property IDAno As Integer

        Public Property Nome As String

        Public Property Categoria As String

        ''' <summary>
        ''' Nota1 and Nota2 come from the Nota1P/Nota2P period grades of an enrolment. They stay ""
        ''' for modules and for disciplines with no matching enrolment row.
        ''' </summary>
        Public Property Nota1 As String
        Public Property Nota2 As String
        ''' <summary>
        ''' Nota3 is the Valor of the linked TabelaAvaliacaoQuantitativaQualitativa, or "" when that
        ''' evaluation id is not found.
        ''' </summary>
        Public Property Nota3 As String


        Public Sub New(idDisciplina As Integer, idAno As Integer, nome As String, categoria As String, nota1 As String, nota2 As String, nota3 As String)
            Me.IDAno = idAno
            Me.IDDisciplina = idDisciplina
            Me.Nome = nome
            Me.Categoria = categoria
            Me.Nota1 = nota1
            Me.Nota2 = nota2
            Me.Nota3 = nota3
        End Sub
    End Class

    ''' <summary>
    ''' Fills sections 1 and 2 (identity, birthplace, course, averages, phone) first. It then adds
    ''' one discipline line per UnidadesCorriculares from DaDisciplinas, with type 1 and type 4
    ''' absence counts, and one module line per module, with total workload and classes attended.
    ''' Each line carries its year ordinal and academic year.
    ''' </summary>
    Function LoadRegistoBiograficoHab(idAluno As Integer, idCurso As Integer) As RegistoBiografico
        Dim res = New RegistoBiografico

        'Sections 1 and 2

        Dim dadosAluno As IdentAluno = GetIdentAluno(idAluno)
        Dim idFreguesia As Integer = dadosAluno.Id_Naturalidade
        ' A naturalidade id of 0 is still passed on, and its parish code then drives the prefix
        ' slicing below.
        Dim codFreguesia As String = sUtil.DaCodFreguesia(sUtil.TryGetValue(Of Integer)(idFreguesia, 0))
        ' The parish code is sliced by prefix: the first four characters give the municipality
        ' code and the first two the district code. Mid returns a shorter string, or "", when the
        ' code is shorter.
        Dim codConcelho As String = Mid(codFreguesia, 1, 4)
        ' A non-numeric or empty prefix becomes "0", so that the CInt on the next line does not
        ' throw for a missing or malformed parish code.
        If Not IsNumeric(codConcelho) Then codConcelho = "0"
        Dim freguesias As Dictionary(Of Integer, String) = New GLOBAL_.UtilService().Get_Freguesias(CInt(codConcelho))
        Dim codDistrito As String = Mid(codFreguesia, 1, 2)
        ' Each code is turned into its id, and each name is then looked up in the dictionary for
        ' its parent. Any id that is absent yields "" instead of throwing.
        Dim idDistrito As Integer = sUtil.DaIDDistrito(codDistrito)
        Dim idConcelho As Integer = sUtil.DaIDConcelho(codConcelho)
        Dim IdFreguesia2 As Integer = sUtil.DaIDFreguesia(codFreguesia)

        Dim dDistritos As Dictionary(Of Integer, String) = sUtil.Get_Distritos()
        Dim dConcelhos As Dictionary(Of Integer, String) = sUtil.Get_Concelhos(idDistrito)
        Dim nomeConcelho As String = If(dConcelhos.ContainsKey(idConcelho), dConcelhos(idConcelho), "")
        Dim dFreguesias As Dictionary(Of Integer, String) = sUtil.Get_Freguesias(idConcelho)
        Dim nomeFreguesia As String = If(dFreguesias.ContainsKey(IdFreguesia2), dFreguesias(IdFreguesia2), "")

        Dim dArquivos As Dictionary(Of Integer, String) = GetIdArquivoNomeArquivo()
        ' The identification archive name is looked up in the full id-to-description map, and an
        ' unknown id gives "".
        Dim nomeArquivo As String = If(dArquivos.ContainsKey(dadosAluno.Id_Arquivo), dArquivos(dadosAluno.Id_Arquivo), "")

        Dim curso As Curso = New Curso(idCurso)
        ' ExecuteSingle fetches the habilitation row for this student and course. Its Media, Paf,
        ' year averages and primary key feed every later step.
        Dim habilitacoes As HabilitacoesProfij = InovarDal.DALENSINOBASICO.DB.Select().From(HabilitacoesProfij.Schema).Where(HabilitacoesProfij.Columns.Fk_Aluno).IsEqualTo(idAluno).And(HabilitacoesProfij.Columns.Fk_Curso).IsEqualTo(idCurso).ExecuteSingle(Of HabilitacoesProfij)

        res.Nome = dadosAluno.Nome
        res.NomePai = dadosAluno.Pai
        res.NomeMae = dadosAluno.Mae
        res.FregesiaNaturalidade = nomeFreguesia
        res.ConselhoNaturalidade = nomeConcelho
        res.NumeroIdentificacao = dadosAluno.OutroDocIdent
        res.Residencia = dadosAluno.Residencia
        res.ArquivoIdentificacao = nomeArquivo
        ' The birth date is stored as a zero-padded dd/mm/yyyy-style string, not a date.
        res.DataNascimento = Dates.To_ddmmyyyy_ZeroPadded(dadosAluno.Nascimento)
        res.Curso = curso.Nome
        res.Nivel = New InovarDal.DALMISI.NivelEnsino(curso.Fk_NivelEnsino).Abreviatura
        res.Telefone = dadosAluno.TELEFONE1
        res.MediaCurso = habilitacoes.Media.ToString()
        res.PAV = habilitacoes.Paf.ToString()
        ' Keys have the form "ano#disciplina#anoLetivo#tipoFalta", and the loop below rebuilds
        ' them to read the counts.
        Dim DicFaltas = DaFaltas(idAluno, idCurso)

        'Secções 3.1-3.2  

        Dim disc As List(Of UnidadesCorriculares) = DaDisciplinas(habilitacoes.Pk_HabilitacoesProfij, idAluno, idCurso)

        ' Ranks the distinct year ids of the disciplines in ascending order. For example, ids {11,
        ' 10, 12} map to 10→1, 11→2, 12→3.
        Dim dicAnos As Dictionary(Of Integer, Integer) = CriaOrdemAnos(disc.Select(Function(x) x.IDAno).Distinct())

        ' The year 1 average is always added, even when no disciplines exist and dicAnos is empty.
        res.Medias.Add(New RegistoBiografico.MediasAnos With {.Ano = 1, .Media = habilitacoes.MediaAno1})
        ' Year 2 needs at least two distinct discipline years.
        If dicAnos.Count >= 2 Then
            res.Medias.Add(New RegistoBiografico.MediasAnos With {.Ano = 2, .Media = habilitacoes.MediaAno2})
        End If

        ' Year 3 is added only for exactly three distinct years, so four or more years still list
        ' only years 1 and 2.
        If dicAnos.Count = 3 Then
            res.Medias.Add(New RegistoBiografico.MediasAnos With {.Ano = 3, .Media = habilitacoes.MediaAno3})
        End If
        ' Maps each discipline year id to its academic year. The result is empty when the student
        ' has no matching class, and every lookup then falls back to 0.
        Dim dicAnoAnoLetivo = DaAnosAnoLetivo(idAluno, idCurso, disc.Select(Function(x) x.IDAno).Distinct.ToList)

        For Each d In disc
            Dim anoLetivo As Integer = dicAnoAnoLetivo.Try(d.IDAno, 0)
            ' Must match the key built in DaFaltas field for field. The type suffixes 1 and 4 are
            ' the only absence types that query returns.
            Dim keyFalta1 As String = d.IDAno & "#" & d.IDDisciplina & "#" & anoLetivo & "#" & 1
            Dim keyFalta4 As String = d.IDAno & "#" & d.IDDisciplina & "#" & anoLetivo & "#" & 4
            Dim totFaltas1 As Integer = DicFaltas.Try(keyFalta1, 0)
            Dim totFaltas4 As Integer = DicFaltas.Try(keyFalta4, 0)
            ' A count of zero is shown as "" rather than "0". dicAnos is indexed directly because
            ' it was built from these same discipline years, so every d.IDAno is present.
            res.Disciplinas.Add(New RegistoBiografico.LinhasDisciplinas(d.Nome, d.Categoria, d.Nota1, d.Nota2, d.Nota3, If(totFaltas1 = 0, "", totFaltas1.ToString), If(totFaltas4 = 0, "", totFaltas4.ToString), dicAnos(d.IDAno), anoLetivo))
        Next

        ''Secção 3.2

        Dim mod1 As List(Of UnidadesCorriculares) = DaModulos(habilitacoes.Pk_HabilitacoesProfij, idAluno, idCurso)
        ' Module ids are used to fetch this course's modular matrix, which supplies each module's
        ' total workload.
        Dim IdsModulos As IEnumerable(Of Integer) = mod1.Select(Function(x) x.IDDisciplina)
        Dim matrizM As MatrizModularCollection = InovarDal.DALENSINOBASICO.DB.Select().From(MatrizModular.Schema).Where(MatrizModular.Columns.Fk_Modulo).In(IdsModulos).And(MatrizModular.Columns.Fk_Curso).IsEqualTo(idCurso).ExecuteAsCollection(Of MatrizModularCollection)

        Dim mapCargaHoraria As New Dictionary(Of Integer, Integer)
        ' A module with several matrix rows in the course keeps the workload of the last row read.
        For Each m As MatrizModular In matrizM
            mapCargaHoraria(m.Fk_Modulo) = m.CargaHorariaTotal
        Next

        Dim DicAulas = DaAulasModulos(idAluno, idCurso)
        Dim DicFaltasM = DaFaltasModulos(idAluno, idCurso)

        For Each m In DaModulos(habilitacoes.Pk_HabilitacoesProfij, idAluno, idCurso)


            ' Module keys have no absence-type suffix. They must match the "ano#modulo#anoLetivo"
            ' keys from DaAulasModulos and DaFaltasModulos.
            Dim nroAulas As Integer = DicAulas.Try(m.IDAno & "#" & m.IDDisciplina & "#" & dicAnoAnoLetivo.Try(m.IDAno, 0), 0)


            Dim totFaltasM As Integer = DicFaltasM.Try(m.IDAno & "#" & m.IDDisciplina & "#" & dicAnoAnoLetivo.Try(m.IDAno, 0), 0)

            ' Classes attended equal classes summarised minus absences. For example, 30 classes
            ' with 4 absences give "26", and a result of exactly 0 is shown as "".
            Dim podeDar As Integer = nroAulas - totFaltasM
            Dim cargaHoraria As Integer = mapCargaHoraria.Try(m.IDDisciplina, 0)
            Dim cargahorariaStr As String = If(cargaHoraria = 0, "", cargaHoraria.ToString)
            Dim aDar As String = If(podeDar = 0, "", podeDar.ToString)
            ' Every module year is looked up in dicAnos, which is built from discipline years
            ' only. A module year absent from the disciplines gets year number 0.
            res.Modulos.Add(New RegistoBiografico.LinhasModulos(m.Nome, m.Categoria, m.Nota3, cargahorariaStr, aDar, dicAnos.Try(m.IDAno, 0), dicAnoAnoLetivo.Try(m.IDAno, 0)))

        Next

        Return res

    End Function

    ''' <summary>
    ''' Finds the student's class in this course with the highest AnoLectivo (descending order,
    ''' first row). That class's year id and academic year are the anchor from which DaDicAnos
    ''' derives every other year.
    ''' </summary>
    Private Function DaAnosAnoLetivo(idAluno As Integer, idCurso As Integer, anos As List(Of Integer)) As Dictionary(Of Integer, Integer)
        Dim sel As DataTable = InovarDal.DALENSINOBASICO.DB.Select(Turma.Columns.AnoLectivo, Turma.Fk_AnoColumn.QualifiedName).From(Matricula.Schema).
     InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
     InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
     InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
     InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
     InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
     Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno).And(Curso.Columns.Pk_Curso).IsEqualTo(idCurso).OrderDesc(Turma.Columns.AnoLectivo).ExecuteDataSet.Tables(0)

        Dim res As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)

        ' With no enrolment row there is no anchor, so an empty map is returned and callers
        ' default to academic year 0.
        If sel.Rows.Count = 0 Then
            Return res
        End If

        Dim r = sel.Rows(0)

        Dim ano As Object = r(Turma.Columns.Fk_Ano)
        Dim anoLetivo = r(Turma.Columns.AnoLectivo)

        ' CInt throws if the anchor row has a null year or academic year.
        Return DaDicAnos(anos, CInt(ano), CInt(anoLetivo))

    End Function

    ''' <summary>
    ''' Projects each year id onto an academic year by offset from the anchor. For example, with
    ''' anchor year 12 at academic year 100, years 10 and 11 give 98 and 99. This assumes
    ''' consecutive year ids match consecutive academic years.
    ''' </summary>
    Function DaDicAnos(anos As List(Of Integer), ano As Integer, anoLetivo As Integer) As Dictionary(Of Integer, Integer)

        Dim res As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)
        For Each a In anos
            Dim diff = a - ano
            res(a) = anoLetivo + diff
        Next

        Return res

    End Function

    ''' <summary>
    ''' Returns one UnidadesCorriculares per habilitation discipline line, in line order. When the
    ''' student has an enrolled grade row for the same discipline and level it is used. Otherwise a
    ''' fallback is built from the discipline's full name and the line's TipoComponente. Either way,
    ''' Nota3 is then set from the line's evaluation.
    ''' </summary>
    Private Function DaDisciplinas(idHabilitacao As Integer, idAluno As Integer, idCurso As Integer) As List(Of UnidadesCorriculares)
        Dim res As List(Of UnidadesCorriculares) = New List(Of UnidadesCorriculares)
        Dim linhasHab As LinhaHabilitacaoDisciplinaCollection = InovarDal.DALENSINOBASICO.DB.Select(
                    LinhaHabilitacaoDisciplina.Columns.Fk_Disciplina,
                    LinhaHabilitacaoDisciplina.Columns.Fk_AnoEscolar,
                    LinhaHabilitacaoDisciplina.Columns.TipoComponente,
                    LinhaHabilitacaoDisciplina.Columns.Fk_AvaliacaoQuantitativaQualitativa
                ).From(LinhaHabilitacaoDisciplina.Schema).Where(LinhaHabilitacaoDisciplina.Columns.Fk_HabilitacoesProfij).IsEqualTo(idHabilitacao).ExecuteAsCollection(Of LinhaHabilitacaoDisciplinaCollection)

        Dim idsDisciplinas As IEnumerable(Of Integer) = linhasHab.Select(Function(x) x.Fk_Disciplina).Distinct()

        Dim dicLinhasHab As Dictionary(Of String, LinhaHabilitacaoDisciplina) = linhasHab.GroupBy(Function(x) x.Fk_Disciplina & "#" & x.Fk_AnoEscolar).ToDictionary(Function(g) g.Key, Function(g) g.First())

        Dim DAnos As IEnumerable(Of Integer) = linhasHab.Select(Function(x) x.Fk_AnoEscolar).Distinct()

        Dim idsDisciplinasq As IEnumerable(Of Integer) =
            linhasHab.Select(Function(x) x.Fk_Disciplina).Distinct()

        ' Reads the period grades of the student's active enrolments ("Matriculado") in this
        ' course, limited to the disciplines that appear on the habilitation lines.
        Dim [select] = InovarDal.DALENSINOBASICO.DB.Select(
            LinhaMatriculaNota.Columns.Nota1P,
            LinhaMatriculaNota.Columns.Nota2P,
            MatrizCurricular.Columns.Fk_Disciplina,
            Matricula.Columns.Fk_Nivel,
            MatrizCurricular.Columns.Categoria,
            Disciplina.Columns.NomeExtenso,
            MatrizCurricular.Columns.CargaHorariaTotal,
            Matricula.Columns.Fk_Nivel
            ).From(
                LinhaMatriculaNota.Schema).InnerJoin(
                LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaNota.Fk_LinhaMatriculaColumn).InnerJoin(
                OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(
                OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(
                MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(
                Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).InnerJoin(
                Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn
            ).Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno
            ).And(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso
            ).And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsEqualTo(InovarDal.DALENSINOBASICO.SituacaoMatricula.Matriculado
            ).And(Disciplina.Columns.Pk_Disciplina).In(idsDisciplinasq)


        Dim sel As DataTable = [select].ExecuteDataSet.Tables(0)

        Dim _res As Dictionary(Of String, UnidadesCorriculares) = New Dictionary(Of String, UnidadesCorriculares)


        Dim j As IEnumerable(Of Integer) = linhasHab.Distinct(LinhaHabilitacaoDisciplina.Columns.Fk_AvaliacaoQuantitativaQualitativa)
        ' Loads each distinct evaluation id referenced by the lines once, for lookup by id in the
        ' loop below.
        Dim dicAvaliacao As Dictionary(Of Integer, TabelaAvaliacaoQuantitativaQualitativa) = EnsinoBasico.UtilService.HashAvaliacaoQuantitativaQualitativa(j)

        For Each r As DataRow In sel.Rows
            ' Keys are "disciplina#nivel". A later row with the same key replaces an earlier one,
            ' so only one grade row per discipline and level survives.
            _res(r.Try(MatrizCurricular.Columns.Fk_Disciplina, 0) & "#" &
                  r.Try(Matricula.Columns.Fk_Nivel, 0)) = New UnidadesCorriculares(r.Try(MatrizCurricular.Columns.Fk_Disciplina, 0),
                                                                                   r.Try(Matricula.Columns.Fk_Nivel, 0),
                                                                                   r.Try(Disciplina.Columns.NomeExtenso),
                                                                                   r.Try(MatrizCurricular.Columns.Categoria),
                                                                                   r.Try(LinhaMatriculaNota.Columns.Nota1P),
                                                                                   r.Try(LinhaMatriculaNota.Columns.Nota2P), "")
        Next

        Dim iddisc As IEnumerable(Of Integer) = linhasHab.Select(Function(x) x.Fk_Disciplina)
        ' Full names for every habilitation discipline, used only when no enrolment row matches.
        Dim dicDisc As Dictionary(Of Integer, String) = InovarDal.DALENSINOBASICO.DB.Select().From(Disciplina.Schema).Where(Disciplina.Columns.Pk_Disciplina).In(iddisc).ExecuteAsCollection(Of DisciplinaCollection).ToDictionary(Function(x) x.Pk_Disciplina, Function(y) y.NomeExtenso)

        For Each l In linhasHab
            Dim concat As String = l.Fk_Disciplina & "#" & l.Fk_AnoEscolar
            ' The lookup matches only when the line's Fk_AnoEscolar equals the enrolment's
            ' Fk_Nivel. A match returns the shared instance from _res, so assigning Nota3 below
            ' changes that object.
            Dim uc As UnidadesCorriculares = _res.Try(concat, (New UnidadesCorriculares(l.Fk_Disciplina, l.Fk_AnoEscolar, dicDisc.Try(l.Fk_Disciplina, ""), l.TipoComponente, "", "", "")))
            uc.Nota3 = dicAvaliacao.Try(l.Fk_AvaliacaoQuantitativaQualitativa,
                                                                  New TabelaAvaliacaoQuantitativaQualitativa With {.Valor = ""}).Valor
            res.Add(uc)
        Next
        Return res
    End Function

    ''' <summary>
    ''' Builds one UnidadesCorriculares per habilitation module line. The Ufcd text of the
    ''' Cursos_Ufcd row is its name, TipoComponente is its category, and the evaluation value goes
    ''' in Nota3, leaving Nota1 and Nota2 empty.
    ''' </summary>
    Private Function DaModulos(idHabilitacao As Integer, idAluno As Integer, idCurso As Integer) As List(Of UnidadesCorriculares)
        Dim res As List(Of UnidadesCorriculares) = New List(Of UnidadesCorriculares)
        Dim linhasHabM As LinhaHabilitacaoModuloCollection = InovarDal.DALENSINOBASICO.DB.Select(
                    LinhaHabilitacaoModulo.Columns.Fk_Modulo,
                    LinhaHabilitacaoModulo.Columns.Fk_AnoEscolar,
                    LinhaHabilitacaoModulo.Columns.TipoComponente,
                    LinhaHabilitacaoModulo.Columns.Fk_AvaliacaoQuantitativaQualitativa
                ).From(LinhaHabilitacaoModulo.Schema).Where(LinhaHabilitacaoModulo.Columns.Fk_HabilitacoesProfij).IsEqualTo(idHabilitacao).ExecuteAsCollection(Of LinhaHabilitacaoModuloCollection)

        Dim dicALP As Dictionary(Of Integer, TabelaAvaliacaoQuantitativaQualitativa) = EnsinoBasico.UtilService.HashAvaliacaoQuantitativaQualitativa(linhasHabM.Distinct(LinhaHabilitacaoDisciplina.Columns.Fk_AvaliacaoQuantitativaQualitativa))

        Dim dicMod As Dictionary(Of Integer, Cursos_Ufcd) = HasMapModulos(linhasHabM.Select(Function(x) x.Fk_Modulo).Distinct())

        For Each l As LinhaHabilitacaoModulo In linhasHabM
            ' An evaluation id with no table row gives Nota3 = "".
            Dim nota3 As String = dicALP.Try(l.Fk_AvaliacaoQuantitativaQualitativa, New TabelaAvaliacaoQuantitativaQualitativa With {.Valor = ""}).Valor
            ' A module id with no Cursos_Ufcd row gets an empty name.
            res.Add(New UnidadesCorriculares(l.Fk_Modulo, l.Fk_AnoEscolar, dicMod.Try(l.Fk_Modulo, New Cursos_Ufcd With {.Ufcd = ""}).Ufcd, l.TipoComponente, "", "", nota3))
        Next

        Return res
    End Function

    ''' <summary>
    ''' Fetches the Cursos_Ufcd rows whose primary key is in the given ids and indexes them by that
    ''' key. ToDictionary throws on a repeated key, but primary keys are unique.
    ''' </summary>
    Private Function HasMapModulos(idModulos As IEnumerable(Of Integer)) As Dictionary(Of Integer, Cursos_Ufcd)
        Dim listUfcds As Cursos_UfcdCollection = InovarDal.DALMISI.DB.Select().From(Cursos_Ufcd.Schema).Where(Cursos_Ufcd.Columns.Pk_Curso_Ufcd).In(idModulos).ExecuteAsCollection(Of Cursos_UfcdCollection)
        Return listUfcds.ToDictionary(Function(x) x.Pk_Curso_Ufcd, Function(y) y)
    End Function

    Private Function GetIdentAluno(idAluno As Integer) As IdentAluno
        Return New IdentAluno(idAluno)
    End Function

    ''' <summary>
    ''' Maps every identification archive id to its description, storing "" for a null description
    ''' so that lookups give text, not DBNull.
    ''' </summary>
    Private Function GetIdArquivoNomeArquivo() As Dictionary(Of Integer, String)

        Dim dic As New Dictionary(Of Integer, String)
        Dim sel As DataTable = InovarDal.DALMISI.DB.Select(ArquivoIdentificacao.Columns.Pk_ArquivoIdentificacao, ArquivoIdentificacao.Columns.Descr).From(ArquivoIdentificacao.Schema).ExecuteDataSet.Tables(0)

        For Each r As DataRow In sel.Rows
            If r(ArquivoIdentificacao.Columns.Descr) Is DBNull.Value Then
                dic(r.Try(ArquivoIdentificacao.Columns.Pk_ArquivoIdentificacao, 0)) = ""
            Else
                dic(r.Try(ArquivoIdentificacao.Columns.Pk_ArquivoIdentificacao, 0)) = r.Try(ArquivoIdentificacao.Columns.Descr)
            End If
        Next

        Return dic

    End Function

    ''' <summary>
    ''' Numbers distinct year ids from 1 in ascending order. Repeated input ids collapse through
    ''' Distinct, and empty input gives an empty map.
    ''' </summary>
    Private Function CriaOrdemAnos(anos As IEnumerable(Of Integer)) As Dictionary(Of Integer, Integer)

        Dim dic As New Dictionary(Of Integer, Integer)
        Dim i As Integer = 0
        For Each a In anos.Distinct.OrderBy(Function(x) x)
            i += 1
            dic(a) = i
        Next

        Return dic

    End Function

    ''' <summary>
    ''' Counts the student's absences of types 1 and 4 in this course. It groups them by class year,
    ''' discipline, academic year and type. Extra joins are appended as raw SQL text after the
    ''' generated SELECT, and only the student and course ids go in as parameters.
    ''' </summary>
    Function DaFaltas(idAluno As Integer, idCurso As Integer) As Dictionary(Of String, Integer)
        Dim dic As New Dictionary(Of String, Integer)

        ' Each absence is tied to the lesson summary with the same date, start and end time. The
        ' summary's class must be one the student is enrolled in, and its discipline must equal
        ' the matrix discipline of the absence's enrolment line.
        Dim q As String = InovarDal.DALENSINOBASICO.DB.Select("Count(*) as Total", MatriculaFaltum.Columns.Fk_TipoFalta,
                                     ProfessorSumario.Fk_DisciplinaColumn.QualifiedName, Turma.Columns.Fk_Ano, Turma.Columns.AnoLectivo).From(MatriculaFaltum.Schema).BuildSqlStatement & " INNER JOIN " & Tables.ProfessorSumario & " ON " & MatriculaFaltum.DataFaltaColumn.QualifiedName & " = " & ProfessorSumario.DataSumarioColumn.QualifiedName & " AND " & MatriculaFaltum.HoraInicioColumn.QualifiedName & "  = " & ProfessorSumario.HoraInicioColumn.QualifiedName & " AND " & MatriculaFaltum.HoraTermoColumn.QualifiedName & " = " & ProfessorSumario.HoraTermoColumn.QualifiedName & " INNER JOIN " & Tables.Matricula & " ON " & ProfessorSumario.Fk_TurmaColumn.QualifiedName & " = " & Matricula.Fk_TurmaColumn.QualifiedName & " INNER JOIN " & Tables.Turma & " ON " & Matricula.Fk_TurmaColumn.QualifiedName & " = " & Turma.Pk_TurmaColumn.QualifiedName & " INNER JOIN " & Tables.LinhaMatricula & " ON " & MatriculaFaltum.Fk_LinhaMatriculaColumn.QualifiedName & " = " & LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " AND " & Matricula.Pk_MatriculaColumn.QualifiedName & " = " & LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " INNER JOIN " & Tables.OfertaTurno & " ON " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " INNER JOIN " & Tables.OfertaCurricular & " ON " & OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " INNER JOIN " & Tables.MatrizCurricular & " ON " & OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " AND " & ProfessorSumario.Fk_DisciplinaColumn.QualifiedName & " = " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " WHERE " & Matricula.Columns.Fk_Aluno & " = @idAluno and " & MatriculaFaltum.Columns.Fk_TipoFalta & " in (1,4) " & " AND " & MatrizCurricular.Columns.Fk_Curso & " = @idCurso " & " group by " & Turma.Columns.Fk_Ano & " , " & ProfessorSumario.Fk_DisciplinaColumn.QualifiedName & " , " & Turma.Columns.AnoLectivo & " , " & MatriculaFaltum.Columns.Fk_TipoFalta

        For Each r As DataRow In SQL.Q(Basico, q, SQL.Parameter(Of Integer)("idAluno", idAluno), SQL.Parameter(Of Integer)("idCurso", idCurso)).Rows

            ' The key parts match the GROUP BY columns, so each key occurs once and the assignment
            ' below never overwrites a count.
            Dim key As String = r.Try(Turma.Columns.Fk_Ano, 0) & "#" & r.Try(ProfessorSumario.Columns.Fk_Disciplina, 0) & "#" & r.Try(Turma.Columns.AnoLectivo, 0) & "#" & r.Try(MatriculaFaltum.Columns.Fk_TipoFalta, 0)
            dic.Item(key) = r.Try("Total", 0)
        Next

        Return dic
    End Function
    ''' <summary>
    ''' Counts module absences for the student in this course by class year, module and academic
    ''' year, with no absence-type filter. Absences are matched to module summaries by date and
    ''' times, as in DaFaltas, and the key has no type suffix.
    ''' </summary>
    Public Function DaFaltasModulos(idAluno As Integer, idCurso As Integer) As Dictionary(Of String, Integer)
        Dim dic As New Dictionary(Of String, Integer)

        Dim q As String = InovarDal.DALENSINOBASICO.DB.Select("Count(*) as Total", ProfessorSumarioModulo.Fk_ModuloColumn.QualifiedName, Turma.Columns.Fk_Ano, Turma.Columns.AnoLectivo).From(MatriculaFaltaModulo.Schema).BuildSqlStatement & " INNER JOIN " & Tables.ProfessorSumarioModulo & " ON " & MatriculaFaltaModulo.DataFaltaColumn.QualifiedName & " = " & ProfessorSumarioModulo.DataSumarioColumn.QualifiedName & " AND " & MatriculaFaltaModulo.HoraInicioColumn.QualifiedName & "  = " & ProfessorSumarioModulo.HoraInicioColumn.QualifiedName & " AND " & MatriculaFaltaModulo.HoraTermoColumn.QualifiedName & " = " & ProfessorSumarioModulo.HoraTermoColumn.QualifiedName & " INNER JOIN " & Tables.Matricula & " ON " & ProfessorSumarioModulo.Fk_TurmaColumn.QualifiedName & " = " & Matricula.Fk_TurmaColumn.QualifiedName & " INNER JOIN " & Tables.Turma & " ON " & Matricula.Fk_TurmaColumn.QualifiedName & " = " & Turma.Pk_TurmaColumn.QualifiedName & " INNER JOIN " & Tables.LinhaMatriculaModulo & " ON " & MatriculaFaltaModulo.Fk_LinhaMatriculaModuloColumn.QualifiedName & " = " & LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn.QualifiedName & " AND " & Matricula.Pk_MatriculaColumn.QualifiedName & " = " & LinhaMatriculaModulo.Fk_MatriculaColumn.QualifiedName & " INNER JOIN " & Tables.OfertaTurnoModulo & " ON " & LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn.QualifiedName & " = " & OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn.QualifiedName & " INNER JOIN " & Tables.OfertaModular & " ON " & OfertaTurnoModulo.Fk_OfertaModularColumn.QualifiedName & " = " & OfertaModular.Pk_OfertaModularColumn.QualifiedName & " INNER JOIN " & Tables.MatrizModular & " ON " & OfertaModular.Fk_MatrizModularColumn.QualifiedName & " = " & MatrizModular.Pk_MatrizModularColumn.QualifiedName & " AND " & ProfessorSumarioModulo.Fk_ModuloColumn.QualifiedName & " = " & MatrizModular.Fk_ModuloColumn.QualifiedName & " WHERE " & Matricula.Columns.Fk_Aluno & " = @idAluno  AND " & MatrizModular.Columns.Fk_Curso & " = @idCurso " & " group by " & Turma.Columns.Fk_Ano & " , " & ProfessorSumarioModulo.Fk_ModuloColumn.QualifiedName & " , " & Turma.Columns.AnoLectivo
        For Each r As DataRow In SQL.Q(Basico, q, SQL.Parameter(Of Integer)("idAluno", idAluno), SQL.Parameter(Of Integer)("idCurso", idCurso)).Rows

            Dim key As String = r.Try(Turma.Columns.Fk_Ano, 0) & "#" & r.Try(ProfessorSumarioModulo.Columns.Fk_Modulo, 0) & "#" & r.Try(Turma.Columns.AnoLectivo, 0)
            dic.Item(key) = r.Try("Total", 0)
        Next
        Return dic
    End Function
    ''' <summary>
    ''' Counts the module lesson summaries of every class the student is enrolled in for this
    ''' course, by class year, module and academic year. These counts are the classes from which
    ''' absences are subtracted in LoadRegistoBiograficoHab.
    ''' </summary>
    Public Function DaAulasModulos(idAluno As Integer, idCurso As Integer) As Dictionary(Of String, Integer)
        Dim dic As New Dictionary(Of String, Integer)

        ' The summaries are not joined to absences here, so every summary of the class counts as a
        ' class held.
        Dim q As String = InovarDal.DALENSINOBASICO.DB.Select("Count(*) as Total", ProfessorSumarioModulo.Fk_ModuloColumn.QualifiedName, Turma.Columns.Fk_Ano, Turma.Columns.AnoLectivo).From(ProfessorSumarioModulo.Schema).BuildSqlStatement & " INNER JOIN " & Tables.Matricula & " ON " & ProfessorSumarioModulo.Fk_TurmaColumn.QualifiedName & " = " & Matricula.Fk_TurmaColumn.QualifiedName & " INNER JOIN " & Tables.Turma & " ON " & Matricula.Fk_TurmaColumn.QualifiedName & " = " & Turma.Pk_TurmaColumn.QualifiedName & " INNER JOIN " & Tables.LinhaMatriculaModulo & " ON " & Matricula.Pk_MatriculaColumn.QualifiedName & " = " & LinhaMatriculaModulo.Fk_MatriculaColumn.QualifiedName & " INNER JOIN " & Tables.OfertaTurnoModulo & " ON " & LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn.QualifiedName & " = " & OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn.QualifiedName & " INNER JOIN " & Tables.OfertaModular & " ON " & OfertaTurnoModulo.Fk_OfertaModularColumn.QualifiedName & " = " & OfertaModular.Pk_OfertaModularColumn.QualifiedName & " INNER JOIN " & Tables.MatrizModular & " ON " & OfertaModular.Fk_MatrizModularColumn.QualifiedName & " = " & MatrizModular.Pk_MatrizModularColumn.QualifiedName & " AND " & ProfessorSumarioModulo.Fk_ModuloColumn.QualifiedName & " = " & MatrizModular.Fk_ModuloColumn.QualifiedName & " WHERE " & Matricula.Columns.Fk_Aluno & " = @idAluno AND " & MatrizModular.Columns.Fk_Curso & " = @idCurso group by " & Turma.Columns.Fk_Ano & " , " & ProfessorSumarioModulo.Fk_ModuloColumn.QualifiedName & " , " & Turma.Columns.AnoLectivo

        For Each r As DataRow In SQL.Q(Basico, q, SQL.Parameter(Of Integer)("idAluno", idAluno), SQL.Parameter(Of Integer)("idCurso", idCurso)).Rows

            Dim key As String = r.Try(Turma.Columns.Fk_Ano, 0) & "#" & r.Try(ProfessorSumarioModulo.Columns.Fk_Modulo, 0) & "#" & r.Try(Turma.Columns.AnoLectivo, 0)
            dic.Item(key) = r.Try("Total", 0)
        Next

        Return dic
    End Function


#End Region

End Class
