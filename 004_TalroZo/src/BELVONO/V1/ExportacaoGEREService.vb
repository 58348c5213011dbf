' Builds a per-year export of schools and aggregated student totals, reading from three subsystem
' databases (regular, profissional, recorrente) plus the main and Misi databases. Export first
' groups student rows per school, course and year through GetAlunos. GetEscolas then reads the
' school catalogue, adds teacher counts and the student sums already computed, and drops schools
' that have neither. NormalizeRegistosSemEscola finally moves student rows whose school code
' matches no exported school onto the sede, merging them into matching rows. The RegrasAnoValencia
' functions turn raw year ids into the year, valencia, training type and course type codes used in
' the export.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico

Namespace BELVONO.V1



''' <summary>
''' Holds only shared members, and Export is its only public method. Each call queries the databases
''' afresh and keeps no state between calls.
''' </summary>
Public Class ExportacaoGEREService

    ''' <summary>
    ''' Output of Export. After normalization, each student row points at a school in Escolas,
    ''' unless no sede exists, in which case the rows are left as they came.
    ''' </summary>
    Public Class Result
        Public Property Escolas As List(Of EscolaAnoLetivo)
        Public Property Alunos As List(Of AlunosGeral)
    End Class

    ''' <summary>
    ''' Order matters: GetEscolas needs the finished student list to sum Frequentar per school code,
    ''' and the normalization step needs both lists.
    ''' </summary>
    Public Shared Function Export(anoLetivo As Integer) As Result
        Dim resultado As New Result
        'inicialmente alunos porque as escolas sao apenas as escolas com alunos
        'pesquisando por alunos manteremos apenas as escolas com alunos lisitados
        resultado.Alunos = GetAlunos(anoLetivo)
        resultado.Escolas = GetEscolas(anoLetivo, resultado.Alunos)
        Return NormalizeRegistosSemEscola(resultado)
    End Function

    ''' <summary>
    ''' Orphans are student rows whose EscolaCodigoMisi matches no exported school, including code 0
    ''' from a failed school lookup in GetAlunos and schools dropped by GetEscolas; they are folded
    ''' into the sede. With no orphans or no sede the input is returned unchanged. The same Result
    ''' instance is changed in place and returned.
    ''' </summary>
    Private Shared Function NormalizeRegistosSemEscola(dados As Result) As Result
        Dim alunosSemEscola = dados.Alunos.FindAll(
        Function(x)
            Return Not dados.Escolas.Any(Function(e) e.CodigoMisi = x.EscolaCodigoMisi)
        End Function)
        If alunosSemEscola.Any Then

            ' Find returns the first school flagged IsSede, so if several are flagged only the
            ' first receives the orphans.
            Dim escSede = dados.Escolas.Find(Function(x) x.IsSede)
            If escSede Is Nothing Then
                'nao iremos 'criar' uma escola, acerta dos alunos no GERE
                Return dados
            End If
            ' Snapshot of the sede's rows, taken before the loop. An orphan reassigned below is
            ' not added to it, so a later orphan with the same key is also reassigned rather than
            ' merged, leaving two rows with equal keys under the sede.
            Dim sedeExisteEmAlunos = dados.Alunos.FindAll(Function(x) x.EscolaCodigoMisi = escSede.CodigoMisi)
            Dim alunosToRemve As New List(Of AlunosGeral)
            For Each aSE In alunosSemEscola
                ' Local copy so the lambda below captures this iteration's value and not the loop
                ' variable.
                Dim aSE1 = aSE
                ' Matches by IsEqual: same year, refAno, valencia, training type and course type
                ' and name, ignoring the school code and all counters.
                Dim aluno As AlunosGeral = sedeExisteEmAlunos.Find(Function(x) x.IsEqual(aSE1))
                If aluno IsNot Nothing Then
                    ' Example: a sede row with Frequentar 20 plus an orphan with Frequentar 5
                    ' gives 25, and the orphan row is then dropped from the list.
                    aluno.MergeTotais(aSE1)
                    'remove
                    alunosToRemve.Add(aSE1)
                Else
                    'nao existe sede colocar a escola com a sede
                    aSE1.EscolaCodigoMisi = escSede.CodigoMisi
                End If
            Next
            ' Removal is by reference, since AlunosGeral does not override Equals, so only the
            ' exact merged orphan objects are removed.
            For Each aRemove In alunosToRemve
                dados.Alunos.Remove(aRemove)
            Next

        End If

        ' NumeroAlunos on each school was computed in GetEscolas before this step, so merging or
        ' moving rows here leaves those school totals as they were.
        Return dados
    End Function


