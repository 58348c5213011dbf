' Builds the data for the MISI export of recorrente, professional and basic-education enrolments.
' It gathers the student identity records to export and the postal codes those records reference,
' and maps an enrolment to a numeric MISI situation code. ID lists are split into batches, each
' batch is fetched with its own IN query, and the batch results are merged into one collection.
' The postal-code functions take an IdentAlunoCollection, the type the identity lookup returns.
' The situation functions read one enrolment and its Habilitacao or TransitaExtenso data, and the
' PIEF variant also returns the conclusion date.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Imports InovarDal

Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.Extensions.Collections

Namespace GLOBAL_
Partial Public Class ExportacaoMISIService

#Region "Exportação por Matrículas"

    ''' <summary>
    ''' Returns the IdentAluno records for every student with a qualifying enrolment in a recorrente
    ''' class of AnoLectivo up to DataMaxima. It runs an aggregated SQL query for the student IDs,
    ''' splits them into batches, then loads the IdentAluno rows whose primary key is in each batch,
    ''' so the student ID is used directly as the IdentAluno key.
    ''' </summary>
    Public Function DaListaIdentificacoesExportar_Recorrente(ByVal AnoLectivo As Integer, ByVal DataMaxima As String) As DALIDENT.IdentAlunoCollection

        Dim UService As New UtilService
        ' Maps a batch number, starting at 1, to the student IDs of that batch; keys are added in
        ' order, so the later loop queries the batches in order.
        Dim ListaIDAlunos As New Dictionary(Of Integer, List(Of Integer))
        Dim Actual_Cycle As Integer = 1
        ' Groups stays one above the number of IDs in the current batch, so a batch is flushed
        ' once it holds 999 IDs.
        Dim Groups As Integer = 1
        Dim IDLIST As New List(Of Integer)

        Dim StrSQL As String = ""
        Dim DTAlunos As DataTable
        Dim IDAluno As Integer

        Dim LFinal As New DALIDENT.IdentAlunoCollection

        'Get Student ID
        StrSQL = InovarRecorrenteDAL.DAL.DB.Select(InovarRecorrenteDAL.DAL.Matricula.Columns.Fk_Aluno + " AS IDAluno").From(InovarRecorrenteDAL.DAL.Turma.Schema) _
                                                                .InnerJoin(InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn, InovarRecorrenteDAL.DAL.Turma.Pk_TurmaColumn) _
                                                                .InnerJoin(InovarRecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn, InovarRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn) _
                                                                .InnerJoin(InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_OfertaTurnoColumn, InovarRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                                                                .InnerJoin(InovarRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn, InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_MatriculaColumn) _
                                                                .LeftOuterJoin(InovarRecorrenteDAL.DAL.EncarregadoEducacao.Pk_EncarregadoEducacaoColumn, InovarRecorrenteDAL.DAL.Matricula.EncarregadoEducacaoColumn) _
                                                                .BuildSqlStatement

        ' The WHERE clause is appended as text after BuildSqlStatement. It keeps rows of the
        ' school year bound as @AnoLectivo, with an enrolment date on or before DataMaxima
        ' (inlined by SQLDateLessOrEqual after parsing with CDateMinha), with class and enrolment
        ' both flagged for MISI export, and with an enrolment-line situation other than 10. GROUP
        ' BY on the student FK returns each student once, even when the student is enrolled
        ' through several shifts or offers.
        StrSQL += "WHERE (" & InovarRecorrenteDAL.DAL.Turma.Columns.AnoLectivo & " = @AnoLectivo) AND (" & UService.SQLDateLessOrEqual(InovarRecorrenteDAL.DAL.Matricula.DataMatriculaColumn.QualifiedName, UtilService.CDateMinha(DataMaxima).Date) & ") AND (" & InovarRecorrenteDAL.DAL.Tables.Turma & "." & InovarRecorrenteDAL.DAL.Turma.Columns.ExportarMISI & " <> 0) AND (" & InovarRecorrenteDAL.DAL.Tables.Matricula & "." & InovarRecorrenteDAL.DAL.Matricula.Columns.ExportarAlunoMISI & " <> 0) AND (" & InovarRecorrenteDAL.DAL.Tables.LinhaMatricula & "." & InovarRecorrenteDAL.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 10) GROUP BY " & InovarRecorrenteDAL.DAL.Matricula.Columns.Fk_Aluno & " "
        ' Runs against the connection string of the SubSonicProviderInovarRecorrente provider,
        ' with AnoLectivo passed as a parameter rather than concatenated.
        DTAlunos = SQL.Q(SubSonic.DataService.GetInstance("SubSonicProviderInovarRecorrente").DefaultConnectionString, StrSQL, SQL.Parameter("AnoLectivo", AnoLectivo))
        For Each drAlunos As DataRow In DTAlunos.Rows
            ' DataRows.Try falls back to 0 for a missing or null value, and such rows are skipped.
            IDAluno = DataRows.Try(drAlunos, "IDAluno", 0)
            If IDAluno = 0 Then
                Continue For
            End If
            ' Worked example: 2500 IDs give batches of 999, 999 and 502, because the 1000th and
            ' 1999th IDs trigger a flush before they are added.
            If Groups = 1000 Then

                ' A copy is stored because IDLIST is cleared and reused next; storing the
                ' reference itself would leave the stored batch empty.
                ListaIDAlunos.Add(Actual_Cycle, New List(Of Integer)(IDLIST))
                Groups = 1
                Actual_Cycle += 1
                IDLIST.Clear()
            End If
            Groups += 1
            IDLIST.Add(IDAluno)
        Next

        ' The last, partial batch is always added, so with no students there is still one key
        ' holding an empty list.
        ListaIDAlunos.Add(Actual_Cycle, IDLIST)

        For Each idKey As Integer In ListaIDAlunos.Keys
            Dim DTAlunosFinal As New DALIDENT.IdentAlunoCollection
            ' One IN query per batch keeps each statement's value list to at most 999 entries.
            DTAlunosFinal = DALIDENT.DB.Select() _
                                        .From(DALIDENT.IdentAluno.Schema) _
                                        .Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(ListaIDAlunos(idKey)) _
                                        .ExecuteAsCollection(Of DALIDENT.IdentAlunoCollection)()
            ' While LFinal is still empty the batch goes in through CopyTo; later batches are
            ' appended with AddRange, keeping batch order.
            If LFinal.Count = 0 Then
                DTAlunosFinal.CopyTo(LFinal)
            Else
                LFinal.AddRange(DTAlunosFinal)
            End If

        Next

        Return LFinal

    End Function

    Public Function DaListaIdentificacoesExportar_EFA(ByVal ListaIDTurmas As Dictionary(Of Integer, Integer)) As DALIDENT.IdentAlunoCollection

        Dim UService As New UtilService
        Dim ListaIDAlunos As New Dictionary(Of Integer, List(Of Integer))
        Dim Actual_Cycle As Integer = 1
        Dim Groups As Integer = 1
        Dim IDLIST As New List(Of Integer)

        Dim LFinal As New DALIDENT.IdentAlunoCollection

        Return LFinal

    End Function

    Public Function DaListaIdentificacoesExportar_EFA(ByVal ListaIDTurmas As Dictionary(Of Integer, Integer), ByVal lIdAlunos As List(Of Integer)) As DALIDENT.IdentAlunoCollection

        Dim UService As New UtilService
        Dim ListaIDAlunos As New Dictionary(Of Integer, List(Of Integer))
        Dim Actual_Cycle As Integer = 1
        Dim Groups As Integer = 1
        Dim IDLIST As New List(Of Integer)

        Dim LFinal As New DALIDENT.IdentAlunoCollection

        Return LFinal

    End Function

