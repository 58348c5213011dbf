Imports BriteRix.DALDTOs
Imports MilaLia.Core.Extensions.Data

Namespace DAL
    ''' <summary>
    ''' Courses and what hangs on them: the curricular matrix (course, subject, training component),
    ''' its distribution by year, the offers of each class and their shifts, the teaching loads,
    ''' the absence limits and the training contract.
    ''' </summary>
    Partial Public Class CursoService

        ''' <summary>
        ''' The default connection string of the same "SubSonicProvider" the record classes register
        ''' their schemas with, so the raw SQL in DaListaContratosCurso reads the same database as
        ''' the query-builder calls.
        ''' </summary>
        Private Shared ReadOnly Property Cnn As String
            Get
                Return DataService.GetInstance("SubSonicProvider").DefaultConnectionString
            End Get
        End Property

        ''' <summary>The matrix behind a curricular offer, through its distribution (0 when there is none).</summary>
        Public Function DaIDMatrizCurricularPelaOfertaCurricular(ByVal IDOfertaCurricular As Integer) As Integer
            ' Joins the offer to its distribution and reads that distribution's
            ' FK_MatrizCurricular. The inner join drops an offer with no distribution, which then
            ' lands in the zero-row branch.
            Dim ds As DataSet = DB.Select(DistribuicaoCurricular.Columns.Fk_MatrizCurricular).From(OfertaCurricular.Schema) _
                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .Where(OfertaCurricular.Columns.Pk_OfertaCurricular).IsEqualTo(IDOfertaCurricular).ExecuteDataSet
            ' No row: the offer does not exist or has no distribution, and 0 tells callers there
            ' is no matrix.
            If ds.Tables(0).Rows.Count = 0 Then Return 0
            ' A row whose matrix column is null also gives 0, through the fallback passed to Try.
            Return ds.Tables(0).Rows(0).Try(Of Integer)(DistribuicaoCurricular.Columns.Fk_MatrizCurricular, 0)
        End Function

        ''' <summary>
        ''' Goes from shift to curricular offer, then reuses the offer lookup. A shift whose load
        ''' leaves IsNew True gives 0 without a further query.
        ''' </summary>
        Public Function DaIDMatrizCurricularPelaOfertaTurno(ByVal IDOfertaTurno As Integer) As Integer
            Dim ot As New OfertaTurno(IDOfertaTurno)
            If ot.IsNew Then Return 0
            Return DaIDMatrizCurricularPelaOfertaCurricular(ot.Fk_OfertaCurricular)
        End Function

        ''' <summary>The name of the course of the class's curricular offers ("" when it has none).</summary>
        Public Function DaNomeCursoPelaTurma(ByVal IDTurma As Integer) As String
            ' Walks offer → distribution → matrix → course for every offer of the class.
            ' QualifiedName names the Nome column together with its table.
            Dim ds As DataSet = DB.Select(Curso.NomeColumn.QualifiedName).From(OfertaCurricular.Schema) _
                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).ExecuteDataSet
            If ds.Tables(0).Rows.Count = 0 Then Return ""
            ' Only the first row is read, and the query has no ORDER BY. If a class's offers came
            ' from matrices of different courses, the name returned is whichever row the database
            ' puts first.
            Return ds.Tables(0).Rows(0).Try(Of String)(Curso.Columns.Nome, "")
        End Function

        ''' <summary>
        ''' When no matrix is found the key is 0, the load finds nothing, IsNew stays True and 0 is
        ''' returned; otherwise the matrix's subject is returned.
        ''' </summary>
        Public Function DaIDDisciplinaPelaOfertaCurricular(ByVal IDOfertaCurricular As Integer) As Integer
            Dim m As New MatrizCurricular(DaIDMatrizCurricularPelaOfertaCurricular(IDOfertaCurricular))
            Return If(m.IsNew, 0, m.Fk_Disciplina)
        End Function

        ''' <summary>
        ''' Same path as DaIDDisciplinaPelaOfertaCurricular, returning the training component
        ''' instead.
        ''' </summary>
        Public Function DaIDComponenteFormacaoPelaOfertaCurricular(ByVal IDOfertaCurricular As Integer) As Integer
            Dim m As New MatrizCurricular(DaIDMatrizCurricularPelaOfertaCurricular(IDOfertaCurricular))
            Return If(m.IsNew, 0, m.Fk_ComponenteFormacao)
        End Function

        ''' <summary>
        ''' Shift-based form of DaIDComponenteFormacaoPelaOfertaCurricular; the matrix is found
        ''' through DaIDMatrizCurricularPelaOfertaTurno.
        ''' </summary>
        Public Function DaIDComponenteFormacaoPelaOfertaTurno(ByVal IDOfertaTurno As Integer) As Integer
            Dim m As New MatrizCurricular(DaIDMatrizCurricularPelaOfertaTurno(IDOfertaTurno))
            Return If(m.IsNew, 0, m.Fk_ComponenteFormacao)
        End Function

        ''' <summary>The course of a class: the course of the matrices its offers come from (0 when it has none).</summary>
        Public Function DaIDCursoPelaTurma(ByVal IDTurma As Integer) As Integer
            ' One row per offer of the class, each carrying its matrix's course key.
            Dim ds As DataSet = DB.Select(MatrizCurricular.Columns.Fk_Curso).From(OfertaCurricular.Schema) _
                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).ExecuteDataSet
            ' Reduces the per-offer rows to course keys and returns the first. A class whose
            ' offers span two courses still yields a single key.
            Dim cursos As List(Of Integer) = ds.Tables(0).Distinct(MatrizCurricular.Columns.Fk_Curso)
            Return If(cursos.Count = 0, 0, cursos(0))
        End Function

        ''' <summary>The matrix of a subject (in a training component) offered to a class; 0 when the class does not have it.</summary>
        Public Function DaIDMatrizCurricularPelaTurmaDisciplina(ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, ByVal IDComponenteFormacao As Integer) As Integer
            ' Built step by step so that the component condition is added only when one is given.
            Dim q = DB.Select(MatrizCurricular.Columns.Pk_MatrizCurricular).From(OfertaCurricular.Schema) _
                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina)
            ' 0 means any component. With subject 5 in components 1 and 2, passing 0 matches both
            ' matrices and the first key is returned; passing 2 keeps only that matrix.
            If IDComponenteFormacao <> 0 Then q = q.And(MatrizCurricular.Columns.Fk_ComponenteFormacao).IsEqualTo(IDComponenteFormacao)
            Dim matrizes As List(Of Integer) = q.ExecuteDataSet.Tables(0).Distinct(MatrizCurricular.Columns.Pk_MatrizCurricular)
            Return If(matrizes.Count = 0, 0, matrizes(0))
        End Function

        ''' <summary>The curricular offer of a class for a subject; 0 when the class does not have it.</summary>
        Public Function DaIDOfertaCurricularPelaTurmaDisciplina(ByVal IDTurma As Integer, ByVal IDDisciplina As Integer) As Integer
            ' Same joins as DaIDMatrizCurricularPelaTurmaDisciplina, but it returns the offer's
            ' key and never filters by component.
            Dim ofertas As List(Of Integer) = DB.Select(OfertaCurricular.Columns.Pk_OfertaCurricular).From(OfertaCurricular.Schema) _
                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
                .ExecuteDataSet.Tables(0).Distinct(OfertaCurricular.Columns.Pk_OfertaCurricular)
            Return If(ofertas.Count = 0, 0, ofertas(0))
        End Function

        ''' <summary>The shifts of a curricular offer.</summary>
        Public Function GetFKsOfertasTurno(ByVal IDOfertaCurricular As Integer) As List(Of Integer)
            ' Ordered by Numero, so the shifts come back in shift order, for example 0, 1, 2.
            Return DB.Select(OfertaTurno.Columns.Pk_OfertaTurno).From(OfertaTurno.Schema) _
                .Where(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(IDOfertaCurricular) _
                .OrderAsc(OfertaTurno.Columns.Numero).ExecuteDataSet.Tables(0).Distinct(OfertaTurno.Columns.Pk_OfertaTurno)
        End Function

        ''' <summary>True when the subject of this shift is split in shifts: its offer has more than one.</summary>
        Public Function VerificaDisciplinaTemTurno(ByVal IDOfertaTurno As Integer) As Boolean
            ' Loads the shift to reach its offer; a shift that stays new after loading counts as
            ' not split.
            Dim ot As New OfertaTurno(IDOfertaTurno)
            If ot.IsNew Then Return False
            ' A single shift means the subject is taught to the class as a whole; two or more mean
            ' it is split.
            Return GetFKsOfertasTurno(ot.Fk_OfertaCurricular).Count > 1
        End Function

        ''' <summary>
        ''' The shifts of a subject of a class that a teacher gives (ProfessorTurno), leaving out
        ''' the whole-class shift (number 0) when the subject has others.
        ''' </summary>
        Public Function DaListaIDOfertaTurnoDisciplinaComTurnos(ByVal IDDisciplina As Integer, ByVal IDTurma As Integer, ByVal IDProfessor As Integer) As List(Of Integer)
            ' Keeps the shifts of this class's offers of the subject that have a ProfessorTurno
            ' row for the teacher, ordered by Numero. A shift linked to the teacher twice appears
            ' twice.
            Dim dt As DataTable = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno, OfertaTurno.Columns.Numero).From(OfertaTurno.Schema) _
                .InnerJoin(ProfessorTurno.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
                .And(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(IDProfessor) _
                .OrderAsc(OfertaTurno.Columns.Numero).ExecuteDataSet.Tables(0)
            ' DataTable.Select keeps rows whose Numero is not 0, then their keys are
            ' de-duplicated. Example: the teacher has shifts numbered 0, 1 and 2, giving the keys
            ' of 1 and 2. With only shift 0 this list is empty and the next line takes over.
            Dim comTurno As List(Of Integer) = dt.Select(OfertaTurno.Columns.Numero & " <> 0").Select(Function(r) r.Try(Of Integer)(OfertaTurno.Columns.Pk_OfertaTurno, 0)).Distinct.ToList
            If comTurno.Count > 0 Then Return comTurno
            ' No numbered shift: returns the keys found, which is the whole-class shift. The list
            ' is empty when the teacher gives no shift of the subject.
            Return dt.Distinct(OfertaTurno.Columns.Pk_OfertaTurno)
        End Function

        ''' <summary>The clauses of the training contract of a course at a school for the given school years.</summary>
        Public Function DaListaContratosCurso(ByVal IDCurso As Integer, ByVal AnoLectivoInicio As Integer, ByVal AnoLectivoFim As Integer, ByVal IDEscola As Integer) As List(Of DTOContratos)
            ' The four values go in as named parameters rather than being spliced into the SQL
            ' text. Both years must match exactly: a contract stored with start A and end B is
            ' found only by passing A and B.
            Dim dt As DataTable = MilaLia.Core.SQL.Q(Cnn,
                "SELECT PK_CursoContratoFormacao, Clausula, TituloClausula, Contrato FROM C_CursoContratoFormacao " &
                "WHERE FK_Curso = @Curso AND FK_Escola = @Escola AND AnoLectivoInicio = @Inicio AND AnoLectivoFim = @Fim ORDER BY PK_CursoContratoFormacao",
                MilaLia.Core.SQL.Parameter("@Curso", IDCurso), MilaLia.Core.SQL.Parameter("@Escola", IDEscola),
                MilaLia.Core.SQL.Parameter("@Inicio", AnoLectivoInicio), MilaLia.Core.SQL.Parameter("@Fim", AnoLectivoFim))
            ' One DTO per clause in key order. Null text columns become "" through Try's fallback,
            ' and no rows give an empty list.
            Return dt.Rows.Cast(Of DataRow).Select(Function(r) New DTOContratos(r.Try(Of Integer)("PK_CursoContratoFormacao", 0), r.Try(Of String)("Clausula", ""), r.Try(Of String)("TituloClausula", ""), r.Try(Of String)("Contrato", ""))).ToList
        End Function

#Region "Cargas horárias"
        ''' <summary>
        ''' The subjects of a course over its three classes (one per year; 0 for a year it lacks),
        ''' each with its hours in each year and in total, in the order of the matrix.
        ''' </summary>
        Public Function PreencheDisciplinasCursoDisponivel(ByVal IDTurma1 As Integer, ByVal IDTurma2 As Integer, ByVal IDTurma3 As Integer) As List(Of DTODisciplinasCurso)
            ' SoFCT False keeps every subject of the three classes.
            Return DisciplinasCurso(IDTurma1, IDTurma2, IDTurma3, False)
        End Function

        ''' <summary>Same as PreencheDisciplinasCursoDisponivel for the work-placement (FCT) subject alone.</summary>
        Public Function DaCargaHorariaDisciplinaFCT(ByVal IDTurma1 As Integer, ByVal IDTurma2 As Integer, ByVal IDTurma3 As Integer) As List(Of DTODisciplinasCurso)
            ' SoFCT True keeps only subjects whose name begins with NomeDisciplinaFCT.
            Return DisciplinasCurso(IDTurma1, IDTurma2, IDTurma3, True)
        End Function

        ''' <summary>The name of the FCT subject as the matrices of vocational courses hold it.</summary>
        Public Const NomeDisciplinaFCT As String = "Formação em Contexto de Trabalho"

        ''' <summary>
        ''' Merges up to three per-class queries into one entry per matrix. Positions 0, 1 and 2 of
        ''' turmas are the course years, each year's offer hours go into that year's slot, and the
        ''' total is their sum.
        ''' </summary>
        Private Function DisciplinasCurso(ByVal IDTurma1 As Integer, ByVal IDTurma2 As Integer, ByVal IDTurma3 As Integer, ByVal SoFCT As Boolean) As List(Of DTODisciplinasCurso)
            ' The array position is the year slot used by the Select Case below.
            Dim turmas() As Integer = {IDTurma1, IDTurma2, IDTurma3}
            Dim porMatriz As New Dictionary(Of Integer, DTODisciplinasCurso)
            For ano As Integer = 0 To 2
                ' 0 marks a year with no class; that year's hours stay 0 in every entry.
                If turmas(ano) = 0 Then Continue For
                ' The component is left-outer joined, so a matrix without one is still listed with
                ' component 0 and an empty designation. The subject join is inner, so a matrix
                ' without a subject is dropped.
                Dim dt As DataTable = DB.Select(MatrizCurricular.Columns.Pk_MatrizCurricular, MatrizCurricular.Columns.Fk_Disciplina, Disciplina.Columns.NomeExtenso,
                                                MatrizCurricular.Columns.CargaHorariaTotal, MatrizCurricular.OrdemColumn.QualifiedName, OfertaCurricular.CargaHorariaColumn.QualifiedName,
                                                MatrizCurricular.Columns.Fk_ComponenteFormacao, ComponenteFormacao.Columns.Designacao) _
                    .From(OfertaCurricular.Schema) _
                    .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                    .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                    .LeftOuterJoin(ComponenteFormacao.Pk_ComponenteFormacaoColumn, MatrizCurricular.Fk_ComponenteFormacaoColumn) _
                    .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(turmas(ano)) _
                    .OrderAsc(MatrizCurricular.OrdemColumn.QualifiedName).ExecuteDataSet.Tables(0)
                For Each r As DataRow In dt.Rows
                    Dim nome As String = r.Try(Of String)(Disciplina.Columns.NomeExtenso, "")
                    ' Case-insensitive prefix test: a subject named with the FCT name plus a
                    ' suffix passes, while one that merely contains it later in the name does not.
                    If SoFCT AndAlso Not nome.StartsWith(NomeDisciplinaFCT, StringComparison.OrdinalIgnoreCase) Then Continue For
                    Dim idMatriz As Integer = r.Try(Of Integer)(MatrizCurricular.Columns.Pk_MatrizCurricular, 0)
                    Dim d As DTODisciplinasCurso = Nothing
                    ' Keyed by matrix, so a matrix offered in years 1 and 2 becomes one entry. Its
                    ' name, total load and order come from the first row seen.
                    If Not porMatriz.TryGetValue(idMatriz, d) Then
                        ' The three zeros are the per-year hours, accumulated below.
                        d = New DTODisciplinasCurso(idMatriz, r.Try(Of Integer)(MatrizCurricular.Columns.Fk_Disciplina, 0), nome,
                                                    r.Try(Of Double)(MatrizCurricular.Columns.CargaHorariaTotal, 0), r.Try(Of Integer)(MatrizCurricular.Columns.Ordem, 0),
                                                    0, 0, 0, r.Try(Of Integer)(MatrizCurricular.Columns.Fk_ComponenteFormacao, 0), r.Try(Of String)(ComponenteFormacao.Columns.Designacao, ""))
                        porMatriz.Add(idMatriz, d)
                    End If
                    ' This offer's hours; two offers of the same matrix to one class both add into
                    ' that year.
                    Dim horas As Double = r.Try(Of Double)(OfertaCurricular.Columns.CargaHoraria, 0)
                    Select Case ano
                        Case 0 : d.Horas1Ano += horas
                        Case 1 : d.Horas2Ano += horas
                        Case 2 : d.Horas3Ano += horas
                    End Select
                    ' Recomputed after every row so the total always equals the three years
                    ' summed: 120 in year 1 and 80 in year 2 give 200.
                    d.HorasTotal = d.Horas1Ano + d.Horas2Ano + d.Horas3Ano
                Next
            Next
            ' Sorted by the matrix's Ordem, so the list follows the matrix, not the year in which
            ' a subject first appeared.
            Return porMatriz.Values.OrderBy(Function(d) d.Ordem).ToList
        End Function
#End Region

#Region "Limites de faltas"
        ''' <summary>
        ''' The share of a load a student may miss: what the school year's minimum attendance
        ''' (90% when unset) leaves, e.g. 10% of the hours.
        ''' </summary>
        Public Shared Function PercentagemFaltasPermitida(ByVal AnoLectivo As Integer) As Double
            ' Example: a minimum attendance of 85 gives (100 − 85) / 100 = 0.15, and 75 gives
            ' 0.25. A new AnoLectivoService is created on every call.
            Return (100 - New AnoLectivoService().GetValorMinimoAssiduidadeParaBloquearNotas(AnoLectivo)) / 100
        End Function

        ''' <summary>
        ''' The most absences each subject offered to a class allows: the limit set on the offer
        ''' (NumMaximoFaltas) or else the allowed share of its load. TodosAnos takes the load of
        ''' the whole course (the matrix) instead of the class's year.
        ''' </summary>
        Public Function GetMaximoFaltasMXTurma(ByVal IDTurma As Integer, ByVal AnoLectivo As Integer, ByVal TodosAnos As Boolean) As List(Of DTOCargaHorariaTurmaCurso)
            ' Looked up once and applied to every offer of the class.
            Dim parte As Double = PercentagemFaltasPermitida(AnoLectivo)
            Dim lista As New List(Of DTOCargaHorariaTurmaCurso)
            For Each r As DataRow In OfertasDaTurma(IDTurma).Rows
                Dim carga As Double = If(TodosAnos, r.Try(Of Double)(MatrizCurricular.Columns.CargaHorariaTotal, 0), r.Try(Of Double)(OfertaCurricular.Columns.CargaHoraria, 0))
                Dim limite As Double = r.Try(Of Double)(OfertaCurricular.Columns.NumMaximoFaltas, 0)
                If limite <= 0 OrElse TodosAnos Then limite = Math.Floor(carga * parte)
                ' PK_MatrizCurricular and Fk_MatrizCurricular both receive the matrix key.
                lista.Add(New DTOCargaHorariaTurmaCurso With {
                    .PK_OfertaCurricular = r.Try(Of Integer)(OfertaCurricular.Columns.Pk_OfertaCurricular, 0),
                    .PK_MatrizCurricular = r.Try(Of Integer)(MatrizCurricular.Columns.Pk_MatrizCurricular, 0),
                    .Fk_MatrizCurricular = r.Try(Of Integer)(MatrizCurricular.Columns.Pk_MatrizCurricular, 0),
                    .PK_Disciplina = r.Try(Of Integer)(MatrizCurricular.Columns.Fk_Disciplina, 0),
                    .PK_ComponenteFormacao = r.Try(Of Integer)(MatrizCurricular.Columns.Fk_ComponenteFormacao, 0),
                    .Nome_Disciplina = r.Try(Of String)(Disciplina.Columns.NomeExtenso, ""),
                    .CargaHoraria = carga, .Maximo_Faltas = limite})
            Next
            ' One entry per row of OfertasDaTurma in the offers' Ordem; the list is empty for a
            ' class with no offers.
            Return lista
        End Function

        ''' <summary>
        ''' The most absences each module of each subject offered to a class allows: the allowed
        ''' share of the module's load, in lesson times when EmTempos, else in hours. One row per
        ''' offer and module (a subject without modules gives one row with PK_Modulo 0). A matrix
        ''' other than 0 keeps that subject alone.
        ''' </summary>
        Public Function GetMaximoFaltasMXTurmaModulos(ByVal IDTurma As Integer, ByVal AnoLectivo As Integer, ByVal EmTempos As Boolean, ByVal IDMatrizCurricular As Integer) As List(Of DTOCargaHorariaTurmaCursoModulos)
            ' NumMaximoFaltas is not read in this method: every limit here is the share of a load.
            Dim parte As Double = PercentagemFaltasPermitida(AnoLectivo)
            Dim lista As New List(Of DTOCargaHorariaTurmaCursoModulos)
            For Each r As DataRow In OfertasDaTurma(IDTurma).Rows
                Dim idMatriz As Integer = r.Try(Of Integer)(MatrizCurricular.Columns.Pk_MatrizCurricular, 0)
                ' 0 keeps every offer; any other matrix key skips the offers of all other
                ' matrices.
                If IDMatrizCurricular <> 0 AndAlso idMatriz <> IDMatrizCurricular Then Continue For
                Dim idOferta As Integer = r.Try(Of Integer)(OfertaCurricular.Columns.Pk_OfertaCurricular, 0)
                ' One query per offer for its module distribution, ordered by the modules' Ordem.
                Dim modulos As DataTable = DB.Select(DistribuicaoModulo.Columns.Fk_ModuloCurricular, DistribuicaoModulo.Columns.CargaHoraria, DistribuicaoModulo.Columns.CargaHorariaTempos) _
                    .From(DistribuicaoModulo.Schema).Where(DistribuicaoModulo.Columns.Fk_OfertaCurricular).IsEqualTo(idOferta) _
                    .OrderAsc(DistribuicaoModulo.Columns.Ordem).ExecuteDataSet.Tables(0)
                Dim linhas As IEnumerable(Of DataRow) = modulos.Rows.Cast(Of DataRow)()
                ' For an offer with no modules, a one-element sequence holding Nothing makes the
                ' loop run once, producing the row with PK_Modulo 0.
                If Not linhas.Any() Then linhas = {Nothing}
                For Each m As DataRow In linhas
                    ' With Nothing, the offer's own hours are used; otherwise the module's lesson
                    ' times when EmTempos, else its hours. A 25-hour module with share 0.1 gives
                    ' 2.5, which becomes 2.
                    Dim carga As Double = If(m Is Nothing, r.Try(Of Double)(OfertaCurricular.Columns.CargaHoraria, 0),
                                             If(EmTempos, m.Try(Of Double)(DistribuicaoModulo.Columns.CargaHorariaTempos, 0), m.Try(Of Double)(DistribuicaoModulo.Columns.CargaHoraria, 0)))
                    lista.Add(New DTOCargaHorariaTurmaCursoModulos With {
                        .PK_OfertaCurricular = idOferta, .PK_MatrizCurricular = idMatriz,
                        .PK_Disciplina = r.Try(Of Integer)(MatrizCurricular.Columns.Fk_Disciplina, 0),
                        .PK_ComponenteFormacao = r.Try(Of Integer)(MatrizCurricular.Columns.Fk_ComponenteFormacao, 0),
                        .Nome_Disciplina = r.Try(Of String)(Disciplina.Columns.NomeExtenso, ""),
                        .PK_Modulo = If(m Is Nothing, 0, m.Try(Of Integer)(DistribuicaoModulo.Columns.Fk_ModuloCurricular, 0)),
                        .CargaHoraria = carga, .Maximo_Faltas = Math.Floor(carga * parte)})
                Next
            Next
            ' Rows follow OfertasDaTurma's order, with each offer's modules in their own Ordem.
            Return lista
        End Function

        ''' <summary>
        ''' Both absence-limit methods read this. The inner joins leave out any offer lacking a
        ''' distribution, matrix or subject, so such offers get no limit.
        ''' </summary>
        Private Function OfertasDaTurma(ByVal IDTurma As Integer) As DataTable
            ' CargaHoraria and Ordem are named with their table so both are taken from the offer
            ' table.
            Return DB.Select(OfertaCurricular.Columns.Pk_OfertaCurricular, OfertaCurricular.CargaHorariaColumn.QualifiedName, OfertaCurricular.Columns.NumMaximoFaltas,
                             MatrizCurricular.Columns.Pk_MatrizCurricular, MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_ComponenteFormacao,
                             MatrizCurricular.Columns.CargaHorariaTotal, Disciplina.Columns.NomeExtenso) _
                .From(OfertaCurricular.Schema) _
                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                .OrderAsc(OfertaCurricular.OrdemColumn.QualifiedName).ExecuteDataSet.Tables(0)
        End Function
#End Region

    End Class
End Namespace