#Region "Alunos"

    ''' <summary>
    ''' Runs the three subsystem queries, each already grouped per school, course, year, valencia
    ''' and training type, and turns every result row into one AlunosGeral. A subsystem that is not
    ''' present returns an empty table and adds no rows.
    ''' </summary>
    Private Shared Function GetAlunos(anoLetivo As Integer) As List(Of AlunosGeral)
        Dim dtTodos As New List(Of AlunosGeral)

        ' Database name of the student identity tables, spliced into each query's {0} placeholder.
        Dim bdIdent = SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Ident

        Dim AllDr = {GetAlunosRegular(anoLetivo, bdIdent), GetAlunosProfissional(anoLetivo, bdIdent), GetAlunosRecorrente(anoLetivo, bdIdent)}
        Dim escolasCodeMisi = New TalroZo.GLOBAL_.EscolaService().DaListaEscolasAgrupamentoTodas(1)


        ' Maps PK_EscolaAgrupamento to CodigoEscola. Grouping first keeps only the first entry
        ' when a key repeats, so ToDictionary cannot fail on duplicate keys.
        Dim dctTodasEscolas = escolasCodeMisi.GroupBy(Function(x) x.PK_EscolaAgrupamento) _
                            .ToDictionary(Function(x) x.Key, Function(z) z.First.CodigoEscola)


        For Each dr In AllDr
            For Each ln As DataRow In dr.Rows
                Dim toAdd As New AlunosGeral
                toAdd.AnoLetivo = anoLetivo
                ' The query returns the school's internal key, which is translated here into the
                ' code stored as EscolaCodigoMisi. A missing fk_escola, or a key absent from the
                ' map, yields 0, and NormalizeRegistosSemEscola later treats such a row as having
                ' no school.
                toAdd.EscolaCodigoMisi = UtilService.CInteger(dctTodasEscolas.Try(ln.Try("fk_escola", 0), 0))

                toAdd.Turmas = ln.Try("Turmas", 0)
                toAdd.Estrangeiros = ln.Try("Estrangeiros", 0)
                toAdd.Femininos = ln.Try("Femininos", 0)
                toAdd.Masculinos = ln.Try("Masculinos", 0)
                toAdd.Frequentar = ln.Try("Frequentar", 0)
                toAdd.NEE = ln.Try("NEE", 0)
                toAdd.SASE_A = ln.Try("SASE_A", 0)
                toAdd.SASE_B = ln.Try("SASE_B", 0)
                toAdd.SASE_C = ln.Try("SASE_C", 0)
                toAdd.TrabalhadoresEstudantes = ln.Try("TrabalhadoresEstudantes", 0)

                ' Raw year id as stored. The three derived codes below are all computed from this
                ' raw value, not from the remapped refAno.
                Dim refAnoNatIntegracao = ln.Try("refAno", 0)
                Dim refValenciaNatIntegracao = ln.Try("refValencia", 0)
                Dim refTipoFormacaoNatIntegracao = ln.Try("refTipoFormacao", 0)

                ' Ids above 17 are remapped and ids of 17 or less are kept. Example: raw 50 gives
                ' refAno 9, valencia 4 (50 is in the 48/50/51 list), training type 6 and course
                ' type 1; raw 40 gives refAno 20 and valencia 1.
                toAdd.refAno = If(refAnoNatIntegracao > 17, GetAnoByAno(refAnoNatIntegracao), refAnoNatIntegracao)
                ' A non-zero value from the query wins. Only the profissional query supplies one
                ' (7 for valencia, 3 for training type), so for those rows the year rules are
                ' skipped.
                toAdd.refValencia = If(refValenciaNatIntegracao = 0, GetValenciaByAno(refAnoNatIntegracao), refValenciaNatIntegracao)
                toAdd.refTipoFormacao = If(refTipoFormacaoNatIntegracao = 0, GetTipoFormacaoByAno(refAnoNatIntegracao), refTipoFormacaoNatIntegracao)

                toAdd.Curso = New Curso With {.Nome = ln.Try("CursoNome"), .Tipo = ln.Try("CursoTipo", 0)}
                'normalizar curso tipo
                If toAdd.Curso.Tipo = 0 Then
                    ' Regular and recorrente rows arrive with CursoTipo 0 and get a type here.
                    ' GetTipoCursoByAno never returns 0, so every row ends up with a non-zero
                    ' course type.
                    toAdd.Curso.Tipo = GetTipoCursoByAno(refAnoNatIntegracao)
                End If

                dtTodos.Add(toAdd)
            Next

        Next
        Return dtTodos
    End Function

    ''' <summary>
    ''' Regular subsystem: one distinct row per enrolment, class and course, with sex,
    ''' ID_NaturalidadePais, NEE, ASE and worker-student fields. Only enrolments with
    ''' FK_SituacaoDaMatricula 1 in the given year are read. Valencia, training type and course type
    ''' are emitted as 0, so GetAlunos derives them.
    ''' </summary>
    Private Shared Function GetAlunosRegular(anoLetivo As Integer, bdIdent As String) As DataTable
        Dim qq = "select distinct t.fk_escola , fk_curso,c.Nome CursoNome,0 as CursoTipo, fk_ano,pk_turma, m.pk_matricula, m.alunocomNEE,m.EscalaoAse,i.sexo,i.ID_NaturalidadePais,m.TrabalhadorEstudante, 0 as refValencia, 0 as refTipoFormacao from m_matricula m " _
                 &
        "join m_turma t on fk_turma= PK_Turma " _
                 &
        "join M_OfertaCurricular oc on oc.FK_Turma = PK_Turma" _
                 &
        " join C_MatrizCurricular mc on FK_MatrizCurricular= PK_MatrizCurricular" _
                 &
        " join c_curso c on fk_curso=pk_curso " _
                 &
        "join {0}.dbo.i_identaluno i on fk_aluno= pk_identaluno " _
                 &
        "Where t.AnoLectivo =@pAno And m.FK_SituacaoDaMatricula = 1 "
        ' String.Format injects only the database name; the year goes in as the @pAno parameter.
        qq = WrapQueryTotaisAlunos(String.Format(qq, bdIdent))

        Return SQL.Q(BdItem.Regular, qq, New SqlClient.SqlParameter("pAno", anoLetivo))
    End Function


    ''' <summary>
    ''' Profissional subsystem: the enrolment is reached through the offer, shift and enrolment-line
    ''' tables, and the school comes from FK_EscolaAgrupamento, aliased Fk_Escola so the wrapper's
    ''' grouping column matches. When TemProfissional(False) is False it returns an empty table, and
    ''' so no rows.
    ''' </summary>
    Private Shared Function GetAlunosProfissional(anoLetivo As Integer, bdIdent As String) As DataTable
        If SubSistema.TemProfissional(False) = False Then
            Return New DataTable
        End If

        Dim refValencia = 7 '= 'CFS LOGO PODE VARIAR

        Dim refTipoFormacao = 3 'Geral de Nivel Secundário

        Dim tipoCursoRectificar = 3 '= 'Profissional

        Dim qq = "select distinct t.FK_EscolaAgrupamento Fk_Escola, fk_curso, c.Nome CursoNome,{3} as CursoTipo,fk_ano,pk_turma, m.pk_matricula, m.alunocomNEE,m.EscalaoAse,i.sexo,i.ID_NaturalidadePais,m.TrabalhadorEstudante, {1} as refValencia, {2} as refTipoFormacao" _
                 &
        " from  m_turma t " _
                 &
        " join M_OfertaCurricular oc on oc.FK_Turma = PK_Turma" _
                 &
        " join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular" _
                &
                " join M_LinhaMatricula on PK_OfertaTurno = FK_OfertaTurno" _
             & " join M_Matricula m on FK_Matricula= PK_Matricula" _
             & " join C_DistribuicaoCurricular dc on FK_DistribuicaoCurricular = PK_DistribuicaoCurricular" _
             & " join C_MatrizCurricular on FK_MatrizCurricular=PK_MatrizCurricular" _
             & " join c_curso c on fk_curso=pk_curso" _
                 & " join {0}.dbo.i_identaluno i on fk_aluno= pk_identaluno" _
                 & " Where t.AnoLectivo =@pAno and" _
                 & " FK_SituacaoMatricula=1 "


        ' Placeholders: {0} is the database name, {1} refValencia, {2} refTipoFormacao and {3}
        ' CursoTipo, all written as literals into the select list.
        qq = WrapQueryTotaisAlunos(String.Format(qq, bdIdent, refValencia, refTipoFormacao, tipoCursoRectificar))

        Return SQL.Q(BdItem.Profissional, qq, New SqlClient.SqlParameter("pAno", anoLetivo))

    End Function


    ''' <summary>
    ''' Recorrente subsystem: uses the same join path as profissional, but takes the school from the
    ''' curricular offer and accepts enrolment situations 1, 6, 7, 8 and 9. Type codes are left at 0
    ''' for GetAlunos to derive.
    ''' </summary>
    Private Shared Function GetAlunosRecorrente(anoLetivo As Integer, bdIdent As String) As DataTable

        If SubSistema.TemRecorrente() = False Then
            Return New DataTable

        End If
        Dim qq As String

        qq = "select distinct oc.fk_escola, fk_curso ,c.Nome CursoNome,0 as CursoTipo,fk_ano," _
             & "pk_turma, m.pk_matricula, m.alunocomNEE,m.EscalaoAse,i.sexo, i.ID_NaturalidadePais,m.TrabalhadorEstudante, 0 as refValencia, 0 as refTipoFormacao " _
             & "from  m_turma t  " _
             & "join M_OfertaCurricular oc on oc.FK_Turma = PK_Turma " _
             & "join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular " _
             & "join M_LinhaMatricula on PK_OfertaTurno = FK_OfertaTurno " _
             & "join M_Matricula m on FK_Matricula= PK_Matricula " _
             & "join C_MatrizCurricular on FK_MatrizCurricular=PK_MatrizCurricular " _
             & "join c_curso c on fk_curso=pk_curso " _
             & "join {0}.dbo.i_identaluno i on fk_aluno= pk_identaluno " _
             & "Where t.AnoLectivo =@pAno and FK_SituacaoMatricula in (1,6,7,8,9) "

        qq = WrapQueryTotaisAlunos(String.Format(qq, bdIdent))

        Return SQL.Q(BdItem.Recorrente, qq, New SqlClient.SqlParameter("pAno", anoLetivo))
    End Function


    ''' <summary>
    ''' Wraps a detail query in a grouping query. Turmas and Frequentar count distinct classes and
    ''' enrolments, while the other totals add up per distinct inner row. EscalaoAse is matched on
    ''' its last character. Sex values other than F or M fall in neither column. A NULL
    ''' ID_NaturalidadePais fails the &lt;&gt; test and is not counted in Estrangeiros. fk_ano is
    ''' returned as refAno, which is the name GetAlunos reads.
    ''' </summary>
    Private Shared Function WrapQueryTotaisAlunos(qq As String) As String
        Dim query As String = "select fk_escola, fk_curso ,CursoNome,CursoTipo,fk_ano refAno" _
                & ",count(distinct pk_turma) Turmas," _
                & " count(distinct pk_matricula) as Frequentar," _
                & " Sum(case when alunocomNEE=1 then 1 else 0 end) NEE," _
                & " sum(case when EscalaoAse like '%A' then 1 else 0 end) SASE_A ," _
                & " sum(case when EscalaoAse like '%B' then 1 else 0 end) SASE_B ," _
                & " sum(case when EscalaoAse like '%C' then 1 else 0 end) SASE_C ," _
                & " sum(case when sexo= 'F' then 1 else 0 end) as Femininos," _
                & " sum(case when sexo= 'M' then 1 else 0 end) as Masculinos, " _
                 & " sum(case when ID_NaturalidadePais <> '620' then 1 else 0 end) as Estrangeiros," _
                 & " sum(case when TrabalhadorEstudante=1 then 1 else 0 end) TrabalhadoresEstudantes, refValencia,refTipoFormacao from (" & qq & ")" _
                & " as TT group by fk_escola," _
                & " FK_Curso,CursoNome,CursoTipo,refValencia,refTipoFormacao, fk_ano "

        Return query
    End Function

#End Region

#Region "Escolas"

    ''' <summary>
    ''' Reads every catalogue school joined to the Misi school table; a catalogue row without a
    ''' matching code is dropped by the inner join. Teacher counts are looked up by
    ''' PK_EscolaAgrupamento and student counts by school code, and a school with 0 of both is
    ''' skipped. Returns an empty list, without running the teacher queries, when the catalogue
    ''' query returns no rows.
    ''' </summary>
    Private Shared Function GetEscolas(anoLetivo As Integer, totaisAlunos As List(Of AlunosGeral)) As List(Of EscolaAnoLetivo)
        Dim resultado As New List(Of EscolaAnoLetivo)

        Dim query As String
        query = "select PK_EscolaAgrupamento,fk_escolasede, CodigoEscolaMISI, " &
                " NomeEscola , " &
                " Freguesia, Agrup_ID, Sigla" &
                " from D_EscolasAgrupamento ag" &
                " join {0}.dbo.Escolas_MISI e on ag.CodigoEscolaMISI = e.Cod_Escola"

        query = String.Format(query, SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Misi)
        Dim dtEscolaAgrupamento = SQL.Q(BdItem.Main, query, SQL.EmptyParam)
        If dtEscolaAgrupamento.Rows.Count = 0 Then
            Return resultado
        End If
        Dim docentesTotais = GetTotalDocentesPorEscola(anoLetivo)

        ' Sum of Frequentar per school code, taken before normalization, so rows with code 0 form
        ' their own entry. Example: rows with Frequentar 12 and 8 for code 101 give 101 → 20.
        Dim totaisAlunoCodEscola = totaisAlunos _
            .GroupBy(Function(x) x.EscolaCodigoMisi) _
            .ToDictionary(Function(x) x.Key, Function(y) y.Sum(Function(z) z.Frequentar))

        ' One lookup for all distinct parish codes, returning concelho and freguesia keyed by
        ' parish code.
        Dim dadosFreguesias = GetConcelhosFreguesias(dtEscolaAgrupamento.Distinct(Of String)("Freguesia"))

        For Each row As DataRow In dtEscolaAgrupamento.Rows
            Dim escolaAgrupamento = row.Try("PK_EscolaAgrupamento", 0)
            Dim toAdd As New EscolaAnoLetivo
            toAdd.AnoLetivo = anoLetivo
            toAdd.CodigoMisi = row.Try("CodigoEscolaMISI", 0)
            toAdd.NumeroDocentes = docentesTotais.Try(escolaAgrupamento, 0)
            toAdd.NumeroAlunos = totaisAlunoCodEscola.Try(toAdd.CodigoMisi, 0)

            If toAdd.NumeroAlunos = 0 AndAlso toAdd.NumeroDocentes = 0 Then
                'nao incluir escolas sem alunos nem docentes
                Continue For
            End If
            toAdd.IsSede = row.Try(Of Boolean)("fk_escolasede", False)

            toAdd.Nome = row.Try("NomeEscola")
            toAdd.NomeCurto = row.Try("Sigla")
            toAdd.CodigoAgrupamentoMisi = row.Try("Agrup_ID", 0)
            toAdd.CodFreguesiaMisi = row.Try("Freguesia")
            'get concelhos in misi
            If dadosFreguesias.ContainsKey(toAdd.CodFreguesiaMisi) Then
                Dim tpl = dadosFreguesias.Item(toAdd.CodFreguesiaMisi)
                toAdd.Concelho = tpl.Item1
                toAdd.Freguesia = tpl.Item2
            End If


            resultado.Add(toAdd)
        Next

        Return resultado
    End Function