#End Region

#Region "CODIGOS POSTAIS"

    ''' <summary>
    ''' Collects the distinct postal-code IDs referenced by the given identity records and loads the
    ''' matching T_Codigos_Postai rows. It uses the same 999-per-batch splitting and merging as the
    ''' student lookup. Records without an Id_Codigo_Postal are ignored.
    ''' </summary>
    Public Function DaListaCodigosPostaisExportar(ByVal LIdent As DALIDENT.IdentAlunoCollection) As DALMISI.T_Codigos_PostaiCollection

        Dim ListaIDCPostal As New Dictionary(Of Integer, List(Of Integer))
        Dim Groups As Integer = 1
        Dim Actual_Cycle As Integer = 1
        Dim IDLIST As New List(Of Integer)
        Dim DTCPostalFinal As New DALMISI.T_Codigos_PostaiCollection

        Dim LIDCPostal As New List(Of Integer)

        For Each idt As DALIDENT.IdentAluno In LIdent
            If idt.Id_Codigo_PostalHasValue Then
                ' LIDCPostal tracks the IDs already seen, so each postal code enters a batch only
                ' once; three students sharing code 5 add 5 only for the first of them.
                If LIDCPostal.Contains(idt.Id_Codigo_Postal) = False Then
                    If Groups = 1000 Then

                        ListaIDCPostal.Add(Actual_Cycle, New List(Of Integer)(IDLIST))
                        Groups = 1
                        Actual_Cycle += 1
                        IDLIST.Clear()
                    End If

                    Groups += 1
                    IDLIST.Add(idt.Id_Codigo_Postal)
                End If

                ' Runs for every record that has a postal code, repeats included; only the
                ' Contains check above decides what goes into a batch.
                LIDCPostal.Add(idt.Id_Codigo_Postal)
            End If
        Next

        ' Adds the final partial batch, even when it is empty.
        ListaIDCPostal.Add(Actual_Cycle, IDLIST)

        For Each idKey As Integer In ListaIDCPostal.Keys
            Dim DTCPostal As New DALMISI.T_Codigos_PostaiCollection
            DTCPostal = DALMISI.DB.Select() _
                                  .From(DALMISI.T_Codigos_Postai.Schema) _
                                  .Where(DALMISI.T_Codigos_Postai.Columns.Id).In(ListaIDCPostal(idKey)) _
                                  .ExecuteAsCollection(Of DALMISI.T_Codigos_PostaiCollection)()
            ' Same merge as in the student lookup: CopyTo while the result is still empty,
            ' AddRange afterwards.
            If DTCPostalFinal.Count = 0 Then
                DTCPostal.CopyTo(DTCPostalFinal)
            Else
                DTCPostalFinal.AddRange(DTCPostal)
            End If

        Next

        Return DTCPostalFinal

    End Function

    ''' <summary>
    ''' Identical in logic and output to DaListaCodigosPostaisExportar; a change made to one is not
    ''' reflected in the other.
    ''' </summary>
    Public Function DaListaCodigosPostaisExportarProfissional(ByVal LIdent As DALIDENT.IdentAlunoCollection) As DALMISI.T_Codigos_PostaiCollection

        Dim ListaIDCPostal As New Dictionary(Of Integer, List(Of Integer))
        Dim Groups As Integer = 1
        Dim Actual_Cycle As Integer = 1
        Dim IDLIST As New List(Of Integer)
        Dim DTCPostalFinal As New DALMISI.T_Codigos_PostaiCollection

        Dim LIDCPostal As New List(Of Integer)

        For Each idt As DALIDENT.IdentAluno In LIdent
            If idt.Id_Codigo_PostalHasValue Then
                If LIDCPostal.Contains(idt.Id_Codigo_Postal) = False Then
                    If Groups = 1000 Then

                        ListaIDCPostal.Add(Actual_Cycle, New List(Of Integer)(IDLIST))
                        Groups = 1
                        Actual_Cycle += 1
                        IDLIST.Clear()
                    End If

                    Groups += 1
                    IDLIST.Add(idt.Id_Codigo_Postal)
                End If

                LIDCPostal.Add(idt.Id_Codigo_Postal)
            End If
        Next

        ListaIDCPostal.Add(Actual_Cycle, IDLIST)

        For Each idKey As Integer In ListaIDCPostal.Keys
            Dim DTCPostal As New DALMISI.T_Codigos_PostaiCollection
            DTCPostal = DALMISI.DB.Select() _
                                  .From(DALMISI.T_Codigos_Postai.Schema) _
                                  .Where(DALMISI.T_Codigos_Postai.Columns.Id).In(ListaIDCPostal(idKey)) _
                                  .ExecuteAsCollection(Of DALMISI.T_Codigos_PostaiCollection)()
            If DTCPostalFinal.Count = 0 Then
                DTCPostal.CopyTo(DTCPostalFinal)
            Else
                DTCPostalFinal.AddRange(DTCPostal)
            End If

        Next

        Return DTCPostalFinal

    End Function

#End Region

#Region "PROFISSIONAL/RECORRENTE"

    ''' <summary>
    ''' Derives the MISI situation code for a professional-course enrolment from its Habilitacao
    ''' record, looked up by enrolment ID, and from its class's Fk_Ano. A course average of 10 or
    ''' more yields 4, and a non-zero average below 10 yields 5. With no Habilitacao, no average or
    ''' an average of 0, the result is 5 when Fk_Ano is 16 and 10 otherwise. Example: an average of
    ''' 9.5 gives 5 in any class, while no record in a class with Fk_Ano 12 gives 10.
    ''' </summary>
    Public Function DaCodMISISituacaoMatriculaConcluiuCurso(ByVal IDMatricula As Integer, ByVal IDTurma As Integer) As Integer

        Dim t As New BriteRix.DAL.Turma(IDTurma)
        ' Loads the Habilitacao by its Fk_Matricula column; IsNew being true means no row matched.
        Dim h As New BriteRix.DAL.Habilitacao(BriteRix.DAL.Habilitacao.Columns.Fk_Matricula, IDMatricula)

        If (h.IsNew) Then
            If t.Fk_Ano = 16 Then
                'Conseguiu no módulo
                Return 5
            Else
                'Está Retido
                Return 10
            End If
        Else

            If h.MediaCursoHasValue Then
                If h.MediaCurso <> 0 Then
                    If h.MediaCurso >= 10 Then
                        'Concluiu
                        Return 4
                    Else
                        'Conseguiu no Módulo
                        Return 5
                    End If
                Else
                    'Está Retido
                    If t.Fk_Ano = 16 Then
                        'Conseguiu no módulo
                        Return 5
                    Else
                        'Está Retido
                        Return 10
                    End If
                End If
            Else
                'Está Retido
                If t.Fk_Ano = 16 Then
                    'Conseguiu no módulo
                    Return 5
                Else
                    'Está Retido
                    Return 10
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Recorrente counterpart, but here the Habilitacao is looked up by the enrolment's student
    ''' rather than by the enrolment. Any positive average returns 4 at once, whatever the class.
    ''' Otherwise only classes with Fk_Ano 16 can return 5, and every other class gives 10.
    ''' </summary>
    Public Function DaCodMISISituacaoMatriculaConcluiuCursoRecorrente(ByVal IDMatricula As Integer, ByVal IDTurma As Integer) As Integer

        ' The enrolment is loaded only to read its Fk_Aluno for the Habilitacao lookup.
        Dim M As New InovarRecorrenteDAL.DAL.Matricula(IDMatricula)
        Dim h As New InovarRecorrenteDAL.DAL.HabilitacoesRecorrente(InovarRecorrenteDAL.DAL.HabilitacoesRecorrente.Columns.Fk_Aluno, M.Fk_Aluno)

        If h.IsNew = False Then
            'Se eu tenho media, então é porque o aluno completou 3 grupos disciplinares com sucesso e... recebeu a avaliação.
            If h.MediaCursoHasValue AndAlso h.MediaCurso > 0 Then
                ' Example: an average of 8 already returns 4 here, where the professional version
                ' would return 5.
                Return 4
            End If
        End If

        Dim t As New InovarRecorrenteDAL.DAL.Turma(IDTurma)
        ' Reached only with no Habilitacao, no average, or an average of 0 or below.
        If t.Fk_Ano = 16 Then
            'Recorrente é igual ao Profissional
            If h.IsNew Then
                Return 5
            Else
                ' After the early return, this branch only sees averages of 0 or below: no average
                ' or an average of 0 gives 10, and a negative average gives 5.
                If h.MediaCursoHasValue Then
                    If h.MediaCurso <> 0 Then
                        If h.MediaCurso >= 10 Then
                            'Concluiu
                            Return 4
                        Else
                            'Conseguiu no Módulo
                            Return 5
                        End If
                    Else
                        'Está Retido
                        Return 10
                    End If
                Else
                    'Está Retido
                    Return 10
                End If
            End If
        Else
            'Está Retido
            Return 10
        End If

    End Function

#End Region

    ''' <summary>
    ''' Maps a basic-education enrolment to a MISI situation code from its level and its
    ''' TransitaExtenso text, falling back to the TransitaAno flag of the enrolment line. When the
    ''' enrolment has no rows it returns Nothing, which this Integer function turns into 0.
    ''' </summary>
    Public Function VerificaAlunoTransitaAno_Basico(ByVal IDMatricula As Integer) As Integer

        ' ISNULL turns a missing TransitaAno into 0 and a missing TransitaExtenso into an empty
        ' string, so the later Boolean conversion and the text match never see DBNull. The join to
        ' LinhaMatricula can yield several distinct rows, and only the first is used.
        Dim DTAlunoMatricula As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " Fk_SituacaoMatricula", _
                                                               "ISNULL(" & DALENSINOBASICO.LinhaMatricula.Columns.TransitaAno & ", 0) TransitaAno", _
                                                               "ISNULL(" & DALENSINOBASICO.Matricula.Columns.TransitaExtenso & ", '') TransitaExtenso", _
                                                               DALENSINOBASICO.Matricula.Columns.AlunoPIEF & " PIEF", _
                                                               DALENSINOBASICO.Matricula.Columns.AlunoComNEE & " NEE", _
                                                               DALENSINOBASICO.Matricula.Columns.Fk_Nivel & " Fk_Nivel") _
                                                           .From(DALENSINOBASICO.Matricula.Schema) _
                                                           .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                                                           .Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).IsEqualTo(IDMatricula) _
                                                           .ExecuteDataSet.Tables(0)

        If DTAlunoMatricula.Rows.Count = 0 Then Return Nothing

        Dim Row As DataRow = DTAlunoMatricula.Rows(0)

        'Só passa se não for PIEF, porque nesse caso é a data que conta, uma vez que os alunos PIEF mudam de ano a meio do ano MISI.
        Dim Nivel As Integer = Row("Fk_Nivel")

        ' Levels in this list return 10 before the pass or fail text is looked at.
        If Lists.IsIn(Nivel, New Integer() {18, 21, 42, 50, 52, 54, 55, 58, 60, 61}) Then
            Return 10
        End If

        ' Membership in this list decides between the final-year outcomes, 4 or 5, and the
        ' continuing outcomes, 2 or 3.
        Dim NiveisUltimoAno As Integer() = {8, 10, 13, 16, 19, 20, 22, 23, 43, 44, 45, 47, 48, 49, 51, 53, 56, 59, 62}

        Dim bTransitaAno As Boolean

        ' The text is upper-cased before matching, so 'Transita' and 'TRANSITA' are treated alike;
        ' an empty text or any other value falls through to the TransitaAno flag.
        Select Case UCase(DataRows.Try(Of String)(Row, "TransitaExtenso", ""))

            Case "TRANSITA"
                'TRANSITA
                If NiveisUltimoAno.Contains(Nivel) = True Then
                    'FORMADO
                    Return 4
                Else
                    'CONITUA
                    Return 2
                End If

            Case "NÃO TRANSITA"
                'NÃO TRANSITA
                If NiveisUltimoAno.Contains(Nivel) = True Then
                    'RETIDO
                    Return 5
                Else
                    'NÃO PASSOU AO PROXIMO ANO
                    Return 3
                End If

            ' APROVADO and NÃO APROVADO give 4 and 5 whatever the level, unlike TRANSITA and NÃO
            ' TRANSITA.
            Case "APROVADO"
                Return 4

            Case "NÃO APROVADO"
                Return 5

            Case "CERTIFICADO ESCOLAR"
                Return 12

            Case "EM PROC. AVALIAÇÃO"
                Return 10

        End Select

        ' TransitaAno arrives as an integer after ISNULL, and any non-zero value converts to True.
        ' Example: level 8 with flag 1 gives 4, and level 7 with flag 0 gives 3.
        bTransitaAno = Row("TransitaAno")

        'ESTE DEPENDE DO ULTIMO ANO E DO TRANSITA
        If NiveisUltimoAno.Contains(Nivel) = True Then
            'FORMADO?
            Return If(bTransitaAno, 4, 5)
        Else
            'PASSOU AO PROXIMO ANO?
            Return If(bTransitaAno, 2, 3)
        End If

    End Function
    ''' <summary>
    ''' PIEF variant of VerificaAlunoTransitaAno_Basico that returns the situation code together
    ''' with the PIEF conclusion date as text. It returns (0, "") when there is no row, when
    ''' TransitaExtenso is blank, or when dataMaxima is given and the conclusion date is missing or
    ''' later than dataMaxima. Otherwise the code is chosen as in the basic version. Because a blank
    ''' text exits early, the TransitaAno fallback at the end is reached only for a non-blank text
    ''' that matches none of the listed values.
    ''' </summary>
    Public Function VerificaAlunoTransitaAno_PIEF(ByVal IDMatricula As Integer, ByVal dataMaxima As String) As Tuple(Of Integer, String)

        Dim UService As New UtilService

        Dim DTAlunoMatricula As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " Fk_SituacaoMatricula", _
                                                               "ISNULL(" & DALENSINOBASICO.LinhaMatricula.Columns.TransitaAno & ", 0) TransitaAno", _
                                                               "ISNULL(" & DALENSINOBASICO.Matricula.Columns.TransitaExtenso & ", '') TransitaExtenso", _
                                                               DALENSINOBASICO.Matricula.Columns.AlunoPIEF & " PIEF", _
                                                               DALENSINOBASICO.Matricula.Columns.AlunoComNEE & " NEE", _
                                                               DALENSINOBASICO.Matricula.Columns.Fk_Nivel & " Fk_Nivel", _
                                                               DALENSINOBASICO.Matricula.Columns.DataConclusaoPIEF & " DataConclusaoPIEF") _
                                                           .From(DALENSINOBASICO.Matricula.Schema) _
                                                           .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                                                           .Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).IsEqualTo(IDMatricula) _
                                                           .ExecuteDataSet.Tables(0)

        ' (0, "") is the result of every early exit in this function.
        If DTAlunoMatricula.Rows.Count = 0 Then Return New Tuple(Of Integer, String)(0, "")

        Dim Row As DataRow = DTAlunoMatricula.Rows(0)

        If Trim(UService.TryGetValue(Of String)(Row("TransitaExtenso"), "")) = "" Then Return New Tuple(Of Integer, String)(0, "")

        'Só passa se não for PIEF, porque nesse caso é a data que conta, uma vez que os alunos PIEF mudam de ano a meio do ano MISI.
        Dim Nivel As Integer = Row("Fk_Nivel")
        ' A missing date defaults to 1 January 1900, which the Year > 1900 test below treats as no
        ' date.
        Dim dataConcPIEF As Date = DataRows.Try(Row, "DataConclusaoPIEF", #01/01/1900#)
        'Uma vez nessa fase, nao importa se ele é PIEF ou se é NEE... Não há certificados de NEE no MISI.
        Dim sDataConclusaoPIEF As String = ""
        If dataConcPIEF.Year > 1900 Then
            ' Formats the date as zero-padded day, month and year; this string goes with every
            ' non-zero code returned below.
            sDataConclusaoPIEF = dataConcPIEF.To_ddmmyyyy_ZeroPadded()
        End If

        ' With an empty dataMaxima the date checks are skipped, and enrolments without a
        ' conclusion date still get a code, paired with an empty date string.
        If dataMaxima <> "" Then
            'Nesse caso, so passa aqui se já tenha sido out... assim, a data, tem que estar zero...
            If (sDataConclusaoPIEF = "") = True Then
                Return New Tuple(Of Integer, String)(0, "")
            End If

            'Aqui, com data preenchida, e uma data menor que a data maxima. Se ele concluiu depois do periodo definido, tb não deve mandar.
            If (dataConcPIEF.Date > UtilService.CDateMinha(dataMaxima).Date) = True Then
                ' Only the dates are compared, so a conclusion on the dataMaxima day itself is
                ' still accepted.
                Return New Tuple(Of Integer, String)(0, "")
            End If
        End If

        ' Same early-10 level list as the basic version, but the date string is still returned
        ' with the code.
        If Lists.IsIn(Nivel, New Integer() {18, 21, 42, 50, 52, 54, 55, 58, 60, 61}) Then Return New Tuple(Of Integer, String)(10, sDataConclusaoPIEF)

        Dim NiveisUltimoAno As Integer() = {8, 10, 13, 16, 19, 20, 22, 23, 43, 44, 45, 47, 48, 49, 51, 53, 56, 59, 62}

        Dim bTransitaAno As Boolean

        ' Same text mapping as the basic version; only the tuple wrapping differs.
        Select Case UCase(DataRows.Try(Of String)(Row, "TransitaExtenso", ""))

            Case "TRANSITA"
                'TRANSITA
                If NiveisUltimoAno.Contains(Nivel) = True Then
                    'FORMADO
                    Return New Tuple(Of Integer, String)(4, sDataConclusaoPIEF)
                Else
                    'CONITUA
                    Return New Tuple(Of Integer, String)(2, sDataConclusaoPIEF)
                End If

            Case "NÃO TRANSITA"
                'NÃO TRANSITA
                If NiveisUltimoAno.Contains(Nivel) = True Then
                    'RETIDO
                    Return New Tuple(Of Integer, String)(5, sDataConclusaoPIEF)
                Else
                    'NÃO PASSOU AO PROXIMO ANO
                    Return New Tuple(Of Integer, String)(3, sDataConclusaoPIEF)
                End If

            Case "APROVADO"
                Return New Tuple(Of Integer, String)(4, sDataConclusaoPIEF)

            Case "NÃO APROVADO"
                Return New Tuple(Of Integer, String)(5, sDataConclusaoPIEF)

            Case "CERTIFICADO ESCOLAR"
                Return New Tuple(Of Integer, String)(12, sDataConclusaoPIEF)

            Case "EM PROC. AVALIAÇÃO"
                Return New Tuple(Of Integer, String)(10, sDataConclusaoPIEF)

        End Select

        ' Same conversion as in the basic version, reached only for non-blank texts that matched
        ' no case above.
        bTransitaAno = Row("TransitaAno")

        'ESTE DEPENDE DO ULTIMO ANO E DO TRANSITA
        If NiveisUltimoAno.Contains(Nivel) = True Then
            'FORMADO?
            Return If(bTransitaAno, New Tuple(Of Integer, String)(4, sDataConclusaoPIEF), New Tuple(Of Integer, String)(5, sDataConclusaoPIEF))
        Else
            'PASSOU AO PROXIMO ANO?
            Return If(bTransitaAno, New Tuple(Of Integer, String)(2, sDataConclusaoPIEF), New Tuple(Of Integer, String)(3, sDataConclusaoPIEF))
        End If

    End Function

End Class
End Namespace
