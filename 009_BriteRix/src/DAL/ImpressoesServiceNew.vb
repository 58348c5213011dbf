' Builds the DataTables that feed printed school reports: per-student module grade summaries, a
' certificate listing graded modules, corrective-measure and absence-recovery lists, a student and
' guardian contact sheet, a module grade sheet for a class, attendance sheets per module, a
' teacher's weekly timetable, a list of classes per school, and a list of recovery-exam
' registrations. The class holds no fields, so each method stands alone and creates the service
' objects it needs. Each method defines its output columns first, then loads rows through SubSonic
' query builders, SQL strings built by concatenation or other services. It reshapes those rows in
' loops and returns the table, or a list of tables, for the report layer. Several methods copy the
' result through a sorted DataView just before returning.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Utils

Imports BriteRix.DALDTOs

Namespace DAL
Public Class ImpressoesServiceNew


    ''' <summary>
    ''' Returns one row per subject for the student with IDAluno: name, process number, subject
    ''' name, up to 26 module codes and the 26 matching grades. A module counts only when its grade
    ''' has a date inside DataInicio..DataFim and its enrolment line comes from a class in an
    ''' earlier year of the same course offering. Subjects with no such module are left out, so the
    ''' result can be empty.
    ''' </summary>
    Function ImprimirSintesesAluno_P051d(ByVal IDTurma As Integer, ByVal IDEscola As Integer, ByVal IDAluno As Integer, _
                                        ByVal DataInicio As Date, ByVal DataFim As Date, OrdemNaturalModulos As Boolean, ByVal ValorFormulaParaMinutosTempoLectivo As Double) As DataTable


        Dim Resultado As New DataTable
        Dim DS As DataSet
        Dim IDOfertaCurricular, IDLinhaMatricula As Integer

        Dim HabilitacaoService As New HabilitacaoService
        Dim MatriculaService As New MatriculaService

        Dim NomeAluno As String
        Dim NumProcesso As Integer

        ' The column order is the contract for the positional Rows.Add further down: three text
        ' columns, Campo1 to Campo26 for module codes, then Campo27 to Campo52 for grades, 55
        ' columns in all.
        Resultado.Columns.Add("Nome", GetType(String))
        Resultado.Columns.Add("NumProcesso", GetType(String))
        Resultado.Columns.Add("Disciplina", GetType(String))
        For i = 1 To 26
            Resultado.Columns.Add("Campo" + i.ToString, GetType(String))
        Next
        For i = 27 To 52
            Resultado.Columns.Add("Campo" + i.ToString, GetType(String))
        Next
        Resultado.AcceptChanges()

        '1. dados do aluno
        Dim Aluno As New Entidade
        ' The student is loaded once, and the name and process number are repeated on every
        ' subject row.
        Aluno.LoadAluno(IDAluno)
        NomeAluno = Aluno.Nome
        NumProcesso = Aluno.Processo

        DS = New DataSet
        IDOfertaCurricular = 0
        IDLinhaMatricula = 0

        'disciplinas que teve ao longo dos 3 anos
        DS.Tables.Add(HabilitacaoService.DaListaDisciplinasHabilitacoesDataTable(IDTurma, IDAluno, IDEscola))
        ' The matching rows are only marked as deleted here. The DS.AcceptChanges call that
        ' follows removes them for good, so the later loop over DS.Tables(0).Rows never reads a
        ' deleted row, which would throw DeletedRowInaccessibleException.
        For Each row In DS.Tables(0).Select("PK_Disciplina = 323") '323 é registo a turma!
            row.Delete()
        Next
        DS.AcceptChanges()

        ' The current class supplies NumeroOfertaCurso and Fk_Ano to the query below. That query
        ' collects the Pk_LinhaMatriculaModulo of every module enrolment line this student holds
        ' in classes with the same NumeroOfertaCurso and a strictly lower Fk_Ano. Lines from the
        ' current year are therefore not in the list.
        Dim TurmaAtual As New Turma(IDTurma)

        'Carregar disciplinas Onde o aluno esteve matriculado, para gerir as notas que traz da mesma disciplina em anos diferentes
        Dim DSAnosAnteriores As DataSet = DB.Select(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo) _
        .From(LinhaMatriculaModulo.Schema) _
        .InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn) _
        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, DistribuicaoModulo.Fk_OfertaCurricularColumn) _
        .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
        .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaModulo.Fk_LinhaMatriculaColumn) _
        .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
        .Where(Turma.Columns.NumeroOfertaCurso).IsEqualTo(TurmaAtual.NumeroOfertaCurso) _
        .And(Turma.Columns.Fk_Ano).IsLessThan(TurmaAtual.Fk_Ano) _
        .And(Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno) _
        .ExecuteDataSet()
        ' This distinct list of earlier-year enrolment-module ids is the whitelist checked for
        ' every grade in the subject loop.
        Dim ModulosDoAluno As List(Of Integer) = DSAnosAnteriores.Tables(0).Distinct("Pk_LinhaMatriculaModulo").ToList


        ' Each remaining subject row supplies the curricular offer and the enrolment line that are
        ' passed to MatriculaService to fetch that subject's modules across the years.
        For Each Row As DataRow In DS.Tables(0).Rows

            IDOfertaCurricular = Row("PK_OfertaCurricular")

            'obter ID linhamatricula
            IDLinhaMatricula = Row("PK_LinhaMatricula")

            'carregar módulos realizados
            Dim ListaNotas, ListaCodigos As New List(Of String)
            ' This flag stays False when no grade passes both the whitelist and the date range,
            ' and then the subject row is skipped.
            Dim ExistemNotas As Boolean = False
            'carregar Módulos
            Dim DSModulos As DataSet = MatriculaService.DaModulosMatriculaDisciplinaDosAnosTurmasDataSet(IDLinhaMatricula, _
                                                                                                         IDOfertaCurricular, _
                                                                                                         IDAluno, _
                                                                                                         DataRows.Try(Of Integer)(Row, "PK_Disciplina", 0), _
                                                                                                         OrdemNaturalModulos)

            ' The view keeps only modules with a non-empty DataNota and orders them by "ordem".
            ' Codes and grades are added in this same order, so ListaCodigos(n) and ListaNotas(n)
            ' always describe the same module.
            Dim DVNotas As New DataView(DSModulos.Tables(0))
            DVNotas.RowFilter = "DataNota <> ''"
            DVNotas.Sort = "ordem"
            For Each LinhaNota As DataRowView In DVNotas

                ' Modules whose enrolment line is not among the earlier-year lines are skipped,
                ' even if they are graded and dated inside the range.
                If ModulosDoAluno.Contains(LinhaNota.Item("Pk_LinhaMatriculaModulo")) = False Then
                    Continue For
                End If

                ' Both ends of the range are inclusive, so a grade dated exactly on DataFim is
                ' kept. DataNota is parsed with CDate on each comparison, and a text that cannot
                ' be parsed throws.
                If CDate(LinhaNota.Item("DataNota")) >= DataInicio And CDate(LinhaNota.Item("DataNota")) <= DataFim Then
                    ListaNotas.Add(LinhaNota.Item("Nota"))
                    ListaCodigos.Add(LinhaNota.Item("Codigo"))
                    ExistemNotas = True
                End If
            Next


            ' Without a qualifying grade the subject produces no output row at all, rather than a
            ' row of blanks.
            If ExistemNotas = False Then
                Continue For
            End If

            Dim LinhaIns As New List(Of String)
            LinhaIns.Add(NomeAluno)
            LinhaIns.Add(NumProcesso)
            LinhaIns.Add(CStr(Row("NomeExtenso")))

            ' The codes are padded to exactly 26 entries, and any module beyond the 26th is
            ' dropped. For example, with 3 modules Campo1-3 get codes, Campo4-26 get "",
            ' Campo27-29 get grades and Campo30-52 get "". That gives 3 + 26 + 26 = 55 values, one
            ' for each column.
            For i = 1 To 26
                If ListaCodigos.Count >= i Then
                    LinhaIns.Add(ListaCodigos(i - 1))
                Else
                    LinhaIns.Add("")
                End If
            Next
            For i = 1 To 26
                If ListaNotas.Count >= i Then
                    LinhaIns.Add(ListaNotas(i - 1))
                Else
                    LinhaIns.Add("")
                End If
            Next


            ' The array is matched to columns by position, so LinhaIns must hold exactly as many
            ' items as the columns defined at the top, in the same order.
            Resultado.Rows.Add(LinhaIns.ToArray)
            Resultado.AcceptChanges()

        Next

        Return Resultado

    End Function


    ''' <summary>
    ''' Returns one row per graded, non-annulled module of each of the student's subjects, with
    ''' process number, name, subject, the year the module belongs to, module code and name, grade
    ''' and grade date. Student name and number come from the caller and are not loaded here.
    ''' </summary>
    Function ImprimirCertificadoFrequencia_P019a(ByVal IDAluno As Integer, ByVal NomeAluno As String, ByVal NumeroProcesso As Integer, _
                                                 ByVal IDTurma As Integer, ByVal IDEscola As Integer, _
                                                 ByVal OrdemNaturalModulos As Boolean) As DataTable
        Dim TabelaFinal As New DataTable

        Dim HabilitacaoService As New HabilitacaoService
        Dim MatriculaService As New MatriculaService
        Dim ModuloService As New ModuloService

        TabelaFinal.Columns.Add("Processo", GetType(String))
        TabelaFinal.Columns.Add("Nome", GetType(String))
        TabelaFinal.Columns.Add("Disciplina", GetType(String))
        TabelaFinal.Columns.Add("Ano", GetType(String))
        TabelaFinal.Columns.Add("NumeroModulo", GetType(String))
        TabelaFinal.Columns.Add("NomeModulo", GetType(String))
        TabelaFinal.Columns.Add("Nota", GetType(String))
        TabelaFinal.Columns.Add("DataNota", GetType(String))
        TabelaFinal.AcceptChanges()

        ' This is the same subject list the summary report uses. It is filtered row by row in the
        ' loop below instead of being deleted first.
        Dim TabelaDisciplinas As DataTable = HabilitacaoService.DaListaDisciplinasHabilitacoesDataTable(IDTurma, IDAluno, IDEscola)
        Dim Contagem As Integer
        Contagem = 0

        For Each DisciplinasAluno As DataRow In TabelaDisciplinas.Rows
            Contagem = Contagem + 1

            ' The same subject id excluded in ImprimirSintesesAluno_P051d is skipped here.
            If DataRows.Try(Of Integer)(DisciplinasAluno, "Pk_Disciplina", 0) = 323 Then
                Continue For
            Else
                Dim NomeDaDisciplina As String = DataRows.Try(Of String)(DisciplinasAluno, "NomeExtenso", "")

                Dim ListaMatriculaDisciplina As List(Of DTOMatriculaDeAlunoEmModulo) = MatriculaService.DaModulosMatriculaDisciplinaDosAnosTurmas(DisciplinasAluno("PK_LinhaMatricula"), _
                                                                        DisciplinasAluno("Pk_OfertaCurricular"), IDAluno, _
                                                                        DisciplinasAluno("Pk_Disciplina"), OrdemNaturalModulos)

                ' List.Sort reorders ListaMatriculaDisciplina in place with the comparer, so the
                ' rows added below follow that order.
                ListaMatriculaDisciplina.Sort(New ComparadorDTOMatriculaDeAlunoEmModulo) '- ORDENA OS MÓDULOS PELA ORDEM NA DISTRIBUIÇÃO MÓDULOS

                ' The length is divided by 28, and the Double result is rounded when stored as
                ' Integer. VB rounds halves to even, so a 42-character name gives 1.5 → 2, a
                ' 70-character name gives 2.5 → 2, and a name under 14 characters gives 0.
                Dim numberaChars As Double = Len(NomeDaDisciplina)
                Dim linhasNome As Integer = numberaChars / 28

                Dim Notas As Integer = 1

                ' Every module with a grade above zero is counted here, including ones the loop
                ' below later skips as annulled.
                Dim modulosComNota As Integer = ListaMatriculaDisciplina.Where(Function(x) x.Nota > 0).Count

                ' Notas is computed as graded modules divided by twice the line count, again
                ' rounded to Integer. For example, a 30-character name gives linhasNome 1, and 6
                ' graded modules give 6 / 2 = 3. A name of 0 lines uses a plain division by 2, so
                ' 5 graded modules give 2.5 → 2.
                If linhasNome > 0 Then
                    Notas = modulosComNota / (2 * linhasNome)
                Else
                    Notas = modulosComNota / 2
                End If

                ' When Notas is above 1, that many line breaks are put in front of the subject
                ' name. The same padded name is then written on every module row of the subject.
                ' For example, Notas 3 prefixes three line breaks.
                If Notas > 1 Then
                    For i As Integer = 1 To Notas
                        NomeDaDisciplina = vbNewLine & NomeDaDisciplina
                    Next
                End If

                For Each ModuloDaDisciplina As DTOMatriculaDeAlunoEmModulo In ListaMatriculaDisciplina
                    ' Modules with grade 0 produce no row.
                    If ModuloDaDisciplina.Nota = 0 Then
                        Continue For
                    Else
                        ' Modules in the Anulada situation produce no row, even when they carry a
                        ' grade.
                        If ModuloDaDisciplina.FK_SituacaoModulo = Type_SituacaoModulo.Anulada Then
                            Continue For
                        Else

                            Dim DataNota As String = ""
                            ' DataNota is checked for DBNull before Trim, and a null, empty or
                            ' blank date is written as an empty string.
                            If Not (ModuloDaDisciplina.DataNota Is DBNull.Value) Then
                                If Trim(ModuloDaDisciplina.DataNota) <> "" Then
                                    DataNota = ModuloDaDisciplina.DataNota
                                End If
                            End If

                            ' DaAnoDoModulo is called once for every output row, so a subject with
                            ' many graded modules makes as many lookups.
                            Dim AnoModulo As String = ModuloService.DaAnoDoModulo(ModuloDaDisciplina.Pk_LinhaMatriculaModulo)
                            ' The values follow the eight column positions defined at the top, and
                            ' the grade is turned into text to fit the String column.
                            TabelaFinal.Rows.Add(NumeroProcesso, NomeAluno, NomeDaDisciplina, AnoModulo, ModuloDaDisciplina.Codigo, ModuloDaDisciplina.NomeModulo, CStr(ModuloDaDisciplina.Nota), DataNota)
                            TabelaFinal.AcceptChanges()
                        End If

                    End If
                Next

            End If

        Next

        Return TabelaFinal
    End Function

    ''' <summary>
    ''' Returns a list of two tables whose order callers rely on. Index 0 holds the corrective and
    ''' recovery measures of the enrolment. Index 1 holds the justified absences not yet recovered,
    ''' grouped by date for each subject. The second table has its columns but no rows unless
    ''' IncluirFaltasARecuperar is True.
    ''' </summary>
    Function Imprimir_P117(ByVal IDMatricula As Integer, ByVal IDTurma As Integer, ByVal LTurmas3Anos As List(Of Integer), _
                               ByVal IncluirFaltasARecuperar As Boolean, ByVal Mostra3Anos As Boolean, ByVal OrdenarPorDataMedida As Boolean, ByVal ListaDisciplinas As List(Of DTODisciplinasCurso), ByVal OrdemANQ As Boolean) As List(Of DataTable)

        Dim EstatutoAluno As New EstatutoAlunoService
        Dim ResultadoLista As New List(Of DataTable)

        Dim Tabela As New DataTable
        Tabela.Columns.Add("DataMedida", GetType(Date))
        Tabela.Columns.Add("NumTempos", GetType(Integer))
        Tabela.Columns.Add("DatasFaltas", GetType(String))
        Tabela.Columns.Add("Disciplina", GetType(String))
        Tabela.Columns.Add("Modulos", GetType(String))
        Tabela.Columns.Add("Avaliação", GetType(String))
        Tabela.Columns.Add("Tipo", GetType(String))
        Tabela.AcceptChanges()

        Dim Tabela_FaltasARecuperar As New DataTable
        Tabela_FaltasARecuperar.Columns.Add("DataFalta", GetType(Date))
        Tabela_FaltasARecuperar.Columns.Add("NumTempos", GetType(Integer))
        Tabela_FaltasARecuperar.Columns.Add("Modulo", GetType(String))
        Tabela_FaltasARecuperar.Columns.Add("Disciplina", GetType(String))
        Tabela_FaltasARecuperar.AcceptChanges()


        ' The second argument is passed as 0, and Mostra3Anos decides how many years of measures
        ' are returned.
        Dim Lista As List(Of DTOMedidasCorretivasRecuperacao) = EstatutoAluno.GetMedidasCorretivasRecuperacao(IDMatricula, _
                                                                            0, Mostra3Anos)

        Dim ListaMedidas As New List(Of DTOMedidasCorretivasRecuperacao)

        ' The ordering is either by measure date, parsed with UtilService.CDateMinha, or by
        ' subject name. OrderBy is stable, so measures with equal keys keep the order the service
        ' returned.
        If OrdenarPorDataMedida Then
            ListaMedidas = Lista.OrderBy(Function(x) UtilService.CDateMinha(x.Data_Medida)).ToList
        Else
            ListaMedidas = Lista.OrderBy(Function(x) x.Nome_Disciplina).ToList
        End If


        Dim ListaDatasFaltas, ListaModulos As List(Of String)

        For Each elem In ListaMedidas
            ' The number of lessons shown is the sum of the recovered unjustified and recovered
            ' justified absences stored on the measure.
            Dim NumTempos As Integer = elem.RecupFaltas_Injust + elem.RecupFaltas_Justificadas

            ' The lists are recreated for each measure so that dates and modules of one measure
            ' never leak into the next row.
            ListaDatasFaltas = New List(Of String)
            ListaModulos = New List(Of String)

            Dim ListaFaltas As List(Of DTOMedidasCorretRecupSumariosFaltas) = EstatutoAluno.GetFaltasSumariosParaRecuperar(elem.FK_Matricula, elem.FK_Turma, _
                                                                                               elem.FK_MatrizCurricular, elem, OrdemANQ, False)

            ' Only absences marked for recovery are used. Dates and module codes are deduplicated
            ' in first-seen order and joined with "; ". For example, entries on dates A, A, B in
            ' modules M1, M2, M1 give "A; B" and "M1; M2".
            For Each FaltaAjusta In ListaFaltas.Where(Function(x) x.Recupera_Falta = True)
                If ListaDatasFaltas.Contains(FaltaAjusta.Data_Sumario) = False Then
                    ListaDatasFaltas.Add(FaltaAjusta.Data_Sumario)
                End If
                If ListaModulos.Contains(FaltaAjusta.Codigo_Modulo) = False Then
                    ListaModulos.Add(FaltaAjusta.Codigo_Modulo)
                End If
            Next

            ' Data_Medida and NumTempos go into typed columns, Date and Integer, and are converted
            ' when the row is added.
            Tabela.Rows.Add(elem.Data_Medida, NumTempos, String.Join("; ", ListaDatasFaltas), elem.Nome_Disciplina, String.Join("; ", ListaModulos), elem.Descricao_Avaliacao, elem.Tipo_Medida)
        Next

        Tabela.AcceptChanges()
        ' Everything from here on fills only the second table, so with IncluirFaltasARecuperar
        ' False that table is returned without rows.
        If IncluirFaltasARecuperar = True Then
            Dim NovoMatriculaService As New MatriculaService
            Dim FaltasSumario As List(Of DTOMedidasCorretRecupSumariosFaltas)
            Dim LMatricula3Anos As New List(Of Integer)
            ' For a three-year view the enrolment ids come from getPKsMatricula3Anos, and Remove
            ' takes out only the first -1 in the list, if there is one.
            If Mostra3Anos = True Then
                LMatricula3Anos = NovoMatriculaService.getPKsMatricula3Anos(IDMatricula)
                LMatricula3Anos.Remove(-1)
            End If

            ' Each subject supplied by the caller is searched separately through its
            ' IDMatrizCurricular.
            For Each DTODisciplina In ListaDisciplinas
                FaltasSumario = New List(Of DTOMedidasCorretRecupSumariosFaltas)

                If Mostra3Anos = True Then
                    ' LMatricula3Anos(i) is paired with LTurmas3Anos(i) by index. The caller's
                    ' class list must hold, at each position, the class of the enrolment at that
                    ' position. If it is shorter, an ArgumentOutOfRangeException is thrown.
                    For i = 0 To LMatricula3Anos.Count - 1
                        FaltasSumario.AddRange(EstatutoAluno.GetFaltasSumariosParaRecuperar(LMatricula3Anos(i), LTurmas3Anos(i), DTODisciplina.IDMatrizCurricular, Nothing, OrdemANQ, False))
                    Next
                Else
                    FaltasSumario = EstatutoAluno.GetFaltasSumariosParaRecuperar(IDMatricula, IDTurma, DTODisciplina.IDMatrizCurricular, Nothing, OrdemANQ, False)
                End If

                If FaltasSumario.Count <> 0 Then

                    ' These are the distinct summary dates that still have at least one absence
                    ' not marked for recovery, in first-seen order.
                    Dim LstDatas As List(Of String) = (From cs In FaltasSumario.Where(Function(x) x.Recupera_Falta = False) Select cs.Data_Sumario).Distinct.ToList

                    For i = 0 To LstDatas.Count - 1
                        Dim dg = LstDatas(i)

                        Dim LModulos As New List(Of String)
                        Dim Contagem As Integer = 0
                        ' For each date only absences of type "J" that are not marked for recovery
                        ' are counted, and their module codes are deduplicated. For example, three
                        ' open entries on a date, two "J" in module M1 and one of another type,
                        ' give Contagem 2 and "M1".
                        For Each Falta In FaltasSumario.Where(Function(x) x.Recupera_Falta = False And x.Data_Sumario = dg And x.Tipo_Falta = "J")
                            Contagem = Contagem + 1

                            If LModulos.Contains(Falta.Codigo_Modulo) = False Then
                                LModulos.Add(Falta.Codigo_Modulo)
                            End If
                        Next

                        ' A date whose open absences are all of another type adds no row.
                        If Contagem = 0 Then
                            Continue For
                        End If

                        ' The date text is converted to the Date column type when the row is
                        ' added, and Contagem is the number of matching absence entries on that
                        ' date.
                        Tabela_FaltasARecuperar.Rows.Add(LstDatas(i), Contagem, String.Join("; ", LModulos), DTODisciplina.NomeExtenso)

                    Next

                End If
            Next

            Tabela_FaltasARecuperar.AcceptChanges()

        End If

        ' The fixed order, measures first and then absences to recover, is what callers index
        ' into.
        ResultadoLista.Add(Tabela)
        ResultadoLista.Add(Tabela_FaltasARecuperar)
        Return ResultadoLista

    End Function

    ''' <summary>
    ''' Returns a one-table list with one row per subject that has a non-zero hour load in any of
    ''' the given classes. Every row repeats the student's contact data and the contact data of the
    ''' guardian from the newest active enrolment. With IDAluno 0 the contact fields stay empty, but
    ''' the subject rows are still produced.
    ''' </summary>
    Function Imprimir_P119(ByVal IDAluno As Integer, ByVal LIDTurmas As List(Of Integer)) As List(Of DataTable)
        Dim Certidao As New DataTable

        Dim NomeAluno As String
        Dim MoradaAluno As String
        Dim CodigoPostalAluno As String
        Dim TelefoneAluno As String
        Dim EmailAluno As String
        Dim NomeEE As String
        Dim TelefoneEE As String

        Dim UtilService As New UtilService
        Dim ResultadoLista As New List(Of DataTable)


        Certidao.Columns.Add("Curso", GetType(String))
        Certidao.Columns.Add("Disciplina", GetType(String))
        Certidao.Columns.Add("NomeAluno", GetType(String))
        Certidao.Columns.Add("MoradaAluno", GetType(String))

        Certidao.Columns.Add("CodigoPostal", GetType(String))
        Certidao.Columns.Add("Telefone", GetType(String))
        Certidao.Columns.Add("Email", GetType(String))
        Certidao.Columns.Add("NomeEE", GetType(String))
        Certidao.Columns.Add("TelefoneEE", GetType(String))

        Certidao.AcceptChanges()

        ' The defaults are empty strings, so every column has a value even when the student, the
        ' postal code or the guardian is not found.
        NomeAluno = ""
        MoradaAluno = ""
        CodigoPostalAluno = ""
        TelefoneAluno = ""
        EmailAluno = ""
        NomeEE = ""
        TelefoneEE = ""


        If IDAluno <> 0 Then
            Dim Aluno As New DALIDENT.IdentAluno(IDAluno)
            NomeAluno = Aluno.Nome
            ' Line breaks in the address are replaced by spaces so the address prints on one line.
            MoradaAluno = Replace(Aluno.Residencia, vbCrLf, " ")

            If Aluno.Id_Codigo_PostalHasValue Then
                ' The postal-code service returns fields separated by "#", and the first three are
                ' joined with spaces. A result with fewer than three fields throws
                ' IndexOutOfRangeException.
                Dim CodigoPostalAluno_Array As String = UtilService.DaDadosCodigoPostal(Aluno.Id_Codigo_Postal)
                Dim CodigoPostalAluno_Array_LIMPO = Split(CodigoPostalAluno_Array, "#")
                CodigoPostalAluno = CodigoPostalAluno_Array_LIMPO(0) & " " & CodigoPostalAluno_Array_LIMPO(1) & " " & CodigoPostalAluno_Array_LIMPO(2)
            End If

            ' The mobile number is used when it is not blank, and TELEFONE1 otherwise.
            If Trim(Aluno.Telemovel) <> "" Then
                TelefoneAluno = Aluno.Telemovel
            Else
                TelefoneAluno = Aluno.TELEFONE1

            End If
            EmailAluno = Aluno.Email

            Dim DSEE As DataSet
            ' The query selects guardian ids from the student's enrolments that have a guardian
            ' and are active, newest DataMatricula first. Row 0 is therefore the guardian of the
            ' latest active enrolment.
            DSEE = DB.Select(Matricula.Columns.EncarregadoEducacao) _
                                   .From(Matricula.Schema) _
                                       .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno) _
                                       .And(Matricula.Columns.EncarregadoEducacao).IsNotEqualTo(0) _
                                       .And(Matricula.Columns.MatriculaActiva).IsNotEqualTo(0) _
                                   .OrderDesc(Matricula.Columns.DataMatricula) _
                                   .ExecuteDataSet()

            ' With no qualifying enrolment the guardian name and phone stay empty.
            If DSEE.Tables(0).Rows.Count <> 0 Then
                Dim IDEE As Integer
                IDEE = DSEE.Tables(0).Rows(0).Item(0)
                Dim EE As New EncarregadoEducacao(IDEE)
                NomeEE = EE.Nome
                ' The same rule as for the student applies: the mobile number when not blank,
                ' otherwise the landline.
                If Trim(EE.Telemovel) <> "" Then
                    TelefoneEE = EE.Telemovel
                Else
                    TelefoneEE = EE.Telefone
                End If

            End If

        End If


        Dim dt As DataSet
        ' Each result row is a course name, a subject name and a year for one of the classes in
        ' LIDTurmas with a non-zero hour load. Rows are ordered by year, class designation, course
        ' name and matrix order, and this becomes the row order of the output.
        dt = DB.Select(Curso.NomeColumn.QualifiedName, Disciplina.NomeExtensoColumn.QualifiedName, Turma.Fk_AnoColumn.QualifiedName) _
                        .From(Turma.Schema) _
                        .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                        .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                        .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                        .Where(Turma.Columns.Pk_Turma).In(LIDTurmas) _
                        .And(OfertaCurricular.Columns.CargaHoraria).IsNotEqualTo(0) _
                        .OrderAsc(Turma.Columns.Fk_Ano, Turma.DesignacaoColumn.QualifiedName, Curso.Columns.Nome, MatrizCurricular.OrdemColumn.QualifiedName) _
                        .ExecuteDataSet()


        For Each linha As DataRow In dt.Tables(0).Rows

            ' The "Nome" column read here is the course name selected by the query.
            Dim NomeTurma As String = DataRows.Try(Of String)(linha, "Nome", "")
            Dim NomeDisciplina As String = DataRows.Try(Of String)(linha, "NomeExtenso", "")
            'turma
            Dim NomeDoCurso As String = ""
            Select Case DataRows.Try(Of Integer)(linha, "FK_Ano", 0)
                Case 14
                    NomeDoCurso = " (10º Ano)"
                Case 15
                    NomeDoCurso = " (11º Ano)"
                Case 16
                    NomeDoCurso = " (12º Ano)"
            End Select

            ' The text before the first "(" is kept, trimmed, and the year suffix is appended. For
            ' example, "Electrónica (tipo)" with FK_Ano 15 becomes "Electrónica (11º Ano)". A
            ' name without "(" is kept whole. Years other than 14, 15 and 16 get no suffix.
            Dim TurmaDesignada As String = Trim(Split(NomeTurma, "(")(0)) & NomeDoCurso

            ' All nine values are positional, and the student and guardian fields are identical on
            ' every row.
            Certidao.Rows.Add(TurmaDesignada, NomeDisciplina, NomeAluno, MoradaAluno, CodigoPostalAluno, TelefoneAluno, EmailAluno, NomeEE, TelefoneEE)


        Next



        Certidao.AcceptChanges()
        ' The table is wrapped in a list so the return shape matches the other multi-table report
        ' methods.
        ResultadoLista.Add(Certidao)


        Return ResultadoLista



    End Function

    ''' <summary>
    ''' Returns a grade sheet for one module of one subject and training component in a class. There
    ''' is one row per student whose module grade is above zero and whose situation is not the
    ''' excluded one. Each row carries the grade followed by its words in parentheses, the grade
    ''' date, and the subject and module labels. The rows are sorted by name or by number.
    ''' </summary>
    Function Imprimir_P118(ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, _
                                  ByVal IDModulo As Integer, ByVal CodigoNomeModulo As String, _
                                  ByVal IDEscola As Integer, ByVal DataInicio As Date, _
                                  ByVal DataFim As Date, ByVal NumeroOrdemProcesso As Boolean, _
                                  ByVal OrdemPautaAlfabetica As Boolean, ByVal IDComponenteFormacao As Integer) As DataTable
        Dim EstatutoAlunoService As New EstatutoAlunoService
        Dim ServicoCurso As New CursoService
        Dim UtilService As New UtilService
        Dim FaltasService As New FaltasService

        Dim Lista As New DataTable
        Dim Classificacoes As New DataTable
        Dim Alunos As DataTable
        Dim DisciplinaModulo As New Disciplina(IDDisciplina)
        Dim NomeDisciplina As String = DisciplinaModulo.NomeExtenso

        Dim ModuloSel As New ModuloCurricular(IDModulo)
        Dim IDMatrizCurricular As Integer = ServicoCurso.DaIDMatrizCurricularPelaTurmaDisciplina(IDTurma, IDDisciplina, IDComponenteFormacao)


        Lista.Columns.Add("Processo", GetType(Integer))
        Lista.Columns.Add("NomeAluno", GetType(String))
        Lista.Columns.Add("Classificacao", GetType(String))
        Lista.Columns.Add("DataNota", GetType(String))

        Lista.Columns.Add("NomeDisciplina", GetType(String))
        Lista.Columns.Add("NomeModulo", GetType(String))

        Lista.Columns.Add("FaltasTotais", GetType(Integer))
        Lista.Columns.Add("FaltasRecuperadas", GetType(Integer))

        Lista.AcceptChanges()

        Dim lieste As New DataSet

        ' This table is the input ModuloService expects: one row per enrolment line with student
        ' id, order number, a blank situation, name and process number.
        Classificacoes.Columns.Add("IDLinhaMatricula", GetType(Integer))
        Classificacoes.Columns.Add("FK_Aluno", GetType(Integer))
        Classificacoes.Columns.Add("NumOrdem", GetType(Integer))
        Classificacoes.Columns.Add("Situacao", GetType(String))
        Classificacoes.Columns.Add("NomeAluno", GetType(String))
        Classificacoes.Columns.Add("Processo", GetType(Integer))
        Classificacoes.AcceptChanges()

        Dim DSClassifMod As DataSet
        ' Every column is a GroupBy aggregate, which acts as a DISTINCT over enrolment line,
        ' student, enrolment, order number, class, situation, subject and module. The joins go
        ' through OfertaTurno, so only enrolment lines tied to a shift of this class's offer for
        ' the given subject, component and module are found.
        DSClassifMod = DB.Select(New SubSonic.Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula", SubSonic.AggregateFunction.GroupBy), _
                                 New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", SubSonic.AggregateFunction.GroupBy), _
                                 New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", SubSonic.AggregateFunction.GroupBy), _
                                 New SubSonic.Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", SubSonic.AggregateFunction.GroupBy), _
                                 New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, SubSonic.AggregateFunction.GroupBy), _
                                 New SubSonic.Aggregate(LinhaMatricula.Fk_SituacaoMatriculaColumn, "IDSituacao", SubSonic.AggregateFunction.GroupBy), _
                                 New SubSonic.Aggregate(MatrizCurricular.Fk_DisciplinaColumn, SubSonic.AggregateFunction.GroupBy), _
                                 New SubSonic.Aggregate(DistribuicaoModulo.Fk_ModuloCurricularColumn, SubSonic.AggregateFunction.GroupBy)) _
             .From(OfertaTurno.Schema) _
                         .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                         .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                         .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                         .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                         .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                         .InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                         .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                         .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
                         .And(MatrizCurricular.Columns.Fk_ComponenteFormacao).IsEqualTo(IDComponenteFormacao) _
                         .And(DistribuicaoModulo.Columns.Fk_ModuloCurricular).IsEqualTo(IDModulo) _
                           .ExecuteDataSet()
        Dim ListaIDAlunos As New List(Of Integer)
        ListaIDAlunos.Add(-99)


        For Each LinhaMatriculas As DataRow In DSClassifMod.Tables(0).Rows
            ' Each student is loaded separately to get the id, name and process number stored in
            ' Classificacoes.
            Dim AlunoEnt As New Entidade
            AlunoEnt.LoadAluno(DataRows.Try(Of Integer)(LinhaMatriculas, "IDAluno", 0))
            Classificacoes.Rows.Add(DataRows.Try(Of Integer)(LinhaMatriculas, "IDLinhaMatricula", 0), _
            AlunoEnt.PK_Alunos, DataRows.Try(Of Integer)(LinhaMatriculas, "NumeroOrdem", 0), "", _
                                    AlunoEnt.Nome, AlunoEnt.Processo)
            Classificacoes.AcceptChanges()

            If ListaIDAlunos.Contains(DataRows.Try(Of Integer)(LinhaMatriculas, "IDMatricula", 0)) = False Then
                ListaIDAlunos.Add(DataRows.Try(Of Integer)(LinhaMatriculas, "IDMatricula", 0))
            End If

        Next

        ' The table is handed to ModuloService inside a DataSet, which combines it with the module
        ' grades and returns the Alunos table read below.
        lieste.Tables.Add(Classificacoes)

        Dim ModuloService = New ModuloService
        Alunos = ModuloService.DaListaAlunosClassificacoesModulosProfessorDataTable(lieste, IDModulo, _
                                        IDTurma, IDDisciplina, IDEscola, IDComponenteFormacao)

        Dim Linhas() As DataRow = Nothing
        ' Only students with a grade above zero are printed. Rows with a zero or null Nota are
        ' dropped by the filter.
        Linhas = Alunos.Select("Nota > 0")

        Dim ListaFaltasAjustadas As New List(Of DTOFaltasAlunoDisciplinaDiscriminado)

        For Each LinhaModuloClassififcacao In Linhas
            If DataRows.Try(Of Integer)(LinhaModuloClassififcacao, "FKSituacaoModulo", 0) <> 5 Then


                ' The grade text is split at the comma. For example, "14,5" gives "14" and "5",
                ' each spelled out by PorExtenso2 and joined with " vírgula ". With three or more
                ' parts the words stay empty.
                Dim ListaNotas() As String = Split(LinhaModuloClassififcacao.Item("Nota"), ",")

                Dim FrequenciaALetrasss As String = ""
                Dim IDAluno As Integer = DataRows.Try(Of Integer)(LinhaModuloClassififcacao, "FK_Aluno", 0)
                Dim Linhamatricula_Modulo As New LinhaMatricula(DataRows.Try(Of Integer)(LinhaModuloClassififcacao, "IDLinhaMatricula", 0))

                If ListaNotas.Length = 1 Then
                    FrequenciaALetrasss = UtilService.PorExtenso2(ListaNotas(0))
                ElseIf ListaNotas.Length = 2 Then
                    FrequenciaALetrasss = UtilService.PorExtenso2(ListaNotas(0)) & " vírgula " & UtilService.PorExtenso2(ListaNotas(1))
                End If

                Dim Data As String
                ' A null or empty DataNota prints as an empty string, and any other value is
                ' printed as its text.
                If LinhaModuloClassififcacao("DataNota") Is DBNull.Value Then
                    Data = ""
                ElseIf CStr(LinhaModuloClassififcacao("DataNota")) = "" Then
                    Data = ""
                Else
                    Data = CStr(LinhaModuloClassififcacao("DataNota"))
                End If

                Dim Faltas As Integer = 0
                Dim FaltasRecuperar As New List(Of DTOMedidasCorretRecupSumariosFaltas)

                Dim FaltasRecuperadas As Integer = 0

                Dim Processo As Integer = 0
                ' The first column shows the process number when NumeroOrdemProcesso is True, and
                ' the class order number otherwise.
                If NumeroOrdemProcesso = True Then
                    Processo = DataRows.Try(Of Integer)(LinhaModuloClassififcacao, "Processo", 0)
                Else
                    Processo = DataRows.Try(Of Integer)(LinhaModuloClassififcacao, "NumOrdem", 0)
                End If

                ' The Classificacao column combines the grade and its words, for example "12 ("
                ' followed by the spelled-out grade and ")". The subject and module labels are the
                ' same on every row.
                Lista.Rows.Add(Processo, DataRows.Try(Of String)(LinhaModuloClassififcacao, "NomeAluno", ""), CStr(LinhaModuloClassififcacao("Nota")) & " (" & FrequenciaALetrasss & ")", Data, _
                                       NomeDisciplina, CodigoNomeModulo, _
                               Faltas, FaltasRecuperadas)

                Lista.AcceptChanges()

            End If


        Next

        ' Sorting the DefaultView and calling ToTable returns a new table in the chosen order, by
        ' name when OrdemPautaAlfabetica is True and by number otherwise.
        Dim ViewOrdenado As DataView = Lista.DefaultView

        If OrdemPautaAlfabetica = True Then
            ViewOrdenado.Sort = "NomeAluno"
        Else
            ViewOrdenado.Sort = "Processo"
        End If

        Lista = ViewOrdenado.ToTable
        Return Lista
    End Function

    ''' <summary>
    ''' Builds an attendance sheet for the students of the last class in ListaT. It has two fixed
    ''' columns and then one column per module/class pair found for the chosen subjects. The
    ''' '#'-separated strings in ListaDisciplinas give subject id (part 0) and training component
    ''' (part 2). Each ListaNotas entry adds one cell per student, and the cell shows that student's
    ''' attendance value or "--". Columns beyond the longest row are removed before sorting.
    ''' </summary>
    Function ImprimirPautaAssiduidadePeriodica(ByVal ListaDisciplinas As List(Of String), ByVal ListaNotas As List(Of String), ByVal ListaT As List(Of Integer), _
                                                 ByVal OrdemNaturalNosModulos As Boolean, ByVal IDEscola As Integer, ByVal OrdemPautaAlfabetica As Boolean, _
                                                 ByVal ImpNumeroProcesso As Boolean) As DataTable

        Dim Tabela As New DataTable
        'cursos a filtrar
        Dim ListaT_QueryString As String = "(0 "

        'disciplinas a filtrar
        Dim ListaD_QueryString As String = "(-1"


        Dim i, j, contagem As Integer
        Dim aa As DataSet

        Dim MaiorNumeroCol As Integer

        Dim DadosDoModuloDaDisc As Dictionary(Of String, List(Of DTOAssiduidadeMatriculaModulo))

        Dim FaltasService As New FaltasService
        Dim UtilService As New UtilService

        Dim CursoService As New CursoService
        Dim TurmaService As New TurmaService

        Dim IDTurma As Integer
        Dim Query_ObterModulos As String

        ' The last class in ListaT is the one whose students and curricular matrix are used. An
        ' empty ListaT throws on this index.
        IDTurma = ListaT(ListaT.Count - 1)


        ' The list starts with "(0 ", so the SQL IN list is never empty. For example, classes 12
        ' and 15 give "(0 , 12, 15)", and subjects 7 and 9 give "(-1, 7, 9)".
        For i = 0 To ListaT.Count - 1
            ListaT_QueryString = ListaT_QueryString & ", " & ListaT(i)
        Next
        ListaT_QueryString = ListaT_QueryString & ")"


        Dim AuxListaDisci As String()
        For i = 0 To ListaDisciplinas.Count - 1
            AuxListaDisci = Split(ListaDisciplinas(i), "#")
            ' CInt makes each subject id an integer before it is concatenated into the SQL text.
            ListaD_QueryString = ListaD_QueryString & ", " & CInt(AuxListaDisci(0))
        Next
        ListaD_QueryString = ListaD_QueryString & ")"


        Tabela.Columns.Add("NumProcesso", GetType(Integer))
        Tabela.Columns.Add("Nome", GetType(String))
        Tabela.AcceptChanges()

        ' The count starts at 2 because NumProcesso and Nome are already columns, so the first
        ' module column is Campo3.
        contagem = 2
        'Query para buscar este aluno X na disciplina Y

        aa = New DataSet

        Query_ObterModulos = DB.Select(ModuloCurricular.Columns.Pk_ModuloCurricular, ModuloCurricular.Columns.Codigo, MatrizCurricular.Fk_DisciplinaColumn.QualifiedName, MatrizCurricular.Columns.Fk_ComponenteFormacao, LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo, OfertaCurricular.Fk_TurmaColumn.QualifiedName) _
                                                                .From(OfertaCurricular.Schema) _
                                                                .InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                                                .InnerJoin(ProfessorSumario.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
                                                                .InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
                                                                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                                                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                                                .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn).BuildSqlStatement


        ' The filters keep the listed subjects and classes, modules with a positive hour load in
        ' the distribution, and lesson summaries with an id above zero. The inner join on
        ' ProfessorSumario already limits rows to modules with at least one summary.
        Query_ObterModulos = Query_ObterModulos & "WHERE (" & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " IN " & ListaD_QueryString & ") AND (" _
            & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " IN " & ListaT_QueryString & ") AND (" _
            & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.CargaHoraria & " > 0) AND (" _
            & ProfessorSumario.Pk_ProfessorSumarioColumn.QualifiedName & " > 0) "

        ' The GROUP BY makes each row unique per module, code, distribution order, subject,
        ' component, enrolment-module line and class. The order column is included so the ORDER BY
        ' on it is valid.
        Query_ObterModulos = Query_ObterModulos & "GROUP BY " & ModuloCurricular.Columns.Pk_ModuloCurricular & ", " _
       & ModuloCurricular.Columns.Codigo & ", " & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & " ," _
        & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & ", " & MatrizCurricular.Columns.Fk_ComponenteFormacao & ", " & LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo & ", " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " "

        Query_ObterModulos = Query_ObterModulos & "ORDER BY " & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & " "

        ' The SQL text is run directly on the default provider's connection string, not through
        ' SubSonic's query object.
        aa = UtilService.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString _
                               , Query_ObterModulos)

        ' Carregar lista de Assiduidades
        DadosDoModuloDaDisc = New Dictionary(Of String, List(Of DTOAssiduidadeMatriculaModulo))
        Dim AuxLDisciplinas() As String
        Dim IDDisciplina, IDMatrizCurricular, IDCF As Integer

        'OFERECER OS MODULOS QUE DÊ DIFERENTES DE ZERO(CARGA HORÁRIA > 0)
        For i = 0 To ListaDisciplinas.Count - 1

            ' Parts 0 and 2 of the entry are converted implicitly to Integer, and an entry with
            ' fewer than three parts throws.
            AuxLDisciplinas = Split(ListaDisciplinas(i), "#")
            IDDisciplina = AuxLDisciplinas(0)
            IDCF = AuxLDisciplinas(2)

            Dim ModulosDist As New Dictionary(Of String, List(Of Integer))
            Dim InfoModulos As New List(Of String)
            IDMatrizCurricular = CursoService.DaIDMatrizCurricularPelaTurmaDisciplina(IDTurma, IDDisciplina, IDCF)

            ' Only the query rows for this subject and training component are looked at.
            Dim QuerysBDados As DataRow() = aa.Tables(0).Select("FK_Disciplina = " & IDDisciplina & " AND FK_ComponenteFormacao = " & IDCF & "")
            Dim PK_LinhaMatriculaModulo As Integer
            Dim FK_ModuloCurricular As Integer
            Dim FK_Turma As Integer
            For Each QueryIncial As DataRow In QuerysBDados

                PK_LinhaMatriculaModulo = UtilService.TryGetValue(Of Integer)(QueryIncial.Item("PK_linhaMatriculaModulo"), 0)
                FK_ModuloCurricular = UtilService.TryGetValue(Of Integer)(QueryIncial.Item("Pk_ModuloCurricular"), 0)
                FK_Turma = UtilService.TryGetValue(Of Integer)(QueryIncial.Item("FK_Turma"), 0)

                Dim ChavePrincipal As String = IDDisciplina & "#" & IDCF & "#" & FK_ModuloCurricular
                Dim ChaveSecundariaCrescente As String = FK_ModuloCurricular & "#" & FK_Turma

                If Not InfoModulos.Contains(ChaveSecundariaCrescente) Then
                    InfoModulos.Add(ChaveSecundariaCrescente)
                End If

                If ModulosDist.ContainsKey(ChavePrincipal) = False Then
                    ModulosDist.Add(ChavePrincipal, {PK_LinhaMatriculaModulo}.ToList)
                Else
                    ModulosDist(ChavePrincipal).Add(PK_LinhaMatriculaModulo)
                End If

            Next

            Dim IDModulo As Integer
            Dim IDLinhaMatricula As Integer
            Dim CampoDias As String
            For k = 0 To InfoModulos.Count - 1
                ' The second part of the pair, the class id, is what gets stored in
                ' IDLinhaMatricula and passed as that argument to the attendance service.
                Dim AA1() As String = Split(InfoModulos.Item(k), "#")
                IDModulo = CInt(AA1(0))
                IDLinhaMatricula = CInt(AA1(1))
                CampoDias = IDDisciplina & "#" & IDCF & "#" & IDModulo

                ' One column is added for every module/class pair. A module taught in two listed
                ' classes therefore gets two columns.
                contagem = contagem + 1
                Tabela.Columns.Add("Campo" + CStr(contagem) + "", GetType(String))
                Tabela.AcceptChanges()
                Dim ModulosNESTADisciplina As New List(Of Integer)


                If ModulosDist.ContainsKey(CampoDias) Then
                    ModulosNESTADisciplina = ModulosDist(CampoDias)
                End If

                ' A -1 placeholder keeps the id list passed to the service from being empty.
                If ModulosNESTADisciplina.Count = 0 Then
                    ModulosNESTADisciplina.Add(-1)
                End If


                ' Only the first pair of each module calls the attendance service and stores its
                ' result under "subject#component#module". Later pairs of the same module in
                ' another class reuse that entry without a second call.
                If DadosDoModuloDaDisc.ContainsKey(CampoDias) = False Then
                    DadosDoModuloDaDisc.Add(CampoDias, FaltasService.GetAssiduidadeMatriculaModulos(IDEscola, IDLinhaMatricula, IDDisciplina, 0, IDModulo, _
                                                                                               OrdemNaturalNosModulos, ModulosNESTADisciplina, IDCF, IDMatrizCurricular))
                End If
            Next
        Next

        'Ciclo para os alunos da Turma X
        Dim LAlunos As List(Of DTOListaAlunosDirectorTurma) = TurmaService.DaListaAlunosTurma(IDTurma)
        ' This tracks the longest row built, so columns that no row fills can be removed after the
        ' loop.
        MaiorNumeroCol = 0

        For Each DTOAluno In LAlunos

            Dim IDAluno As Integer = DTOAluno.FK_Aluno
            Dim Linha As New List(Of String)
            ' The NumProcesso column holds either the process number or the class order number,
            ' depending on ImpNumeroProcesso.
            If ImpNumeroProcesso = True Then
                Linha.Add(DTOAluno.Processo)
            Else
                Linha.Add(DTOAluno.NumOrdem)
            End If

            Linha.Add(DTOAluno.NomeAluno)


            Dim ListaD_T As New DataTable
            ListaD_T.Columns.Add("IDDisciplina", GetType(Integer))
            ListaD_T.Columns.Add("IDModulo", GetType(Integer))
            ListaD_T.Columns.Add("Nota", GetType(Double))
            ListaD_T.Columns.Add("IDComponenteFormacao", GetType(Integer))
            ListaD_T.AcceptChanges()

            ' Each student row gets exactly one cell per ListaNotas entry, in list order, so every
            ' row has 2 + ListaNotas.Count values.
            For j = 0 To ListaNotas.Count - 1

                ' Parts 0, 2 and 5 are converted implicitly to Integer, and an entry with fewer
                ' than six parts throws.
                Dim AuxListaDisci2() As String = Split(ListaNotas(j), "#")

                Dim IDTurma_LISTA As Integer = AuxListaDisci2(0)
                Dim IDLinhaMatricula_LISTA As Integer = AuxListaDisci2(2)
                Dim IDDisciplina_LISTA As String = AuxListaDisci2(4)
                Dim IDAluno_LISTA As Integer = AuxListaDisci2(5)
                Dim Assiduidade As String = "--"
                Dim ExisteMod As Boolean = False

                ' The lookup key is built from parts 0, 5 and 2 of the entry, in that order. A
                ' cell gets a value only when this exact string is a key of DadosDoModuloDaDisc,
                ' and otherwise it keeps "--".
                Dim ChavePrincipal As String = IDTurma_LISTA & "#" & IDAluno_LISTA & "#" & IDLinhaMatricula_LISTA

                'Validar se o aluno tem módulos nesta disciplina, e determinar percentagem assiduidade desta turma. Caso seja 0. não a incluir.
                If DadosDoModuloDaDisc.ContainsKey(ChavePrincipal) Then

                    ' The student's record is found by PK_Aluno in the stored list. A missing
                    ' record leaves "--", and the numeric value is turned into text.
                    Dim assiduidadeAluno As DTOAssiduidadeMatriculaModulo = DadosDoModuloDaDisc(ChavePrincipal).Find(Function(x) x.PK_Aluno = IDAluno)
                    If Not assiduidadeAluno Is Nothing Then
                        Assiduidade = assiduidadeAluno.Assiduidade_Numerico
                    End If
                    ' An attendance of exactly "0" is shown as "--", the same as a missing value.
                    If Assiduidade = "0" Then
                        Assiduidade = "--"
                    End If
                End If

                Linha.Add(Assiduidade)
            Next

            If Linha.Count > MaiorNumeroCol Then
                MaiorNumeroCol = Linha.Count
            End If


            ' The array fills the columns from the left, and missing trailing cells stay DBNull.
            ' An array longer than the column count throws ArgumentException, so ListaNotas must
            ' not produce more cells than there are module columns.
            Tabela.Rows.Add(Linha.ToArray)
            Tabela.AcceptChanges()
        Next

        ' apagar colunas sem Informação
        If MaiorNumeroCol <> Tabela.Columns.Count Then
            ' Columns are removed from the right down to index MaiorNumeroCol. For example, 8
            ' columns with a longest row of 5 values remove indexes 7, 6 and 5. With no students
            ' MaiorNumeroCol is 0, so every column goes, including Nome and NumProcesso.
            Dim numColunas As Integer = Tabela.Columns.Count
            For co As Integer = numColunas - 1 To MaiorNumeroCol Step -1
                Tabela.Columns.RemoveAt(co)
                Tabela.AcceptChanges()
            Next
        End If


        ' Sorting only when rows exist matters because with no rows the columns were all removed,
        ' and setting Sort to a missing column would throw.
        If Tabela.Rows.Count <> 0 Then
            Dim ViewOrdenado As DataView = Tabela.DefaultView

            If OrdemPautaAlfabetica = True Then
                ViewOrdenado.Sort = "Nome"
            Else
                ViewOrdenado.Sort = "NumProcesso"
            End If

            Tabela = New DataTable
            ' ToTable copies the sorted view into a new table, which replaces the one created on
            ' the line before.
            Tabela = ViewOrdenado.ToTable
        End If

        Return Tabela
    End Function


    ''' <summary>
    ''' Works like ImprimirPautaAssiduidadePeriodica, but only enrolment-module lines with grade 0
    ''' are read. Only students of the class are kept whose attendance is below LimiteAssiduidade
    ''' when Menos90Perc is True, or at or above it otherwise. A module/class pair with no such
    ''' student gets no column, and its entry is removed from ListaNotas. A subject with no query
    ''' rows is removed from ListaDisciplinas. The caller's lists are changed in place.
    ''' </summary>
    Function ImprimirPautaAssiduidadePeriodicaComFiltro(ByVal ListaDisciplinas As List(Of String), ByVal ListaNotas As List(Of String), ByVal ListaT As List(Of Integer), _
                                             ByVal OrdemNaturalNosModulos As Boolean, ByVal IDEscola As Integer, ByVal OrdemPautaAlfabetica As Boolean, _
                                             ByVal ImpNumeroProcesso As Boolean, ByVal LimiteAssiduidade As Double, ByVal Menos90Perc As Boolean) As DataTable

        Dim Tabela As New DataTable
        'cursos a filtrar
        Dim ListaT_QueryString As String = "(0 "

        'disciplinas a filtrar
        Dim ListaD_QueryString As String = "(-1"


        Dim i, j, contagem As Integer
        Dim aa As DataSet

        Dim NumeroMaximoCol As Integer

        Dim DadosDoModuloDaDisc As Dictionary(Of String, List(Of DTOAssiduidadeMatriculaModulo))

        Dim FaltasService As New FaltasService
        Dim UtilService As New UtilService

        Dim CursoService As New CursoService
        Dim TurmaService As New TurmaService
        Dim ListaDeNomesDisciplinas_NaoContemAlunos As New List(Of String)
        Dim IDTurma As Integer
        Dim Query_ObterModulos As String

        IDTurma = ListaT(ListaT.Count - 1)


        For i = 0 To ListaT.Count - 1
            ListaT_QueryString = ListaT_QueryString & ", " & ListaT(i)
        Next
        ListaT_QueryString = ListaT_QueryString & ")"


        Dim AuxListaDisci As String()
        For i = 0 To ListaDisciplinas.Count - 1
            AuxListaDisci = Split(ListaDisciplinas(i), "#")
            ListaD_QueryString = ListaD_QueryString & ", " & CInt(AuxListaDisci(0))
        Next
        ListaD_QueryString = ListaD_QueryString & ")"


        Tabela.Columns.Add("NumProcesso", GetType(Integer))
        Tabela.Columns.Add("Nome", GetType(String))
        Tabela.AcceptChanges()

        contagem = 2
        'Query para buscar este aluno X na disciplina Y

        aa = New DataSet

        ' The distribution order of the module is also selected, under the name CodigoModuloDist,
        ' so it can serve as the module label when natural order is off.
        Query_ObterModulos = DB.Select(ModuloCurricular.Columns.Pk_ModuloCurricular, ModuloCurricular.Columns.Codigo, MatrizCurricular.Fk_DisciplinaColumn.QualifiedName, MatrizCurricular.Columns.Fk_ComponenteFormacao, LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo, OfertaCurricular.Fk_TurmaColumn.QualifiedName, DistribuicaoModulo.OrdemColumn.QualifiedName & " AS CodigoModuloDist ") _
                                                                        .From(OfertaCurricular.Schema) _
                                                                        .InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                                                        .InnerJoin(ProfessorSumario.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
                                                                        .InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
                                                                        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                                                        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                                                        .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn).BuildSqlStatement


        Query_ObterModulos = Query_ObterModulos & "WHERE (" & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " IN " & ListaD_QueryString & ") AND (" _
            & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " IN " & ListaT_QueryString & ") AND (" _
            & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.CargaHoraria & " > 0) AND (" _
            & ProfessorSumario.Pk_ProfessorSumarioColumn.QualifiedName & " > 0) "

        ' Only module enrolment lines whose grade is still 0 are read.
        Query_ObterModulos = Query_ObterModulos & "AND (" & LinhaMatriculaModulo.NotaColumn.QualifiedName & " = 0) "

        ' The GROUP BY adds the distribution order a second time, matching the extra column in the
        ' SELECT list.
        Query_ObterModulos = Query_ObterModulos & "GROUP BY " & ModuloCurricular.Columns.Pk_ModuloCurricular & ", " _
       & ModuloCurricular.Columns.Codigo & ", " & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & " ," _
        & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & ", " & MatrizCurricular.Columns.Fk_ComponenteFormacao & ", " & LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo & ", " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & ", " & DistribuicaoModulo.OrdemColumn.QualifiedName & " "

        Query_ObterModulos = Query_ObterModulos & "ORDER BY " & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & " "

        aa = UtilService.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString _
                               , Query_ObterModulos)

        ' Carregar lista de Assiduidades
        DadosDoModuloDaDisc = New Dictionary(Of String, List(Of DTOAssiduidadeMatriculaModulo))
        Dim AuxLDisciplinas() As String
        Dim IDDisciplina, IDMatrizCurricular, IDCF As Integer

        ' This collects the ListaNotas strings to remove after all subjects are processed.
        Dim NotasAEliminar As New List(Of String)

        'Ciclo para os alunos da Turma X
        Dim LAlunos As List(Of DTOListaAlunosDirectorTurma) = TurmaService.DaListaAlunosTurma(IDTurma)

        ' These distinct student ids of the class limit the attendance results to students
        ' actually listed on the sheet.
        Dim ListaAlunos As List(Of Integer) = (From cs In LAlunos _
                                        Select cs.FK_Aluno).Distinct.ToList


        'OFERECER OS MODULOS QUE DÊ DIFERENTES DE ZERO(CARGA HORÁRIA > 0)
        For i = 0 To ListaDisciplinas.Count - 1

            AuxLDisciplinas = Split(ListaDisciplinas(i), "#")
            IDDisciplina = AuxLDisciplinas(0)
            IDCF = AuxLDisciplinas(2)

            Dim ModulosDist As New Dictionary(Of String, List(Of Integer))
            Dim InfoModulos As New List(Of String)
            IDMatrizCurricular = CursoService.DaIDMatrizCurricularPelaTurmaDisciplina(IDTurma, IDDisciplina, IDCF)
            ' The flag records whether the subject had any query row, and the subject's Sigla is
            ' used to rebuild the ListaNotas strings queued for removal.
            Dim AdicionadoAlgum As Boolean = False
            Dim Linhaexist As String = ""
            Dim Disc As New Disciplina(IDDisciplina)
            Linhaexist = Disc.Sigla


            Dim QuerysBDados As DataRow() = aa.Tables(0).Select("FK_Disciplina = " & IDDisciplina & " AND FK_ComponenteFormacao = " & IDCF & "")
            Dim PK_LinhaMatriculaModulo As Integer
            Dim FK_ModuloCurricular As Integer
            Dim FK_Turma As Integer
            Dim CodigoModulo As String
            For Each QueryIncial As DataRow In QuerysBDados

                PK_LinhaMatriculaModulo = UtilService.TryGetValue(Of Integer)(QueryIncial.Item("PK_linhaMatriculaModulo"), 0)
                FK_ModuloCurricular = UtilService.TryGetValue(Of Integer)(QueryIncial.Item("Pk_ModuloCurricular"), 0)
                FK_Turma = UtilService.TryGetValue(Of Integer)(QueryIncial.Item("FK_Turma"), 0)

                ' The module label is the code by default. When OrdemNaturalNosModulos is False it
                ' is the distribution order instead, and it falls back to the code when that value
                ' is empty.
                CodigoModulo = DataRows.Try(Of String)(QueryIncial, "Codigo", "")

                If OrdemNaturalNosModulos = False Then
                    CodigoModulo = DataRows.Try(Of String)(QueryIncial, "CodigoModuloDist", "")
                End If

                If CodigoModulo = "" Then
                    CodigoModulo = DataRows.Try(Of String)(QueryIncial, "Codigo", "")
                End If



                Dim ChavePrincipal As String = IDDisciplina & "#" & IDCF & "#" & FK_ModuloCurricular
                ' The label is added as a third part, so the same module/class pair with different
                ' labels would be recorded twice.
                Dim ChaveSecundariaCrescente As String = FK_ModuloCurricular & "#" & FK_Turma & "#" & CodigoModulo

                If Not InfoModulos.Contains(ChaveSecundariaCrescente) Then
                    InfoModulos.Add(ChaveSecundariaCrescente)
                End If

                If ModulosDist.ContainsKey(ChavePrincipal) = False Then
                    ModulosDist.Add(ChavePrincipal, {PK_LinhaMatriculaModulo}.ToList)
                Else
                    ModulosDist(ChavePrincipal).Add(PK_LinhaMatriculaModulo)
                End If

                AdicionadoAlgum = True

            Next

            ' A subject with no rows at all is queued for removal from ListaDisciplinas.
            If AdicionadoAlgum = False Then
                ListaDeNomesDisciplinas_NaoContemAlunos.Add(ListaDisciplinas(i))
            End If


            Dim IDModulo As Integer
            Dim IDLinhaMatricula As Integer
            Dim CampoDias As String
            For k = 0 To InfoModulos.Count - 1
                Dim AA1() As String = Split(InfoModulos.Item(k), "#")
                IDModulo = CInt(AA1(0))
                IDLinhaMatricula = CInt(AA1(1))
                CampoDias = IDDisciplina & "#" & IDCF & "#" & IDModulo

                ' The third part of the key is the label chosen above, used to rebuild the
                ' ListaNotas entry string.
                Dim CodigoModulo2 As String = AA1(2)

                Dim ModulosNESTADisciplina As New List(Of Integer)


                If ModulosDist.ContainsKey(CampoDias) Then
                    ModulosNESTADisciplina = ModulosDist(CampoDias)
                End If

                If ModulosNESTADisciplina.Count = 0 Then
                    ModulosNESTADisciplina.Add(-1)
                End If


                'PERCORRER TODOS OS MODULOS E OBTER MÉDIA TOTAL
                Dim ResultadoMEDIAModulos As List(Of DTOAssiduidadeMatriculaModulo) = FaltasService.GetAssiduidadeMatriculaModulos(IDEscola, IDLinhaMatricula, IDDisciplina, 0, IDModulo, _
                                                                                                        OrdemNaturalNosModulos, ModulosNESTADisciplina, IDCF, IDMatrizCurricular)


                ' The attendance service is called for every module/class pair here, with no
                ' cache.
                Dim ResultadoFinal As New List(Of DTOAssiduidadeMatriculaModulo)

                ' The limit splits students into two groups. For example, with LimiteAssiduidade
                ' 90, a student at 89.5 is kept when Menos90Perc is True, and a student at exactly
                ' 90 is kept when it is False. Students outside the class are always dropped.
                If Menos90Perc = True Then
                    ResultadoFinal = ResultadoMEDIAModulos.Where(Function(x) ListaAlunos.Contains(x.PK_Aluno) = True And _
                                                                                                 x.Assiduidade_Numerico < LimiteAssiduidade).ToList
                Else
                    ResultadoFinal = ResultadoMEDIAModulos.Where(Function(x) ListaAlunos.Contains(x.PK_Aluno) = True And _
                                                                                                 x.Assiduidade_Numerico >= LimiteAssiduidade).ToList
                End If


                ' With no qualifying student the pair gets no column, and the entry string
                ' "subject#Sigla#module#label#Nt#component" is queued. It is removed only if it
                ' equals a caller's entry character for character.
                If ResultadoFinal.Count = 0 Then

                    'Nota que o aluno é valido para a nota
                    'Mas como não tem alunos que justifiquem o limite introduzido -- apagá-lo das notas
                    Dim LinhaExistente As String = IDDisciplina & "#" & Linhaexist & "#" & IDModulo & "#" & CodigoModulo2 & "#Nt#" & IDCF
                    NotasAEliminar.Add(LinhaExistente)

                Else
                    ' The column counter moves only for pairs that have qualifying students, so
                    ' column numbers stay consecutive.
                    contagem = contagem + 1

                    Tabela.Columns.Add("Campo" + CStr(contagem) + "", GetType(String))
                    Tabela.AcceptChanges()

                    ' Only the first filtered result of each subject/component/module key is kept,
                    ' and later pairs with the same key are not stored.
                    If DadosDoModuloDaDisc.ContainsKey(CampoDias) = False Then
                        DadosDoModuloDaDisc.Add(CampoDias, ResultadoFinal)
                    End If

                End If

            Next
        Next
        'Limpar disciplinas que não ficaram com modulos mas que são validas para a assiduidade.
        For i = 0 To ListaDeNomesDisciplinas_NaoContemAlunos.Count - 1
            ' List.Remove deletes only the first equal string, and this changes the caller's
            ' ListaDisciplinas.
            ListaDisciplinas.Remove(ListaDeNomesDisciplinas_NaoContemAlunos(i))
        Next

        'Limpar todas as notas que têm modulos mas que não ficam com ninguem a seguir ao critério
        For i = 0 To NotasAEliminar.Count - 1
            ' These removals must happen before the student loop, because every entry still in
            ' ListaNotas produces one cell per student.
            ListaNotas.Remove(NotasAEliminar(i))
        Next


        ' As in the unfiltered sheet, this tracks the longest row for the column trimming after
        ' the loop.
        NumeroMaximoCol = 0

        For Each DTOAluno In LAlunos

            Dim IDAluno As Integer = DTOAluno.FK_Aluno
            Dim Linha As New List(Of String)
            If ImpNumeroProcesso = True Then
                Linha.Add(DTOAluno.Processo)
            Else
                Linha.Add(DTOAluno.NumOrdem)
            End If

            Linha.Add(DTOAluno.NomeAluno)


            Dim ListaD_T As New DataTable
            ListaD_T.Columns.Add("IDDisciplina", GetType(Integer))
            ListaD_T.Columns.Add("IDModulo", GetType(Integer))
            ListaD_T.Columns.Add("Nota", GetType(Double))
            ListaD_T.Columns.Add("IDComponenteFormacao", GetType(Integer))
            ListaD_T.AcceptChanges()

            ' Each remaining ListaNotas entry adds one cell, in list order, and "--" stays where
            ' no value is found.
            For j = 0 To ListaNotas.Count - 1

                Dim AuxListaDisci2() As String = Split(ListaNotas(j), "#")

                Dim IDTurma_LISTA As Integer = AuxListaDisci2(0)
                Dim IDLinhaMatricula_LISTA As Integer = AuxListaDisci2(2)
                Dim IDDisciplina_LISTA As String = AuxListaDisci2(4)
                Dim IDAluno_LISTA As Integer = AuxListaDisci2(5)
                Dim Assiduidade As String = "--"
                Dim ExisteMod As Boolean = False

                Dim ChavePrincipal As String = IDTurma_LISTA & "#" & IDAluno_LISTA & "#" & IDLinhaMatricula_LISTA


                'Validar se o aluno tem módulos nesta disciplina, e determinar percentagem assiduidade desta turma.
                If DadosDoModuloDaDisc.ContainsKey(ChavePrincipal) Then

                    ' Unlike the unfiltered sheet, an attendance of "0" is printed as it is here.
                    Dim assiduidadeAluno As DTOAssiduidadeMatriculaModulo = DadosDoModuloDaDisc(ChavePrincipal).Find(Function(x) x.PK_Aluno = IDAluno)
                    If Not assiduidadeAluno Is Nothing Then
                        Assiduidade = assiduidadeAluno.Assiduidade_Numerico
                    End If
                End If

                Linha.Add(Assiduidade)
            Next

            If Linha.Count > NumeroMaximoCol Then
                NumeroMaximoCol = Linha.Count
            End If


            ' The same positional fill applies: missing trailing cells stay DBNull, and too many
            ' values throw.
            Tabela.Rows.Add(Linha.ToArray)
            Tabela.AcceptChanges()
        Next

        ' apagar colunas sem Informação
        If NumeroMaximoCol <> Tabela.Columns.Count Then
            ' Trailing columns are removed down to the longest row. With no students every column
            ' is removed, including the fixed ones.
            Dim numColunas As Integer = Tabela.Columns.Count
            For co As Integer = numColunas - 1 To NumeroMaximoCol Step -1
                Tabela.Columns.RemoveAt(co)
                Tabela.AcceptChanges()
            Next
        End If


        ' Sorting is skipped when there are no rows because the Nome and NumProcesso columns no
        ' longer exist then.
        If Tabela.Rows.Count <> 0 Then
            Dim ViewOrdenado As DataView = Tabela.DefaultView

            If OrdemPautaAlfabetica = True Then
                ViewOrdenado.Sort = "Nome"
            Else
                ViewOrdenado.Sort = "NumProcesso"
            End If

            Tabela = New DataTable
            Tabela = ViewOrdenado.ToTable
        End If

        Return Tabela
    End Function

    ''' <summary>
    ''' Builds a teacher's weekly timetable with one row per lesson period that has a start time.
    ''' The first column holds start and end times. Monday to Saturday each get a subject column and
    ''' a room column. Lessons come from the schedules of every class the teacher teaches, but only
    ''' entries matching the teacher's active subjects, and the shift where one is set, are shown.
    ''' Several lessons in one cell are stacked with line breaks.
    ''' </summary>
    Function ImprimirMapa077c(ByVal IDEscola As Integer, ByVal AnoLetivo As Integer, ByVal IDDocente As Integer, _
                             ByVal datasDaSemana As List(Of Date), ByVal InicioAnoLect As Date, ByVal FimAnoLect As Date) As DataTable


        Dim dt As DataTable

        Dim horarioService As New HorariosService
        Dim AnoLectivoService As New AnoLectivoService
        Dim ProfessorService As New ProfessorService

        Dim listaHorario As List(Of DTOHorarioSemanal)
        Dim listaTempos As List(Of Integer)
        Dim listaTurmas As List(Of DTOTurmas)
        Dim Disciplinas As DataTable
        Dim count As Integer

        dt = New DataTable

        Dim NumOrdem As String = ""
        ' The first column holds the time range, followed by a subject/room pair for each weekday
        ' from Monday to Saturday, 13 columns in all.
        dt.Columns.Add("Horas_Intervalo", GetType(String))

        dt.Columns.Add("Disciplina_2Feira", GetType(String))
        dt.Columns.Add("Sala_2Feira", GetType(String))
        dt.Columns.Add("Disciplina_3Feira", GetType(String))
        dt.Columns.Add("Sala_3Feira", GetType(String))
        dt.Columns.Add("Disciplina_4Feira", GetType(String))
        dt.Columns.Add("Sala_4Feira", GetType(String))
        dt.Columns.Add("Disciplina_5Feira", GetType(String))
        dt.Columns.Add("Sala_5Feira", GetType(String))
        dt.Columns.Add("Disciplina_6Feira", GetType(String))
        dt.Columns.Add("Sala_6Feira", GetType(String))
        dt.Columns.Add("Disciplina_Sabado", GetType(String))
        dt.Columns.Add("Sala_Sabado", GetType(String))


        dt.AcceptChanges()
        ' The teacher's classes drive both the schedule lookup and the class label shown next to
        ' each subject.
        listaTurmas = ProfessorService.DaListaTurmasProfessor(IDDocente)

        'Lista de todos os horários
        listaHorario = New List(Of DTOHorarioSemanal)

        Disciplinas = New DataTable
        count = 0
        ' For each class the week's schedule entries are added to one shared list, and the
        ' teacher's active subjects in that class are merged into Disciplinas.
        For Each itemturma In listaTurmas


            listaHorario.AddRange(horarioService.DaListaHorario(AnoLetivo, itemturma.PK_Turma, datasDaSemana, InicioAnoLect, FimAnoLect))

            Dim ListaDisciplinas As DataSet
            ListaDisciplinas = ProfessorService.DaListaDisciplinasProfessorActivo(IDDocente, itemturma.PK_Turma)
            'Merge das disciplinas das varias turmas num so DataTable
            If count = 0 Then
                ' The first class's table is used as the merged table, and rows from later classes
                ' are copied into it with ImportRow, which matches columns by name. With no
                ' classes Disciplinas stays an empty table without columns.
                Disciplinas = ListaDisciplinas.Tables(0)
            Else
                For Each row As DataRow In ListaDisciplinas.Tables(0).Rows
                    Disciplinas.ImportRow(row)
                Next
            End If
            count = count + 1
        Next

        ' Each lesson period number appears once, in ascending order, and each becomes one output
        ' row.
        listaTempos = listaHorario.Select(Function(x) x.Tempo).Distinct.ToList
        listaTempos.Sort()

        For k = 0 To listaTempos.Count - 1
            Dim tempo = listaTempos(k)
            ' The service returns the period's start time at index 0 and end time at index 1.
            Dim horas_intervalos = AnoLectivoService.DaHoraInicioFimTempoLectivo(IDEscola, AnoLetivo, tempo)

            ' A period whose start is "00:00" or blank is skipped, so it gets no row.
            If horas_intervalos(0) <> "00:00" Then
                If Trim(horas_intervalos(0)) = "" Then
                    Continue For
                End If
            Else
                Continue For
            End If

            ' For each weekday the schedule items of this period are collected and Distinct
            ' removes repeats, so a day item shared by several entries is read once.
            Dim segunda As List(Of DTOHorarioDatas) = (From cs In listaHorario.Where(Function(x) x.Tempo = tempo) Select dia = cs.Segunda).Distinct.ToList
            Dim terca As List(Of DTOHorarioDatas) = (From cs In listaHorario.Where(Function(x) x.Tempo = tempo) Select dia = cs.Terca).Distinct.ToList
            Dim quarta As List(Of DTOHorarioDatas) = (From cs In listaHorario.Where(Function(x) x.Tempo = tempo) Select dia = cs.Quarta).Distinct.ToList
            Dim quinta As List(Of DTOHorarioDatas) = (From cs In listaHorario.Where(Function(x) x.Tempo = tempo) Select dia = cs.Quinta).Distinct.ToList
            Dim sexta As List(Of DTOHorarioDatas) = (From cs In listaHorario.Where(Function(x) x.Tempo = tempo) Select dia = cs.Sexta).Distinct.ToList
            Dim sabado As List(Of DTOHorarioDatas) = (From cs In listaHorario.Where(Function(x) x.Tempo = tempo) Select dia = cs.Sabado).Distinct.ToList

            Dim disc_segunda = ""
            Dim sala_segunda = ""
            For Each itemsegunda In segunda
                For Each itemshorario In itemsegunda.DetalhesHorario
                    ' An entry is shown only when the teacher's active subjects contain its
                    ' curricular offer. When the entry has a shift, the shift must match too. This
                    ' hides other teachers' lessons in the same classes.
                    If itemshorario.Fk_OfertaTurno > 0 Then
                        If Disciplinas.Select("IDOfertaCurricular = " & itemshorario.FK_OfertaCurricular & " AND IDOfertaTurno = " & itemshorario.Fk_OfertaTurno & "").Length = 0 Then Continue For
                    Else
                        If Disciplinas.Select("IDOfertaCurricular = " & itemshorario.FK_OfertaCurricular & "").Length = 0 Then Continue For
                    End If


                    ' The class is taken from the first active-subject row of the offer, matched
                    ' on the offer only.
                    Dim Id_Turma As Integer = CType(Disciplinas.Select("IDOfertaCurricular = " & itemshorario.FK_OfertaCurricular & "")(0).Item("IDTurma"), Integer)


                    Dim turmaa As DTOTurmas = listaTurmas.Find(Function(x) x.PK_Turma = Id_Turma)


                    ' The first lesson sets the cell, and later ones are appended after a line
                    ' break. The room column follows the same steps, so line n of the room cell
                    ' belongs to line n of the subject cell.
                    If Trim(disc_segunda) = "" Then
                        disc_segunda = itemshorario.SiglaDisciplina & " - " & turmaa.Ano_Turma & turmaa.Nome_Turma
                        sala_segunda = itemshorario.AbreviaturaSala
                    Else
                        disc_segunda = disc_segunda & vbCrLf & itemshorario.SiglaDisciplina & " - " & turmaa.Ano_Turma & turmaa.Nome_Turma
                        sala_segunda = sala_segunda & vbCrLf & itemshorario.AbreviaturaSala
                    End If
                Next
            Next

            ' Tuesday's cells are built with the same offer, shift and stacking rules as Monday's.
            Dim disc_terca = ""
            Dim sala_terca = ""
            For Each itemterca In terca
                For Each itemshorario In itemterca.DetalhesHorario
                    If itemshorario.Fk_OfertaTurno > 0 Then
                        If Disciplinas.Select("IDOfertaCurricular = " & itemshorario.FK_OfertaCurricular & " AND IDOfertaTurno = " & itemshorario.Fk_OfertaTurno & "").Length = 0 Then Continue For
                    Else
                        If Disciplinas.Select("IDOfertaCurricular = " & itemshorario.FK_OfertaCurricular & "").Length = 0 Then Continue For
                    End If

                    Dim Id_Turma As Integer = CType(Disciplinas.Select("IDOfertaCurricular = " & itemshorario.FK_OfertaCurricular & "")(0).Item("IDTurma"), Integer)


                    Dim turmaa As DTOTurmas = listaTurmas.Find(Function(x) x.PK_Turma = Id_Turma)


                    If Trim(disc_terca) = "" Then
                        disc_terca = itemshorario.SiglaDisciplina & " - " & turmaa.Ano_Turma & turmaa.Nome_Turma
                        sala_terca = itemshorario.AbreviaturaSala
                    Else
                        disc_terca = disc_terca & vbCrLf & itemshorario.SiglaDisciplina & " - " & turmaa.Ano_Turma & turmaa.Nome_Turma
                        sala_terca = sala_terca & vbCrLf & itemshorario.AbreviaturaSala
                    End If
                Next
            Next

            ' Wednesday's cells follow the same rules as Monday's.
            Dim disc_quarta = ""
            Dim sala_quarta = ""
            For Each itemquarta In quarta
                For Each itemshorario In itemquarta.DetalhesHorario
                    If itemshorario.Fk_OfertaTurno > 0 Then
                        If Disciplinas.Select("IDOfertaCurricular = " & itemshorario.FK_OfertaCurricular & " AND IDOfertaTurno = " & itemshorario.Fk_OfertaTurno & "").Length = 0 Then Continue For
                    Else
                        If Disciplinas.Select("IDOfertaCurricular = " & itemshorario.FK_OfertaCurricular & "").Length = 0 Then Continue For
                    End If


                    Dim Id_Turma As Integer = CType(Disciplinas.Select("IDOfertaCurricular = " & itemshorario.FK_OfertaCurricular & "")(0).Item("IDTurma"), Integer)


                    Dim turmaa As DTOTurmas = listaTurmas.Find(Function(x) x.PK_Turma = Id_Turma)

                    If Trim(disc_quarta) = "" Then
                        disc_quarta = itemshorario.SiglaDisciplina & " - " & turmaa.Ano_Turma & turmaa.Nome_Turma
                        sala_quarta = itemshorario.AbreviaturaSala
                    Else
                        disc_quarta = disc_quarta & vbCrLf & itemshorario.SiglaDisciplina & " - " & turmaa.Ano_Turma & turmaa.Nome_Turma
                        sala_quarta = sala_quarta & vbCrLf & itemshorario.AbreviaturaSala
                    End If
                Next
            Next

            ' Thursday's cells follow the same rules as Monday's.
            Dim disc_quinta = ""
            Dim sala_quinta = ""
            For Each itemquinta In quinta
                For Each itemshorario In itemquinta.DetalhesHorario
                    If itemshorario.Fk_OfertaTurno > 0 Then
                        If Disciplinas.Select("IDOfertaCurricular = " & itemshorario.FK_OfertaCurricular & " AND IDOfertaTurno = " & itemshorario.Fk_OfertaTurno & "").Length = 0 Then Continue For
                    Else
                        If Disciplinas.Select("IDOfertaCurricular = " & itemshorario.FK_OfertaCurricular & "").Length = 0 Then Continue For
                    End If

                    Dim Id_Turma As Integer = CType(Disciplinas.Select("IDOfertaCurricular = " & itemshorario.FK_OfertaCurricular & "")(0).Item("IDTurma"), Integer)


                    Dim turmaa As DTOTurmas = listaTurmas.Find(Function(x) x.PK_Turma = Id_Turma)


                    If Trim(disc_quinta) = "" Then
                        disc_quinta = itemshorario.SiglaDisciplina & " - " & turmaa.Ano_Turma & turmaa.Nome_Turma
                        sala_quinta = itemshorario.AbreviaturaSala
                    Else
                        disc_quinta = disc_quinta & vbCrLf & itemshorario.SiglaDisciplina & " - " & turmaa.Ano_Turma & turmaa.Nome_Turma
                        sala_quinta = sala_quinta & vbCrLf & itemshorario.AbreviaturaSala
                    End If
                Next
            Next

            ' Friday's cells follow the same rules as Monday's.
            Dim disc_sexta = ""
            Dim sala_sexta = ""
            For Each itemsexta In sexta
                For Each itemshorario In itemsexta.DetalhesHorario
                    If itemshorario.Fk_OfertaTurno > 0 Then
                        If Disciplinas.Select("IDOfertaCurricular = " & itemshorario.FK_OfertaCurricular & " AND IDOfertaTurno = " & itemshorario.Fk_OfertaTurno & "").Length = 0 Then Continue For
                    Else
                        If Disciplinas.Select("IDOfertaCurricular = " & itemshorario.FK_OfertaCurricular & "").Length = 0 Then Continue For
                    End If

                    Dim Id_Turma As Integer = CType(Disciplinas.Select("IDOfertaCurricular = " & itemshorario.FK_OfertaCurricular & "")(0).Item("IDTurma"), Integer)


                    Dim turmaa As DTOTurmas = listaTurmas.Find(Function(x) x.PK_Turma = Id_Turma)

                    If Trim(disc_sexta) = "" Then
                        disc_sexta = itemshorario.SiglaDisciplina & " - " & turmaa.Ano_Turma & turmaa.Nome_Turma
                        sala_sexta = itemshorario.AbreviaturaSala
                    Else
                        disc_sexta = disc_sexta & vbCrLf & itemshorario.SiglaDisciplina & " - " & turmaa.Ano_Turma & turmaa.Nome_Turma
                        sala_sexta = sala_sexta & vbCrLf & itemshorario.AbreviaturaSala
                    End If
                Next
            Next

            ' Saturday's cells follow the same rules as Monday's.
            Dim disc_sabado = ""
            Dim sala_sabado = ""
            For Each itemsabado In sabado
                For Each itemshorario In itemsabado.DetalhesHorario
                    If itemshorario.Fk_OfertaTurno > 0 Then
                        If Disciplinas.Select("IDOfertaCurricular = " & itemshorario.FK_OfertaCurricular & " AND IDOfertaTurno = " & itemshorario.Fk_OfertaTurno & "").Length = 0 Then Continue For
                    Else
                        If Disciplinas.Select("IDOfertaCurricular = " & itemshorario.FK_OfertaCurricular & "").Length = 0 Then Continue For
                    End If

                    Dim Id_Turma As Integer = CType(Disciplinas.Select("IDOfertaCurricular = " & itemshorario.FK_OfertaCurricular & "")(0).Item("IDTurma"), Integer)
                    Dim turmaa As DTOTurmas = listaTurmas.Find(Function(x) x.PK_Turma = Id_Turma)


                    If Trim(disc_sabado) = "" Then
                        disc_sabado = itemshorario.SiglaDisciplina & " - " & turmaa.Ano_Turma & turmaa.Nome_Turma
                        sala_sabado = itemshorario.AbreviaturaSala
                    Else
                        disc_sabado = disc_sabado & vbCrLf & itemshorario.SiglaDisciplina & " - " & turmaa.Ano_Turma & turmaa.Nome_Turma
                        sala_sabado = sala_sabado & vbCrLf & itemshorario.AbreviaturaSala
                    End If
                Next
            Next

            ' The first cell shows the start and end times on two lines, and the day values follow
            ' in column order.
            dt.Rows.Add(horas_intervalos(0) & vbCrLf & horas_intervalos(1), disc_segunda, sala_segunda, disc_terca, sala_terca, disc_quarta, sala_quarta, disc_quinta, sala_quinta, disc_sexta, sala_sexta, disc_sabado, sala_sabado)


            dt.AcceptChanges()

        Next


        Return dt

    End Function

    ''' <summary>
    ''' Returns one row per class listed for the school and school year: school name, class label,
    ''' number of students, course and class director name. School and director names are looked up
    ''' once per id and kept in dictionaries.
    ''' </summary>
    Function Imprimir_P120(ByVal IDEscola As Integer, ByVal AnoLetivo As Integer) As DataTable

        Dim tabelaFinal As New DataTable

        Dim servicoTurma As New TurmaService
        Dim servicoUtil As New UtilService
        Dim dsescolas As DataTable

        Dim escolaDic As Dictionary(Of Integer, String)
        Dim directorDic As Dictionary(Of Integer, String)

        tabelaFinal.Columns.Add("Escola", GetType(String))
        tabelaFinal.Columns.Add("Turma", GetType(String))
        tabelaFinal.Columns.Add("Num_Alunos", GetType(Integer))
        tabelaFinal.Columns.Add("Curriculo", GetType(String))
        tabelaFinal.Columns.Add("DT", GetType(String))

        tabelaFinal.AcceptChanges()

        Dim Query As String

        ' All schools are read once from the identification database, and each class later looks
        ' up its school in this in-memory table.
        Query = "SELECT PK_EscolaAgrupamento, NomeEscola FROM D_EscolasAgrupamento"
        dsescolas = servicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString, _
                               Query).Tables(0)


        escolaDic = New Dictionary(Of Integer, String)
        directorDic = New Dictionary(Of Integer, String)

        Dim numAlunos_TurmaX As Integer
        For Each DTOTurma In servicoTurma.DaListaTurmasDisponiveis(IDEscola, AnoLetivo, 2)

            ' A school's name is added to the dictionary the first time its id appears, and later
            ' classes of the same school skip the lookup.
            If escolaDic.ContainsKey(DTOTurma.FK_EscolaAgrupamento) = False Then

                Dim LDados() As DataRow = dsescolas.Select("PK_EscolaAgrupamento = " & DTOTurma.FK_EscolaAgrupamento & "")

                If LDados IsNot Nothing AndAlso LDados.Count > 0 Then
                    escolaDic.Add(DTOTurma.FK_EscolaAgrupamento, DataRows.Try(Of String)(LDados(0), "NomeEscola", ""))
                End If
            End If

            ' Each director is loaded once per id, and the name is reused for every class that
            ' director leads.
            If directorDic.ContainsKey(DTOTurma.FK_ProfessorDirectorTurma) = False Then
                Dim prof As New DALIDENT.Professor(DTOTurma.FK_ProfessorDirectorTurma)
                directorDic.Add(DTOTurma.FK_ProfessorDirectorTurma, prof.Nome)
            End If


            ' The student count is the length of the full student list of the class, fetched once
            ' per class.
            numAlunos_TurmaX = servicoTurma.DaListaAlunosTurma(DTOTurma.PK_Turma).Count


            ' A school id missing from the school table is mapped to an empty name, so the
            ' dictionary lookup when the row is added does not throw KeyNotFoundException.
            If escolaDic.ContainsKey(DTOTurma.FK_EscolaAgrupamento) = False Then
                escolaDic.Add(DTOTurma.FK_EscolaAgrupamento, "")
            End If

            ' The class label is the year and class name separated by a space.
            tabelaFinal.Rows.Add(escolaDic(DTOTurma.FK_EscolaAgrupamento), DTOTurma.Ano_Turma & " " & DTOTurma.Nome_Turma, numAlunos_TurmaX, DTOTurma.Nome_Curso, directorDic(DTOTurma.FK_ProfessorDirectorTurma))


            tabelaFinal.AcceptChanges()

        Next

        Return tabelaFinal

    End Function

    ''' <summary>
    ''' Returns one row per student, subject, module and teacher registered for recovery exams in
    ''' the epoch IdEpoca for the course IDCurso. Each row gives process number, student name,
    ''' subject, module code and teacher name, sorted by student name. Names are loaded once per
    ''' person and kept in dictionaries.
    ''' </summary>
    Function Imprimir_P121(ByVal IDCurso As Integer, ByVal IdEpoca As Integer) As DataTable



        Dim Resultado As New DataTable
        Dim aa As DataSet
        Resultado.Columns.Add("NProcesso", GetType(String))
        Resultado.Columns.Add("NomeAluno", GetType(String))
        Resultado.Columns.Add("Disciplina", GetType(String))
        Resultado.Columns.Add("Modulo", GetType(String))
        Resultado.Columns.Add("Professor", GetType(String))
        Dim IDProfessor, IDAluno As Integer
        Dim NomesProfessor As New Dictionary(Of Integer, String)
        Dim Processos As New Dictionary(Of Integer, String)
        Dim NomesAlunos As New Dictionary(Of Integer, String)
        Dim UtilService As New UtilService
        Resultado.AcceptChanges()

        Dim Query As String

        ' The SQL text is built by concatenation from qualified column names. IdEpoca and IDCurso
        ' are Integers, so only numbers enter the text from the parameters.
        Query = "SELECT " & ProvaRecuperacao.Fk_AlunoColumn.QualifiedName & ", " & Disciplina.Pk_DisciplinaColumn.QualifiedName & ", " _
            & Disciplina.NomeExtensoColumn.QualifiedName & ", " & ModuloCurricular.CodigoColumn.QualifiedName & ", " _
            & CalendarioEpocaRecuperacao.Fk_ProfessorColumn.QualifiedName & " "
        Query = Query & "FROM " & Tables.ProvaRecuperacao & " INNER JOIN "
        Query = Query & "" & Tables.Turma & " ON " & ProvaRecuperacao.Fk_TurmaColumn.QualifiedName & " = " & Turma.Pk_TurmaColumn.QualifiedName & " INNER JOIN "
        Query = Query & "" & Tables.OfertaCurricular & " ON " & Turma.Pk_TurmaColumn.QualifiedName & " = " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " INNER JOIN "
        Query = Query & "" & Tables.DistribuicaoCurricular & " ON " & OfertaCurricular.Fk_DistribuicaoCurricularColumn.QualifiedName & " = " & DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn.QualifiedName & " INNER JOIN "
        Query = Query & "" & Tables.MatrizCurricular & " ON " & DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " INNER JOIN "
        ' The subject join requires both the matrix subject and the exam's subject to equal the
        ' subject id, so only the exam's own subject remains.
        Query = Query & "" & Tables.Disciplina & " ON " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " = " & Disciplina.Pk_DisciplinaColumn.QualifiedName _
            & " And " & ProvaRecuperacao.Fk_DisciplinaColumn.QualifiedName & " = " & Disciplina.Pk_DisciplinaColumn.QualifiedName & " INNER JOIN "
        Query = Query & "" & Tables.ModuloCurricular & " ON " & ProvaRecuperacao.Fk_ModuloColumn.QualifiedName & " = " & ModuloCurricular.Pk_ModuloCurricularColumn.QualifiedName & " INNER JOIN "
        ' The calendar is matched on epoch, subject and module to find the teacher. Exams whose
        ' calendar entry has teacher 0 are excluded by the WHERE clause.
        Query = Query & "" & Tables.CalendarioEpocaRecuperacao & " ON " & ProvaRecuperacao.Fk_EpocaRecuperacaoColumn.QualifiedName & " = " & CalendarioEpocaRecuperacao.Fk_EpocaRecuperacaoColumn.QualifiedName _
            & " AND " & ProvaRecuperacao.Fk_DisciplinaColumn.QualifiedName & " = " & CalendarioEpocaRecuperacao.Fk_DisciplinaColumn.QualifiedName _
            & " And " & ProvaRecuperacao.Fk_ModuloColumn.QualifiedName & " = " & CalendarioEpocaRecuperacao.Fk_ModuloColumn.QualifiedName & " "
        Query = Query & "WHERE (" & ProvaRecuperacao.Fk_EpocaRecuperacaoColumn.QualifiedName & " = " & IdEpoca & ") AND (" _
            & MatrizCurricular.Fk_CursoColumn.QualifiedName & " = " & IDCurso & ") AND (" _
            & CalendarioEpocaRecuperacao.Fk_ProfessorColumn.QualifiedName & " <> 0) "
        ' Joining through every curricular offer of the class can repeat a row, and the GROUP BY
        ' over all selected columns collapses these repeats.
        Query = Query & "GROUP BY " & ProvaRecuperacao.Fk_AlunoColumn.QualifiedName & ", " & Disciplina.Pk_DisciplinaColumn.QualifiedName & ", " _
            & Disciplina.NomeExtensoColumn.QualifiedName & ", " & ModuloCurricular.CodigoColumn.QualifiedName & ", " _
            & CalendarioEpocaRecuperacao.Fk_ProfessorColumn.QualifiedName & " "


        aa = UtilService.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _
                               Query)

        For Each Linha As DataRow In aa.Tables(0).Rows
            IDProfessor = DataRows.Try(Of Integer)(Linha, "FK_Professor", 0)
            IDAluno = DataRows.Try(Of Integer)(Linha, "FK_Aluno", 0)
            ' Each teacher is loaded once per id and the name is reused for later rows.
            If NomesProfessor.ContainsKey(IDProfessor) = False Then
                Dim Prof As New DALIDENT.Professor(IDProfessor)
                NomesProfessor.Add(IDProfessor, Prof.Nome)
            End If

            ' Name and process number are stored together under the same student id, so both
            ' lookups when the row is added succeed.
            If NomesAlunos.ContainsKey(IDAluno) = False Then
                Dim Aluno As New DALIDENT.IdentAluno(IDAluno)
                NomesAlunos.Add(IDAluno, Aluno.Nome)
                Processos.Add(IDAluno, Aluno.NumeroProcesso)

            End If

            Resultado.Rows.Add(Processos(IDAluno), NomesAlunos(IDAluno), DataRows.Try(Of String)(Linha, "NomeExtenso", ""), DataRows.Try(Of String)(Linha, "Codigo", ""), NomesProfessor(IDProfessor))

        Next

        ' The rows are ordered by NomeAluno and copied into a new table, which replaces Resultado.
        Resultado = Resultado.Sort("NomeAluno").ToTable

        Return Resultado
    End Function

End Class
End Namespace
