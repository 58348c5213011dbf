' Works out a secondary-year transition result for an enrolment from each subject's grades in
' years 10, 11 and 12. FillContext must run first. It loads the course matrix, merges the
' enrolment subjects into a copy of the qualification subjects, and counts negatives.
' GetAverbamento then grades every merged subject through CalcularAverbamentoSemExame. From those
' results, CalculaTransicaoDeAno counts the subjects admitted to exam and the failed subjects,
' skipping ignored ones, and passes both counts to MatrizSecArtistico. The instance fields carry
' this state from one call to the next.
Imports InovarDal
Imports MilaLia.Core.Extensions
Imports TalroZo.Core.Extensions
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Extensions.Collections

Namespace CalculoAverbSecundario
Public Class CalculoDeAverbArticulado

    Dim anoMatricula As Anos
    Dim matriz As MatrizSecArtistico
    ''' <summary>
    ''' Set once in FillContext. When it is 2 or less, CalcularAverbamentoSemExame lowers the pass
    ''' mark for non-terminal subjects from 10 to 8.
    ''' </summary>
    Dim numeroNegativas As Integer
    Dim disciplinasDaMatricula As List(Of DTODisciplinasDaMatricula)
    ''' <summary>
    ''' True only for the course codes listed in FillContext. It turns on the all-three-years grade
    ''' check for subject types 23 to 26.
    ''' </summary>
    Dim validaNotasInferiores10 As Boolean

    ''' <summary>
    ''' Built by FillContext and empty when the course has no matrix. GetAverbamento writes each
    ''' entry's Averbamento.
    ''' </summary>
    Dim _disciplinas As List(Of DTODisciplinaDaHabilitacao)
    Public ReadOnly Property disciplinas As List(Of DTODisciplinaDaHabilitacao)
        Get
            Return _disciplinas
        End Get
    End Property

#Region "Averbamento"
    ''' <summary>
    ''' FillContext must have run first. Every subject's Averbamento is overwritten before the
    ''' year-level count, because CalculaTransicaoDeAno reads those values.
    ''' </summary>
    Public Function GetAverbamento() As AverbFinalMatricula

        If matriz Is Nothing Then Return AverbFinalMatricula.NaoTransita

        Dim txt As String = ""

        For Each hbt In _disciplinas
            hbt.Averbamento = CalculaTransicaoDisciplina(hbt.Disciplina)
            txt &= hbt.ToString & vbNewLine
        Next

        Return CalculaTransicaoDeAno()

    End Function
    ''' <summary>
    ''' Returns one line per merged subject, or an empty string when there are none.
    ''' </summary>
    Public Function HabilToString() As String

        Dim txt As String = ""
        For Each hbt In _disciplinas
            txt &= hbt.ToString & vbNewLine
        Next
        Return txt

    End Function
    ''' <summary>
    ''' Carrega os dados do cálculo
    ''' </summary>
    ''' <param name="idAno">Ano do aluno - Curso Regine</param>
    ''' <param name="codigoInternoCurso">Id do Curso</param>
    ''' <param name="disciplinasMatricula">Disciplinas da matricula</param>
    ''' <param name="habilitacoes">Disciplinas da habilitação</param>
    Public Sub FillContext(idAno As Anos, codigoInternoCurso As Integer, disciplinasMatricula As List(Of DTODisciplinasDaMatricula), habilitacoes As List(Of DTODisciplinaDaHabilitacao), idAluno As Integer)
        Me.validaNotasInferiores10 = Lists.IsIn(codigoInternoCurso, 643, 644, 645, 646, 344, 345, 346, 347)
        Me.disciplinasDaMatricula = disciplinasMatricula
        anoMatricula = idAno
        ' When no matrix is found, the subject list is left empty and numeroNegativas keeps its
        ' earlier value.
        matriz = MatrizSecArtistico.CarregaMatrizDoCurso(codigoInternoCurso)

        If matriz Is Nothing Then
            _disciplinas = New List(Of DTODisciplinaDaHabilitacao)
            Exit Sub
        End If

        ' Both lists are passed to the matrix before the merge and the negative count, and both of
        ' those steps query the matrix.
        matriz.AdicionaOfertaEscolaCurso(habilitacoes, idAluno)
        matriz.AdicionaOfertaEscolaCurso(disciplinasDaMatricula)
        _disciplinas = FundeHabilitacoesComMatricula(habilitacoes)
        ' Must come after _disciplinas is assigned, because the count reads it.
        numeroNegativas = ContaNumeroNegativas()
    End Sub
