' Builds the per-escalão student counts for the SAS14 print. Candidatures for one school and
' school year are read once and grouped into an intermediate table. Each group is one combination
' of allowance band, NEE flag, school year, enrolment flags and escalão abbreviation, with its row
' count and its count of granted merit scholarships. That table is then filtered four ways and
' handed to the fill routines. Their four DataTables are returned in a fixed order the caller
' indexes by position.
Imports TalroZo.GLOBAL_.UtilService

Imports System.Data.SqlClient

Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace SASE
Partial Public Class ImpressoesService

    ''' <summary>
    ''' Returns {dta, dtb, dtc, dtd} in that order. dta and dtb come from preencheDTA_DTB, and dtc
    ''' and dtd from preencheDTC and preencheDTD. The usaAlunos and usaPro arguments are not read
    ''' here.
    ''' </summary>
    Public Function PreencheTabelaSAS14(ByVal anolectivo As Integer, ByVal idescola As Integer, ByVal usaAlunos As Boolean, ByVal usaPro As Boolean) As List(Of DataTable)
        Dim ret As List(Of DataTable)

        Dim util As New TalroZo.GLOBAL_.UtilService

        Dim dta As New DataTable 'Abono de Família(sem NEE)
        dta.Columns.Add("Escalao", GetType(String))
        dta.Columns.Add("Pre", GetType(Integer))
        dta.Columns.Add("1ciclo", GetType(Integer))
        dta.Columns.Add("5A", GetType(Integer))
        dta.Columns.Add("6A", GetType(Integer))
        dta.Columns.Add("VOC_2Ciclo", GetType(Integer))
        dta.Columns.Add("7A", GetType(Integer))
        dta.Columns.Add("8A", GetType(Integer))
        dta.Columns.Add("9A", GetType(Integer))
        dta.Columns.Add("CEF", GetType(Integer))
        dta.Columns.Add("VOC_3Ciclo", GetType(Integer))
        dta.Columns.Add("10A_N", GetType(Integer))
        dta.Columns.Add("11A_N", GetType(Integer))
        dta.Columns.Add("12A_N", GetType(Integer))
        dta.Columns.Add("10A_P", GetType(Integer))
        dta.Columns.Add("11A_P", GetType(Integer))
        dta.Columns.Add("12A_P", GetType(Integer))
        dta.Columns.Add("CEF_SEC", GetType(Integer))
        dta.Columns.Add("VOC_SEC", GetType(Integer))

        ' Copy clones the still-empty schema of dta, so dtb has the same 18 count columns plus
        ' Escalao. The two tables must stay column-compatible because both are filled by
        ' preencheDTA_DTB.
        Dim dtb As DataTable = dta.Copy  'Abono de Família(Com NEE)

        Dim dtc As New DataTable 'Bolsas de Mérito
        dtc.Columns.Add("Escalao", GetType(String))
        dtc.Columns.Add("10A_N", GetType(Integer))
        dtc.Columns.Add("11A_N", GetType(Integer))
        dtc.Columns.Add("12A_N", GetType(Integer))
        dtc.Columns.Add("CEF", GetType(Integer))
        dtc.Columns.Add("VOC_SEC", GetType(Integer))
        dtc.Columns.Add("10A_P", GetType(Integer))
        dtc.Columns.Add("11A_P", GetType(Integer))
        dtc.Columns.Add("12A_P", GetType(Integer))

        Dim dtd As New DataTable 'Matriculados Pro

        'Header da dtd = "Escalões","Secundário Geral",,, "Secundário Profissionalizante",,, NEE,NEE
        dtd.Columns.Add("Escalao", GetType(String))
        dtd.Columns.Add("10A_B", GetType(Integer))
        dtd.Columns.Add("11A_B", GetType(Integer))
        dtd.Columns.Add("12A_B", GetType(Integer))
        dtd.Columns.Add("NEE_B", GetType(Integer))
        dtd.Columns.Add("10A_M", GetType(Integer))
        dtd.Columns.Add("11A_M", GetType(Integer))
        dtd.Columns.Add("12A_M", GetType(Integer))
        dtd.Columns.Add("NEE_M", GetType(Integer))

        ' Intermediate aggregate with one row per distinct attribute combination, holding N_Alunos
        ' and N_BolsasMerito. Every later filter reads this table, not the raw candidatures.
        Dim dt As New DataTable
        dt.Columns.Add("N_Alunos", GetType(Integer))
        dt.Columns.Add("EscAbonoFamilia", GetType(Integer))
        dt.Columns.Add("AlunoNEE", GetType(Boolean))
        dt.Columns.Add("Fk_Ano", GetType(Integer))
        dt.Columns.Add("N_BolsasMerito", GetType(Integer))
        dt.Columns.Add("MatAlunos", GetType(Boolean))
        dt.Columns.Add("MatPro", GetType(Boolean))
        dt.Columns.Add("Fk_Escalao", GetType(Integer))
        dt.Columns.Add("AbreviaturaEscalao", GetType(String))

        '***Dados das Candidaturas***
        Dim Query = DALSASE.DB.Select(DALSASE.Candidatura.Columns.Fk_Aluno & " fk_Aluno",
                                      DALSASE.Candidatura.Columns.Pk_Candidatura & " idcandidatura",
                                      DALSASE.Candidatura.Columns.EscAbonoFamilia & " as EscAbonoFamilia",
                                      DALSASE.Candidatura.Columns.AlunoNEE & " as AlunoNEE",
                                      DALSASE.Candidatura.Columns.Fk_Ano & " as Fk_Ano",
                                      DALSASE.Candidatura.Columns.MatriculaInovarAlunos & " as MatAlunos",
                                      DALSASE.Candidatura.Columns.MatriculaInovarProfissional & " as MatPro",
                                      DALSASE.Candidatura.Columns.Fk_Escalao & " as Fk_Escalao",
                                      DALSASE.Escalo.Columns.Abreviatura & " as AbreviaturaEscalao") _
                    .From(DALSASE.Candidatura.Schema) _
                    .LeftOuterJoin(DALSASE.Escalo.Pk_EscalaoColumn, DALSASE.Candidatura.Fk_EscalaoColumn) _
                    .BuildSqlStatement() &
                    " WHERE [dbo].[S_Candidaturas].[FK_Escola] = @idescola AND [dbo].[S_Candidaturas].[AnoLectivo] = @anolectivo"

        ' Rows are restricted to the given school and school year through the two parameters
        ' appended to the generated SELECT.
        Dim dtacandidaturas = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, Query, SQL.Parameter("idescola", idescola), SQL.Parameter("anolectivo", anolectivo))
        dtacandidaturas.UnNullify()

        '***Dados Bolsas de Mérito***
        Dim queryBM = DALSASE.DB.Select(DALSASE.BolsaMerito.Columns.Fk_Candidatura & " fk_candidatura") _
            .From(DALSASE.BolsaMerito.Schema).BuildSqlStatement() &
            " Where " & DALSASE.BolsaMerito.Columns.AtribuirBolsa & " <> 0 "
        ' The merit-scholarship query has no school or year condition. Its rows are narrowed later
        ' only by matching fk_candidatura against each group's candidature ids.
        Dim dtbm = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, queryBM, SQL.EmptyParam)

        ' Holds every filter string already aggregated, so each combination is added to dt once.
        Dim listafiltro As New List(Of String)

        ' Iterates students, but only the first candidature of each student decides which
        ' combination is examined. The count then covers all candidature rows sharing that
        ' combination.
        For Each aluno In dtacandidaturas.Distinct("fk_Aluno")
            Dim dr As DataRow = dtacandidaturas.Select("fk_Aluno = " & aluno).First

            Dim fk_escAbonoFamilia As Integer = dr.Try("EscAbonoFamilia", 0)
            Dim ALunoNEE As Boolean = dr.Try("AlunoNEE", False)
            Dim Ano As Integer = dr.Try("Fk_Ano", 0)
            Dim MatAlunos As Boolean = dr.Try("MatAlunos", False)
            Dim MatPro As Boolean = dr.Try("MatPro", False)
            Dim Escalao As String = dr.Try("AbreviaturaEscalao", "")


            ' VB turns the Booleans into True/False text, which DataTable.Select accepts. A
            ' resulting filter looks like "EscAbonoFamilia = 2 and AlunoNEE = False and Fk_Ano = 9
            ' and MatAlunos = True and MatPro = False and AbreviaturaEscalao = 'A'".
            Dim t = "EscAbonoFamilia = " & fk_escAbonoFamilia,
                    d = "AlunoNEE = " & ALunoNEE,
                    f = "Fk_Ano = " & Ano,
                    io = "MatAlunos = " & MatAlunos,
                    ip = "MatPro = " & MatPro,
                    em = "AbreviaturaEscalao = '" & Escalao & "'"
            Dim filtro = String.Join(" and ", {t, d, f, io, ip, em})

            ' A second student with the same six values produces an identical string and is
            ' skipped. The first pass already counted that student's rows.
            If listafiltro.Contains(filtro) Then
                Continue For
            End If

            ' N_Alunos is the number of candidature rows matching the combination, not a count of
            ' distinct students.
            Dim strows = dtacandidaturas.Select(filtro)
            Dim N_Alunos = strows.Length
            ' Counts granted-scholarship rows whose fk_candidatura is in the IN list built from
            ' the group's distinct candidature ids. For example, ids 10 and 11 with one granted
            ' row for 11 give N_BM = 1.
            Dim N_BM = dtbm _
                        .Select("fk_candidatura in " & BuildIN(strows.Select(Function(x) x.Try("idcandidatura", 0)).Distinct, "")).Count

            listafiltro.Add(filtro)
            ' Fk_Escalao is not part of the filter and is taken from the first student's row. The
            ' abbreviation it accompanies is part of the filter.
            dt.Rows.Add(N_Alunos,
                fk_escAbonoFamilia,
                ALunoNEE,
                Ano,
                N_BM,
                MatAlunos,
                MatPro,
                dr.Try("Fk_Escalao", 0),
                dr.Try("AbreviaturaEscalao", ""))
        Next

        '-----DTA E DTB------

        'Filtrar dt para obter dra(Alunos sem NEE) e drb(Alunos com NEE)
        Dim dra() As DataRow = dt.Select("AlunoNEE = 0")
        ' The third argument is False for non-NEE rows, so dta gets only the A, B and C* lines.
        preencheDTA_DTB(dta, dra, False)

        Dim drb() As DataRow = dt.Select("AlunoNEE <> 0")
        ' Passing True for NEE rows also matches the NEE-prefixed abbreviations and adds the
        ' "S/Escalão" line to dtb.
        preencheDTA_DTB(dtb, drb, True)

        '-----DTC------
        Dim drc() As DataRow = dt.Select("N_BolsasMerito <> 0")
        ' Only combinations with at least one granted merit scholarship reach the
        ' merit-scholarship table.
        preencheDTC(dtc, drc)

        '-----DTD------
        Dim drd() As DataRow = dt.Select("MatPro <> 0")
        ' Only combinations flagged MatPro feed dtd. The school year is passed on to its fill
        ' routine.
        preencheDTD(dtd, drd, anolectivo)

        ret = New List(Of DataTable) From {dta, dtb, dtc, dtd}
        Return ret

    End Function

    ''' <summary>
    ''' Appends one row per escalão to dt: three rows when semescalao is False, four when True. Each
    ''' row holds 18 sums of N_Alunos taken from fdtrow.
    ''' </summary>
    Private Sub preencheDTA_DTB(ByRef dt As DataTable, ByVal fdtrow() As DataRow, ByVal semescalao As Boolean)
        ' i selects the escalão. i = 4 is skipped by the empty Then branch unless semescalao is
        ' True.
        For i = 1 To 4
            If i = 4 And semescalao = False Then
            Else
                Dim Escalao As String = ""
                Dim rows As New List(Of DataRow)
                Select Case i
                    Case 1
                        Escalao = "A"
                        ' With the flag True, for example, the "A" line counts rows abbreviated
                        ' "A" or "NEEA".
                        If semescalao = True Then
                            rows = fdtrow.Where(Function(x) {"NEEA", "A"}.ToList.Contains(x.Try("AbreviaturaEscalao", ""))).ToList
                        Else
                            rows = fdtrow.Where(Function(x) {"A"}.ToList.Contains(x.Try("AbreviaturaEscalao", ""))).ToList
                        End If

                    Case 2
                        Escalao = "B"
                        If semescalao = True Then
                            rows = fdtrow.Where(Function(x) {"NEEB", "B"}.ToList.Contains(x.Try("AbreviaturaEscalao", ""))).ToList
                        Else
                            rows = fdtrow.Where(Function(x) {"B"}.ToList.Contains(x.Try("AbreviaturaEscalao", ""))).ToList
                        End If

                    Case 3
                        Escalao = "C*"
                        If semescalao = True Then
                            rows = fdtrow.Where(Function(x) {"NEEC", "C"}.ToList.Contains(x.Try("AbreviaturaEscalao", ""))).ToList
                        Else
                            rows = fdtrow.Where(Function(x) {"C"}.ToList.Contains(x.Try("AbreviaturaEscalao", ""))).ToList
                        End If

                    ' This line counts groups whose Fk_Escalao was read as 0, whatever their
                    ' abbreviation. Such a group may also have been counted in an A/B/C* line.
                    Case 4
                        Escalao = "S/Escalão"
                        rows = fdtrow.Where(Function(x) x.Try("Fk_Escalao", 0) = 0).ToList
                End Select
                ' Sums are collected in a fixed order and written by position. Inserting or moving
                ' one sum shifts every later column of dt.
                Dim listnumalunos As New List(Of Integer)

                'PRE-ESCOLAR AO 4º ano
                Dim prealq4row = rows.Where(Function(x) x.Try("Fk_Ano", 0) < 5) 'todos os anos antes do 5º
                listnumalunos.Add(prealq4row.Select(Function(x) CInt(x("N_Alunos"))).Sum)

                'do 5º ao 8ºano
                Dim a5a8 = rows.Where(Function(x) CInt(x("Fk_Ano")).Between(5, 8))
                listnumalunos.Add(a5a8.Select(Function(x) CInt(x("N_Alunos"))).Sum) 'Só valores entre 5 e 8

                'do 9º ao 10ºCEF(Incluindo 10º CEF)
                For j = 9 To 10
                    ' Between(j, j) is used as an exact match: year 9, then year 10.
                    Dim a9a10 = rows.Where(Function(x) x.Try("Fk_Ano", 0).Between(j, j))
                    listnumalunos.Add(a9a10.Select(Function(x) CInt(x("N_Alunos"))).Sum)
                Next

                'VOC_3Ciclo
                Dim VOC_3Ciclo = rows.Where(Function(x) {48, 50, 51}.Contains(CInt(x("Fk_Ano"))))
                listnumalunos.Add(VOC_3Ciclo.Select(Function(x) CInt(x("N_Alunos"))).Sum)
                '10 a 12ºano(Secundário Geral)
                For k = 11 To 13
                    Dim a10a12 = rows.Where(Function(x) x.Try("Fk_Ano", 0).Between(k, k))
                    listnumalunos.Add(a10a12.Select(Function(x) CInt(x("N_Alunos"))).Sum)
                Next
                '10 a 12ºano(Secundário PROFISSIONALIZANTE)
                Dim a10a12p = rows.Where(Function(x) CInt(x("Fk_Ano")).Between(18, 23))
                listnumalunos.Add(a10a12p.Select(Function(x) CInt(x("N_Alunos"))).Sum)

                '---------FIM SECUNDÁRIO---------

                'CEF_SEC
                Dim CEF_SEC = rows.Where(Function(x) {49, 52, 53, 54, 55, 56}.Contains(CInt(x("Fk_Ano"))))
                listnumalunos.Add(CEF_SEC.Select(Function(x) CInt(x("N_Alunos"))).Sum)

                For Each tipo In {"MatAlunos", "MatPro"}
                    ' Six sums are produced here: years 14, 15 and 16 for MatAlunos rows, then the
                    ' same years for MatPro rows. A group with both flags True is counted in both
                    ' sets.
                    Dim drpro = rows.Where(Function(x) x.Try(tipo, False)) 'Apenas as escolas que têm o tipo True
                    '10 a 12ºano(Secundário PROFISSIONALIZANTE)
                    For m = 14 To 16
                        Dim a14a16p = drpro.Where(Function(x) x.Try("Fk_Ano", 0).Between(m, m))
                        listnumalunos.Add(a14a16p.Select(Function(x) CInt(x("N_Alunos"))).Sum) 'Só valores entre 14 e 16
                    Next
                Next

                '1º Ciclo
                Dim R1C = rows.Where(Function(x) {42, 43, 44, 45}.Contains(CInt(x("Fk_Ano"))))
                listnumalunos.Add(R1C.Select(Function(x) CInt(x("N_Alunos"))).Sum)

                'Vocacionais de 2º CICLO
                Dim VOC = rows.Where(Function(x) {57, 58, 59, 60, 61, 62}.Contains(CInt(x("Fk_Ano"))))
                listnumalunos.Add(VOC.Select(Function(x) CInt(x("N_Alunos"))).Sum)

                ' Exactly 18 sums exist at this point: 1+1+2+1+3+1+1+3+3+1+1. They fill the 18
                ' integer columns after Escalao in declaration order.
                dt.Rows.Add(Escalao, listnumalunos(0), listnumalunos(1), listnumalunos(2), listnumalunos(3),
                            listnumalunos(4), listnumalunos(5), listnumalunos(6), listnumalunos(7), listnumalunos(8),
                            listnumalunos(9), listnumalunos(10), listnumalunos(11), listnumalunos(12), listnumalunos(13),
                            listnumalunos(14), listnumalunos(15), listnumalunos(16), listnumalunos(17))

            End If
        Next
    End Sub

End Class
End Namespace
