' Reads a student's module enrollment rows for one enrollment line and one curricular offer, and
' drops modules with zero workload. Among rows that share a module code, it keeps only the rows
' from the highest year, and returns the result either as DTO lists or as one-table DataSets. Both
' list functions follow the same order: query by natural module number or by distribution order,
' remove zero-workload rows, call VerificaExistemModulosAnoAnterior on the loaded DataSet, collect
' the keys to drop, delete those rows, then build the DTOs. The DataSet functions call the list
' functions and copy each DTO into a fixed column layout.
' DaModulosMatriculaDisciplinaDosAnosTurmas also drops single modules that ModuloService reports
' in later years, and attaches each module's situation.
Imports System.Data.SqlClient
Imports SubSonic
Imports BriteRix.DALDTOs
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports System.Globalization

Namespace DAL
Partial Public Class MatriculaService


    ''' <summary>
    ''' Returns the kept module rows of enrollment line IDLinhaMatricula within offer
    ''' IDOfertaCurricular. With OrdemNaturalModulos True, Codigo is the curricular module code and
    ''' Ordem is its Numero. With False, both Codigo and Ordem hold DistribuicaoModulo.Ordem, so
    ''' grouping and sorting follow the distribution order. PKAluno and IDDisciplina are only passed
    ''' to VerificaExistemModulosAnoAnterior.
    ''' </summary>
    Public Function DaModulosMatriculaDisciplina(ByVal IDLinhaMatricula As Integer, ByVal IDOfertaCurricular As Integer, ByVal PKAluno As Integer, ByVal IDDisciplina As Integer, ByVal OrdemNaturalModulos As Boolean) As List(Of DTOModulosDisciplinaProfessor)

        Dim ListDTOModulosDisciplinaProfessor As New List(Of DTOModulosDisciplinaProfessor)
        Dim DtModulosMatriculaDisciplina As New DataSet
        Dim AnoDoModulo As Integer
        Dim ModuloService As New ModuloService

        ' Both branches select the same column names (Codigo, Ordem, CargaHoraria and the rest),
        ' so every step after the If reads the rows the same way whichever ordering was chosen.
        If (OrdemNaturalModulos) Then
            DtModulosMatriculaDisciplina = DB.Select( _
            LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo, _
            ModuloCurricular.Columns.Codigo, _
            ModuloCurricular.Columns.Pk_ModuloCurricular, _
            LinhaMatriculaModulo.Columns.Nota, _
            LinhaMatriculaModulo.Columns.DataNota, _
           Tables.ModuloCurricular & "." & ModuloCurricular.Columns.Numero & " AS Ordem", _
            LinhaMatriculaModulo.Columns.ProvaRecuperacao, _
            LinhaMatriculaModulo.Columns.NotaPorEquivalencia, _
            Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.CargaHoraria _
            ).From(LinhaMatriculaModulo.Schema _
            ).InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn _
            ).InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn _
            ).Where(LinhaMatriculaModulo.Columns.Fk_LinhaMatricula) _
            .IsEqualTo(IDLinhaMatricula) _
            .And(DistribuicaoModulo.Columns.Fk_OfertaCurricular) _
            .IsEqualTo(IDOfertaCurricular) _
            .OrderAsc(Tables.ModuloCurricular & "." & ModuloCurricular.Columns.Numero) _
            .ExecuteDataSet()
        Else
            ' Here Codigo is aliased from the distribution order, so the duplicate grouping below
            ' groups by position in the offer rather than by curricular code.
            DtModulosMatriculaDisciplina = DB.Select( _
        LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo, _
        Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & " AS Codigo", _
        ModuloCurricular.Columns.Pk_ModuloCurricular, _
        LinhaMatriculaModulo.Columns.Nota, _
        LinhaMatriculaModulo.Columns.DataNota, _
        Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & " AS Ordem", _
        LinhaMatriculaModulo.Columns.ProvaRecuperacao, _
        LinhaMatriculaModulo.Columns.NotaPorEquivalencia, _
        Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.CargaHoraria _
        ).From(LinhaMatriculaModulo.Schema _
        ).InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn _
        ).InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn _
        ).Where(LinhaMatriculaModulo.Columns.Fk_LinhaMatricula) _
        .IsEqualTo(IDLinhaMatricula) _
        .And(DistribuicaoModulo.Columns.Fk_OfertaCurricular) _
        .IsEqualTo(IDOfertaCurricular) _
        .OrderAsc(Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem) _
        .ExecuteDataSet()

        End If

        'apagar todos os módulos que tiverem carga horária = 0, ou seja anulados
        For Each DrModulosMatriculaDisciplina As DataRow In DtModulosMatriculaDisciplina.Tables(0).Select("CargaHoraria = 0")
            ' Delete followed by AcceptChanges removes the row from the table at once, so later
            ' Select calls and the final Rows loop no longer see it.
            DrModulosMatriculaDisciplina.Delete()
            DrModulosMatriculaDisciplina.AcceptChanges()
        Next

        ' The training component is resolved from the enrollment line and used only by the
        ' previous-year check that follows.
        Dim IDComponenteFormacao As Integer = Me.DaIDComponenteFormacaoPelaLinhaMatricula(IDLinhaMatricula)

        ' Runs after zero-workload rows are gone and before the duplicate pass, on the same
        ' DataSet that all later loops read.
        VerificaExistemModulosAnoAnterior(DtModulosMatriculaDisciplina, PKAluno, IDDisciplina, IDComponenteFormacao, IDOfertaCurricular, OrdemNaturalModulos)

        Dim Idate As Integer
        Dim DicNumeroModulosIDMatricula As Dictionary(Of Integer, Integer)

        ' Collects keys of rows to delete. A key can be added more than once, because each member
        ' of a duplicated group repeats the whole group's scan. This does no harm, since a later
        ' Select for an already deleted key returns nothing.
        Dim ListMatriculaModulosRepetidosPrincipalProCorte As New List(Of Integer)
        For Each DrModuloRepetido As DataRow In DtModulosMatriculaDisciplina.Tables(0).Rows

            ' A fresh map per row holds only the current code's group, from row key to that row's
            ' year.
            DicNumeroModulosIDMatricula = New Dictionary(Of Integer, Integer)
            ' Only codes shared by more than one row are examined; a row whose code is unique is
            ' kept as it is.
            If (DtModulosMatriculaDisciplina.Tables(0).Select("Codigo = '" & CStr(DrModuloRepetido("Codigo")) & "'").Length <> 1) Then
                Idate = 0
                For Each DrMatriculaModulosRepetidos As DataRow In DtModulosMatriculaDisciplina.Tables(0).Select("Codigo = '" & CStr(DrModuloRepetido("Codigo")) & "'")
                    AnoDoModulo = ModuloService.DaIDAnoDoModulo(DrMatriculaModulosRepetidos("PK_LinhaMatriculaModulo"))
                    ' Example: three rows with Codigo 3 whose years are 2, 3 and 3 give Idate = 3,
                    ' so only the year-2 row is marked; rows tied at the highest year are all
                    ' kept.
                    If (AnoDoModulo > Idate) Then
                        Idate = AnoDoModulo
                    End If
                    DicNumeroModulosIDMatricula.Add(DrMatriculaModulosRepetidos("PK_LinhaMatriculaModulo"), AnoDoModulo)
                Next

                For Each pk In DicNumeroModulosIDMatricula.Keys
                    'Ano Mais alto deste Modulo, pois este modulo pode ter vários responsáveis por anos diferentes
                    'Apagar todos os módulos que não são do ano mais alto.
                    If DicNumeroModulosIDMatricula(pk) <> Idate Then
                        ' Marked keys are not deleted here, because the surrounding For Each over
                        ' Rows would fail if the table changed during enumeration.
                        ListMatriculaModulosRepetidosPrincipalProCorte.Add(pk)
                    End If
                Next
            End If

        Next

        'Apagar os Módulos com difernte Ano
        Dim InicioLoop3 As Integer = 0
        ' With an empty list FimLoop3 is -1, so the deletion loop does not run and every row is
        ' kept.
        Dim FimLoop3 As Integer = ListMatriculaModulosRepetidosPrincipalProCorte.Count - 1
        For InicioLoop3 = InicioLoop3 To FimLoop3
            ' Select by primary key returns at most the one row, or none when the key was already
            ' deleted by an earlier pass.
            For Each DrModuloRepetido As DataRow In DtModulosMatriculaDisciplina.Tables(0).Select("PK_LinhaMatriculaModulo = " & ListMatriculaModulosRepetidosPrincipalProCorte.Item(InicioLoop3) & "")
                DrModuloRepetido.Delete()
                DrModuloRepetido.AcceptChanges()
            Next
        Next

        For Each DrModulosMatriculaDisciplina As DataRow In DtModulosMatriculaDisciplina.Tables(0).Rows


            Dim dataNota As String
            Dim arrayData As String()
            If (DrModulosMatriculaDisciplina("DataNota") Is DBNull.Value) Then
                dataNota = ""
            Else
                ' Only the text before the first space is parsed, so any stored time part is
                ' ignored.
                arrayData = Split(DrModulosMatriculaDisciplina("DataNota"), " ")
                ' The remaining date must be exactly dd-MM-yyyy or ParseExact throws a
                ' FormatException; the parsed DateTime is then converted implicitly to the String
                ' dataNota.
                dataNota = DateTime.ParseExact(arrayData(0), "dd-MM-yyyy", _
                                                            DateTimeFormatInfo.InvariantInfo)

            End If


            ' Null flags in the database default to False.
            Dim ProvaRecuperacao As Boolean = False
            Dim NotaPorEquivalencia As Boolean = False
            If Not (DrModulosMatriculaDisciplina("ProvaRecuperacao") Is DBNull.Value) Then ProvaRecuperacao = DrModulosMatriculaDisciplina("ProvaRecuperacao")
            If Not (DrModulosMatriculaDisciplina("NotaPorEquivalencia") Is DBNull.Value) Then NotaPorEquivalencia = DrModulosMatriculaDisciplina("NotaPorEquivalencia")

            ' Each DTO takes Codigo and Ordem from the aliased columns, so their meaning depends
            ' on OrdemNaturalModulos.
            ListDTOModulosDisciplinaProfessor.Add(New DTOModulosDisciplinaProfessor(DrModulosMatriculaDisciplina("Pk_LinhaMatriculaModulo"), _
                                                                                                DrModulosMatriculaDisciplina("Codigo"), _
                                                                                                DrModulosMatriculaDisciplina("Nota"), _
                                                                                                dataNota, _
                                                                                                DrModulosMatriculaDisciplina("Ordem"), ProvaRecuperacao, NotaPorEquivalencia))

        Next


        Return ListDTOModulosDisciplinaProfessor

    End Function

    ''' <summary>
    ''' Wraps DaModulosMatriculaDisciplina in a one-table DataSet, using the same filters and row
    ''' order.
    ''' </summary>
    Public Function DaModulosMatriculaDisciplinaDataSet(ByVal IDLinhaMatricula As Integer, ByVal IDOfertaCurricular As Integer, ByVal PKAluno As Integer, ByVal IDDisciplina As Integer, ByVal OrdemNaturalModulos As Boolean) As DataSet

        Dim DtDTOModulosMatriculaDisciplina As New DataTable
        DtDTOModulosMatriculaDisciplina.Columns.Add("Pk_LinhaMatriculaModulo", GetType(Int32))
        DtDTOModulosMatriculaDisciplina.Columns.Add("Codigo", GetType(String))
        DtDTOModulosMatriculaDisciplina.Columns.Add("Nota", GetType(Double))
        DtDTOModulosMatriculaDisciplina.Columns.Add("DataNota", GetType(String))
        DtDTOModulosMatriculaDisciplina.Columns.Add("Ordem", GetType(Integer))
        DtDTOModulosMatriculaDisciplina.Columns.Add("ProvaRecuperacao", GetType(Boolean))
        ' NotaInicial is filled with the same Nota value as Nota, so the table starts with two
        ' equal grade columns.
        DtDTOModulosMatriculaDisciplina.Columns.Add("NotaInicial", GetType(Double))
        DtDTOModulosMatriculaDisciplina.Columns.Add("NotaPorEquivalencia", GetType(Boolean))
        DtDTOModulosMatriculaDisciplina.AcceptChanges()

        Dim ListDTOModulosDisciplinaProfessor As List(Of DTOModulosDisciplinaProfessor)

        ListDTOModulosDisciplinaProfessor = DaModulosMatriculaDisciplina(IDLinhaMatricula, IDOfertaCurricular, PKAluno, IDDisciplina, OrdemNaturalModulos)

        For Each DTOModulosDisciplinaProfessor As DTOModulosDisciplinaProfessor In ListDTOModulosDisciplinaProfessor
            ' Values are positional and must match the Columns.Add order above; Nota is passed
            ' twice to fill both Nota and NotaInicial.
            DtDTOModulosMatriculaDisciplina.Rows.Add(DTOModulosDisciplinaProfessor.Pk_LinhaMatriculaModulo, _
                DTOModulosDisciplinaProfessor.Codigo, _
                DTOModulosDisciplinaProfessor.Nota, _
                DTOModulosDisciplinaProfessor.DataNota, _
                DTOModulosDisciplinaProfessor.Ordem, _
                DTOModulosDisciplinaProfessor.ProvaRecuperacao, _
                DTOModulosDisciplinaProfessor.Nota, _
                DTOModulosDisciplinaProfessor.Nota_PorEquivalencia)
            ' AcceptChanges after each add leaves every row Unchanged rather than Added.
            DtDTOModulosMatriculaDisciplina.AcceptChanges()
        Next

        Dim DsModulosMatriculaDisciplina As New DataSet
        DsModulosMatriculaDisciplina.Tables.Add(DtDTOModulosMatriculaDisciplina)

        Return DsModulosMatriculaDisciplina

    End Function

    ''' <summary>
    ''' Uses the same selection as DaModulosMatriculaDisciplina and adds module name, workload and
    ''' situation to each DTO. It also removes single-code modules that ModuloService reports as
    ''' enrolled in later years, for the course offer number of this offer's Turma.
    ''' </summary>
    Public Function DaModulosMatriculaDisciplinaDosAnosTurmas(ByVal IDLinhaMatricula As Integer, ByVal IDOfertaCurricular As Integer, ByVal PKAluno As Integer, ByVal IDDisciplina As Integer, ByVal OrdemNaturalModulos As Boolean) As List(Of DTOMatriculaDeAlunoEmModulo)


        Dim DtModulosMatriculaDisciplina As New DataSet

        Dim DsSituacoesMatriculaModulo As DataSet
        Dim ListDTOMatriculaDeAlunoEmModulo As New List(Of DTOMatriculaDeAlunoEmModulo)
        Dim ListPKLinhaMatriculaModulo As List(Of Integer)
        Dim ListMatriculaModulosRepetidosPrincipalProCorte As List(Of Integer)
        Dim ModuloService As New ModuloService
        Dim AnoDoModulo As Integer
        Dim IDComponenteFormacao As Integer
        Dim NumeroOferta As Integer = 0
        Dim OfertaCurricular As New OfertaCurricular(IDOfertaCurricular)
        Dim Turma As New Turma(OfertaCurricular.Fk_Turma)
        ' NumeroOferta is used only in the later-years check below.
        NumeroOferta = Turma.NumeroOfertaCurso

        If (OrdemNaturalModulos) Then
            DtModulosMatriculaDisciplina = DB.Select( _
            LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo, _
            ModuloCurricular.Columns.Codigo, _
            LinhaMatriculaModulo.Columns.Nota, _
            LinhaMatriculaModulo.Columns.DataNota, _
            Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.CargaHoraria, _
            Tables.ModuloCurricular & "." & ModuloCurricular.Columns.Numero & " AS Ordem", _
             LinhaMatriculaModulo.Columns.ProvaRecuperacao, _
            LinhaMatriculaModulo.Columns.NotaPorEquivalencia, _
             Tables.ModuloCurricular & "." & ModuloCurricular.Columns.Designacao & " AS NomeModulo" _
            ).From(LinhaMatriculaModulo.Schema _
            ).InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn _
            ).InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn _
            ).Where(LinhaMatriculaModulo.Columns.Fk_LinhaMatricula) _
            .IsEqualTo(IDLinhaMatricula) _
            .And(DistribuicaoModulo.Columns.Fk_OfertaCurricular) _
            .IsEqualTo(IDOfertaCurricular) _
            .OrderAsc(Tables.ModuloCurricular & "." & ModuloCurricular.Columns.Numero).ExecuteDataSet()

        Else
            ' In this ordering Codigo holds the distribution order, so the real module code is
            ' also selected as CodigoModulo for the later-years check.
            DtModulosMatriculaDisciplina = DB.Select( _
       LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo, _
       Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & " AS Codigo", _
       LinhaMatriculaModulo.Columns.Nota, _
       LinhaMatriculaModulo.Columns.DataNota, _
       Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.CargaHoraria, _
       Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & " AS Ordem", _
        LinhaMatriculaModulo.Columns.ProvaRecuperacao, _
            LinhaMatriculaModulo.Columns.NotaPorEquivalencia, _
        Tables.ModuloCurricular & "." & ModuloCurricular.Columns.Designacao & " AS NomeModulo", _
           Tables.ModuloCurricular & "." & ModuloCurricular.Columns.Codigo & " AS CodigoModulo" _
       ).From(LinhaMatriculaModulo.Schema _
       ).InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn _
       ).InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn _
       ).Where(LinhaMatriculaModulo.Columns.Fk_LinhaMatricula) _
       .IsEqualTo(IDLinhaMatricula) _
       .And(DistribuicaoModulo.Columns.Fk_OfertaCurricular) _
       .IsEqualTo(IDOfertaCurricular) _
       .OrderAsc(Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem).ExecuteDataSet()

        End If
        ' Rows are only marked deleted here; the DataSet-wide AcceptChanges below removes them all
        ' from the table.
        For Each DrModulosMatriculaDisciplina As DataRow In DtModulosMatriculaDisciplina.Tables(0).Select("CargaHoraria = 0")
            DrModulosMatriculaDisciplina.Delete()
        Next
        DtModulosMatriculaDisciplina.AcceptChanges()
        IDComponenteFormacao = Me.DaIDComponenteFormacaoPelaLinhaMatricula(IDLinhaMatricula)

        ' Called after zero-workload rows are removed and before the duplicate and later-year
        ' passes read the same DataSet.
        VerificaExistemModulosAnoAnterior(DtModulosMatriculaDisciplina, PKAluno, _
                                          IDDisciplina, IDComponenteFormacao, _
                                          IDOfertaCurricular, OrdemNaturalModulos)


        Dim DicNumeroModulosIDMatricula As Dictionary(Of Integer, Integer)
        Dim Idate As Integer
        ListMatriculaModulosRepetidosPrincipalProCorte = New List(Of Integer)

        For Each DrModuloRepetido As DataRow In DtModulosMatriculaDisciplina.Tables(0).Rows
            DicNumeroModulosIDMatricula = New Dictionary(Of Integer, Integer)
            ' Same highest-year rule as in DaModulosMatriculaDisciplina for codes held by several
            ' rows; the Else branch adds a check for codes held by one row.
            If (DtModulosMatriculaDisciplina.Tables(0).Select("Codigo = '" & CStr(DrModuloRepetido("Codigo")) & "'").Length <> 1) Then
                Idate = 0
                For Each DrMatriculaModulosRepetidos As DataRow In DtModulosMatriculaDisciplina.Tables(0).Select("Codigo = '" & CStr(DrModuloRepetido("Codigo")) & "'")
                    AnoDoModulo = ModuloService.DaIDAnoDoModulo(DrMatriculaModulosRepetidos("PK_LinhaMatriculaModulo"))
                    If (AnoDoModulo > Idate) Then
                        Idate = AnoDoModulo
                    End If
                    DicNumeroModulosIDMatricula.Add(DrMatriculaModulosRepetidos("PK_LinhaMatriculaModulo"), AnoDoModulo)
                Next

                For Each pk In DicNumeroModulosIDMatricula.Keys
                    'Ano Mais alto deste Modulo, pois este modulo pode ter vários responsáveis por anos diferentes
                    'Apagar todos os módulos que não são do ano mais alto.
                    If DicNumeroModulosIDMatricula(pk) <> Idate Then
                        ListMatriculaModulosRepetidosPrincipalProCorte.Add(pk)
                    End If
                Next
            Else


                ' With natural order Codigo is already the curricular code; otherwise it holds
                ' distribution order and CodigoModulo replaces it.
                Dim CodigoModulo As String = DrModuloRepetido("Codigo")
                If Not OrdemNaturalModulos Then
                    CodigoModulo = DrModuloRepetido("CodigoModulo")
                End If

                ' A True result marks this single row for deletion, on top of the rows lost to the
                ' highest-year rule.
                If ModuloService.VerificaMatriculaModuloNosAnosPosteriores(PKAluno, IDDisciplina, IDComponenteFormacao, _
                                                                        CodigoModulo, DrModuloRepetido("PK_LinhaMatriculaModulo"), _
                                                                        NumeroOferta) Then
                    ListMatriculaModulosRepetidosPrincipalProCorte.Add(DrModuloRepetido("PK_LinhaMatriculaModulo"))
                End If

            End If

        Next

        'Apagar os Módulos com difernte Ano
        Dim InicioLoop3 As Integer = 0
        ' As above, deletion runs after the scan so the For Each over Rows is not disturbed.
        Dim FimLoop3 As Integer = ListMatriculaModulosRepetidosPrincipalProCorte.Count - 1
        For InicioLoop3 = InicioLoop3 To FimLoop3
            For Each DrModuloRepetido As DataRow In DtModulosMatriculaDisciplina.Tables(0).Select("PK_LinhaMatriculaModulo = " & ListMatriculaModulosRepetidosPrincipalProCorte.Item(InicioLoop3) & "")
                DrModuloRepetido.Delete()
                DrModuloRepetido.AcceptChanges()
            Next
        Next

        'Vai buscar as situações do modulo e verificar se este modulo não está em situação de reprovado(Type_SituacaoModulo.Reprovado) ou anulada (Type_SituacaoModulo.Anulada) para ser duplicado no sistema
        ListPKLinhaMatriculaModulo = CType(DtModulosMatriculaDisciplina.Tables(0).Distinct("Pk_LinhaMatriculaModulo"), IEnumerable(Of Integer)).ToList()


        ' An empty IN list would make invalid SQL, so -1 keeps at least one value when every row
        ' was removed.
        If ListPKLinhaMatriculaModulo.Count = 0 Then ListPKLinhaMatriculaModulo.Add(-1)

        ' Situations for all kept keys are fetched in one query and matched to each row below with
        ' Select.
        DsSituacoesMatriculaModulo = DB.Select( _
                                LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo, _
                                LinhaMatriculaModulo.Columns.Fk_SituacaoModulo, _
                                LinhaMatriculaModulo.Columns.DataSituacaoModulo _
                                ).From(LinhaMatriculaModulo.Schema _
                                ).Where(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo) _
                                .In(ListPKLinhaMatriculaModulo) _
                                .ExecuteDataSet()

        Dim daNota As String
        Dim arrayData As String()

        For Each DrModulosMatriculaDisciplina As DataRow In DtModulosMatriculaDisciplina.Tables(0).Rows
            'Sem Nota
            If (DrModulosMatriculaDisciplina("DataNota") Is DBNull.Value) Then
                daNota = ""
            Else
                arrayData = Split(DrModulosMatriculaDisciplina("DataNota"), " ")
                ' CDateMinha converts the stored DataNota, and the result is assigned to the
                ' String daNota.
                daNota = UtilService.CDateMinha(DrModulosMatriculaDisciplina("DataNota"))

            End If

            Dim ProvaRecuperacao As Boolean = False
            Dim NotaPorEquivalencia As Boolean = False
            Dim CargaHoraria As Double = 0.0

            'Utilizado para ver se é prova de recuperação
            If Not (DrModulosMatriculaDisciplina("ProvaRecuperacao") Is DBNull.Value) Then ProvaRecuperacao = DrModulosMatriculaDisciplina("ProvaRecuperacao")
            If Not (DrModulosMatriculaDisciplina("NotaPorEquivalencia") Is DBNull.Value) Then NotaPorEquivalencia = DrModulosMatriculaDisciplina("NotaPorEquivalencia")
            ' Missing workload defaults to 0.0.
            If Not (DrModulosMatriculaDisciplina("CargaHoraria") Is DBNull.Value) Then CargaHoraria = DrModulosMatriculaDisciplina("CargaHoraria")


            ' A row with no matching situation row gets situation 0 and an empty date.
            Dim IDSituacaoModulo As Integer = 0
            Dim DataSituacaoModulo As String = ""
            For Each DrSituacoes In DsSituacoesMatriculaModulo.Tables(0).Select("Pk_LinhaMatriculaModulo = " & CInt(DrModulosMatriculaDisciplina("Pk_LinhaMatriculaModulo")) & "")
                ' A null situation becomes 0 through TryGetValue.
                IDSituacaoModulo = ServicoUtil.TryGetValue(Of Integer)(DrSituacoes("FK_SituacaoModulo"), 0)
                ' The situation date is kept only for Reprovado; any other situation passes its ID
                ' with an empty date.
                If (IDSituacaoModulo = Type_SituacaoModulo.Reprovado) Then
                    DataSituacaoModulo = ServicoUtil.TryGetValue(Of String)(DrSituacoes("DataSituacaoModulo"), "")
                    If (Trim(DataSituacaoModulo) <> "") Then
                        ' ToShortDateString formats using the current culture.
                        DataSituacaoModulo = UtilService.CDateMinha(DataSituacaoModulo).ToShortDateString
                    End If

                End If

            Next

            ' Unlike the plain DTO, this one also carries NomeModulo, CargaHoraria, the situation
            ' ID and its date.
            ListDTOMatriculaDeAlunoEmModulo.Add(New DTOMatriculaDeAlunoEmModulo(DrModulosMatriculaDisciplina("Pk_LinhaMatriculaModulo"), _
                                                                                                DrModulosMatriculaDisciplina("Codigo"), _
                                                                                                DrModulosMatriculaDisciplina("Nota"), _
            daNota, _
                                                                                                DrModulosMatriculaDisciplina("Ordem"), _
                                                                                                ProvaRecuperacao, NotaPorEquivalencia, DrModulosMatriculaDisciplina("NomeModulo"), CargaHoraria, IDSituacaoModulo, DataSituacaoModulo))

        Next


        Return ListDTOMatriculaDeAlunoEmModulo

    End Function

    ''' <summary>
    ''' Builds a seven-column table from DaModulosMatriculaDisciplinaDosAnosTurmas. Unlike
    ''' DaModulosMatriculaDisciplinaDataSet, it has no NotaInicial column. NomeModulo, CargaHoraria
    ''' and the situation fields of the DTOs are not copied.
    ''' </summary>
    Public Function DaModulosMatriculaDisciplinaDosAnosTurmasDataSet(ByVal IDLinhaMatricula As Integer, ByVal IDOfertaCurricular As Integer, ByVal PKAluno As Integer, ByVal IDDisciplina As Integer, ByVal OrdemNaturalModulos As Boolean) As DataSet

        Dim DtModulosMatriculaDisciplina As New DataTable
        DtModulosMatriculaDisciplina.Columns.Add("Pk_LinhaMatriculaModulo", GetType(Int32))
        DtModulosMatriculaDisciplina.Columns.Add("Codigo", GetType(String))
        DtModulosMatriculaDisciplina.Columns.Add("Nota", GetType(Double))
        DtModulosMatriculaDisciplina.Columns.Add("DataNota", GetType(String))
        DtModulosMatriculaDisciplina.Columns.Add("Ordem", GetType(Integer))
        DtModulosMatriculaDisciplina.Columns.Add("ProvaRecuperacao", GetType(Boolean))
        DtModulosMatriculaDisciplina.Columns.Add("NotaPorEquivalencia", GetType(Boolean))
        DtModulosMatriculaDisciplina.AcceptChanges()

        Dim ListDTOMatriculaDeAlunoEmModulo As List(Of DTOMatriculaDeAlunoEmModulo)

        ListDTOMatriculaDeAlunoEmModulo = DaModulosMatriculaDisciplinaDosAnosTurmas(IDLinhaMatricula, IDOfertaCurricular, PKAluno, IDDisciplina, OrdemNaturalModulos)

        If (OrdemNaturalModulos = False) Then
            ' In distribution order the list is sorted with ComparadorDTOMatriculaDeAlunoEmModulo
            ' before the rows are written; in natural order the query's Numero order is kept.
            ListDTOMatriculaDeAlunoEmModulo.Sort(New ComparadorDTOMatriculaDeAlunoEmModulo)
        End If

        Dim DataNota As String
        For Each DTOMatriculaDeAlunoEmModulo As DTOMatriculaDeAlunoEmModulo In ListDTOMatriculaDeAlunoEmModulo
            If (DTOMatriculaDeAlunoEmModulo.DataNota Is DBNull.Value) Then
                DataNota = ""
            Else
                ' An empty date stays an empty string, so the DataNota column holds either a date
                ' text or "".
                If (DTOMatriculaDeAlunoEmModulo.DataNota = "") Then
                    DataNota = ""
                Else
                    DataNota = DTOMatriculaDeAlunoEmModulo.DataNota
                End If
            End If
            ' Values are positional and must match the seven Columns.Add calls above.
            DtModulosMatriculaDisciplina.Rows.Add(DTOMatriculaDeAlunoEmModulo.Pk_LinhaMatriculaModulo, _
                DTOMatriculaDeAlunoEmModulo.Codigo, _
                DTOMatriculaDeAlunoEmModulo.Nota, _
            DataNota, _
                DTOMatriculaDeAlunoEmModulo.Ordem, _
                DTOMatriculaDeAlunoEmModulo.ProvaRecuperacao, _
                DTOMatriculaDeAlunoEmModulo.Nota_PorEquivalencia)
            ' AcceptChanges after each add leaves the rows Unchanged, as in the other DataSet
            ' function.
            DtModulosMatriculaDisciplina.AcceptChanges()
        Next

        Dim DsModulosMatriculaDisciplina As New DataSet
        DsModulosMatriculaDisciplina.Tables.Add(DtModulosMatriculaDisciplina)

        ' The caller receives a DataSet whose only table is at index 0.
        Return DsModulosMatriculaDisciplina

    End Function


End Class
End Namespace