#End Region
    ''' <summary>
    ''' Calcula o averbamento da matricula.
    ''' </summary>
    ''' <returns>Averbamento da matricula</returns>
    Private Function CalculaTransicaoDeAno() As AverbFinalMatricula

        ' Disciplinas da situação 8 e complemento não contabilizam para o averbamento da matricula
        Dim disciplinasIgnoradas As IEnumerable(Of DTODisciplina) = From x In disciplinasDaMatricula
                                                                     Where x.Complemento Or x.IDSituacao = 8
                                                                     Select x.Disciplina

        ' These fixed subjects are added to the ignored set regardless of the enrolment.
        disciplinasIgnoradas = disciplinasIgnoradas.Union({New DTODisciplina(12, 0, 7)})
        disciplinasIgnoradas = disciplinasIgnoradas.Union({New DTODisciplina(12, 0, 27)})
        disciplinasIgnoradas = disciplinasIgnoradas.Union({New DTODisciplina(11, 0, 3)})
        disciplinasIgnoradas = disciplinasIgnoradas.Union({New DTODisciplina(1006, 0, 7)})
        disciplinasIgnoradas = disciplinasIgnoradas.Union({New DTODisciplina(1006, 0, 0)})
        disciplinasIgnoradas = disciplinasIgnoradas.Union({New DTODisciplina(1006, 0, 27)})

        ' Outside year 12, enrolment subjects that the matrix does not offer for this year are
        ' also left out of the counts.
        If anoMatricula <> Anos.Doze Then
            disciplinasIgnoradas = disciplinasIgnoradas.Union((From x In disciplinasDaMatricula Where Not matriz.DisciplinaOferecida(x.Disciplina, anoMatricula) Select x.Disciplina))
        End If

        ' Only non-ignored subjects are counted. NaoAprovado and NaoProgride both count as failed,
        ' so 2 AdmitidoExame entries and 1 NaoProgride entry are passed on as (year, 2, 1).
        Dim qtdAdmitidosAExame = _disciplinas.Where(Function(n) Not disciplinasIgnoradas.Contains(n.Disciplina)).Where(Function(z) z.Averbamento = Averbamentos.AdmitidoExame).Count
        Dim qtdReprovadas = _disciplinas.Where(Function(n) Not disciplinasIgnoradas.Contains(n.Disciplina)).Where(Function(z) {Averbamentos.NaoAprovado, Averbamentos.NaoProgride}.Contains(z.Averbamento)).Count

        Return MatrizSecArtistico.CalculaAverbamentoMatricula(anoMatricula, qtdAdmitidosAExame, qtdReprovadas)

    End Function

    ''' <summary>
    ''' Grades the first merged entry equal to the given subject, so with duplicate subjects that
    ''' first entry is graded every time.
    ''' </summary>
    Private Function CalculaTransicaoDisciplina(disciplina As DTODisciplina) As Integer

        Dim dHabil = _disciplinas.Find(Function(x) x.Disciplina = disciplina)
        Return CalcularAverbamentoSemExame(dHabil)

    End Function


    ''' <summary>
    ''' A non-numeric grade gives False and a zero gives True. Missing years are stored as "0" by
    ''' the merge, so they pass this check: "9" gives False, while "9.5" and "0" give True.
    ''' </summary>
    Private Function TemNotaSuperior9(notaStr As String) As Boolean
        If Not IsNumeric(notaStr) Then
            Return False
        End If

        Dim notaFloat = CDbl(notaStr)
        If notaFloat = 0 Then
            Return True
        End If

        Return (notaFloat > 9)
    End Function

    ''' <summary>
    ''' The rules run in order and the first match decides the result: the three-year check, the
    ''' external exam above 9, a final grade above 9 or "E", two negatives in a row, the
    ''' current-year grade, and finally the CIF for terminal subjects.
    ''' </summary>
    Private Function CalcularAverbamentoSemExame(dHabil As DTODisciplinaDaHabilitacao) As Integer
        Dim disciplinaTerminal As Boolean = matriz.DisciplinaTerminal(dHabil.Disciplina, anoMatricula)

        'Controla o caso da mudança regulamentar das disciplinas trienais
        If disciplinaTerminal AndAlso validaNotasInferiores10 AndAlso Lists.IsIn(dHabil.Disciplina.IDTipo, 23, 24, 25, 26) Then
            ' For example, grades 12, 8 and 14 fail on the 8. The result is NaoProgride and the
            ' CIF and final grade are cleared.
            If Not TemNotaSuperior9(dHabil.Nota10) OrElse Not TemNotaSuperior9(dHabil.Nota11) OrElse Not TemNotaSuperior9(dHabil.Nota12) Then
                dHabil.CIF = 0
                dHabil.NotaFinal = ""
                Return Averbamentos.NaoProgride
            End If
        End If

        ' Existiu AE? Se sim averbamento = exame
        If dHabil.ExameExterno > 9 Then Return Averbamentos.Exame

        ' Nota final superior a 9
        If IsNumeric(dHabil.NotaFinal) AndAlso CDbl(dHabil.NotaFinal) > 9 Then Return Averbamentos.Exame
        ' Nota final 'E'
        If Not IsNumeric(dHabil.NotaFinal) AndAlso {"E", "E)"}.Contains(dHabil.NotaFinal) Then Return Averbamentos.Exame

        ' Duas negativas seguidas = Averbamento de chumbo
        If TemDuasNegativasSeguidas(dHabil) Then Return If(disciplinaTerminal, Averbamentos.NaoProgride, Averbamentos.NaoAprovado)

        ' For example, 2 negatives give a minimum of 8, while 3 negatives keep it at 10.
        Dim minimo As Integer = 10 : If Me.numeroNegativas <= 2 Then minimo = 8

        ' Só grava o CIF para o ano final de cada disciplina
        Dim nt As String
        ' The indexer picks the grade for the enrolment year (Nota10, Nota11 or Nota12).
        nt = dHabil(anoMatricula)

        ' A non-numeric current-year grade sends a terminal subject to exam and lets a
        ' non-terminal subject transit.
        If Not IsNumeric(nt) Then Return If(disciplinaTerminal, Averbamentos.Exame, Averbamentos.Transita)

        Dim notaInt As Integer = CInt(nt)

        ' With a grade of 9, the subject transits when the minimum is 8 and is NaoAprovado when
        ' the minimum is 10.
        If Not disciplinaTerminal Then Return If(notaInt >= minimo, Averbamentos.Transita, Averbamentos.NaoAprovado)

        ' A terminal subject with a grade below 8 fails before any CIF is computed.
        If notaInt < 8 Then Return Averbamentos.NaoProgride

        ' Calcula o CIF da Disciplina
        Dim anos As Integer = matriz.DaListaAnosDisciplina(dHabil.Disciplina).Count
        ' The CIF is computed from the three year grades and the number of years the matrix lists
        ' for the subject. It is stored as both the CIF and the final grade, and only a value
        ' above 9 goes to exam.
        Dim cifDoAluno As Double = MatrizSecCH.CalculaCIFDaDisciplina(dHabil.Nota10, dHabil.Nota11, dHabil.Nota12, 0, anos)
        dHabil.CIF = cifDoAluno
        dHabil.NotaFinal = cifDoAluno
        If cifDoAluno > 9 Then Return Averbamentos.Exame

        Return Averbamentos.NaoProgride

    End Function
    ''' <summary>
    ''' Indica se a disciplina tem duas negativas seguidas
    ''' </summary>
    Private Shared Function TemDuasNegativasSeguidas(dHabil As DTODisciplinaDaHabilitacao) As Boolean

        Dim negativa10 As Boolean = DisciplinaNegativa(dHabil.Nota10)
        Dim negativa11 As Boolean = DisciplinaNegativa(dHabil.Nota11)
        Dim negativa12 As Boolean = DisciplinaNegativa(dHabil.Nota12)

        ' Grades 8, 12 and 7 have no consecutive pair, so the result is False. Grades 8 and 9 in
        ' years 10 and 11 give True.
        Dim duasNegativasSeguidas As Boolean = (negativa10 And negativa11) Or (negativa11 And negativa12)
        Return duasNegativasSeguidas

    End Function
    ''' <summary>
    ''' Verifica se uma disciplina é negativa.
    ''' </summary>
    ''' <param name="nota">Nota a ser verificada.</param>
    ''' <returns>true se a disciplina é negativa, false caso contrário</returns>
    Private Shared Function DisciplinaNegativa(nota As String) As Boolean

        ' Only grades strictly between 0 and 10 are negative. The "0" stored for missing years
        ' never counts.
        Return IsNumeric(nota) AndAlso CDbl(nota) < 10 AndAlso CDbl(nota) > 0

    End Function

    ''' <summary>
    ''' Cria a lista de todas as disciplinas da habilitação e da matricula
    ''' </summary>
    ''' <param name="disciplinasHabil">Lista com todas as disciplinas da habilitação</param>
    ''' <returns>Lista total de disciplinas</returns>
    Private Function FundeHabilitacoesComMatricula(disciplinasHabil As List(Of DTODisciplinaDaHabilitacao)) As List(Of DTODisciplinaDaHabilitacao)

        Dim hbtns = MilaLia.Core.Extensions.Objects.DeepClone(disciplinasHabil)

        Dim uSrv As New GLOBAL_.UtilService

        ' Funde com as disciplinas da matricula as faltantes da HC
        For Each matricula In disciplinasDaMatricula

            ' A subject found only on the enrolment is added with its Nota3P in the slot for the
            ' enrolment year. The other years are left empty, the CIF is 0 and the final grade is
            ' "0".
            If hbtns.Find(Function(x) x.Disciplina = matricula.Disciplina) Is Nothing Then

                Dim exameNacional As Integer = 0
                Dim exameInterno As Integer = 0
                ' When NotaExameExterno is set, the exam grade goes into the exameInterno
                ' argument; otherwise it goes into exameNacional.
                If matricula.NotaExameExterno Then
                    exameInterno = matricula.NotaExame
                Else
                    exameNacional = matricula.NotaExame
                End If

                hbtns.Add(New DTODisciplinaDaHabilitacao(matricula.Disciplina,
                    If(anoMatricula = Anos.Dez, matricula.Nota3P, ""),
                    If(anoMatricula = Anos.Onze, matricula.Nota3P, ""),
                    If(anoMatricula = Anos.Doze, matricula.Nota3P, ""),
                    0,
                    "0",
                    exameNacional, exameInterno, False, False, matricula.ID_LMN))

            Else

                ' Subjects that exist in both lists are updated only for situations 1 and 8.
                If {1, 8}.Contains(matricula.IDSituacao) Then

                    Select Case anoMatricula

                        Case Anos.Dez
                            hbtns.Find(Function(x) x.Disciplina = matricula.Disciplina).Nota10 = matricula.Nota3P

                        Case Anos.Onze
                            hbtns.Find(Function(x) x.Disciplina = matricula.Disciplina).Nota11 = matricula.Nota3P

                        Case Anos.Doze
                            hbtns.Find(Function(x) x.Disciplina = matricula.Disciplina).Nota12 = matricula.Nota3P

                    End Select

                    ' A current-year grade of 8 or more sets the IdLMN and recomputes the CIF. The
                    ' final grade is replaced only when the new CIF is above 9.
                    If uSrv.CInteger(matricula.Nota3P) >= 8 Then

                        hbtns.Find(Function(x) x.Disciplina = matricula.Disciplina).IdLMN = matricula.ID_LMN
                        Dim anos As Integer = matriz.DaListaAnosDisciplina(matricula.Disciplina).Count
                        hbtns.Find(Function(x) x.Disciplina = matricula.Disciplina).CIF = MatrizSecCH.CalculaCIFDaDisciplina(hbtns.Find(Function(x) x.Disciplina = matricula.Disciplina).Nota10, hbtns.Find(Function(x) x.Disciplina = matricula.Disciplina).Nota11, hbtns.Find(Function(x) x.Disciplina = matricula.Disciplina).Nota12, 0, anos)
                        If hbtns.Find(Function(x) x.Disciplina = matricula.Disciplina).CIF > 9 Then
                            hbtns.Find(Function(x) x.Disciplina = matricula.Disciplina).NotaFinal = hbtns.Find(Function(x) x.Disciplina = matricula.Disciplina).CIF
                        End If
                    End If

                End If
            End If
        Next

        ' Empty year grades become "0". TemNotaSuperior9 then treats them as passing and
        ' DisciplinaNegativa as not negative.
        hbtns.ForEach(Sub(x) x.Nota10 = If(x.Nota10 = "", "0", x.Nota10))
        hbtns.ForEach(Sub(x) x.Nota11 = If(x.Nota11 = "", "0", x.Nota11))
        hbtns.ForEach(Sub(x) x.Nota12 = If(x.Nota12 = "", "0", x.Nota12))

        Return hbtns

    End Function

    Private Function ContaNumeroNegativas() As Integer
        ' Conta o numero de insucessos validos para habilitacao
        Dim cif As Integer = (From x In _disciplinas Where matriz.DisciplinaOferecida(x.Disciplina, anoMatricula) AndAlso IsNumeric(x(anoMatricula)) AndAlso CInt(x(anoMatricula)) < 10 AndAlso x.CIF = 0).Count
        ' Adds offered subjects whose CIF falls in Between(1, 9). The two counts cannot overlap,
        ' because the first requires a CIF of 0.
        Dim cifNew As Integer = (From x In _disciplinas Where matriz.DisciplinaOferecida(x.Disciplina, anoMatricula) AndAlso x.CIF.Between(1, 9)).Count
        Return cif + cifNew
    End Function

    Public Shared Function VerificaCursoAnoNasCondicoesDeHCA(idCurso As Integer, idAno As Integer) As Boolean

        ' Depends only on idAno, so idCurso has no effect on the result.
        Return idAno = 16

    End Function

    Public Shared Function GetStructureHCA(idCurso As Integer) As DTODisciplinasTurma

        ' Reads the curricular-matrix rows for subject 216 in the given course.
        Dim mtz = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.Tables.MatrizCurricular).
            Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(216).
            And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso).
            ExecuteAsCollection(Of DALENSINOBASICO.MatrizCurricularCollection)()

        Dim dsc As New DALENSINOBASICO.Disciplina(216)
        ' Returns Nothing when the course has no such row. Otherwise the first row supplies the
        ' IDs and order, the subject supplies the names, and the remaining DTO fields are zero or
        ' empty.
        If Not mtz.Any Then Return Nothing

        Dim mt = mtz.FirstOrDefault
        Return New DTODisciplinasTurma(mt.Fk_Disciplina, 0, mt.Pk_MatrizCurricular, 0, 0, dsc.NomeExtenso, dsc.NomeReduzido, mt.Ordem, "", 0, 0, 0.0, False, "", 0, False, 0, 0.0)

    End Function

End Class
End Namespace
