' Builds the two tables behind a school-year statistics report, one counting candidaturas per
' school year and course group across twenty benefit and repetition columns, and one counting
' active enrolments per year band. PreencheTabelaSS10 first loads every candidatura of the school
' and year from the Sase database, the escalão bonus rows, the awarded merit scholarships and the
' enrolment counts from the basic and professional databases. It then walks year codes 5 to 16 in
' order. For each slice of candidaturas it calls CalculaTotaisAlunosABonificareBolsasMerito,
' writes a detail row, folds the counts into block subtotals and clears them after each SubTotal
' row, and closes with a grand Total row.
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports InovarDal
Imports InovarDal.DALSASE
Imports TalroZo.GLOBAL_

Namespace SASE
    Partial Public Class ImpressoesService

#Region "Séries Estatísticas"


        ''' <summary>
        ''' Returns a list whose item 0 is the per-year detail table and whose item 1 is a
        ''' single-row enrolment summary, so callers must read them by position. usaAlunos enables
        ''' the basic-education lookups (course-group turmas and enrolment counts) and usaPro
        ''' enables the professional ones; when a flag is off, that source contributes empty turma
        ''' lists and no enrolment rows instead of being queried.
        ''' </summary>
        Public Function PreencheTabelaSS10(anolectivo As Integer, idescola As Integer, usaAlunos As Boolean, usaPro As Boolean) As List(Of DataTable)
            Dim UController As New TalroZo.GLOBAL_.UtilService
            Dim Dt_SS10 As New DataTable
            ' Descricao holds the row label and Tipo marks the row kind: 0 for detail rows, 100
            ' for SubTotal rows and 1000 for the final Total row.
            Dt_SS10.Columns.Add("Descricao", GetType(String))
            Dt_SS10.Columns.Add("Tipo", GetType(Integer))
            ' The twenty count columns after Tipo are filled positionally by every Rows.Add below.
            ' Result indexes 0 to 14 land in NRepetentesA through BolsasC, and indexes 17 to 21
            ' land in NRepetentesC through EmprestimoC, so reordering these columns shifts every
            ' value.
            Dt_SS10.Columns.Add("NRepetentesA", GetType(Integer))
            Dt_SS10.Columns.Add("RepetentesA", GetType(Integer))
            Dt_SS10.Columns.Add("NRepetentesB", GetType(Integer))
            Dt_SS10.Columns.Add("RepetentesB", GetType(Integer))
            Dt_SS10.Columns.Add("DI", GetType(Integer))
            Dt_SS10.Columns.Add("Total", GetType(Integer))
            Dt_SS10.Columns.Add("LivrosA", GetType(Integer))
            Dt_SS10.Columns.Add("LivrosB", GetType(Integer))
            Dt_SS10.Columns.Add("MaterialA", GetType(Integer))
            Dt_SS10.Columns.Add("MaterialB", GetType(Integer))
            Dt_SS10.Columns.Add("EmprestimoA", GetType(Integer))
            Dt_SS10.Columns.Add("EmprestimoB", GetType(Integer))
            Dt_SS10.Columns.Add("BolsasA", GetType(Integer))
            Dt_SS10.Columns.Add("BolsasB", GetType(Integer))
            Dt_SS10.Columns.Add("BolsasC", GetType(Integer))
            Dt_SS10.Columns.Add("NRepetentesC", GetType(Integer))
            Dt_SS10.Columns.Add("RepetentesC", GetType(Integer))
            Dt_SS10.Columns.Add("LivrosC", GetType(Integer))
            Dt_SS10.Columns.Add("MaterialC", GetType(Integer))
            Dt_SS10.Columns.Add("EmprestimoC", GetType(Integer))


            ' Fetches one row per candidatura joined to its merit scholarships. Because the join
            ' is a left outer join, candidaturas without a scholarship are kept, and a candidatura
            ' with several BolsaMerito rows appears once per scholarship.
            ' MatriculaGalmelioProfissional is exposed as epro, which the course filters further
            ' down read.
            Dim QueryAlunos As String = DB.Select(Candidatura.Columns.Fk_Aluno + " as N_Alunos",
                                              Candidatura.Columns.EscAbonoFamilia + " as EscAbonoFamilia",
                                              Candidatura.Columns.Fk_Escalao + " as Fk_Escalao",
                                              Candidatura.Columns.AlunoNEE + " as AlunoNEE",
                                              Candidatura.Columns.Fk_Ano + " as Fk_Ano",
                                              BolsaMerito.Columns.Pk_BolsaMerito + " as N_BolsasMerito",
                                              Candidatura.Columns.Repetente + " as Repetente",
                                              Candidatura.Columns.EmprestimoLivros + " as EmprestimoLivros",
                                              Candidatura.Columns.Fk_Turma + " as Fk_Turma",
                                              Candidatura.Columns.MatriculaGalmelioProfissional + " epro").
                            From(Candidatura.Schema).
                            LeftOuterJoin(BolsaMerito.Fk_CandidaturaColumn, Candidatura.Pk_CandidaturaColumn).BuildSqlStatement
            ' The filter is appended as raw SQL after BuildSqlStatement, so the @idescola and
            ' @anolectivo names here must match the Parameter calls passed to Q. The year filter
            ' reached through the year loop depends on the Fk_Ano column produced here.
            QueryAlunos += " WHERE [dbo].[S_Candidaturas].[FK_Escola] = @idescola"
            QueryAlunos += " AND [dbo].[S_Candidaturas].[AnoLectivo] = @anolectivo"
            QueryAlunos += " ORDER BY FK_Ano ASC"

            ' Runs the assembled SQL on the Sase connection. Every later slice of candidaturas is
            ' taken in memory from this one table with DataTable.Select rather than by querying
            ' again.
            Dim Dt_Candidaturas As DataTable = Q(SubsonicHelper.ConnString.SubsonicProviderHelpers.Sase, QueryAlunos, Parameter("idescola", idescola), Parameter("anolectivo", anolectivo))
            ' Collects the distinct scholarship ids referenced by the loaded candidaturas, keeping
            ' only scholarships whose AtribuirBolsa is non-zero. The list is passed unchanged to
            ' every CalculaTotaisAlunosABonificareBolsasMerito call.
            Dim Dt_BolsasDeMerito As List(Of Integer) = DB.Select(BolsaMerito.Columns.Pk_BolsaMerito).From(BolsaMerito.Schema).
                           Where(BolsaMerito.Columns.Pk_BolsaMerito).
                           In((From row In Dt_Candidaturas.Select() Select row.Try("N_BolsasMerito", 0)).Distinct).And(BolsaMerito.Columns.AtribuirBolsa).IsNotEqualTo(0).ExecuteDataSet.Tables(0).Distinct(Of Integer)(BolsaMerito.Columns.Pk_BolsaMerito).ToList


            ' Loads the escalão bonus rows joined to their escalão for the same year and school,
            ' restricted to bonus ids 2 and 5. Each year pass later slices this table by Fk_Ano.
            Dim BonificacoesQuery As String = DB.Select().From(BonificacoesEscalo.Schema).
                InnerJoin(Escalo.Pk_EscalaoColumn, BonificacoesEscalo.Fk_EscalaoColumn).BuildSqlStatement
            BonificacoesQuery += " WHERE " + BonificacoesEscalo.Columns.Fk_Bonificacao + " in (2,5)"
            BonificacoesQuery += " AND " + Escalo.Columns.AnoLectivo + " = @anolectivo"
            BonificacoesQuery += " AND " + Escalo.Fk_EscolaColumn.QualifiedName + " = @idescola"
            'END BONIFICACOES

            Dim Dt_Bonificacoes As DataTable = Q(SubsonicHelper.ConnString.SubsonicProviderHelpers.Sase, BonificacoesQuery, Parameter("anolectivo", anolectivo), Parameter("idescola", idescola))

            ' Takes the candidaturas of the secondary year codes so that only their turmas are
            ' looked up in the curricular offerings below.
            Dim Candidatura1 As DataRow() = Dt_Candidaturas.Select("Fk_Ano in (14,15,16,42,43,44,45)")
            Dim AllCurrentSelect As List(Of Integer) = Candidatura1.Select(Function(x) x.Try("Fk_Turma", 0)).Distinct().ToList()
            ' Maps each course group, keyed 0, 1 and 2, to its turma ids. The year-14 to year-16
            ' passes index this with indexCurso. All three keys start as empty lists so those
            ' lookups never fail when usaAlunos or usaPro is off.
            Dim TurmasSelect As New Dictionary(Of Integer, List(Of Integer))
            TurmasSelect(0) = New List(Of Integer)
            TurmasSelect(1) = New List(Of Integer)
            TurmasSelect(2) = New List(Of Integer)

            If usaAlunos Then


                ' Finds, in the basic-education database, the curricular offerings of the selected
                ' turmas together with the internal code of their course, reached through the
                ' matrix.
                Dim Dt_OfertasC As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma + " as Fk_Turma",
                                   DALENSINOBASICO.Curso.Columns.Codigo_Interno).
                                From(DALENSINOBASICO.OfertaCurricular.Schema).
                    InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
                    InnerJoin(DALENSINOBASICO.Curso.Pk_CursoColumn, DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn).
                                Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).
                                In(AllCurrentSelect).ExecuteDataSet.Tables(0)
                ' Splits the turmas by course internal code into the listed set (key 1) and
                ' everything else (key 0). A turma with offerings in both sets ends up in both
                ' lists.
                Dim TurmasCTEP As List(Of Integer) = Dt_OfertasC.Select(DALENSINOBASICO.Curso.Columns.Codigo_Interno + " in (204, 205, 206, 207, 208, 209, 210, 211, 212, 213)").Select(Function(x) x.Try("Fk_Turma", 0)).Distinct().ToList()
                Dim TurmasNaoCTEP As List(Of Integer) = Dt_OfertasC.Select(DALENSINOBASICO.Curso.Columns.Codigo_Interno + " not in (204, 205, 206, 207, 208, 209, 210, 211, 212, 213)").Select(Function(x) x.Try("Fk_Turma", 0)).Distinct().ToList()
                TurmasSelect(0) = TurmasNaoCTEP
                TurmasSelect(1) = TurmasCTEP
            End If
            If usaPro Then
                ' Reads, from the professional database, the distinct turma ids among the selected
                ' turmas that have an offering linked through distribution, matrix and course.
                ' These become course group 2.
                Dim Dt_OfertasI As List(Of Integer) = BriteRix.DAL.DB.Select(BriteRix.DAL.OfertaCurricular.Columns.Fk_Turma).
                                    From(BriteRix.DAL.OfertaCurricular.Schema).
                                    InnerJoin(BriteRix.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, BriteRix.DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn).
                                    InnerJoin(BriteRix.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, BriteRix.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn).
                                    InnerJoin(BriteRix.DAL.Curso.Pk_CursoColumn, BriteRix.DAL.MatrizCurricular.Fk_CursoColumn).
                                                Where(BriteRix.DAL.OfertaCurricular.Columns.Fk_Turma).
                                                In(AllCurrentSelect).ExecuteDataSet.Tables(0).Distinct(BriteRix.DAL.OfertaCurricular.Columns.Fk_Turma).ToList

                TurmasSelect(2) = Dt_OfertasI
            End If
            ' Adds to course group 2 the turmas of candidaturas whose Fk_Ano is 57 to 62, read
            ' from the candidatura table. When usaPro is off, AddRange appends to the empty list
            ' created at the start, so group 2 then holds only these turmas.
            Dim Dt_OfertasA As List(Of Integer) = DB.Select(Candidatura.Fk_TurmaColumn().QualifiedName).
                                From(Candidatura.Schema).
                    Where(Candidatura.Columns.Fk_Ano).
                    In({57, 58, 59, 60, 61, 62}.ToList).ExecuteDataSet.Tables(0).Distinct(Candidatura.Columns.Fk_Turma).ToList
            TurmasSelect(2).AddRange(Dt_OfertasA)

            'NStatTab1
            Dim NStatTab1 As New DataTable
            ' Summary table with one column per year band (T1 to T12) plus group sums T1C, T2C,
            ' T3C and TSec. Its single row is filled positionally at the end of the method.
            NStatTab1.Columns.Add("T1", GetType(Integer))
            NStatTab1.Columns.Add("T2", GetType(Integer))
            NStatTab1.Columns.Add("T3", GetType(Integer))
            NStatTab1.Columns.Add("T4", GetType(Integer))
            NStatTab1.Columns.Add("T1C", GetType(Integer))
            NStatTab1.Columns.Add("T5", GetType(String)) ' to add dados agregados
            NStatTab1.Columns.Add("T6", GetType(Integer))
            NStatTab1.Columns.Add("T2C", GetType(Integer))
            NStatTab1.Columns.Add("T7", GetType(Integer))
            NStatTab1.Columns.Add("T8", GetType(Integer))
            NStatTab1.Columns.Add("T9", GetType(Integer))
            NStatTab1.Columns.Add("T3C", GetType(Integer))
            NStatTab1.Columns.Add("T10", GetType(Integer))
            NStatTab1.Columns.Add("T11", GetType(Integer))
            NStatTab1.Columns.Add("T12", GetType(Integer))
            NStatTab1.Columns.Add("TSec", GetType(Integer))
            ' Counts distinct enrolments per FK_Nivel above 4 in the basic database, with a
            ' non-zero situation. FK_Nivel is aliased to FK_Ano so its rows merge into the same
            ' column as the professional counts.
            Dim NmatriculasbasicoQuery As String = " select COUNT (DISTINCT PK_Matricula) as NMatriculas, FK_Nivel as FK_Ano "
            NmatriculasbasicoQuery += " from M_Matricula "
            NmatriculasbasicoQuery += " join M_Turma on FK_Turma = PK_Turma "
            NmatriculasbasicoQuery += " where M_Matricula.FK_Nivel > 4 "
            NmatriculasbasicoQuery += " and M_Matricula.FK_SituacaoDaMatricula <> 0 "
            NmatriculasbasicoQuery += " and AnoLectivo = @anolectivo"
            NmatriculasbasicoQuery += " group by FK_Nivel "
            NmatriculasbasicoQuery += " order by FK_Nivel asc "

            ' Counts distinct enrolments per turma FK_Ano above 4 in the professional database,
            ' joining through enrolment lines, shift offerings and curricular offerings, and
            ' keeping only active enrolments.
            Dim NmatriculasprofissionalQuery As String = " select COUNT (DISTINCT PK_Matricula) as NMatriculas, FK_Ano as FK_Ano "
            NmatriculasprofissionalQuery += " from M_Matricula "
            NmatriculasprofissionalQuery += " join M_LinhaMatricula on PK_Matricula = FK_Matricula"
            NmatriculasprofissionalQuery += " join M_OfertaTurno on FK_OfertaTurno = PK_OfertaTurno"
            NmatriculasprofissionalQuery += " join M_OfertaCurricular on FK_OfertaCurricular = PK_OfertaCurricular"
            NmatriculasprofissionalQuery += " join M_Turma on FK_Turma = PK_Turma"
            NmatriculasprofissionalQuery += " where M_Turma.FK_Ano > 4"
            NmatriculasprofissionalQuery += " and M_Matricula.MatriculaActiva <> 0"
            NmatriculasprofissionalQuery += " and AnoLectivo = @anolectivo"
            NmatriculasprofissionalQuery += " group by FK_Ano"
            NmatriculasprofissionalQuery += " order by FK_Ano asc"


            ' When a flag is off, an empty DataTable with no columns is used instead of running
            ' the query, so that source simply adds no rows to the merge.
            Dim DT_Nmatriculasbasico As DataTable = If(usaAlunos, Q(SubsonicHelper.ConnString.SubsonicProviderHelpers.Basico, NmatriculasbasicoQuery, Parameter("anolectivo", anolectivo)), New DataTable)
            Dim DT_Nmatriculasprofissional As DataTable = If(usaPro, Q(SubsonicHelper.ConnString.SubsonicProviderHelpers.Profissional, NmatriculasprofissionalQuery, Parameter("anolectivo", anolectivo)), New DataTable)

            ' Merges both count sets into one table. When both flags are off the merged table has
            ' no columns, and the Fk_Ano filters below would throw on an unknown column, so the
            ' two expected columns are added to keep those Select calls working on an empty table.
            Dim NmatriculasCT1 As New DataTable
            NmatriculasCT1.Merge(DT_Nmatriculasbasico)
            NmatriculasCT1.Merge(DT_Nmatriculasprofissional)
            If NmatriculasCT1.Columns.Count = 0 Then
                NmatriculasCT1.Columns.Add("NMatriculas", GetType(Integer))
                NmatriculasCT1.Columns.Add("FK_Ano", GetType(Integer))
            End If

            ' Dictionary from EscaloesService for the year, passed as is to each
            ' CalculaTotaisAlunosABonificareBolsasMerito call.
            Dim difAF As Dictionary(Of Integer, List(Of Integer)) = New EscaloesService().GetDicionarioAbonoFamiliaListaIdsEscaloes(anolectivo)

            'Criar Variaveis
            Dim Total13 As Integer = 0
            ' Total13 to TotalTriagens hold the enrolment count of each year band for the
            ' NStatTab1 row. Each is set exactly once, in the pass for its year code.
            Dim Total46 As Integer = 0
            Dim Total710 As Integer = 0
            Dim Total1113 As Integer = 0
            Dim Total1618 As Integer = 0
            Dim Total1921 As Integer = 0
            Dim Total2224 As Integer = 0
            Dim Total2527 As Integer = 0
            Dim Total3033 As Integer = 0
            Dim Total3436 As Integer = 0
            Dim TotalDoses As Integer = 0
            Dim TotalTriagens As Integer = 0
            ' The T1_ accumulators hold the running sums of the current block (years 5 to 8, 9 to
            ' 10, 11 to 13, or a single year from 14 to 16). They are emptied into the grand
            ' totals and reset to zero whenever a SubTotal row is written.
            Dim T1_2B_1C As Integer = 0
            Dim T1_2B_2C As Integer = 0
            Dim T1_2B_3C As Integer = 0
            Dim T1_2B_4C As Integer = 0
            Dim T1_20B_1C As Integer = 0
            Dim T1_20B_2C As Integer = 0
            Dim T1_3A_1C As Integer = 0
            Dim T1_3A_2C As Integer = 0
            Dim T1_3A_4C As Integer = 0
            Dim T1_3B_13C As Integer = 0
            Dim T1_20B_3C As Integer = 0
            Dim T1_3B_17C As Integer = 0
            Dim T1_3B_20C As Integer = 0
            Dim T1_19A_5C As Integer = 0
            Dim T1_19A_1C As Integer = 0
            Dim T1_19A_2C As Integer = 0
            Dim T1_20A_3C As Integer = 0
            Dim T1_20A_8C As Integer = 0
            Dim T1_20A_9C As Integer = 0
            Dim T1_20A_2C As Integer = 0
            ' Grand totals, one per count column, each fed only when a block closes. They
            ' therefore equal the sum of all SubTotal rows.
            Dim TotalNRepetentesA As Integer = 0
            Dim TotalRepetentesA As Integer = 0
            Dim TotalNRepetentesB As Integer = 0
            Dim TotalRepetentesB As Integer = 0
            Dim TotalNRepetentesC As Integer = 0
            Dim TotalRepetentesC As Integer = 0
            Dim TotalDI As Integer = 0
            Dim TotalGeral As Integer = 0
            Dim TotalLivrosA As Integer = 0
            Dim TotalLivrosB As Integer = 0
            Dim TotalLivrosC As Integer = 0
            Dim TotalMaterialA As Integer = 0
            Dim TotalMaterialC As Integer = 0
            Dim TotalMaterialB As Integer = 0
            Dim TotalEmprestimoA As Integer = 0
            Dim TotalEmprestimoB As Integer = 0
            Dim TotalEmprestimoC As Integer = 0
            Dim TotalBolsasA As Integer = 0
            Dim TotalBolsasB As Integer = 0
            Dim TotalBolsasC As Integer = 0

            ' Year codes run from 5 to 16. Each detail label shows codigoAnos minus 4, so code 5
            ' becomes "1º Ano" and code 16 becomes "12º Ano".
            Dim codigoAnos As Integer = 5
            Do

                ' Recreated on every pass. For codes 5 to 13 it is replaced by the calculation
                ' result before the detail row reads it.
                Dim Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados As New List(Of Integer)
                Dim Candidaturas As DataRow() = Nothing
                Dim Bonificacoes As DataRow() = Nothing

                If codigoAnos.Between(5, 8) Then

                    Select Case codigoAnos
                        Case 5
                            ' Summing over no matching rows yields 0, so a year without enrolments
                            ' leaves its band at zero. The filters mix Fk_Ano and FK_Ano casing,
                            ' which works because DataTable column lookup ignores case when only
                            ' one column matches.
                            Total13 = NmatriculasCT1.Select("Fk_Ano in (5)").Select(Function(x) x.Try("NMatriculas", 0)).Sum
                        Case 6
                            Total46 = NmatriculasCT1.Select("FK_Ano in (6)").Select(Function(x) x.Try("NMatriculas", 0)).Sum
                        Case 7
                            Total710 = NmatriculasCT1.Select("Fk_Ano in (7)").Select(Function(x) x.Try("NMatriculas", 0)).Sum
                        Case 8
                            Total1113 = NmatriculasCT1.Select("FK_Ano in (8)").Select(Function(x) x.Try("NMatriculas", 0)).Sum
                    End Select

                    ' Codes 5 to 8 each select only their own Fk_Ano for candidaturas, bonuses and
                    ' enrolments.
                    Candidaturas = Dt_Candidaturas.Select("Fk_Ano in (" & codigoAnos & ")")
                    Bonificacoes = Dt_Bonificacoes.Select("Fk_Ano in (" & codigoAnos & ")")
                    Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados = CalculaTotaisAlunosABonificareBolsasMerito(Candidaturas, Bonificacoes, Dt_BolsasDeMerito, difAF)


                ElseIf codigoAnos.Between(9, 10) Then

                    Select Case codigoAnos
                        Case 9
                            ' Codes 9 and 10 each gather several Fk_Ano values into one detail
                            ' row. The same list is used for candidaturas, bonuses and the
                            ' enrolment band so all three stay consistent.
                            Candidaturas = Dt_Candidaturas.Select("Fk_Ano in (9, 18, 50)")
                            Bonificacoes = Dt_Bonificacoes.Select("Fk_Ano in (9, 18, 50)")
                            Total1618 = NmatriculasCT1.Select("Fk_Ano in (9, 18, 50)").Select(Function(x) x.Try("NMatriculas", 0)).Sum
                        Case 10
                            Candidaturas = Dt_Candidaturas.Select("Fk_Ano in (10, 19, 20, 48, 51)")
                            Bonificacoes = Dt_Bonificacoes.Select("Fk_Ano in (10, 19, 20, 48, 51)")
                            Total1921 = NmatriculasCT1.Select("FK_Ano in (10, 19, 20, 48, 51)").Select(Function(x) x.Try("NMatriculas", 0)).Sum
                    End Select
                    Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados = CalculaTotaisAlunosABonificareBolsasMerito(Candidaturas, Bonificacoes, Dt_BolsasDeMerito, difAF)
                ElseIf codigoAnos.Between(11, 13) Then

                    Select Case codigoAnos
                        Case 11
                            ' Codes 11 to 13 gather several Fk_Ano values each in the same way,
                            ' and code 13 closes the third block through the SubTotal check below.
                            Candidaturas = Dt_Candidaturas.Select("Fk_Ano IN (11, 52, 54) ")
                            Bonificacoes = Dt_Bonificacoes.Select("Fk_Ano IN (11, 52, 54) ")
                            Total2224 = NmatriculasCT1.Select("FK_Ano IN (11, 52, 54) ").Select(Function(x) x.Try("NMatriculas", 0)).Sum
                        Case 12
                            Candidaturas = Dt_Candidaturas.Select("Fk_Ano in (12, 21, 55)")
                            Bonificacoes = Dt_Bonificacoes.Select("Fk_Ano in (12, 21, 55)")
                            Total2527 = NmatriculasCT1.Select("FK_Ano in (12, 21, 55)").Select(Function(x) x.Try("NMatriculas", 0)).Sum
                        Case 13
                            Candidaturas = Dt_Candidaturas.Select("Fk_Ano in (13, 22, 23, 49, 56,53)")
                            Bonificacoes = Dt_Bonificacoes.Select("Fk_Ano in (13, 22, 23, 49, 56,53)")
                            Total3033 = NmatriculasCT1.Select("FK_Ano in (13, 22, 23, 49, 56,53)").Select(Function(x) x.Try("NMatriculas", 0)).Sum
                    End Select
                    Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados = CalculaTotaisAlunosABonificareBolsasMerito(Candidaturas, Bonificacoes, Dt_BolsasDeMerito, difAF)
                Else

                    ' Suffix from GetTextoCursos for the current course group, appended to the
                    ' "Cursos" label of each row in the year-14 to year-16 passes.
                    Dim Texto As String = ""

                    Select Case codigoAnos
                        Case 14

                            ' The bonus slice is shared by all three course passes of this year,
                            ' while the candidatura slice changes with each pass.
                            Bonificacoes = Dt_Bonificacoes.Select("Fk_Ano IN (14, 57, 58, 60)")

                            Dim indexCurso As Integer = 0
                            ' Runs indexCurso 0, 1 and 2, matching the keys of TurmasSelect. It
                            ' produces three detail rows, one per course group, before the year's
                            ' SubTotal row.
                            Do

                                Texto = GetTextoCursos(indexCurso)
                                ' Course groups 0 and 1 take only candidaturas with epro equal to
                                ' 0. Group 2 takes candidaturas with a non-zero epro, or with one
                                ' of the listed Fk_Ano values, whatever their epro.
                                Dim ifstring As String = If(indexCurso = 2, " and (epro <> 0 OR FK_Ano IN (57, 58, 60))", "and epro = 0")

                                ' Restricts the year's candidaturas to the turmas of the current
                                ' course group, rendered into an IN list by UtilService.BuildIN.
                                Candidaturas = Dt_Candidaturas.Select("Fk_Ano IN (14, 57, 58, 60) and Fk_Turma in " + UtilService.BuildIN(TurmasSelect(indexCurso), "") + ifstring)
                                Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados = CalculaTotaisAlunosABonificareBolsasMerito(Candidaturas, Bonificacoes, Dt_BolsasDeMerito, difAF)
                                ' Writes the course-group row using the same index mapping as the
                                ' per-year rows. Indexes 15 and 16 of the result are not placed in
                                ' any column, and the result must hold at least 22 entries or the
                                ' indexing throws.
                                Dt_SS10.Rows.Add(codigoAnos - 4 & "º Ano Cursos" + Texto, 0, Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(0), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(1), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(2), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(3), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(4), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(5), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(6), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(7), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(8), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(9), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(10), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(11), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(12), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(13), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(14), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(17), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(18), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(19), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(20), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(21))
                                ' Adds this course group into the block accumulators so the
                                ' SubTotal written after the loop covers all three groups of the
                                ' year.
                                T1_2B_1C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(0)
                                T1_2B_2C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(1)
                                T1_2B_3C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(2)
                                T1_2B_4C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(3)
                                T1_3A_1C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(4)
                                T1_3A_2C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(5)
                                T1_3A_4C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(6)
                                T1_3B_13C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(7)
                                T1_3B_17C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(8)
                                T1_3B_20C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(9)
                                T1_19A_1C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(10)
                                T1_19A_2C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(11)
                                T1_20A_8C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(12)
                                T1_20A_9C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(13)
                                T1_20A_2C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(14)
                                T1_20B_1C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(17)
                                T1_20B_2C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(18)
                                T1_20B_3C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(19)
                                T1_19A_5C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(20)
                                T1_20A_3C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(21)
                                indexCurso += 1
                            Loop While indexCurso <= 2

                            ' Enrolment band for the year-14 group, taken from the same Fk_Ano
                            ' list as its candidaturas.
                            Total3436 = NmatriculasCT1.Select("FK_Ano IN (14, 57, 58, 60)").Select(Function(x) x.Try("NMatriculas", 0)).Sum


                        Case 15

                            ' Year-15 group. It follows the same three-pass pattern as year 14,
                            ' with its own Fk_Ano list.
                            Bonificacoes = Dt_Bonificacoes.Select("Fk_Ano IN (15, 59, 61)")

                            Dim indexCurso As Integer = 0
                            Do

                                Texto = GetTextoCursos(indexCurso)
                                ' Group 2 again admits candidaturas with a non-zero epro, or with
                                ' one of this year's listed Fk_Ano values.
                                Dim ifstring As String = If(indexCurso = 2, " and (epro <> 0 OR FK_Ano IN (59, 61))", "and epro = 0")
                                Candidaturas = Dt_Candidaturas.Select("Fk_Ano IN (15, 59, 61) and Fk_Turma in " + UtilService.BuildIN(TurmasSelect(indexCurso), "") + ifstring)
                                Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados = CalculaTotaisAlunosABonificareBolsasMerito(Candidaturas, Bonificacoes, Dt_BolsasDeMerito, difAF)
                                Dt_SS10.Rows.Add(codigoAnos - 4 & "º Ano Cursos" + Texto, 0, Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(0), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(1), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(2), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(3), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(4), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(5), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(6), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(7), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(8), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(9), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(10), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(11), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(12), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(13), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(14), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(17), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(18), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(19), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(20), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(21))
                                T1_2B_1C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(0)
                                T1_2B_2C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(1)
                                T1_2B_3C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(2)
                                T1_2B_4C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(3)
                                T1_3A_1C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(4)
                                T1_3A_2C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(5)
                                T1_3A_4C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(6)
                                T1_3B_13C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(7)
                                T1_3B_17C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(8)
                                T1_3B_20C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(9)
                                T1_19A_1C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(10)
                                T1_19A_2C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(11)
                                T1_20A_8C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(12)
                                T1_20A_9C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(13)
                                T1_20A_2C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(14)
                                T1_20B_1C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(17)
                                T1_20B_2C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(18)
                                T1_20B_3C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(19)
                                T1_19A_5C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(20)
                                T1_20A_3C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(21)
                                indexCurso += 1
                            Loop While indexCurso <= 2

                            ' Enrolment band for the year-15 group.
                            TotalDoses = NmatriculasCT1.Select("FK_Ano IN (15, 59, 61)").Select(Function(x) x.Try("NMatriculas", 0)).Sum


                        Case 16
                            ' Year-16 group, covering the most Fk_Ano values of the three course
                            ' years.
                            Bonificacoes = Dt_Bonificacoes.Select("Fk_Ano in (16, 42, 43, 44, 45, 62)")

                            Dim indexCurso As Integer = 0
                            Do
                                ' Here group 2 admits candidaturas with a non-zero epro or with
                                ' Fk_Ano 62.
                                Dim ifstring As String = If(indexCurso = 2, " and (epro <> 0 OR FK_Ano = 62)", "and epro = 0")
                                Texto = GetTextoCursos(indexCurso)
                                Candidaturas = Dt_Candidaturas.Select("Fk_Ano in (16, 42, 43, 44, 45, 62) and Fk_Turma in " + UtilService.BuildIN(TurmasSelect(indexCurso), "") + ifstring)
                                Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados = CalculaTotaisAlunosABonificareBolsasMerito(Candidaturas, Bonificacoes, Dt_BolsasDeMerito, difAF)
                                Dt_SS10.Rows.Add(codigoAnos - 4 & "º Ano Cursos" + Texto, 0, Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(0), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(1), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(2), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(3), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(4), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(5), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(6), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(7), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(8), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(9), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(10), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(11), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(12), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(13), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(14), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(17), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(18), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(19), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(20), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(21))
                                T1_2B_1C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(0)
                                T1_2B_2C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(1)
                                T1_2B_3C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(2)
                                T1_2B_4C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(3)
                                T1_3A_1C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(4)
                                T1_3A_2C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(5)
                                T1_3A_4C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(6)
                                T1_3B_13C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(7)
                                T1_3B_17C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(8)
                                T1_3B_20C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(9)
                                T1_19A_1C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(10)
                                T1_19A_2C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(11)
                                T1_20A_8C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(12)
                                T1_20A_9C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(13)
                                T1_20A_2C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(14)
                                T1_20B_1C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(17)
                                T1_20B_2C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(18)
                                T1_20B_3C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(19)
                                T1_19A_5C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(20)
                                T1_20A_3C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(21)
                                indexCurso += 1
                            Loop While indexCurso <= 2

                            ' Enrolment band for the year-16 group.
                            TotalTriagens = NmatriculasCT1.Select("FK_Ano in (16, 42, 43, 44, 45, 62)").Select(Function(x) x.Try("NMatriculas", 0)).Sum
                    End Select
                    ' Codes 14, 15 and 16 each form a block of their own, so the SubTotal is
                    ' written right after the year's three course rows. For example, course rows
                    ' with NRepetentesA of 4, 0 and 2 give a SubTotal of 6.
                    Dt_SS10.Rows.Add("SubTotal", 100, T1_2B_1C, T1_2B_2C, T1_2B_3C, T1_2B_4C, T1_3A_1C, T1_3A_2C, T1_3A_4C, T1_3B_13C, T1_3B_17C, T1_3B_20C, T1_19A_1C, T1_19A_2C, T1_20A_8C, T1_20A_9C, T1_20A_2C, T1_20B_1C, T1_20B_2C, T1_20B_3C, T1_19A_5C, T1_20A_3C)
                    ' Folds this year's subtotal into the grand totals, keeping the same column
                    ' mapping as the SubTotal row.
                    TotalNRepetentesA += T1_2B_1C
                    TotalRepetentesA += T1_2B_2C
                    TotalNRepetentesB += T1_2B_3C
                    TotalRepetentesB += T1_2B_4C
                    TotalDI += T1_3A_1C
                    TotalGeral += T1_3A_2C
                    TotalLivrosA += T1_3A_4C
                    TotalLivrosB += T1_3B_13C
                    TotalMaterialA += T1_3B_17C
                    TotalMaterialB += T1_3B_20C
                    TotalEmprestimoA += T1_19A_1C
                    TotalEmprestimoB += T1_19A_2C
                    TotalBolsasA += T1_20A_8C
                    TotalBolsasB += T1_20A_9C
                    TotalBolsasC += T1_20A_2C
                    TotalNRepetentesC += T1_20B_1C
                    TotalRepetentesC += T1_20B_2C
                    TotalLivrosC += T1_20B_3C
                    TotalMaterialC += T1_19A_5C
                    TotalEmprestimoC += T1_20A_3C

                    ' The reset must follow the fold, otherwise the next year's SubTotal would
                    ' repeat this year's counts and the grand totals would count them twice.
                    T1_2B_1C = 0
                    T1_2B_2C = 0
                    T1_2B_3C = 0
                    T1_2B_4C = 0
                    T1_3A_1C = 0
                    T1_3A_2C = 0
                    T1_3A_4C = 0
                    T1_3B_13C = 0
                    T1_3B_17C = 0
                    T1_3B_20C = 0
                    T1_19A_1C = 0
                    T1_19A_2C = 0
                    T1_20A_8C = 0
                    T1_20A_9C = 0
                    T1_20A_2C = 0
                    T1_20B_1C = 0
                    T1_20B_2C = 0
                    T1_20B_3C = 0
                    T1_19A_5C = 0
                    T1_20A_3C = 0

                End If

                ' Only codes 5 to 13 get a plain per-year row here. For 14 to 16 the list still
                ' holds the last course group's result, so writing it would duplicate that row and
                ' add its counts into accumulators that were just reset.
                If Not New Integer() {14, 15, 16}.Contains(codigoAnos) Then

                    ' Detail row for a single year or merged year set, with Tipo 0 and the twenty
                    ' counts in column order.
                    Dt_SS10.Rows.Add(codigoAnos - 4 & "º Ano", 0, Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(0), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(1), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(2), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(3), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(4), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(5), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(6), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(7), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(8), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(9), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(10), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(11), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(12), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(13), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(14), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(17), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(18), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(19), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(20), Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(21))


                    ' Accumulates this year into the current block. For example, NRepetentesA
                    ' counts of 3, 4, 2 and 5 for codes 5 to 8 leave T1_2B_1C at 14 when the block
                    ' closes.
                    T1_2B_1C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(0)
                    T1_2B_2C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(1)
                    T1_2B_3C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(2)
                    T1_2B_4C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(3)
                    T1_3A_1C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(4)
                    T1_3A_2C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(5)
                    T1_3A_4C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(6)
                    T1_3B_13C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(7)
                    T1_3B_17C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(8)
                    T1_3B_20C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(9)
                    T1_19A_1C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(10)
                    T1_19A_2C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(11)
                    T1_20A_8C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(12)
                    T1_20A_9C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(13)
                    T1_20A_2C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(14)
                    T1_20B_1C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(17)
                    T1_20B_2C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(18)
                    T1_20B_3C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(19)
                    T1_19A_5C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(20)
                    T1_20A_3C += Lista_Bonificacoes_Alunos_Que_Devem_Ser_Bonificados(21)
                End If

                ' Codes 8, 10 and 13 close the blocks 5 to 8, 9 to 10 and 11 to 13. This check
                ' runs after the year's detail row is added so the SubTotal follows it and
                ' includes it.
                If New Integer() {8, 10, 13}.Contains(codigoAnos) Then

                    ' SubTotal row with Tipo 100, carrying the block sums in the same column order
                    ' as the detail rows.
                    Dt_SS10.Rows.Add("SubTotal", 100, T1_2B_1C, T1_2B_2C, T1_2B_3C, T1_2B_4C, T1_3A_1C, T1_3A_2C, T1_3A_4C, T1_3B_13C, T1_3B_17C, T1_3B_20C, T1_19A_1C, T1_19A_2C, T1_20A_8C, T1_20A_9C, T1_20A_2C, T1_20B_1C, T1_20B_2C, T1_20B_3C, T1_19A_5C, T1_20A_3C)

                    ' Each block is folded into the grand totals exactly once, when its SubTotal
                    ' is written.
                    TotalNRepetentesA += T1_2B_1C
                    TotalRepetentesA += T1_2B_2C
                    TotalNRepetentesB += T1_2B_3C
                    TotalRepetentesB += T1_2B_4C
                    TotalDI += T1_3A_1C
                    TotalGeral += T1_3A_2C
                    TotalLivrosA += T1_3A_4C
                    TotalLivrosB += T1_3B_13C
                    TotalMaterialA += T1_3B_17C
                    TotalMaterialB += T1_3B_20C
                    TotalEmprestimoA += T1_19A_1C
                    TotalEmprestimoB += T1_19A_2C
                    TotalBolsasA += T1_20A_8C
                    TotalBolsasB += T1_20A_9C
                    TotalBolsasC += T1_20A_2C
                    TotalNRepetentesC += T1_20B_1C
                    TotalRepetentesC += T1_20B_2C
                    TotalLivrosC += T1_20B_3C
                    TotalMaterialC += T1_19A_5C
                    TotalEmprestimoC += T1_20A_3C

                    ' Clears the accumulators so the next block starts from zero.
                    T1_2B_1C = 0
                    T1_2B_2C = 0
                    T1_2B_3C = 0
                    T1_2B_4C = 0
                    T1_3A_1C = 0
                    T1_3A_2C = 0
                    T1_3A_4C = 0
                    T1_3B_13C = 0
                    T1_3B_17C = 0
                    T1_3B_20C = 0
                    T1_19A_1C = 0
                    T1_19A_2C = 0
                    T1_20A_8C = 0
                    T1_20A_9C = 0
                    T1_20A_2C = 0
                    T1_20B_1C = 0
                    T1_20B_2C = 0
                    T1_20B_3C = 0
                    T1_19A_5C = 0
                    T1_20A_3C = 0
                End If

                ' After code 16 the loop ends. The detail table then holds 18 detail rows (9
                ' single-year rows and 9 course rows) and 6 SubTotal rows before the Total row is
                ' added.
                codigoAnos += 1
            Loop While codigoAnos <= 16

            ' Total row with Tipo 1000, holding the sum of the six SubTotal rows per column.
            Dt_SS10.Rows.Add("Total", 1000, TotalNRepetentesA, TotalRepetentesA, TotalNRepetentesB, TotalRepetentesB, TotalDI, TotalGeral, TotalLivrosA, TotalLivrosB, TotalMaterialA, TotalMaterialB, TotalEmprestimoA, TotalEmprestimoB, TotalBolsasA, TotalBolsasB, TotalBolsasC, TotalNRepetentesC, TotalRepetentesC, TotalLivrosC, TotalMaterialC, TotalEmprestimoC)
            ' Fills the summary positionally: T1 to T4 get codes 5 to 8 and T1C their sum, T5 and
            ' T6 get codes 9 and 10 and T2C their sum, T7 to T9 get codes 11 to 13 and T3C their
            ' sum, and T10 to T12 get codes 14 to 16 and TSec their sum. For example, bands of 10,
            ' 12, 8 and 9 give a T1C of 39.
            NStatTab1.Rows.Add(Total13, Total46, Total710, Total1113, Total13 + Total46 + Total710 + Total1113, Total1618, Total1921, Total1618 + Total1921, Total2224, Total2527, Total3033, Total2224 + Total2527 + Total3033, Total3436, TotalDoses, TotalTriagens, Total3436 + TotalDoses + TotalTriagens)

            ' The order in the list matters: the detail table comes first and the summary second.
            Return {Dt_SS10, NStatTab1}.ToList


        End Function


#End Region

    End Class
End Namespace
