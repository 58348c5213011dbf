' Builds, for one school and one school year, the textbook lists grouped by course, curricular
' year and subject, and offers small lookups of courses and education levels. Both DaManuais
' methods read the active curriculum (course, year, subject, order) with a raw SQL query on the
' education database. They load the IDs of the textbooks the school registered for that year and
' fetch textbook details per year through the shared ManuaisService field. They then merge these
' in two passes: subjects that have textbooks but are not in the curriculum, followed by every
' curriculum subject. The remaining members are independent one-query lookups, plus a fixed table
' of year IDs and labels.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports DISCP = InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.SQL
Imports MilaLia.Core.[Shared]
Imports ManuaisEscolares.Models
Imports MilaLia.Core
Imports ServiceStack.Text

Public Class ManuaisEscolaresService
    ''' <summary>
    ''' One instance per service object, used by both DaManuais methods to fetch textbooks year by
    ''' year through GetManuaisByIDAno.
    ''' </summary>
    Dim sManuaisGlobal As New GLOBAL_.ManuaisService
    ''' <summary>
    ''' Collects the education levels linked to the school, then keeps only the courses from
    ''' DaListaCursosNaoOficiais (called with 1 as its first argument) whose FK_NivelEnsino is among
    ''' them. A school with no linked levels yields an empty list.
    ''' </summary>
    Public Function DaCursoDaEscola(idEscola As Integer, escolaAcores As Boolean, anoLetivo As Integer) As List(Of TalroZo.DALDTOs.DTOCursos)
        ' vamos buscar qual os niveis da escola

        Dim dtNE = DALIDENT.DB.Select(EscolasAgrupamentoNivelEnsino.Columns.Fk_NivelEnsino).From(EscolasAgrupamentoNivelEnsino.Schema).Where(EscolasAgrupamentoNivelEnsino.Columns.Fk_EscolaAgrupamento).IsEqualTo(idEscola).ExecuteDataSet.Tables(0)
        Dim NiveisEnsinoDaEscola = DataTables.Distinct(dtNE, EscolasAgrupamentoNivelEnsino.Columns.Fk_NivelEnsino)

        Dim Scurriculo = New EnsinoBasico.CurriculosService
        ' The query is deferred and only runs when ToList is called on the next line.
        Dim Cursos = From cu In Scurriculo.DaListaCursosNaoOficiais(1, escolaAcores, anoLetivo) Where NiveisEnsinoDaEscola.Contains(cu.FK_NivelEnsino)
        Return Cursos.ToList
    End Function

    ''' <summary>
    ''' ExecuteScalar yields the first column of the first row among schools whose Fk_EscolaSede is
    ''' not 0. With no ORDER BY, the database row order decides which one is returned when several
    ''' match.
    ''' </summary>
    Shared Function DaIDEscolaSede() As Integer
        Return DALIDENT.DB.Select(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento).From(EscolasAgrupamento.Schema).Where(EscolasAgrupamento.Columns.Fk_EscolaSede).IsNotEqualTo(0).ExecuteScalar(Of Integer)
    End Function
    Shared Function GetIDNivelDeENsinoPelo(IDCurso As Integer) As Integer
        Return DALENSINOBASICO.DB.Select(Curso.Columns.Fk_NivelEnsino).From(Curso.Schema).Where(Curso.Columns.Pk_Curso).IsEqualTo(IDCurso).ExecuteScalar(Of Integer)
    End Function
    ''' <summary>
    ''' Same query as GetIDNivelDeENsinoPelo, but run against the BriteRix.DAL tables, so the course
    ''' ID is resolved in that data layer.
    ''' </summary>
    Shared Function GetIDNivelDeENsinoPeloProf(IDCurso As Integer) As Integer
        Return BriteRix.DAL.DB.Select(BriteRix.DAL.Curso.Columns.Fk_NivelEnsino).From(BriteRix.DAL.Curso.Schema).Where(BriteRix.DAL.Curso.Columns.Pk_Curso).IsEqualTo(IDCurso).ExecuteScalar(Of Integer)
    End Function
    ''' <summary>
    ''' Returns off-curriculum subjects first, one entry per course of that year, then one entry per
    ''' distinct (year, course, subject) of the curriculum in Ordem order.
    ''' </summary>
    Function DaManuaisDisciplinasDoCursoAnoPorAnoLectivo2(anoLectivo As Integer, idEscola As Integer) As List(Of ManuaisEscolares)
        Dim _ReturnList As New List(Of ManuaisEscolares)

        'Anos do cliclo do ensino basico
        Dim anosLectivos = {5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16}

        ' A course counts as active when AnoLectivoInicio <= anoLectivo and AnoLectivoFim is
        ' either >= anoLectivo or null/0 (open-ended). For anoLectivo 2020, a course 2015–0 is
        ' kept and a course 2015–2018 is dropped.
        Dim SQLQuery = DALENSINOBASICO.DB.Select(" Distinct " & MatrizCurricular.Columns.Fk_Curso, DistribuicaoCurricular.Columns.Fk_Ano, Disciplina.Columns.NomeExtenso, MatrizCurricular.OrdemColumn.QualifiedName).From(Disciplina.Schema).InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn).InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).BuildSqlStatement & " Where " & Curso.Columns.AnoLectivoInicio & " <= @anoLectivo  And (" & Curso.Columns.AnoLectivoFim & " >= @anoLectivo or isnull(" & Curso.Columns.AnoLectivoFim & " , 0) = 0 )  And " & DistribuicaoCurricular.Columns.Fk_Ano & " in (" + anosLectivos.ToCsv + " )  Order by " & MatrizCurricular.OrdemColumn.QualifiedName

        Dim UTILService As New GLOBAL_.UtilService
        Dim dt = Q(BdItem.Sis, SQLQuery, Parameter(Of Integer)("anoLectivo", anoLectivo))
        dt.UnNullify()

        'Get Manuais
        Dim IDsManuaisEmUsoP = DALIDENT.DB.Select.From(ManualEscolarAnoLetivo.Schema).Where(ManualEscolarAnoLetivo.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(ManualEscolarAnoLetivo.Columns.Fk_EscolaAgrupamento).IsEqualTo(idEscola).ExecuteAsCollection(Of ManualEscolarAnoLetivoCollection)
        ' Distinct IDs of the textbooks registered for this school and year. Every textbook loaded
        ' below must be in this set.
        Dim IdsManuaisEmUso As IEnumerable(Of Integer) = (From r In IDsManuaisEmUsoP Select r.Fk_ManualEscolar).Distinct


        Dim manuais = New List(Of ManuaisEscolares.Manual)
        Dim MapaDeIdsDeManuais = sManuaisGlobal.GetManuaisByIDAno(anosLectivos)        'chamar para todos os anos by id ano
        ' Only years that actually appear in the curriculum rows are loaded and grouped. With an
        ' empty curriculum, both passes add nothing from the first part.
        Dim Anos = DataTables.Distinct(dt, DISCP.DistribuicaoCurricular.Columns.Fk_Ano)
        For Each itemAno In Anos
            ' Keeps textbooks registered for the school, excluding Profissional or Recorrente
            ' ones. Each copy is stamped with the requested anoLectivo.
            manuais.AddRange((From r In sManuaisGlobal.GetManuaisByIDAno(itemAno) Where IdsManuaisEmUso.Contains(r.IDManual) Where (Not r.Profissional AndAlso Not r.Recorrente) Select New ManuaisEscolares.Manual() With {.Autores = r.Autores, .IDEscola = r.IDEscola, .ISBN = r.ISBN, .IDManual = r.IDManual, .AnoEscolar = r.Fk_AnoEscolar, .IDManualAnoLetivo = r.ID_ManualEscolarAnoLetivo, .Editora = r.Editora, .Disciplina = r.Disciplina, .Titulo = r.Titulo, .AnoLectivo = anoLectivo, .Preco = r.Preco}).ToList)
        Next

        For Each ano In Anos
            Dim manuaisDeste = From m In manuais Where m.AnoEscolar = ano AndAlso m.IDEscola = idEscola 'filtr os so do ano

            ' Subject names of this school's textbooks for the year, minus the subject names in
            ' that year's curriculum rows. If year 11 has Matemática in the curriculum and the
            ' textbooks cover Matemática and Religião, only Religião remains here.
            For Each nomeDisc In manuaisDeste.Select(Function(x) x.Disciplina).Distinct.Except(DataTables.Distinct(Of String)(dt.Select(DISCP.DistribuicaoCurricular.Columns.Fk_Ano & " = " & ano), DISCP.Disciplina.Columns.NomeExtenso))
                ' DataRow.Item returns boxed values, and Distinct compares them with Equals. Two
                ' rows for the same course therefore collapse to one ID.
                Dim IDsDeCursos = (From r In dt.Select(DISCP.DistribuicaoCurricular.Columns.Fk_Ano & " = " & ano) Select r.Item(DISCP.MatrizCurricular.Columns.Fk_Curso)).Distinct
                For Each item In IDsDeCursos
                    Dim manauisDaDisciplina = New List(Of ManuaisEscolares.Manual)

                    For Each m In manuais.Where(Function(x) x.Disciplina = nomeDisc AndAlso x.AnoEscolar = ano AndAlso x.IDEscola = idEscola)
                        ' Only the first textbook per ISBN is kept, so repeated registrations of
                        ' the same book appear once.
                        If manauisDaDisciplina.Where(Function(q) q.ISBN = m.ISBN).Count > 0 Then
                        Else
                            manauisDaDisciplina.Add(m)
                        End If
                    Next

                    ' Each course gets its own list, but the lists share the same Manual objects,
                    ' so changing one textbook changes it in every entry.
                    _ReturnList.Add(New ManuaisEscolares With {.IDCurso = item, .IDEscola = idEscola, .IDAno = ano, .AnoLectivo = anoLectivo, .NomeDisciplina = nomeDisc, .Manuais = manauisDaDisciplina})
                Next

            Next
        Next

        Dim dtComseM = New List(Of Tuple(Of Integer, Integer, String))

        ' Second pass, in Ordem order. An entry is added even when no textbook matches, so every
        ' curriculum subject appears in the result.
        For Each dr As DataRow In dt.Rows
            Dim NomeDisciplina As String = dr.Try(Of String)(Disciplina.Columns.NomeExtenso, "")
            If NomeDisciplina = "" Then Continue For
            Dim IDCurso As Integer = dr.Try(Of Integer)(MatrizCurricular.Columns.Fk_Curso, 0)
            If IDCurso = 0 Then Continue For
            Dim IDAno = dr.Try(Of Integer)(DISCP.DistribuicaoCurricular.Columns.Fk_Ano, 0)
            ' The SQL DISTINCT includes the Ordem column, so one (year, course, subject) can come
            ' back with several orders. This check keeps only the first, which has the lowest
            ' Ordem.
            If dtComseM.Where(Function(x) x.Item1 = IDAno AndAlso x.Item3 = NomeDisciplina AndAlso x.Item2 = IDCurso).Count > 0 Then Continue For
            dtComseM.Add(Tuple.Create(IDAno, IDCurso, NomeDisciplina))
            Dim manuaisDeste = New List(Of ManuaisEscolares.Manual)
            ' Matches on subject name and year only, so every course sharing that subject and year
            ' receives the same textbooks.
            For Each m In manuais.Where(Function(x) x.Disciplina = NomeDisciplina AndAlso x.AnoEscolar = IDAno)
                If manuaisDeste.Where(Function(x) x.ISBN = m.ISBN).Count > 0 Then Continue For
                manuaisDeste.Add(m)
            Next
            _ReturnList.Add(New ManuaisEscolares() With {.IDEscola = idEscola, .IDCurso = IDCurso, .IDAno = IDAno, .AnoLectivo = anoLectivo, .NomeDisciplina = NomeDisciplina, .Manuais = manuaisDeste})
        Next
        Return _ReturnList
    End Function

    ''' <summary>
    ''' Follows the same steps and result layout as DaManuaisDisciplinasDoCursoAnoPorAnoLectivo2.
    ''' The only difference is that the in-use textbook IDs are loaded with a DISTINCT query
    ''' straight into a list of integers.
    ''' </summary>
    Function DaManuaisDisciplinasDoCursoAnoPorAnoLectivo(anoLectivo As Integer, idEscola As Integer) As List(Of ManuaisEscolares)
        Dim _ReturnList As New List(Of ManuaisEscolares)

        'Anos do cliclo do ensino basico
        Dim anosLectivos = {5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16}

        Dim SQLQuery = DALENSINOBASICO.DB.Select(" Distinct " & MatrizCurricular.Columns.Fk_Curso, DistribuicaoCurricular.Columns.Fk_Ano, Disciplina.Columns.NomeExtenso, MatrizCurricular.OrdemColumn.QualifiedName).From(Disciplina.Schema).InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn).InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).BuildSqlStatement & " Where " & Curso.Columns.AnoLectivoInicio & " <= @anoLectivo  And (" & Curso.Columns.AnoLectivoFim & " >= @anoLectivo or isnull(" & Curso.Columns.AnoLectivoFim & " , 0) = 0 )  And " & DistribuicaoCurricular.Columns.Fk_Ano & " in (" + anosLectivos.ToCsv + " )  Order by " & MatrizCurricular.OrdemColumn.QualifiedName

        Dim UTILService As New GLOBAL_.UtilService
        Dim dt = Q(BdItem.Sis, SQLQuery, Parameter(Of Integer)("anoLectivo", anoLectivo))
        dt.UnNullify()

        ' IDs of textbooks registered for this school and anoLectivo. An empty list means every
        ' textbook is filtered out and entries carry empty Manuais.
        Dim IDsManuaisEmUso = DALIDENT.DB.Select("Distinct " & ManualEscolarAnoLetivo.Columns.Fk_ManualEscolar).From(ManualEscolarAnoLetivo.Schema).Where(ManualEscolarAnoLetivo.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(ManualEscolarAnoLetivo.Columns.Fk_EscolaAgrupamento).IsEqualTo(idEscola).ExecuteDataSet.Tables(0).ColumnAsList(Of Integer)

        Dim manuais = New List(Of ManuaisEscolares.Manual)
        Dim Anos = DataTables.Distinct(dt, DISCP.DistribuicaoCurricular.Columns.Fk_Ano)

        For Each itemAno In Anos
            ' Same filter as in the other version: registered, not Profissional and not
            ' Recorrente.
            manuais.AddRange((From r In sManuaisGlobal.GetManuaisByIDAno(itemAno) Where IDsManuaisEmUso.Contains(r.IDManual) AndAlso Not r.Profissional AndAlso Not r.Recorrente Select New ManuaisEscolares.Manual() With {.Autores = r.Autores, .IDEscola = r.IDEscola, .ISBN = r.ISBN, .IDManual = r.IDManual, .AnoEscolar = r.Fk_AnoEscolar, .IDManualAnoLetivo = r.ID_ManualEscolarAnoLetivo, .Editora = r.Editora, .Disciplina = r.Disciplina, .Titulo = r.Titulo, .AnoLectivo = anoLectivo, .Preco = r.Preco}).ToList)
        Next

        For Each ano In Anos
            Dim manuaisDeste = From m In manuais Where m.AnoEscolar = ano AndAlso m.IDEscola = idEscola 'filtr os so do ano

            ' Subjects with registered textbooks that are missing from this year's curriculum,
            ' attached below to each course of the year.
            For Each nomeDisc In manuaisDeste.Select(Function(x) x.Disciplina).Distinct.Except(DataTables.Distinct(Of String)(dt.Select(DISCP.DistribuicaoCurricular.Columns.Fk_Ano & " = " & ano), DISCP.Disciplina.Columns.NomeExtenso))
                Dim IDsDeCursos = (From r In dt.Select(DISCP.DistribuicaoCurricular.Columns.Fk_Ano & " = " & ano) Select r.Item(DISCP.MatrizCurricular.Columns.Fk_Curso)).Distinct
                For Each item In IDsDeCursos
                    Dim manauisDaDisciplina = New List(Of ManuaisEscolares.Manual)

                    For Each m In manuais.Where(Function(x) x.Disciplina = nomeDisc AndAlso x.AnoEscolar = ano AndAlso x.IDEscola = idEscola)
                        If manauisDaDisciplina.Where(Function(q) q.ISBN = m.ISBN).Count > 0 Then
                        Else
                            manauisDaDisciplina.Add(m)
                        End If
                    Next

                    _ReturnList.Add(New ManuaisEscolares With {.IDCurso = item, .IDEscola = idEscola, .IDAno = ano, .AnoLectivo = anoLectivo, .NomeDisciplina = nomeDisc, .Manuais = manauisDaDisciplina})
                Next

            Next
        Next

        Dim DtComselecao = New List(Of Tuple(Of Integer, Integer, String))
        For Each dr As DataRow In dt.Rows
            Dim NomeDisciplina As String = dr.Try(Of String)(Disciplina.Columns.NomeExtenso, "")
            If NomeDisciplina = "" Then Continue For
            Dim IDCurso As Integer = dr.Try(Of Integer)(MatrizCurricular.Columns.Fk_Curso, 0)
            If IDCurso = 0 Then Continue For
            Dim IDAno = dr.Try(Of Integer)(DISCP.DistribuicaoCurricular.Columns.Fk_Ano, 0)
            ' Keeps the first, lowest-Ordem occurrence of each (year, course, subject).
            If DtComselecao.Where(Function(x) x.Item1 = IDAno AndAlso x.Item3 = NomeDisciplina AndAlso x.Item2 = IDCurso).Count > 0 Then Continue For
            DtComselecao.Add(Tuple.Create(IDAno, IDCurso, NomeDisciplina))
            Dim manuaisDeste = New List(Of ManuaisEscolares.Manual)
            For Each m In manuais.Where(Function(x) x.Disciplina = NomeDisciplina AndAlso x.AnoEscolar = IDAno)
                If manuaisDeste.Where(Function(x) x.ISBN = m.ISBN).Count > 0 Then Continue For
                manuaisDeste.Add(m)
            Next
            _ReturnList.Add(New ManuaisEscolares() With {.IDEscola = idEscola, .IDCurso = IDCurso, .IDAno = IDAno, .AnoLectivo = anoLectivo, .NomeDisciplina = NomeDisciplina, .Manuais = manuaisDeste})
        Next
        Return _ReturnList
    End Function


    ''' <summary>
    ''' Walks enrolment → class → curricular offer → matrix → course and maps course ID to name.
    ''' DISTINCT collapses the many offers a class has for the same course into one dictionary
    ''' entry.
    ''' </summary>
    Function GetCursoAluno(pkmatricula As Integer) As Dictionary(Of Integer, String)
        Return DataTables.ToDictionary(DALENSINOBASICO.DB.Select("DISTINCT " & Curso.Columns.Pk_Curso, Curso.Columns.Nome).From(Curso.Schema).InnerJoin(MatrizCurricular.Fk_CursoColumn, Curso.Pk_CursoColumn).InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn).Where(Matricula.Columns.Pk_Matricula).IsEqualTo(pkmatricula).ExecuteDataSet.Tables(0), Curso.Columns.Pk_Curso, Curso.Columns.Nome)
    End Function

    ''' <summary>
    ''' Loads the course by primary key and returns its DecretoLei field.
    ''' </summary>
    Public Function GetNomeCursoByIDCurso(idCurso As Integer) As String
        Dim curso As New Curso(idCurso)
        Return curso.DecretoLei
    End Function

    ''' <summary>
    ''' Fixed table, keyed 1 to 5, of year ID to label. Year IDs 1–4 are P3–P6 and 5–16 are
    ''' 1ºAno–12ºAno; for example, ID 11 maps to "7ºAno" under key 4.
    ''' </summary>
    Shared Function GetDicionarioNivelAnos() As Dictionary(Of Integer, List(Of KeyValuePair(Of Integer, String)))
        Dim DicionarioRetorno = New Dictionary(Of Integer, List(Of KeyValuePair(Of Integer, String)))

        Dim lstAnosPrescolar = New List(Of KeyValuePair(Of Integer, String))
        lstAnosPrescolar.Add(New KeyValuePair(Of Integer, String)(1, "P3"))
        lstAnosPrescolar.Add(New KeyValuePair(Of Integer, String)(2, "P4"))
        lstAnosPrescolar.Add(New KeyValuePair(Of Integer, String)(3, "P5"))
        lstAnosPrescolar.Add(New KeyValuePair(Of Integer, String)(4, "P6"))

        Dim lstAnosIniciais = New List(Of KeyValuePair(Of Integer, String))
        lstAnosIniciais.Add(New KeyValuePair(Of Integer, String)(5, "1ºAno"))
        lstAnosIniciais.Add(New KeyValuePair(Of Integer, String)(6, "2ºAno"))
        lstAnosIniciais.Add(New KeyValuePair(Of Integer, String)(7, "3ºAno"))
        lstAnosIniciais.Add(New KeyValuePair(Of Integer, String)(8, "4ºAno"))

        Dim lstAnosAValerSec = New List(Of KeyValuePair(Of Integer, String))
        lstAnosAValerSec.Add(New KeyValuePair(Of Integer, String)(9, "5ºAno"))
        ' Key 3 holds only year IDs 9 and 10 (5ºAno and 6ºAno).
        lstAnosAValerSec.Add(New KeyValuePair(Of Integer, String)(10, "6ºAno"))

        Dim lstAnos2Ciclo = New List(Of KeyValuePair(Of Integer, String))
        lstAnos2Ciclo.Add(New KeyValuePair(Of Integer, String)(11, "7ºAno"))
        lstAnos2Ciclo.Add(New KeyValuePair(Of Integer, String)(12, "8ºAno"))
        lstAnos2Ciclo.Add(New KeyValuePair(Of Integer, String)(13, "9ºAno"))

        Dim lstAnosSEcundario = New List(Of KeyValuePair(Of Integer, String))
        lstAnosSEcundario.Add(New KeyValuePair(Of Integer, String)(14, "10ºAno"))
        lstAnosSEcundario.Add(New KeyValuePair(Of Integer, String)(15, "11ºAno"))
        lstAnosSEcundario.Add(New KeyValuePair(Of Integer, String)(16, "12ºAno"))

        DicionarioRetorno(1) = lstAnosPrescolar
        DicionarioRetorno(2) = lstAnosIniciais
        DicionarioRetorno(3) = lstAnosAValerSec
        DicionarioRetorno(4) = lstAnos2Ciclo
        ' Key 5 holds year IDs 14 to 16 (10ºAno to 12ºAno), the last of the IDs 5–16 used by the
        ' textbook queries.
        DicionarioRetorno(5) = lstAnosSEcundario

        Return DicionarioRetorno
    End Function
End Class