#Region "TotaisDoTodos"

    ''' <summary>
    ''' totais de todos dos tres subsistemas impostos em separado por origem para diferentes bases de dados
    ''' </summary>
    Private Shared Function GetTotalDocentesPorEscola(anoLetivo As Integer) As Dictionary(Of Integer, Integer)
        ' Adds each subsystem's count per school key. Example: regular {5: 10} and profissional
        ' {5: 3} give {5: 13}. Counts are distinct only within each subsystem, so a teacher active
        ' in two subsystems at the same school is counted twice.
        Dim resultado As New Dictionary(Of Integer, Integer)
        Dim AllDr = {GetTotalDocentesPorEscolaRegular(anoLetivo), GetTotalDocentesPorEscolaProfissional(anoLetivo), GetTotalDocentesPorEscolaRecorrente(anoLetivo)}
        For Each dr In AllDr
            For Each kv In dr
                resultado(kv.Key) = If(resultado.ContainsKey(kv.Key), resultado(kv.Key) + kv.Value, kv.Value)
            Next
        Next

        Return resultado
    End Function


    ''' <summary>
    ''' Counts distinct active teachers per school in the regular subsystem, through the
    ''' M_OfertaProfessor link table.
    ''' </summary>
    Private Shared Function GetTotalDocentesPorEscolaRegular(anoLetivo As Integer) As Dictionary(Of Integer, Integer)
        Dim qq = "select fk_escola, count(distinct FK_Professor) Docentes " _
                 & "from M_Turma T " _
                 & "join M_OfertaCurricular on PK_Turma = FK_Turma " _
                 & "join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular " _
                 & "join M_OfertaProfessor on PK_OfertaTurno = FK_OfertaTurno " _
                 & "where t.anolectivo = @pAno And M_OfertaProfessor.Activo = 1 " _
                 & "group by fk_escola"

        Return SQL.Q(BdItem.Regular, qq, New SqlClient.SqlParameter("pAno", anoLetivo)).ToDictionary(Of Integer, Integer)("fk_escola", "Docentes")
    End Function

    ''' <summary>
    ''' Profissional variant: the teacher link goes through M_ProfessorTurno, and the school comes
    ''' from FK_EscolaAgrupamento aliased fk_escola for ToDictionary. Returns an empty dictionary
    ''' when the subsystem is absent.
    ''' </summary>
    Private Shared Function GetTotalDocentesPorEscolaProfissional(anoLetivo As Integer) As Dictionary(Of Integer, Integer)
        If SubSistema.TemProfissional(False) = False Then
            Return New Dictionary(Of Integer, Integer)
        End If

        Dim qq = "select FK_EscolaAgrupamento fk_escola, count(distinct FK_Professor) Docentes " _
                 & "from M_Turma T  " _
                 & "join M_OfertaCurricular on PK_Turma = FK_Turma  " _
                 & "join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular  " _
                 & "join M_ProfessorTurno on PK_OfertaTurno = FK_OfertaTurno " _
                 & "where t.anolectivo = @pAno And M_ProfessorTurno.Activo = 1 " _
                 & "group by FK_EscolaAgrupamento"

        Return SQL.Q(BdItem.Profissional, qq, New SqlClient.SqlParameter("pAno", anoLetivo)).ToDictionary(Of Integer, Integer)("fk_escola", "Docentes")
    End Function

    ''' <summary>
    ''' Recorrente variant with the same shape as the profissional one, but grouped by fk_escola.
    ''' Returns an empty dictionary when the subsystem is absent.
    ''' </summary>
    Private Shared Function GetTotalDocentesPorEscolaRecorrente(anoLetivo As Integer) As Dictionary(Of Integer, Integer)
        If SubSistema.TemRecorrente() = False Then
            Return New Dictionary(Of Integer, Integer)
        End If

        Dim qq = "select fk_escola, count(distinct FK_Professor) Docentes" _
                 & " from M_Turma T" _
                 & " join M_OfertaCurricular on PK_Turma = FK_Turma" _
                 & " join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular" _
                 & " join M_ProfessorTurno on PK_OfertaTurno = FK_OfertaTurno" _
                 & " where t.anolectivo = @pAno And M_ProfessorTurno.Activo = 1 group by fk_escola"

        Return SQL.Q(BdItem.Recorrente, qq, New SqlClient.SqlParameter("pAno", anoLetivo)).ToDictionary(Of Integer, Integer)("fk_escola", "Docentes")
    End Function

