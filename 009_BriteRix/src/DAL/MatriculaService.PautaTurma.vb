' Writes enrollments (Matricula), their per-subject lines (LinhaMatricula) and per-module lines
' (LinhaMatriculaModulo) from rows of a class roster, and answers enrollment lookups through DB
' queries. Each roster row carries, for subject n, a column OCLMn holding two '#'-separated ids
' (offer id, then enrollment line id), a Tn column with the shift number and an Sn column with the
' situation id. Saves must follow a fixed order: the Matricula is saved before its lines, and each
' line is saved before its module lines, because each child takes its parent's key. The loaded
' DataSet is passed through GravaPautaTurmaDataSet to GravaPautaTurma, while
' GravaPautaTurmaNovaTurma builds fresh enrollments copied from each student's previous one.
Namespace DAL
   Partial Public Class MatriculaService

      ''' <summary>
      ''' Grava uma matricula feita de acordo com o mapa inicial de matricula e a turma
      ''' </summary>
      ''' <param name="rs">linha a processar</param>
      ''' <param name="IDTurma">ID da Turma</param>
      ''' <param name="AnoLectivo">Ano Lectivo</param>
      ''' <param name="NumeroDisciplinas">Número de disciplinas</param>
      ''' <param name="MatriculaActiva">Se True a matrícula fica activa com a data de matrícula com a data do dia     False fica desactivada com a data de 30/08 do ano lectivo em questão</param>
      ''' <param name="Utilizador">Utilizador que está a inserir para efeitios de log</param>
      Public Function GravaMatriculaAlunoNaTurma(ByVal rs As DataRow, ByVal IDTurma As Integer, ByVal AnoLectivo As Integer, ByVal NumeroDisciplinas As Integer, ByVal MatriculaActiva As Boolean, ByVal Utilizador As String) As Integer

         ' Only A(1), the enrollment line id of the first subject, is used here, to find an
         ' existing enrollment; a value without '#' makes A(1) throw.
         Dim A() As String = Split(CStr(rs.Item("OCLM1")), "#")
         Dim AlunoNovo As Boolean = False
         '###########################################################################
         'verifica se o aluno está ou não matriculado
         Dim IDMatricula As Integer = 0
         ' The class supplies its own school year and its FSE export flag, both used only when a
         ' new enrollment is created.
         Dim T As New Turma(IDTurma)
         ' A line id of 0 normally matches no row, leaving IDMatricula at 0; if several rows came
         ' back, the last one would win.
         Dim DS As DataSet = DB.Select(LinhaMatricula.Columns.Fk_Matricula).From(LinhaMatricula.Schema).Where(LinhaMatricula.Columns.Pk_LinhaMatricula).IsEqualTo(CInt(A(1))).ExecuteDataSet
         For Each R As DataRow In DS.Tables(0).Rows
            IDMatricula = CInt(R.Item(LinhaMatricula.Columns.Fk_Matricula))
         Next

         ' The student is found by the "Processo" number, not by a key, and I1 is needed even when
         ' the enrollment is already known, for the return value.
         Dim I1 As New BriteRix.DALIDENT.IdentAluno(BriteRix.DALIDENT.IdentAluno.Columns.NumeroProcesso, CInt(rs.Item("Processo")))
         ' Fallback for a roster row with no saved line: look for the student's enrollment in this
         ' class.
         If IDMatricula = 0 Then
            IDMatricula = Me.DaIDMatriculaAluno(I1.Pk_IdentAluno, IDTurma)
         End If

         Dim M As New Matricula(IDMatricula)

         ' Defaults apply only to a new enrollment; an existing one keeps its date, flags and
         ' averbamento, and only its order number changes below.
         If IDMatricula = 0 Then
            AlunoNovo = True
            M.Fk_Aluno = I1.Pk_IdentAluno
            M.EncarregadoEducacao = 0
            M.Despacho50_2005 = 0
            M.MatriculaActiva = MatriculaActiva
            ' An active enrollment gets today's date and MISI export only when the class belongs
            ' to the requested AnoLectivo; otherwise it is dated 30-08 of the class's year, marked
            ' not for export, yet still active if MatriculaActiva was True.
            If MatriculaActiva And T.AnoLectivo = AnoLectivo Then
               M.DataMatricula = DateTime.Now.Date
               M.ExportarMISI = True
            Else
               M.DataMatricula = UtilService.CDateMinha("30-08-" & T.AnoLectivo)
               M.ExportarMISI = False
            End If
            If T.ExportarFSEHasValue Then
               M.ExportarParaFSE = T.ExportarFSE
            Else
               M.ExportarParaFSE = False
            End If
         End If
         ' The order number in the class is written for both new and existing enrollments.
         M.NumeroOrdemTurma = rs.Item("NumeroOrdemTurma")
         ' The user name is cut to its first 50 characters. The save must come here, before the
         ' loop, because every line reads M.Pk_Matricula.
         M.Save(Mid(Utilizador, 1, 50))

         '###########################################################################
         Dim NumeroDisciplina As Integer
         Dim Disciplina As String
         Dim Turno As String
         Dim LM As LinhaMatricula
         'ciclo por número de disciplinas
         For NumeroDisciplina = 1 To NumeroDisciplinas
            Disciplina = "T" & NumeroDisciplina
            Turno = "S" & NumeroDisciplina
            Dim CampoOBJCurricular As String = "OCLM" & NumeroDisciplina
            Dim B() As String = Split(CStr(rs.Item(CampoOBJCurricular)), "#")
            ' B(0) is the curricular offer id and B(1) the existing line id; when B(1) matches no
            ' row the object is new, which the IsNew test below relies on.
            LM = New LinhaMatricula(CInt(B(1)))
            LM.Fk_Matricula = M.Pk_Matricula
            ' The shift is resolved from the offer id and the shift number in column Tn, so
            ' changing Tn moves the student to another shift of the same offer.
            LM.Fk_OfertaTurno = DaIdOfertaTurno(CInt(B(0)), CInt(rs.Item(Disciplina)))
            LM.Fk_SituacaoMatricula = CInt(rs.Item(Turno))
            ' Only new lines get a zero final grade, so re-saving a roster never erases an
            ' existing grade.
            If LM.IsNew Then
               LM.ClassificacaoFinal = 0
            End If
            LM.Save(Mid(Utilizador, 1, 50))
            '############################################################################
            'Grava Linha Matrícula Módulo
            If AlunoNovo Or CInt(B(1)) = 0 Then
               Dim DSDM As DataSet = DB.Select(DistribuicaoModulo.Columns.Pk_DistribuicaoModulo).From(DistribuicaoModulo.Schema).Where(DistribuicaoModulo.Columns.Fk_OfertaCurricular).IsEqualTo(CInt(B(0))).ExecuteDataSet
               For Each R As DataRow In DSDM.Tables(0).Rows
                  Dim LNM As New LinhaMatriculaModulo(0)
                  LNM.Fk_LinhaMatricula = LM.Pk_LinhaMatricula
                  LNM.Fk_DistribuicaoModulo = CInt(R.Item(DistribuicaoModulo.Columns.Pk_DistribuicaoModulo))
                  LNM.ProvaRecuperacao = False
                  LNM.NotaPorEquivalencia = False
                  LNM.Nota = 0
                  LNM.Save(Mid(Utilizador, 1, 50))
               Next
            End If
         Next

         ' A non-zero return means a new enrollment was created for that student; 0 means an
         ' existing one was updated.
         If AlunoNovo Then
            Return I1.Pk_IdentAluno
         Else
            Return 0
         End If

      End Function

      ''' <summary>
      ''' Converts each roster row into a DTOPautadaTurma and hands the whole list to
      ''' GravaPautaTurma in one call.
      ''' </summary>
      Public Sub GravaPautaTurmaDataSet(ByVal IDTurma As Integer, ByVal AnoLectivo As Integer, ByVal DSPauta As DataSet, ByVal NumeroDisciplinas As Integer, ByVal Utilizador As String)
         Dim Listagem As New List(Of BriteRix.DALDTOs.DTOPautadaTurma)
         For Each DR As DataRow In DSPauta.Tables(0).Rows
            ' Positional mapping: columns 0–1 as integers, 2–3 as strings, 4–44 as integers, 45–64
            ' as strings, so the first table must have at least 65 columns in that order; a DBNull
            ' cell makes CInt or CStr throw and stops the import.
            Listagem.Add(New BriteRix.DALDTOs.DTOPautadaTurma(CInt(DR(0)), CInt(DR(1)), CStr(DR(2)), CStr(DR(3)), CInt(DR(4)), CInt(DR(5)), CInt(DR(6)), CInt(DR(7)), CInt(DR(8)), CInt(DR(9)), CInt(DR(10)), CInt(DR(11)), CInt(DR(12)), CInt(DR(13)), _
             CInt(DR(14)), CInt(DR(15)), CInt(DR(16)), CInt(DR(17)), CInt(DR(18)), CInt(DR(19)), CInt(DR(20)), CInt(DR(21)), CInt(DR(22)), CInt(DR(23)), CInt(DR(24)), CInt(DR(25)), CInt(DR(26)), CInt(DR(27)), CInt(DR(28)), CInt(DR(29)), CInt(DR(30)), CInt(DR(31)), CInt(DR(32)), CInt(DR(33)), CInt(DR(34)), CInt(DR(35)), _
             CInt(DR(36)), CInt(DR(37)), CInt(DR(38)), CInt(DR(39)), CInt(DR(40)), CInt(DR(41)), CInt(DR(42)), CInt(DR(43)), CInt(DR(44)), CStr(DR(45)), CStr(DR(46)), CStr(DR(47)), CStr(DR(48)), CStr(DR(49)), CStr(DR(50)), CStr(DR(51)), _
             CStr(DR(52)), CStr(DR(53)), CStr(DR(54)), CStr(DR(55)), CStr(DR(56)), CStr(DR(57)), CStr(DR(58)), CStr(DR(59)), CStr(DR(60)), CStr(DR(61)), CStr(DR(62)), CStr(DR(63)), CStr(DR(64))))
         Next
         Me.GravaPautaTurma(IDTurma, AnoLectivo, Listagem, NumeroDisciplinas, Utilizador)

      End Sub

      ''' <summary>
      ''' Cria novas matrículas a partir das matrículas anteriores dos alunos da pauta
      ''' </summary>
      ''' <param name="DSPauta">Dados carregados para o validadador</param>
      ''' <param name="NumeroDisciplinas">Número de disciplinas que o curso tem</param>
      ''' <param name="UtilizadorLOG">Utilizador para LOG</param>
      Public Sub GravaPautaTurmaNovaTurma(ByVal DSPauta As DataSet, ByVal NumeroDisciplinas As Integer, ByVal UtilizadorLOG As String)

         ' One CursoService serves every row for its subject lookups.
         Dim CS As New CursoService
         Dim IDLinhaMatricula As Integer
         For Each rs As DataRow In DSPauta.Tables(0).Rows
            'verifica se existe id de matricula
            Dim A() As String = Split(CStr(rs.Item("OCLM1")), "#")
#Region " Vai à matrícula anterior procurar o Módulo "
            Dim AlunoNovo As Boolean = False
            Dim IDMatriculaAnterior As Integer = 0
            ' Start from the first subject's line; it leads to the previous enrollment.
            IDLinhaMatricula = CInt(A(1))

            If IDLinhaMatricula = 0 Then
               'se linha de matrícula tiver 0 então
               'vai procurar nos outros campos a linha de matrícula, por exemplo caso seja um aluno mudança de par
               Dim ContCampoOCLM As Integer
               ' When the first subject has no line, columns OCLM2 to OCLM20 are searched in order
               ' and the first non-zero line id is taken, so the table must contain all twenty
               ' columns in this case.
               For ContCampoOCLM = 2 To 20
                  Dim A1() As String = Split(CStr(rs.Item("OCLM" & ContCampoOCLM & "")), "#")
                  If CInt(A1(1)) <> 0 Then
                     IDLinhaMatricula = CInt(A1(1))
                     Exit For
                  End If
               Next
            End If

            Dim DS As DataSet
            ' A row whose twenty line ids are all 0 is skipped entirely: no enrollment is created
            ' for it.
            If IDLinhaMatricula <> 0 Then
               DS = DB.Select(LinhaMatricula.Columns.Fk_Matricula).From(LinhaMatricula.Schema).Where(LinhaMatricula.Columns.Pk_LinhaMatricula).IsEqualTo(IDLinhaMatricula).ExecuteDataSet
               For Each R As DataRow In DS.Tables(0).Rows
                  IDMatriculaAnterior = CInt(R.Item(LinhaMatricula.Columns.Fk_Matricula))
               Next
               ' AlunoNovo is always True inside this branch, so module lines are always created
               ' below.
               AlunoNovo = True
#End Region

               ' The previous enrollment's code decides how subject situations are carried over in
               ' the loop below.
               Dim CodigoMatriculaAM_TR As Integer = VerificaAlunoAM_TR(IDMatriculaAnterior)
               Dim MAnt As New Matricula(IDMatriculaAnterior)

#Region "A Linha Matrícula Anterior não será alterada com o averbamento de AM_TR apenas internamente coloca um novo averbamento"
               'insere uma nova matrícula
               Dim M As New Matricula
               ' The new enrollment copies the previous one; only the date, active flag, MISI
               ' export and averbamento are reset, so the previous enrollment is left unchanged.
               M.CopyFrom(MAnt)
               M.DataMatricula = DateTime.Now.Date
               M.MatriculaActiva = True
               M.ExportarMISI = True
               M.Fk_Averbamento = 0
               M.Save(UtilizadorLOG)
#End Region

               '############## Cria nova Linha Matrícula e grava dados baseado no procedimento Antigo
               '##### Disciplina, N_Tur, Sit_Fim e Cpregr
               Dim NumeroDisciplina As Integer
               Dim Disciplina As String
               Dim Turno As String
               ' Each subject gets a brand-new line; lines of the previous enrollment are read but
               ' never modified.
               For NumeroDisciplina = 1 To NumeroDisciplinas
                  Disciplina = "T" & NumeroDisciplina
                  Turno = "S" & NumeroDisciplina
                  Dim CampoOBJCurricular As String = "OCLM" & NumeroDisciplina
                  Dim B() As String = Split(CStr(rs.Item(CampoOBJCurricular)), "#")
                  'Cria uma nova linha de matrícula
                  Dim LNNOVA As New LinhaMatricula
#Region " Grava a linha de matrícula com uma visão de merge, verifica anteriormente se já existe uma linha"

                  'procura se tem resultado final mesmo que seja inserido
                  Dim CodigoMatriculaAM_TRAM As Integer = 0
                  Dim IDDisc As Integer = 0
                  ' With code 2 or 3 every subject inherits that code; otherwise each subject
                  ' looks up its own situation in the previous enrollment, for example 0 when it
                  ' had no line there.
                  If CodigoMatriculaAM_TR = 2 Or CodigoMatriculaAM_TR = 3 Then
                     CodigoMatriculaAM_TRAM = CodigoMatriculaAM_TR
                  Else
                     IDDisc = CS.DaIDDisciplinaPelaOfertaCurricular(CInt(B(0)))
                     CodigoMatriculaAM_TRAM = DaIDSituacaoMatriculaPelaMatriculaDisciplina(IDMatriculaAnterior, IDDisc, 0)
                  End If

                  'A classificação final não é copiada

                  Dim TemResultadoFinaldoAlunoAntes As String = ""
                  ' Any situation above 1 also brings the previous line's situation date; IDDisc
                  ' is looked up here only if the branch above did not compute it.
                  If CodigoMatriculaAM_TRAM > 1 Then
                     'se existir resultado final então vai buscar data de situação para por no novo averbamento
                     If IDDisc = 0 Then
                        IDDisc = CS.DaIDDisciplinaPelaOfertaCurricular(CInt(B(0)))
                     End If
                     Dim ID_LinhaMatriculaAnterior As Integer = DaIDLinhaMatriculaPelaMatriculaDisciplina(IDMatriculaAnterior, IDDisc)
                     Dim LMAntAM_TR As New LinhaMatricula(ID_LinhaMatriculaAnterior)
                     If LMAntAM_TR.DataSituacaoHasValue Then
                        ' The date travels as a short date string and is parsed back with
                        ' CDateMinha below; an empty string means no date is written.
                        TemResultadoFinaldoAlunoAntes = LMAntAM_TR.DataSituacao.ToShortDateString
                     End If
                  End If
                  LNNOVA.Fk_Matricula = M.Pk_Matricula
                  LNNOVA.Fk_OfertaTurno = DaIdOfertaTurno(CInt(B(0)), CInt(rs.Item(Disciplina)))
                  ' A situation of 0 becomes 1, so a subject absent from the previous enrollment
                  ' starts with situation 1.
                  LNNOVA.Fk_SituacaoMatricula = IIf(CodigoMatriculaAM_TRAM = 0, 1, CodigoMatriculaAM_TRAM)
                  If TemResultadoFinaldoAlunoAntes <> "" Then
                     LNNOVA.DataSituacao = UtilService.CDateMinha(TemResultadoFinaldoAlunoAntes)
                  End If
                  ' Final grades are never copied; every new line starts at 0.
                  LNNOVA.ClassificacaoFinal = 0
                  LNNOVA.Save(UtilizadorLOG)
#End Region

                  '############################################################################
                  'Grava Linha Matrícula Módulo
                  If AlunoNovo Then
                     Dim DSDM As DataSet = DB.Select(DistribuicaoModulo.Columns.Pk_DistribuicaoModulo).From(DistribuicaoModulo.Schema).Where(DistribuicaoModulo.Columns.Fk_OfertaCurricular).IsEqualTo(CInt(B(0))).ExecuteDataSet
                     For Each R As DataRow In DSDM.Tables(0).Rows
                        Dim LNM As New LinhaMatriculaModulo(0)
                        LNM.Fk_LinhaMatricula = LNNOVA.Pk_LinhaMatricula
                        LNM.Fk_DistribuicaoModulo = CInt(R.Item(DistribuicaoModulo.Columns.Pk_DistribuicaoModulo))
                        LNM.ProvaRecuperacao = False
                        LNM.NotaPorEquivalencia = False
                        LNM.Nota = 0
                        LNM.Save(UtilizadorLOG)
                     Next
                  End If
               Next
            End If
         Next
      End Sub

      ''' <summary>
      ''' Devolve os dados da matrícula da turma
      ''' </summary>
      ''' <param name="PK_Aluno">ID do Aluno</param>
      ''' <param name="AnoLectivo">Ano Lectivo a pesquisar</param>
      ''' <returns>List(Of Integer) 0=IDTurma, 1=IDMatricula, 2=IDCurso</returns>
      Public Function DaDadosMatriculaAluno(ByVal PK_Aluno As Integer, ByVal AnoLectivo As Integer, ByVal IDTurma As Integer) As List(Of Integer)
         ' The result is a flat list in triples: IDTurma, IDMatricula, IDCurso.
         Dim R As New List(Of Integer)
         Dim DS As New DataSet
         Dim DR As DataRow
         ' Grouping by class, enrollment, course, student and year collapses the many line and
         ' shift rows into one row per distinct enrollment.
         DS = DB.Select(New SubSonic.Aggregate(Turma.Pk_TurmaColumn, "IDTurma", SubSonic.AggregateFunction.GroupBy), _
                                     New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", SubSonic.AggregateFunction.GroupBy), _
                                     New SubSonic.Aggregate(MatrizCurricular.Fk_CursoColumn, "IDCurso", SubSonic.AggregateFunction.GroupBy), _
                                     New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, SubSonic.AggregateFunction.GroupBy), _
                                     New SubSonic.Aggregate(Turma.AnoLectivoColumn, SubSonic.AggregateFunction.GroupBy)) _
                                     .From(Turma.Schema) _
                                     .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                                     .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                     .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                     .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                     .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                                     .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                                     .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(PK_Aluno) _
                                     .And(Turma.Columns.Pk_Turma).IsEqualTo(IDTurma) _
                                     .And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet
         ' If the student has more than one enrollment in the class, each adds a triple, so
         ' callers reading indexes 0–2 get the first one.
         For Each DR In DS.Tables(0).Rows
            R.Add(CInt(DR("IDTurma")))
            R.Add(CInt(DR("IDMatricula")))
            R.Add(CInt(DR("IDCurso")))
         Next
         ' With nothing found in this class and year, the search drops the class filter and looks
         ' only at earlier school years.
         If R.Count = 0 Then
            'procura o último curso que o aluno frequentou na turma, provavelmente trata-se de um aluno que já está no 3 ano
            'e que pode ter saído da escola por tempo indeterminado
            DS = DB.Select(New SubSonic.Aggregate(Turma.Pk_TurmaColumn, "IDTurma", SubSonic.AggregateFunction.GroupBy), _
                                        New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", SubSonic.AggregateFunction.GroupBy), _
                                        New SubSonic.Aggregate(MatrizCurricular.Fk_CursoColumn, "IDCurso", SubSonic.AggregateFunction.GroupBy), _
                                        New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, SubSonic.AggregateFunction.GroupBy), _
                                        New SubSonic.Aggregate(Turma.AnoLectivoColumn, SubSonic.AggregateFunction.GroupBy)) _
                                        .From(Turma.Schema) _
                                        .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                                        .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                        .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                                        .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                                        .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(PK_Aluno) _
                                        .And(Turma.Columns.AnoLectivo).IsLessThan(AnoLectivo).OrderDesc(Turma.Columns.AnoLectivo).ExecuteDataSet
            ' Rows are sorted by year descending, so the first row is the student's most recent
            ' earlier year; the list stays empty if there is none.
            If DS.Tables(0).Rows.Count <> 0 Then
               DR = DS.Tables(0).Rows(0)
               R.Add(CInt(DR("IDTurma")))
               R.Add(CInt(DR("IDMatricula")))
               R.Add(CInt(DR("IDCurso")))
            End If
         End If
         Return R
      End Function

      ''' <summary>
      ''' Returns the situation id whose abbreviation matches Tipo and that is linked to the given
      ''' teaching level, or 0 if none matches.
      ''' </summary>
      Public Function DaIDSituacaoMatricula(ByVal NivelEnsino As Integer, ByVal Tipo As String) As Integer
         Dim DS As DataSet
         Dim DR As DataRow
         Dim R As Integer = 0
         ' Tipo goes straight into LIKE, so any wildcards it contains take effect; with several
         ' matches the last row read wins.
         DS = DB.Select(SituacaoMatricula.Columns.Pk_SituacaoMatricula) _
             .From(SituacaoMatricula.Schema) _
             .InnerJoin(SituacaoMatriculaNivelEnsino.Fk_SituacaoMatriculaColumn, SituacaoMatricula.Pk_SituacaoMatriculaColumn) _
             .Where(SituacaoMatriculaNivelEnsino.Columns.Fk_NivelEnsino).IsEqualTo(NivelEnsino) _
             .And(SituacaoMatricula.Columns.Abreviatura).Like(Tipo) _
             .ExecuteDataSet
         For Each DR In DS.Tables(0).Rows
            R = CInt(DR(SituacaoMatricula.Columns.Pk_SituacaoMatricula))
         Next
         Return R
      End Function

      ''' <summary>
      ''' Returns the highest Ordem of module IDModulo across offers of the same school and the same
      ''' course offer number as IDOfertaCurricular, or 0 if none.
      ''' </summary>
      Private Function DaMaiorOrdemModulo3Anos(ByVal IDOfertaCurricular As Integer, ByVal IDModulo As Integer) As Integer
         Dim DS As DataSet
         Dim R As Integer = 0
         ' The nested subqueries pick the offers in the same school as the given offer whose
         ' classes share its class's NumeroOfertaCurso; grouping by module and offer yields one
         ' maximum per offer.
         DS = DB.Select(New SubSonic.Aggregate(DistribuicaoModulo.OrdemColumn, "OrdemModulo", SubSonic.AggregateFunction.Max), _
                        New SubSonic.Aggregate(DistribuicaoModulo.Fk_ModuloCurricularColumn, SubSonic.AggregateFunction.GroupBy), _
                        New SubSonic.Aggregate(DistribuicaoModulo.Fk_OfertaCurricularColumn, SubSonic.AggregateFunction.GroupBy)) _
             .From(DistribuicaoModulo.Schema) _
             .Where(DistribuicaoModulo.Columns.Fk_ModuloCurricular).IsEqualTo(IDModulo) _
             .And(DistribuicaoModulo.Columns.Fk_OfertaCurricular) _
             .In(DB.Select(OfertaCurricular.Columns.Pk_OfertaCurricular) _
             .From(OfertaCurricular.Schema) _
             .Where(OfertaCurricular.Columns.Fk_Escola) _
             .In(DB.Select(OfertaCurricular.Columns.Fk_Escola) _
             .From(OfertaCurricular.Schema) _
             .Where(OfertaCurricular.Columns.Pk_OfertaCurricular) _
             .IsEqualTo(IDOfertaCurricular)) _
             .And(OfertaCurricular.Columns.Fk_Turma) _
             .In(DB.Select(Turma.Columns.Pk_Turma) _
             .From(Turma.Schema) _
             .Where(Turma.Columns.NumeroOfertaCurso) _
             .In(DB.Select(Turma.Columns.NumeroOfertaCurso) _
             .From(Turma.Schema) _
             .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
             .Where(OfertaCurricular.Columns.Pk_OfertaCurricular).IsEqualTo(IDOfertaCurricular)))) _
             .OrderDesc("OrdemModulo") _
             .ExecuteDataSet
         ' Sorting by OrdemModulo descending makes the first row the highest order across all
         ' those offers.
         If DS.Tables(0).Rows.Count <> 0 Then
            R = CInt(DS.Tables(0).Rows(0)(0))
         End If
         Return R
      End Function

   End Class
End Namespace
