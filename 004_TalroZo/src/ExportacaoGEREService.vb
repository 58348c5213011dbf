' Builds a per-year export of grouped student totals and per-school data from three enrolment
' databases (regular, profissional, recorrente) and a shared school catalogue. Export runs
' GetAlunos first. Its rows are grouped SQL totals mapped to MISI school codes, each with a year
' id, a valencia, a formation type and a course type. GetEscolas then needs those rows to work out
' each school's pupil total, beside teacher totals added up across the three databases. Last, rows
' whose school is not among the exported schools are folded into the head school (sede). A
' disabled subsystem gives back an empty table or dictionary and runs no query.
Imports MilaLia.Core.Extensions
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports System.Runtime.CompilerServices
Imports System.IO
Imports MilaLia.Core.Extensions.Strings
Imports MilaLia.Core.Extensions.IO
Imports MilaLia.Core.Extensions.Numbers
Imports MilaLia.Core.Extensions.Specialized
Imports MilaLia.Core.Web.Extensoes.Caching
Imports MilaLia.Core.Web
Imports MilaLia.Core.Web.Parameters

Imports Newtonsoft.Json
Imports System.Web
Imports InovarDal
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico


''' <summary>
''' Holds no state: all work is in shared functions, and every call of Export queries the databases
''' again.
''' </summary>
Public Class ExportacaoGEREService


    ''' <summary>
    ''' The order matters: GetEscolas sums Frequentar from r.Alunos per MISI code, and normalization
    ''' needs both lists filled. The Result returned is this same instance, changed in place.
    ''' </summary>
    Public Shared Function Export(ByVal anoLetivo As Integer) As Result
        Dim r = New Result()
        r.Alunos = GetAlunos(anoLetivo)
        r.Escolas = GetEscolas(anoLetivo, r.Alunos)
        Return NormalizeRegistosSemEscola(r)
    End Function

    ''' <summary>
    ''' A row is orphaned when no exported school has its EscolaCodigoMisi. That includes code 0
    ''' from an unmapped fk_escola, and schools GetEscolas left out for having no pupils and no
    ''' teachers. Orphans that match a sede row on IsEqual are added into it and dropped; the rest
    ''' are just relabelled with the sede's code. With no orphans, or no sede, the input comes back
    ''' untouched.
    ''' </summary>
    Private Shared Function NormalizeRegistosSemEscola(dados As Result) As Result

        Dim alunosSemEscola = dados.Alunos.FindAll(Function(x) dados.Escolas.Any(Function(e) e.CodigoMisi = x.EscolaCodigoMisi) = False)
        If Not alunosSemEscola.Any Then Return dados
        ' Find returns the first school flagged IsSede, so if there are several, only the first
        ' receives orphans.
        Dim sede = dados.Escolas.Find(Function(x) x.IsSede)
        If sede Is Nothing Then Return dados
        ' Snapshot of the sede's rows taken before any relabelling. Orphans relabelled in the loop
        ' never become merge targets, so two orphans with the same key both end up as separate
        ' sede rows.
        Dim alunosProcessar = dados.Alunos.FindAll(Function(x) x.EscolaCodigoMisi = sede.CodigoMisi)
        Dim aluinosRemover As List(Of AlunosGeral) = New List(Of AlunosGeral)
        For Each aluno In alunosSemEscola

            ' IsEqual ignores the school, so a match means the same year, classifications and
            ' course.
            Dim existe = alunosProcessar.Find(Function(x) x.IsEqual(aluno))
            If existe IsNot Nothing Then
                existe.MergeTotais(aluno)
                ' Removal waits until after the loop. List.Remove then drops these exact merged
                ' objects, matched by reference.
                aluinosRemover.Add(aluno)
            Else
                aluno.EscolaCodigoMisi = sede.CodigoMisi
            End If

        Next
        For Each a In aluinosRemover
            dados.Alunos.Remove(a)
        Next
        Return dados
    End Function

    Private Shared Function GetAlunos(ByVal anoLetivo As Integer) As List(Of AlunosGeral)
        Dim r = New List(Of AlunosGeral)
        ' Name of the identity database, put into {0} of each student query so the join to
        ' i_identaluno can reach across databases.
        Dim bdIdent As String = SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Ident

        ' All three queries run here, before the loop. A disabled subsystem gives an empty
        ' DataTable with no rows, so the loop skips it.
        Dim tables = {GetAlunosRegular(anoLetivo, bdIdent), GetAlunosProfissional(anoLetivo, bdIdent), GetAlunosRecorrente(anoLetivo, bdIdent)}

        ' Maps the fk_escola returned by the queries (a PK_EscolaAgrupamento) to its CodigoEscola.
        ' GroupBy keeps the first entry when a key repeats, where ToDictionary alone would throw
        ' on a duplicate.
        Dim dicEscolas = (New EscolaService()).DaListaEscolasAgrupamentoTodas(1).GroupBy(Function(x) x.PK_EscolaAgrupamento).ToDictionary(Function(x) x.Key, Function(z) z.First.CodigoEscola)
        For Each table As DataTable In tables

            For Each row As DataRow In table.Rows

                Dim a = New AlunosGeral()
                a.AnoLetivo = anoLetivo
                ' An fk_escola missing from dicEscolas gives 0 here, and
                ' NormalizeRegistosSemEscola later treats that row as having no school.
                a.EscolaCodigoMisi = UtilService.CInteger(dicEscolas.Try(row.Try("fk_escola", 0), 0))
                a.Turmas = row.Try("Turmas", 0)
                a.Estrangeiros = row.Try("Estrangeiros", 0)
                a.Femininos = row.Try("Femininos", 0)
                a.Masculinos = row.Try("Masculinos", 0)
                a.Frequentar = row.Try("Frequentar", 0)
                a.NEE = row.Try("NEE", 0)
                a.SASE_A = row.Try("SASE_A", 0)
                a.SASE_B = row.Try("SASE_B", 0)
                a.SASE_C = row.Try("SASE_C", 0)
                a.TrabalhadoresEstudantes = row.Try("TrabalhadoresEstudantes", 0)

                ' These columns come from WrapQueryTotaisAlunos: refAno is fk_ano renamed.
                ' refValencia and refTipoFormacao are 0 in the regular and recorrente queries, so
                ' the fallbacks below apply to those rows.
                Dim refAno As Integer = row.Try("refAno", 0)
                Dim refValencia As Integer = row.Try("refValencia", 0)
                Dim refTipoFormacao As Integer = row.Try("refTipoFormacao", 0)

                ' Only ids above 17 are remapped: raw 42 becomes 15, while raw 9 stays 9.
                a.refAno = If(refAno > 17, GetAnoByAno(refAno), refAno)
                ' Example: raw 42 with refValencia 0 gives valencia 6. A nonzero value from the
                ' query, as in profissional rows, is kept.
                a.refValencia = If(refValencia = 0, GetValenciaByAno(refAno), refValencia)
                ' This uses the raw id. Raw 42 gives formation type 7.
                a.refTipoFormacao = If(refTipoFormacao = 0, GetTipoFormacaoByAno(refAno), refTipoFormacao)

                ' CursoTipo is 0 in regular and recorrente rows, so their course type comes from
                ' GetTipoCursoByAno: raw 42 gives 2, raw 50 gives 1 and raw 5 gives 4.
                a.Curso = New Curso() With {.Nome = row.Try("CursoNome"), .Tipo = row.Try("CursoTipo", 0)}
                If a.Curso.Tipo = 0 Then a.Curso.Tipo = GetTipoCursoByAno(refAno)

                r.Add(a)

            Next

        Next

        Return r

    End Function

    Private Shared Function GetAlunosRegular(anoLetivo As Integer, bdIdent As String) As DataTable
        ' The inner query gives one row per distinct mix of school, course, year, turma, enrolment
        ' and pupil attributes, for enrolments with situation 1. CursoTipo, refValencia and
        ' refTipoFormacao are fixed at 0 so that GetAlunos derives them.
        Dim fromRegular As String = "select distinct t.fk_escola , fk_curso,c.Nome CursoNome,0 as CursoTipo, fk_ano,pk_turma, m.pk_matricula, m.alunocomNEE,m.EscalaoAse,i.sexo,i.ID_NaturalidadePais,m.TrabalhadorEstudante, 0 as refValencia, 0 as refTipoFormacao from m_matricula m join m_turma t on fk_turma= PK_Turma join M_OfertaCurricular oc on oc.FK_Turma = PK_Turma join C_MatrizCurricular mc on FK_MatrizCurricular= PK_MatrizCurricular join c_curso c on fk_curso=pk_curso join {0}.dbo.i_identaluno i on fk_aluno= pk_identaluno Where t.AnoLectivo =@pAno And m.FK_SituacaoDaMatricula = 1 "

        fromRegular = WrapQueryTotaisAlunos(String.Format(fromRegular, bdIdent))
        Return SQL.Q(BdItem.RegEdu, fromRegular, New SqlClient.SqlParameter("pAno", anoLetivo))

    End Function

    Private Shared Function GetAlunosProfissional(anoLetivo As Integer, bdIdent As String) As DataTable

        ' Without the profissional subsystem, an empty table is returned and no query runs.
        If Not SubSistema.TemProfissional Then Return New DataTable()
        Dim selectProfissional As String

        Dim refAnoProf = (7)
        Dim refValenciaProf = (3)
        Dim refTipoFormacaoProf = (3)

        selectProfissional = "select distinct t.FK_EscolaAgrupamento Fk_Escola, fk_curso, c.Nome CursoNome,{3} as CursoTipo,fk_ano,pk_turma, m.pk_matricula, m.alunocomNEE,m.EscalaoAse,i.sexo,i.ID_NaturalidadePais,m.TrabalhadorEstudante, {1} as refValencia, {2} as refTipoFormacao from  m_turma t  join M_OfertaCurricular oc on oc.FK_Turma = PK_Turma join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular join M_LinhaMatricula on PK_OfertaTurno = FK_OfertaTurno join M_Matricula m on FK_Matricula= PK_Matricula join C_DistribuicaoCurricular dc on FK_DistribuicaoCurricular = PK_DistribuicaoCurricular join C_MatrizCurricular on FK_MatrizCurricular=PK_MatrizCurricular join c_curso c on fk_curso=pk_curso join {0}.dbo.i_identaluno i on fk_aluno= pk_identaluno Where t.AnoLectivo =@pAno and FK_SituacaoMatricula=1 "

        ' String.Format puts 7 in {1} as refValencia, 3 in {2} as refTipoFormacao and 3 in {3} as
        ' CursoTipo. These rows therefore carry nonzero values and skip the fallbacks in
        ' GetAlunos.
        selectProfissional = WrapQueryTotaisAlunos(String.Format(selectProfissional, bdIdent, refAnoProf, refValenciaProf, refTipoFormacaoProf))
        Return SQL.Q(BdItem.Profissional, selectProfissional, New SqlClient.SqlParameter("pAno", anoLetivo))
    End Function

    Private Shared Function GetAlunosRecorrente(anoLetivo As Integer, bdIdent As String) As DataTable
        If Not SubSistema.TemRecorrente Then
            Return New DataTable
        Else
            ' Unlike the regular query, the school comes from the curricular offer, and enrolments
            ' with any situation in the listed set are counted.
            Dim selectReagenericacao = "select distinct oc.fk_escola, fk_curso ,c.Nome CursoNome,0 as CursoTipo,fk_ano,pk_turma, m.pk_matricula, m.alunocomNEE,m.EscalaoAse,i.sexo, i.ID_NaturalidadePais,m.TrabalhadorEstudante, 0 as refValencia, 0 as refTipoFormacao from  m_turma t  join M_OfertaCurricular oc on oc.FK_Turma = PK_Turma join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular join M_LinhaMatricula on PK_OfertaTurno = FK_OfertaTurno join M_Matricula m on FK_Matricula= PK_Matricula join C_MatrizCurricular on FK_MatrizCurricular=PK_MatrizCurricular join c_curso c on fk_curso=pk_curso join {0}.dbo.i_identaluno i on fk_aluno= pk_identaluno Where t.AnoLectivo =@pAno and FK_SituacaoMatricula in (1,6,7,8,9) "
            selectReagenericacao = WrapQueryTotaisAlunos(String.Format(selectReagenericacao, bdIdent))
            Return SQL.Q(BdItem.Recorrent, selectReagenericacao, New SqlClient.SqlParameter("pAno", anoLetivo))
        End If
    End Function

    ''' <summary>
    ''' Wraps a per-enrolment query in a GROUP BY over school, course, course name and type,
    ''' valencia, formation type and year, renaming fk_ano to refAno. The aliases must match the
    ''' column names GetAlunos reads. Turmas and Frequentar count distinct turmas and enrolments.
    ''' The other totals sum flags over the inner rows, not over distinct enrolments. A SASE letter
    ''' matches when EscalaoAse ends with it.
    ''' </summary>
    Private Shared Function WrapQueryTotaisAlunos(qq As String) As String
        Dim r As String

        r = "select fk_escola, fk_curso ,CursoNome,CursoTipo,fk_ano refAno,count(distinct pk_turma) Turmas, " &
            "count(distinct pk_matricula) as Frequentar, Sum(case when alunocomNEE=1 then 1 else 0 end) NEE, " &
            "sum(case when EscalaoAse like '%A' then 1 else 0 end) SASE_A , " &
            "sum(case when EscalaoAse like '%B' then 1 else 0 end) SASE_B , " &
            "sum(case when EscalaoAse like '%C' then 1 else 0 end) SASE_C ," &
            " sum(case when sexo= 'F' then 1 else 0 end) as Femininos, sum(case when sexo= 'M' then 1 else 0 end) as Masculinos, " &
            " sum(case when ID_NaturalidadePais <> '620' then 1 else 0 end) as Estrangeiros, sum(case when TrabalhadorEstudante=1 then 1 else 0 end) TrabalhadoresEstudantes, refValencia,refTipoFormacao from (" & qq & ") as TT group by fk_escola, FK_Curso,CursoNome,CursoTipo,refValencia,refTipoFormacao, fk_ano "

        Return r
    End Function

    Private Shared Function GetEscolas(anoLetivo As Integer, totaisAlunos As List(Of AlunosGeral)) As List(Of EscolaAnoLetivo)
        Dim r = New List(Of EscolaAnoLetivo)
        Dim q As String
        ' Joins the school grouping catalogue to the MISI school table in another database on the
        ' MISI code. There is no year filter here, so every school in the catalogue is considered.
        q = "select PK_EscolaAgrupamento,fk_escolasede, CodigoEscolaMISI,  NomeEscola ,  Freguesia, Agrup_ID, Sigla from D_EscolasAgrupamento ag join {0}.dbo.Escolas_MISI e on ag.CodigoEscolaMISI = e.Cod_Escola"
        q = String.Format(q, SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Misi)

        Dim res = SQL.Q(BdItem.DefaultComum, q)
        ' With no catalogue rows the school list is empty. Export then returns the students
        ' unchanged, since there is no sede.
        If res.Rows.Count = 0 Then Return r

        ' Teacher totals are keyed by PK_EscolaAgrupamento, while student totals are keyed by MISI
        ' code after the mapping in GetAlunos. That is why the lookups below use two different
        ' keys.
        Dim totaisDocentes = GetTotalDocentesPorEscola(anoLetivo)
        ' Example: two rows for one MISI code with Frequentar 20 and 15 give 35.
        Dim totaisAlunosDic = totaisAlunos.GroupBy(Function(x) x.EscolaCodigoMisi).ToDictionary(Function(x) x.Key, Function(z) z.Sum(Function(e) e.Frequentar))


        ' All parish codes are resolved in one batched query before the loop.
        Dim concelhosFreguesias = GetConcelhosFreguesias(res.Distinct(Of String)("Freguesia"))

        For Each row As DataRow In res.Rows
            Dim codigoMisiExternal As Integer = row.Try("PK_EscolaAgrupamento", 0)
            Dim e = New EscolaAnoLetivo()
            e.AnoLetivo = anoLetivo
            e.CodigoMisi = row.Try("CodigoEscolaMISI", 0)
            e.NumeroDocentes = totaisDocentes.Try(codigoMisiExternal, 0)
            e.NumeroAlunos = totaisAlunosDic.Try(e.CodigoMisi, 0)
            ' A school with zero pupils and zero teachers is left out of the export.
            If e.NumeroAlunos = 0 AndAlso e.NumeroDocentes = 0 Then
                Continue For
            End If
            e.IsSede = row.Try(Of Boolean)("fk_escolasede", False)
            e.Nome = row.Try("NomeEscola")
            e.NomeCurto = row.Try("Sigla")
            e.CodigoAgrupamentoMisi = row.Try("Agrup_ID", 0)
            e.CodFreguesiaMisi = row.Try("Freguesia")
            ' A code not found in the parish tables leaves Concelho and Freguesia as Nothing.
            If concelhosFreguesias.ContainsKey(e.CodFreguesiaMisi) Then
                Dim v = concelhosFreguesias(e.CodFreguesiaMisi)
                e.Concelho = v.Item1
                e.Freguesia = v.Item2
            End If
            r.Add(e)
        Next

        Return r



    End Function

    ''' <summary>
    ''' Adds up the three per-school dictionaries key by key: regular {5: 10} and recorrente {5: 3}
    ''' give {5: 13}. Each source counts distinct teachers only within itself, so one teacher
    ''' working in two subsystems is counted in both.
    ''' </summary>
    Private Shared Function GetTotalDocentesPorEscola(anoLetivo As Integer) As Dictionary(Of Integer, Integer)
        Dim r As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)
        For Each docentes In {GetTotalDocentesPorEscolaRegular(anoLetivo), GetTotalDocentesPorEscolaProfissional(anoLetivo), GetTotalDocentesPorEscolaRecorrente(anoLetivo)}

            For Each docente In docentes
                r(docente.Key) = If(r.ContainsKey(docente.Key), r(docente.Key) + docente.Value, docente.Value)
            Next

        Next

        Return r

    End Function

    Private Shared Function GetTotalDocentesPorEscolaRegular(anoLetivo As Integer) As Dictionary(Of Integer, Integer)
        ' Counts distinct teachers flagged Activo on the offers of each school's turmas for the
        ' year.
        Dim q As String = "select fk_escola, count(distinct FK_Professor) Docentes from M_Turma T join M_OfertaCurricular on PK_Turma = FK_Turma join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular join M_OfertaProfessor on PK_OfertaTurno = FK_OfertaTurno where t.anolectivo = @pAno And M_OfertaProfessor.Activo = 1 group by fk_escola"
        Return SQL.Q(BdItem.RegEdu, q, New SqlClient.SqlParameter("pAno", anoLetivo)).ToDictionary(Of Integer, Integer)("fk_escola", "Docentes")
    End Function

    Private Shared Function GetTotalDocentesPorEscolaProfissional(anoLetivo As Integer) As Dictionary(Of Integer, Integer)
        If Not SubSistema.TemProfissional Then Return New Dictionary(Of Integer, Integer)
        ' FK_EscolaAgrupamento is renamed fk_escola so ToDictionary finds the same column name as
        ' in the other two queries.
        Dim q As String = "select FK_EscolaAgrupamento fk_escola, count(distinct FK_Professor) Docentes from M_Turma T  join M_OfertaCurricular on PK_Turma = FK_Turma  join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular  join M_ProfessorTurno on PK_OfertaTurno = FK_OfertaTurno where t.anolectivo = @pAno And M_ProfessorTurno.Activo = 1 group by FK_EscolaAgrupamento"
        Return SQL.Q(BdItem.Profissional, q, New SqlClient.SqlParameter("pAno", anoLetivo)).ToDictionary(Of Integer, Integer)("fk_escola", "Docentes")
    End Function

    Private Shared Function GetTotalDocentesPorEscolaRecorrente(anoLetivo As Integer) As Dictionary(Of Integer, Integer)
        If Not SubSistema.TemRecorrente Then Return New Dictionary(Of Integer, Integer)
        Dim q As String = "select fk_escola, count(distinct FK_Professor) Docentes from M_Turma T join M_OfertaCurricular on PK_Turma = FK_Turma join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular join M_ProfessorTurno on PK_OfertaTurno = FK_OfertaTurno where t.anolectivo = @pAno And M_ProfessorTurno.Activo = 1 group by fk_escola"
        Return SQL.Q(BdItem.Recorrent, q, New SqlClient.SqlParameter("pAno", anoLetivo)).ToDictionary(Of Integer, Integer)("fk_escola", "Docentes")
    End Function

    Private Shared Function GetValenciaByAno(idAno As Integer) As Integer

        '1 - Melhoria das Aprendizagens
        '2 - Pré-Escolar
        '3 - 1.º Ciclo
        '4 - 2.º Ciclo
        '5 - 3.º Ciclo
        '6 - Profissional

        If idAno.Between(39, 41) Then Return 1
        ' The checks run in order and the first match wins; an id outside every set gives 0.
        ' Example: raw 50 gives 4, and raw 58 gives 6.
        If idAno.Between(1, 4) Then Return 2
        If idAno.Between(5, 8) Then Return 3
        If idAno.Between(9, 10) OrElse idAno.Between(18, 20) OrElse idAno.IsIn(48, 50, 51) Then Return 4
        If idAno.Between(11, 13) OrElse idAno.Between(21, 23) OrElse idAno.IsIn(54, 52, 49, 53, 56) Then Return 5
        If idAno.Between(14, 16) OrElse idAno.IsIn(42, 43, 44, 45, 47) OrElse idAno.IsIn(60, 58, 61, 57, 59, 62) Then Return 6
        Return 0

    End Function

    ''' <summary>
    ''' Maps extended year ids onto base ids and leaves any other id as it is: 39 gives 19, 55 gives
    ''' 12 and 30 stays 30. GetAlunos calls it only for ids above 17.
    ''' </summary>
    Private Shared Function GetAnoByAno(idAno As Integer) As Integer
        If idAno = 39 Then Return 19
        If idAno = 40 Then Return 20
        If idAno = 41 Then Return 21

        If idAno = 18 Then Return 9
        If idAno.IsIn(19, 20) Then Return 10
        If idAno = 21 Then Return 12
        If idAno.IsIn(22, 23) Then Return 13

        If idAno = 42 Then Return 15
        If idAno.IsIn(43, 44) Then Return 16
        If idAno.IsIn(45, 47) Then Return 16

        If idAno = 50 Then Return 9
        If idAno.IsIn(48, 51) Then Return 10

        If idAno = 54 Then Return 11
        If idAno.IsIn(52, 55) Then Return 12
        If idAno.IsIn(49, 53, 56) Then Return 13

        If idAno = 60 Then Return 14
        If idAno.IsIn(58, 61) Then Return 15
        If idAno.IsIn(57, 59, 62) Then Return 16

        Return idAno
    End Function

    ''' <summary>
    ''' GetAlunos passes the raw year id here, like the valencia and course-type
    ''' fallbacks.
    ''' </summary>
    Private Shared Function GetTipoFormacaoByAno(idAno As Integer) As Integer
        ' Example: 15 gives 1, 42 gives 7, 58 gives 6 and 5 gives 0. A regular row whose id is
        ' outside these sets keeps formation type 0.
        Return If(idAno.IsIn(14, 15, 16), 1,
               If(idAno.IsIn(18, 19, 20, 21, 22, 23, 42, 43, 44, 45, 47), 7,
                  If(idAno.Between(48, 62), 6, 0)))
    End Function

    Private Shared Function GetTipoCursoByAno(idAno As Integer) As Integer
        ' Any id outside the two sets, 0 included, falls to 4: 50 gives 1 and 20 gives 2.
        Return If(idAno.Between(48, 62), 1,
               If(idAno.IsIn(18, 19, 20, 21, 22, 23, 42, 43, 44, 45, 47), 2, 4))
    End Function

    ''' <summary>
    ''' Returns a map from parish code to (concelho, parish name). Null or empty input returns an
    ''' empty map without a query.
    ''' </summary>
    Private Shared Function GetConcelhosFreguesias(codsFreg As IEnumerable(Of String)) As Dictionary(Of String, Tuple(Of String, String))
        Dim r = New Dictionary(Of String, Tuple(Of String, String))

        If codsFreg Is Nothing OrElse codsFreg.Any = False Then Return r
        ' Null codes become empty strings, and duplicates are removed so each code gets one
        ' @pFregN parameter. The values stay out of the SQL text.
        Dim codigos = codsFreg.Select(Function(x) If(x, "")).Distinct.ToList
        Dim parametros = codigos.Select(Function(x, i) New SqlClient.SqlParameter("pFreg" & i, x)).ToArray
        ' The municipality is matched on the first four characters of the parish code.
        Dim query As String = String.Format("select CodFreg, concelho, Freguesia from Freguesias_MISI f join Concelhos_MISI c on c.CodConc = LEFT(f.CodFreg,4) where CodFreg in ({0})", String.Join(",", codigos.Select(Function(x, i) "@pFreg" & i)))
        Dim dt = SQL.Q(BdItem.Inovar, query, parametros)
        For Each row As DataRow In dt.Rows
            Dim f = row.Try("Freguesia")
            ' The placeholder '<Por preencher>' becomes an empty parish name. If a CodFreg
            ' repeats, the last row wins.
            r(row.Try("CodFreg")) = Tuple.Create(Of String, String)(row.Try("concelho"), If(f = "<Por preencher>", "", f))
        Next
        Return r
    End Function

    ''' <summary>
    ''' Alunos is filled first, and NormalizeRegistosSemEscola changes both lists in place.
    ''' </summary>
    Public Class Result
        Public Property Escolas As List(Of EscolaAnoLetivo)
        Public Property Alunos As List(Of AlunosGeral)
    End Class

    ''' <summary>
    ''' One grouped row of totals for a school, a year id, its classifications and a course.
    ''' </summary>
    Public Class AlunosGeral
        Public Property AnoLetivo As Integer
        Public Property EscolaCodigoMisi As Integer

        Public Property refAno As Integer
        Public Property refValencia As Integer
        Public Property refTipoFormacao As Integer
        Public Property Curso As Curso

        Public Property Turmas As Integer
        Public Property Frequentar As Integer
        Public Property Masculinos As Integer
        Public Property Femininos As Integer
        Public Property SASE_A As Integer
        Public Property SASE_B As Integer
        Public Property SASE_C As Integer

        Public Property NEE As Integer
        Public Property Estrangeiros As Integer
        Public Property ListaEsperaPreEscolar As Integer
        Public Property TrabalhadoresEstudantes As Integer
        Public Property CriancaComAcordo As Integer

        Public Function IsEqual(a As AlunosGeral) As Boolean
            ' True when year, refAno, valencia, formation type, course type and course name all
            ' match. The school code is not compared, so rows from different schools can be
            ' merged. Curso must be set on both rows, which GetAlunos always does. VB's <> treats
            ' a Nothing course name and an empty one as equal.
            Return (Me.AnoLetivo <> a.AnoLetivo OrElse Me.refAno <> a.refAno OrElse Me.refValencia <> a.refValencia OrElse Me.refTipoFormacao <> a.refTipoFormacao OrElse Me.Curso.Tipo <> a.Curso.Tipo OrElse Me.Curso.Nome <> a.Curso.Nome) = False
        End Function

        Public Sub MergeTotais(a As AlunosGeral)
            ' Adds every counter of a into this row. Identity and classification fields, and a
            ' itself, are left as they were.
            Me.Turmas += a.Turmas
            Me.Frequentar += a.Frequentar
            Me.Masculinos += a.Masculinos
            Me.Femininos += a.Femininos
            Me.SASE_A += a.SASE_A
            Me.SASE_B += a.SASE_B
            Me.SASE_C += a.SASE_C
            Me.NEE += a.NEE
            Me.Estrangeiros += a.Estrangeiros
            Me.ListaEsperaPreEscolar += a.ListaEsperaPreEscolar
            Me.TrabalhadoresEstudantes += a.TrabalhadoresEstudantes
            Me.CriancaComAcordo += a.CriancaComAcordo
        End Sub
    End Class

    ''' <summary>
    ''' GetAlunos sets only Nome and Tipo; HasAno starts as True.
    ''' </summary>
    Public Class Curso
        Public Property Nome As String
        Public Property Tipo As Integer
        Public Property HasAno As Boolean = True
        Public Property refCursoGrau As Integer
    End Class

    ''' <summary>
    ''' GetEscolas fills only the year, codes, name, short name, parish data, IsSede and the two
    ''' totals. The other properties keep their defaults, with Regime starting at 1.
    ''' </summary>
    Public Class EscolaAnoLetivo
        Public Property AnoLetivo As Integer
        Public Property CodigoMisi As Integer
        Public Property CodigoAgrupamentoMisi As String
        Public Property CodFreguesiaMisi As String
        Public Property Concelho As String
        Public Property Freguesia As String
        Public Property Morada As String
        Public Property Localidade As String
        Public Property CodigoPostal As String
        Public Property CodigoPostalLocalidade As String
        Public Property Telefone As String
        Public Property AnoConstrucao As String
        Public Property Email As String
        Public Property WebSite As String
        Public Property refFreguesia As Long
        Public Property refRedeEscolar As Long
        Public Property refTipologiaConstrucao As Long
        Public Property refTipoConstrucao As Long
        Public Property Latitude As String
        Public Property Longitude As String
        Public Property ExternalID As String
        Public Property refTipoEdificio As Long
        Public Property DescricaoEdificio As String
        Public Property Nome As String
        Public Property NomeCurto As String
        Public Property refAgrupamento As Long
        Public Property NumeroSalas As Integer
        Public Property Regime As Integer = 1
        Public Property IsSede As Boolean
        Public Property ProjetoEducativo As String
        Public Property NumeroAlunos As Integer
        Public Property NumeroDocentes As Integer
        Public Property NumeroNaoDocentes As Integer
        Public Property OfertaNaoLetiva As String
        Public Property MapaAreaInfluencia As String
    End Class
End Class