#End Region


#End Region

#Region "RegrasAnoValencia"

    ''' <summary>
    ''' Valencia code for a raw year id, used only when the query sent 0. Branches are checked in
    ''' order and the first match wins; an id in none of them, such as 17 or 24, gives 0.
    ''' </summary>
    Private Shared Function GetValenciaByAno(idAno As Integer) As Integer
        If idAno.Between(39, 41) Then
            Return 1 ' regime regular
        ElseIf idAno.Between(1, 4) Then
            Return 2 'cursos tecnologico
        ElseIf idAno.Between(5, 8) Then
            Return 3
            'cursos regulamentados antigos v5
        ElseIf idAno.Between(9, 10) OrElse idAno.Between(18, 20) OrElse idAno.IsIn(48, 50, 51) Then
            Return 4
        ElseIf idAno.Between(11, 13) OrElse idAno.Between(21, 23) OrElse idAno.IsIn(54, 52, 55, 49, 53, 56) Then
            Return 5
        ElseIf idAno.Between(14, 16) OrElse idAno.IsIn(42, 43, 44, 45, 47) OrElse idAno.IsIn(60, 58, 61, 57, 59, 62) Then
            Return 6
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Maps raw year ids to export year codes; GetAlunos calls it only for ids above 17. Ids not
    ''' listed, such as 46, come back unchanged. Example: 43, 44, 45 and 47 all give 16.
    ''' </summary>
    Private Shared Function GetAnoByAno(idAno As Integer) As Integer
        If idAno = 39 Then
            Return 19
        ElseIf idAno = 40 Then
            Return 20
        ElseIf idAno = 41 Then
            Return 21
        ElseIf idAno = 18 Then
            Return 9
        ElseIf idAno.IsIn(19, 20) Then
            Return 10
        ElseIf idAno = 21 Then
            Return 12
        ElseIf idAno.IsIn(22, 23) Then
            Return 13
        ElseIf idAno = 42 Then
            Return 15
        ElseIf idAno.IsIn(43, 44) Then
            Return 16
        ElseIf idAno.IsIn(45, 47) Then
            Return 16
            'cfs
        ElseIf idAno = 50 Then
            Return 9
        ElseIf idAno.IsIn(48, 51) Then
            Return 10
        ElseIf idAno = 54 Then
            Return 11
        ElseIf idAno.IsIn(52, 55) Then
            Return 12
        ElseIf idAno.IsIn(49, 53, 56) Then
            Return 13
            '-----------------------
        ElseIf idAno = 60 Then
            Return 14
        ElseIf idAno.IsIn(58, 61) Then
            Return 15
        ElseIf idAno.IsIn(57, 59, 62) Then
            Return 16

        End If

        Return idAno
    End Function


    ''' <summary>
    ''' Training type for a raw year id: 14, 15 and 16 give 1, the listed 18–23 and 42–47 ids give
    ''' 7, the 48 to 62 range gives 6, and any other id gives 0.
    ''' </summary>
    Private Shared Function GetTipoFormacaoByAno(idAno As Integer) As Integer

        If idAno.IsIn(14, 15, 16) Then
            Return 1
        ElseIf idAno.IsIn(18, 19, 20, 21, 22, 23, 42, 43, 44, 45, 47) Then
            Return 7
        ElseIf idAno.Between(48, 62) Then
            Return 6
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Course type for a raw year id: the 48 to 62 range gives 1, the same 18–23 and 42–47 list as
    ''' above gives 2, and every other id falls back to 4, so the result is never 0.
    ''' </summary>
    Private Shared Function GetTipoCursoByAno(idAno As Integer) As Integer

        If idAno.Between(48, 62) Then
            Return 1
        ElseIf idAno.IsIn(18, 19, 20, 21, 22, 23, 42, 43, 44, 45, 47) Then
            Return 2
        End If

        Return 4
    End Function


