' Builds the per-discipline rows of one enrolment's S10 sheet as a text DataTable, and keeps an
' older A01 map entry point that resolves period dates before delegating. ImprimirS10 first
' gathers the student's external exams for the school year, the disciplines to print, absences in
' a date range and the three period grades. It then walks the discipline list once and writes one
' row for each discipline it keeps. Disciplines the enrolment is not linked to are filled from
' exam rows, but only in two specific school years. Linked ones take period grades, counted
' absences and any stored secondary grade record, and row values are added by position, so their
' order must match the column order set at the start.
Imports MilaLia.Auxilio
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Shared
Imports System.Web
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports System.Drawing
Imports System.Drawing.Imaging
Imports MilaLia.Reporting
Imports MilaLia.Core.EntitySubModels
Imports Relatorios.Common
Imports System.Math
Imports TalroZo.EnsinoBasico.Pauta
Imports InovarDal.DALAVALIACOES
Imports InovarDal.DataAcessFactorys
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_

Namespace EnsinoSecundario
Partial Public Class ImpressoesService

    ''' <summary>
    ''' Returns one row per kept discipline with nine text columns, and grades that no source fills
    ''' print as "--". incluirExames only decides which exams are passed to the discipline-list
    ''' lookup; the exam rows themselves are read either way. A row is skipped when the enrolment is
    ''' marked not subject to evaluation and the discipline is linked to it. A row is also skipped
    ''' when an unlinked discipline in the two handled years has no exam row.
    ''' </summary>
    Public Function ImprimirS10(pkMatricula As Integer, pkTurma As Integer, anoLectivo As Integer, dataInicio As DateTime, dataTermo As DateTime, incluirExames As Boolean) As DataTable
        Dim tsrvSec As New EnsinoBasico.TurmaServiceNovoLayout
        Dim msrv As New EnsinoBasico.MatriculasNovoLayoutService
        Dim fsrv As New EnsinoBasico.FaltasServiceNovoLayout
        Dim dtDisciplinas As New DataTable

        ' Column order is fixed here and relied on later, since each row is built as a positional
        ' array of exactly nine strings.
        dtDisciplinas.Columns.Add("Disciplinas", GetType(String))
        dtDisciplinas.Columns.Add("Nota_PrimeiroPeriodo", GetType(String))
        dtDisciplinas.Columns.Add("Nota_SegundoPeriodo", GetType(String))
        dtDisciplinas.Columns.Add("Nota_TerceiroPeriodo", GetType(String))
        dtDisciplinas.Columns.Add("Ex", GetType(String))
        dtDisciplinas.Columns.Add("CI", GetType(String))
        dtDisciplinas.Columns.Add("AE", GetType(String))
        dtDisciplinas.Columns.Add("FJ", GetType(String))
        dtDisciplinas.Columns.Add("FI", GetType(String))
        dtDisciplinas.AcceptChanges()


        Dim matr As New Matricula(pkMatricula)
        Dim naoSujeitoAv = False
        ' The flag stays False unless the enrolment carries a value, so an unset field behaves as
        ' subject to evaluation.
        If matr.NaoSujeitoAvaliacaoHasValue Then naoSujeitoAv = matr.NaoSujeitoAvaliacao


        ' Exams of this student in the given school year with Interno and Ingresso both zero, each
        ' joined to its discipline, type and option group. There is one row per exam, so a
        ' discipline can appear once per phase.
        Dim dtExames As DataTable = GalmelioDal.DALENSINOBASICO.DB.Select(
            Disciplina.Columns.Pk_Disciplina, DisciplinaENE.Columns.Fk_TipoDisciplina, DisciplinaENE.Columns.Fk_GrupoOpcaoDisciplinar,
             ExameSecundario.Columns.AnoLectivo, ExameSecundario.Columns.ExameValores, ExameSecundario.Columns.Fase
        ).From(
            ExameSecundario.Schema
        ).InnerJoin(
            LigacaoExameDisciplinaENE.CodExameColumn, ExameSecundario.CodExameColumn
        ).InnerJoin(
            DisciplinaENE.Pk_DisciplinaEnesColumn, LigacaoExameDisciplinaENE.Fk_DisciplinaENESColumn
        ).InnerJoin(
            Disciplina.Pk_DisciplinaColumn, DisciplinaENE.Fk_DisciplinaColumn
        ).Where(ExameSecundario.Columns.Fk_Aluno) _
    .IsEqualTo(matr.Fk_Aluno) _
    .And(ExameSecundario.Columns.Interno) _
     .IsEqualTo(0) _
    .And(ExameSecundario.Columns.Ingresso) _
  .IsEqualTo(0) _
  .And(ExameSecundario.Columns.AnoLectivo) _
 .IsEqualTo(anoLectivo).ExecuteDataSet().Tables(0)
        ' Holds (discipline, option group, type) keys of this year's exams that also match an
        ' active qualification grade of the student. It stays empty when incluirExames is False.
        Dim tuplesPodeContinuar As List(Of Tuple(Of Integer, Integer, Integer)) = New List(Of Tuple(Of Integer, Integer, Integer))()
        If incluirExames Then
            Dim habsecNotasA = GalmelioDal.DALIDENT.DB.Select.From(HabilitacoesSecundarioNota.Schema) _
                .InnerJoin(HabilitacoesSecundario.Pk_HabilitacoesSecundarioColumn, HabilitacoesSecundarioNota.Fk_HabilitacoesSecundarioColumn) _
                .Where(HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
                .And(HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(matr.Fk_Aluno) _
                .ExecuteAsCollection(Of HabilitacoesSecundarioNotaCollection)().GetList

            For Each ligacaoExameRow As DataRow In dtExames.Rows
                Dim pkDisc As Integer = ligacaoExameRow.Try(Disciplina.Columns.Pk_Disciplina, 0)
                Dim grupo As Integer = ligacaoExameRow.Try(DisciplinaENE.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim tipo As Integer = ligacaoExameRow.Try(DisciplinaENE.Columns.Fk_TipoDisciplina, 0)

                ' All three keys must match, and an exam with no matching active qualification
                ' grade is left out of the list.
                Dim ext0 = habsecNotasA.FirstOrDefault(Function(hab) hab.Fk_Disciplina = pkDisc AndAlso hab.Fk_GrupoOpcaoDisciplinar = grupo AndAlso hab.Fk_TipoDisciplina = tipo)
                If ext0 Is Nothing Then Continue For

                tuplesPodeContinuar.Add(New Tuple(Of Integer, Integer, Integer) _
             (pkDisc, grupo, tipo))
            Next
        End If


        Dim trma As New Turma(pkTurma)

        ' The discipline list drives the main loop, while the enrolment's own discipline links are
        ' fetched separately to tell linked disciplines from those known only through exams.
        Dim listaDisciplinas As List(Of RegBiograficoSecundarioService.Disciplina) = New RegBiograficoSecundarioService().GetListaDisciplinas(matr.Fk_Aluno, New List(Of Integer)(New Integer() {trma.Fk_Ano}), tuplesPodeContinuar, anoLectivo)
        Dim disciplinas As List(Of DTODisciplinaAluno) = tsrvSec.DaListaDisciplinasAluno(pkTurma, pkMatricula, True, False)
        Dim listaPkD As List(Of Integer) = listaDisciplinas.Select(Function(x) x.idDisciplina).ToList()
        Dim listaPkM As List(Of Integer) = New List(Of Integer)(New Integer() {pkMatricula})
        ' Absences for this one enrolment within the date range, limited to the disciplines of the
        ' list.
        Dim dtFaltas As DataTable = fsrv.DaListaNumeroFaltas(listaPkM, dataInicio, dataTermo, listaPkD, True)


        'pede as notas por matricula e lista de disciplinas para caber na quebra de página => 1 pág por matricula 
        Dim dtNotas As New DataTable
        ' The three period results are merged into one table, and the later per-period filter on
        ' Periodo reads from it.
        For p = 1 To 3
            dtNotas.Merge(UtilService.SetValueToCellsOn(msrv.DaListaNotasEAlineasPorMatriculasEDisciplinas(listaPkD, listaPkM, p), "", "Periodo # " & p))
        Next

        Dim utilSrv As UtilService = New UtilService()


        For Each disc As RegBiograficoSecundarioService.Disciplina In listaDisciplinas


            '////////////////MONTAR LINHA///////////////////


            Dim ldis As New List(Of String)

            Dim rowcdisc As String = disc.disciplina

            ' For this discipline id the name gets the enrolment line's language parameter
            ' appended, so a name N with parameter P prints as "N (P)". An empty or absent
            ' parameter leaves the name as it is.
            If disc.idDisciplina = 379 Then
                Dim rewFkLinhaMat = New EnsinoBasico.MatriculaService().DaIDLinhaMatriculaAlunoPelaMatriculaDisciplina(pkMatricula, disc.idDisciplina, disc.idGrupoOpcaoDisciplinar)

                Dim lparamets = ParametroMegaFactory.GetListaParametros(AppItem.LinhaMatricula_N_V, New List(Of Integer)(New Integer() {rewFkLinhaMat}))
                Dim paramMegaLing = lparamets.FirstOrDefault(Function(pa) pa.Selector = So_Logic.LinguasPortuguesAdvanc)
                If paramMegaLing IsNot Nothing AndAlso Not paramMegaLing.Parametro.Length < 1 Then
                    rowcdisc = rowcdisc & " (" & paramMegaLing.Parametro & ")"
                End If
            End If
            ldis.Add(rowcdisc)




            Dim dtD As DTODisciplinaAluno = disciplinas.FirstOrDefault(Function(x) x.Pk_Disciplina = disc.idDisciplina AndAlso x.Fk_GrupoOpcaoDisciplinar = disc.idGrupoOpcaoDisciplinar)

            Dim totalFaltas As Integer = 0
            Dim selectString As String = "", selLinhaStr As String

            ' Filter reused against both the grades table and the absences table, so both must
            ' expose these column names.
            selLinhaStr = "Fk_Disciplina = " & disc.idDisciplina & " AND Fk_GrupoOpcaoDisciplinar = " & disc.idGrupoOpcaoDisciplinar

            ' cip, cf2p and cfds feed the Ex, CI and following columns and default to "--" when no
            ' source fills them.
            Dim cex As String = "", cip As String = "--", cf2p As String = "--", cfds As String = "--"


            If dtD Is Nothing Then
                ' For unlinked disciplines, only years 15 and 16 look for exams; other years print
                ' dashes for the periods and keep the defaults.
                If trma.Fk_Ano.IsIn(New Integer() {15, 16}) Then

                    Dim drows As DataRow() = dtExames.Select(Disciplina.Columns.Pk_Disciplina & " = " & disc.idDisciplina)
                    If drows.Length = 0 Then
                        Continue For
                    End If

                    For i As Integer = 1 To 3
                        ldis.Add("--")
                    Next


                    For Each rowExame As DataRow In drows
                        ' Phase 1 goes to valorEx1 and any other phase to valorEx2, and a
                        ' non-numeric value leaves it at 0. Rounding is half away from zero, so
                        ' "13.5" gives 14 and "13.4" gives 13.
                        Dim valorP As Integer = rowExame.Try(ExameSecundario.Columns.Fase, 0)
                        Dim valorEx1 As Integer = 0
                        Dim valorEx2 As Integer = 0

                        If valorP = 1 Then
                            Dim valorTest As String = rowExame.Try(Of String)(ExameSecundario.Columns.ExameValores, "")
                            If IsNumeric(valorTest) Then
                                valorEx1 = Convert.ToInt32(Decimal.Round(CType(valorTest, Decimal), 0, MidpointRounding.AwayFromZero))
                            End If
                        Else
                            Dim valorTest As String = rowExame.Try(Of String)(ExameSecundario.Columns.ExameValores, "")
                            If IsNumeric(valorTest) Then
                                valorEx2 = Convert.ToInt32(Decimal.Round(CType(valorTest, Decimal), 0, MidpointRounding.AwayFromZero))
                            End If
                        End If



                        ' Across several exam rows, cip keeps the highest phase-1 grade and cf2p
                        ' the highest other-phase grade, compared through CDouble.
                        If utilSrv.CDouble(cip) < valorEx1 Then
                            cip = valorEx1.ToString
                        End If

                        If utilSrv.CDouble(cf2p) < valorEx2 Then
                            cf2p = valorEx2.ToString
                        End If


                        ' Only one of the two is set per row, so ce is that row's rounded exam
                        ' grade.
                        Dim ce As Integer = If(valorEx1 > valorEx2, valorEx1, valorEx2)

                        Dim pkdexame As Integer = rowExame.Try(Disciplina.Columns.Pk_Disciplina, 0)
                        Dim ftDexame As Integer = rowExame.Try(DisciplinaENE.Columns.Fk_TipoDisciplina, 0)
                        Dim gdexame As Integer = rowExame.Try(DisciplinaENE.Columns.Fk_GrupoOpcaoDisciplinar, 0)

                        Dim avaliacaoQuery = GalmelioDal.DALIDENT.DB.Select(HabilitacoesSecundarioNota.Columns.NotaFinal).From(HabilitacoesSecundario.Schema) _
                        .InnerJoin(HabilitacoesSecundarioNota.Fk_HabilitacoesSecundarioColumn, HabilitacoesSecundario.Pk_HabilitacoesSecundarioColumn) _
                            .Where(HabilitacoesSecundario.Columns.Fk_Aluno) _
                            .IsEqualTo(matr.Fk_Aluno) _
           .And(HabilitacoesSecundarioNota.Columns.Fk_Disciplina).IsEqualTo(pkdexame).And(HabilitacoesSecundarioNota.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(gdexame)
                        ' The type filter is added only when the option group is non-zero, so with
                        ' group 0 any type matches.
                        If gdexame <> 0 Then
                            avaliacaoQuery.And(HabilitacoesSecundarioNota.Columns.Fk_TipoDisciplina) _
             .IsEqualTo(ftDexame)
                        End If
                        Dim pt1Dah As DataTable = avaliacaoQuery.And(HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
                     .ExecuteDataSet().Tables(0)

                        ' First cell of the active record's final grade, or an empty string when
                        ' nothing is found.
                        Dim cex1 As String = pt1Dah.FirstCell(Of String)("")


                        ' cfds takes the final grade only when it equals this exam's rounded
                        ' grade, and a later matching row overwrites an earlier one.
                        If IsNumeric(cex1) AndAlso CInt(cex1) = ce Then
                            cfds = cex1
                        End If


                    Next
                Else
                    For i As Integer = 1 To 3
                        ldis.Add("--")
                    Next
                End If
            Else


                ' Linked disciplines are dropped entirely for enrolments not subject to
                ' evaluation, so no row is written.
                If naoSujeitoAv Then
                    Continue For
                End If


                Dim lstLiNot As New List(Of String)
                For p = 1 To 3
                    Dim notapp As String = "--"

                    ' Within a period, a non-empty ValorNota wins, and otherwise a non-zero
                    ' Fk_Alinea supplies ValorAlinea. When several rows match, the last one that
                    ' sets a value is kept.
                    For Each rowN As DataRow In dtNotas.Select(selLinhaStr & " AND Periodo = " & p)

                        If CStr(rowN("ValorNota")) <> "" Then
                            notapp = CStr(rowN("ValorNota"))
                        Else
                            If CInt(rowN("Fk_Alinea")) <> 0 Then
                                notapp = CStr(rowN("ValorAlinea"))
                            End If
                        End If

                    Next
                    ldis.Add(notapp)

                    lstLiNot.Add(notapp)

                    If p = 3 Then
                        cex = notapp
                    End If
                Next

                For Each rowFl As DataRow In dtFaltas.Select(selLinhaStr)
                    ' Only absence types 1 and 4 are summed and other types are ignored; a missing
                    ' count adds 0.
                    Select Case CInt(rowFl("Fk_TipoFalta"))
                        Case 1
                            totalFaltas = totalFaltas + rowFl.Try("Faltas", 0)
                        Case 4
                            totalFaltas = totalFaltas + rowFl.Try("Faltas", 0)
                    End Select

                Next

                Dim pklmat As Integer = dtD.Pk_LinhaMatricula
                ' Loads the grade record of the enrolment line and then its secondary record. A Pk
                ' of 0 means none was found, and the defaults remain.
                Dim linMat As New LinhaMatriculaNota(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, pklmat)


                Dim lms As New LinhaMatriculaNotasSecundario(LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas, linMat.Pk_LinhaMatriculaNota)

                If lms.Pk_LinhaMatriculaNotasSecundario <> 0 Then
                    ' Stored grades of zero do not replace the defaults, but Nota_Cfd is copied
                    ' unconditionally whenever the record exists.
                    If lms.Nota_Ce_1_1 <> 0 Then
                        cip = lms.Nota_Ce_1_1.ToString
                    End If

                    If lms.Nota_Ce_2 <> 0 Then
                        cf2p = lms.Nota_Ce_2.ToString
                    End If

                    cfds = lms.Nota_Cfd

                End If
            End If
            ' Positional fill: the name, the three periods, cip to Ex, cf2p to CI, cfds to both AE
            ' and FJ, and the absence total to FI.
            ldis.Add(cip)
            ldis.Add(cf2p)
            ldis.Add(cfds)
            ldis.Add(cfds)
            ldis.Add(CStr(totalFaltas))
            dtDisciplinas.Rows.Add(ldis.ToArray)
        Next
        ' Marks all added rows as unchanged before the table is returned.
        dtDisciplinas.AcceptChanges()
        Return dtDisciplinas
    End Function

#Region "MAPA A01/A02"
    ''' <summary>
    ''' Older overload that resolves start and end dates through the helper from the class, period,
    ''' lDatasPeriodo and faltasPorPeriodo. It then delegates to the overload that takes explicit
    ''' dates, and faltasPorPeriodo is not passed any further.
    ''' </summary>
    <Obsolete("Usar ImprimirMapaA01 com as datas do período explicitas. Este overload carrega as configurações da Turma para verificar se usa semestres e usar as datas configuradas")>
    Public Function ImprimirMapaA01(ByVal pkTurma As Integer, ByVal periodo As Integer, ByVal lDisciplinas As List(Of DTODisciplinasTurma), ByVal ordemProcesso As Boolean, ByVal faltasPorPeriodo As Boolean, ByVal anoLectivo As Integer, lDatasPeriodo As List(Of DateTime), ByVal ordenarAlfa As Boolean, ByVal soMatriculados As Boolean, nomeAbreviado As Boolean) As DataTable
        Dim datasPeriodo As EnsinoBasico.Impressao.DadosPeriodoParaPautas = EnsinoBasico.Impressao.Helper.GetDatasSemestresOuPeriodos(pkTurma, periodo, lDatasPeriodo, faltasPorPeriodo)
        Return ImprimirMapaA01(pkTurma, periodo, datasPeriodo.DataInicio, datasPeriodo.DataTermo, lDisciplinas, ordemProcesso, anoLectivo, ordenarAlfa, soMatriculados, nomeAbreviado)
    End Function
#End Region

End Class
End Namespace