#End Region


#Region "ConcelhoFreguesia"


    ''' <summary>
    ''' Returns parish code → (concelho, freguesia) for the given codes. When the input is Nothing
    ''' or empty it returns an empty dictionary without querying.
    ''' </summary>
    Private Shared Function GetConcelhosFreguesias(codsFreg As IEnumerable(Of String)) As Dictionary(Of String, Tuple(Of String, String)) ' CodFreg, concelho, Freguesia
        Dim resultado As New Dictionary(Of String, Tuple(Of String, String))
        If codsFreg Is Nothing OrElse codsFreg.Any = False Then
            Return resultado
        End If

        ' The concelho is joined on the first four characters of the parish code.
        Dim query As String = "select CodFreg, concelho, Freguesia" _
                            & " from Freguesias_MISI f" _
                            & " join Concelhos_MISI c on c.CodConc = LEFT(f.CodFreg,4)" _
                            & " where CodFreg in ({0})"

        ' Because the IN list is built as text rather than as parameters, codes are embedded as
        ' quoted literals with single quotes doubled, and duplicates are removed.
        query = String.Format(query, String.Join(",", codsFreg.Select(Function(x) "'" & x.Replace("'", "''") & "'").Distinct))
        Dim dta = SQL.Q(BdItem.Misi, query, SQL.EmptyParam)

        For Each row As DataRow In dta.Rows
            Dim freguesia As String = row.Try("Freguesia")
            ' The '<Por preencher>' placeholder name becomes an empty string. If a CodFreg
            ' repeats, the last row wins.
            resultado(row.Try("CodFreg")) = Tuple.Create(row.Try("concelho"), If(freguesia = "<Por preencher>", "", freguesia))
        Next

        Return resultado
    End Function


#End Region


    ''' <summary>
    ''' One aggregated student row. The key fields are year, school code, refAno, valencia, training
    ''' type and course; the rest are counters.
    ''' </summary>
    Public Class AlunosGeral
        Public Property AnoLetivo As Integer
        Public Property EscolaCodigoMisi As Integer
        Public Property refAno() As Integer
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

        ''' <summary>
        ''' Compares every key field except EscolaCodigoMisi, so rows from different schools can
        ''' match. Both Curso values must be set. VB string = treats Nothing and an empty string as
        ''' equal, so a missing course name matches an empty one.
        ''' </summary>
        Public Function IsEqual(a As AlunosGeral) As Boolean
            Return AnoLetivo = a.AnoLetivo AndAlso refAno = a.refAno AndAlso refValencia = a.refValencia AndAlso refTipoFormacao = a.refTipoFormacao AndAlso Curso.Tipo = a.Curso.Tipo AndAlso Curso.Nome = a.Curso.Nome
        End Function
        ''' <summary>
        ''' Adds each counter of a into this row; the key fields, AnoLetivo and Curso are left
        ''' untouched.
        ''' </summary>
        Public Sub MergeTotais(a As AlunosGeral)
            Turmas = Turmas + a.Turmas
            Frequentar = Frequentar + a.Frequentar
            Masculinos = Masculinos + a.Masculinos
            Femininos = Femininos + a.Femininos
            SASE_A = SASE_A + a.SASE_A
            SASE_B = SASE_B + a.SASE_B
            SASE_C = SASE_C + a.SASE_C
            NEE = NEE + a.NEE
            Estrangeiros = Estrangeiros + a.Estrangeiros
            ListaEsperaPreEscolar = ListaEsperaPreEscolar + a.ListaEsperaPreEscolar
            TrabalhadoresEstudantes = TrabalhadoresEstudantes + a.TrabalhadoresEstudantes
            CriancaComAcordo = CriancaComAcordo + a.CriancaComAcordo
        End Sub
    End Class

    ''' <summary>
    ''' Course key of a student row. GetAlunos sets only Nome and Tipo, and HasAno defaults to True.
    ''' </summary>
    Public Class Curso
        Public Property Nome As String
        Public Property Tipo As Integer
        Public Property HasAno As Boolean = True
        Public Property refCursoGrau As Integer
    End Class


    ''' <summary>
    ''' School row of the export. GetEscolas fills the year, the codes, the counts, IsSede, the
    ''' names and the parish data; other properties keep their defaults, with Regime starting at 1.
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

End Namespace
