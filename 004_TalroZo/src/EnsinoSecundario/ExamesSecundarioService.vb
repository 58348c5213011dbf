' Builds the fixed-width exam export lines for secondary pupils and provides the lookups around
' it: which classes and pupils are subject to exams, which disciplines a class examines, and the
' per-year internal exam number stored for a pupil. ExpDisciplina walks each pupil and first
' settles an identity field from the pupil's document or stored internal number. For every
' enrolment row it then gathers earlier-year grades from the identification database, a
' DisciplinaENE code and a completion year, and appends one line. GetAnoLetivoFimDisciplina
' supplies the completion year for Cursos9128 courses, and CarregaNInterno, GuardaNInterno and
' GetStudentName read and write the same NumeroInternoENE records that ExpDisciplina reads.
' Enrolments and classes are queried on the Basico connection, pupils and earlier grades on Ident.
Imports CeC_Encoding
Imports i9.relatorios.consulta.Badis
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.IdentOrmModel
Imports InovarDal.DataAcessFactorys
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Utilizadores.Data
Imports TalroZo.DALDTOs
Imports TalroZo.E360
Imports TalroZo.EnsinoArtistico
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports SubSonic

Namespace EnsinoSecundario


    Partial Public Class ExamesSecundarioService


#Region "BUILDERS"

        ''' <summary>
        '''     Exporta uma lista de alunos de exame para Disciplinas
        ''' </summary>
        ''' <param name="lista"></param>
        ''' <param name="anoLectivo">ano Lectivo Seleccionado</param>
        ''' <returns></returns>
        Public Function ExpDisciplina(ByVal lista As List(Of DTOAlunosParaExame), ByVal anoLectivo As Integer,
                                      ByVal expAlunosTR As Boolean) As List(Of String)
            ' Accumulates one string per exported enrolment row; a pupil with no qualifying rows
            ' contributes nothing.
            Dim expo As List(Of String) = New List(Of String)

            Dim svcUT As GLOBAL_.UtilService = New GLOBAL_.UtilService()


            Dim strSql As String = "SELECT * FROM D_TabelaAvaliacaoQuantitativaQualitativa WHERE Fk_TipoAvaliacao IN (5, 2)"
            Dim dtCorrespondenciaDisciplinas As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strSql, SQL.EmptyParam)

            ' Maps a discipline type to further types treated as equivalent; used below to widen
            ' the type filter when looking up earlier grades.
            Dim dic As Dictionary(Of Integer, List(Of Integer)) = ArtisticoServiceNew.CorrespondenciaTipoDisciplinaArtistico()

            For Each ex As DTOAlunosParaExame In lista
                ' Identity data is loaded per pupil, so each pupil costs at least one extra round
                ' trip besides the per-row queries below.
                Dim aluno As IdentAluno = New IdentAluno(ex.PK_Aluno)

                'BI Vazio; Código da Escola Vazio; Sub-programa Vazio
                Dim strBI As String = Strings.Left("", 9).PadLeft(9, " ")
                Dim strEscola As String = Strings.Left("", 4).PadRight(4, " ")
                ' The document-type field defaults to '1' and is set to a blank for the types that
                ' export no number.
                Dim strTipoDoc As String = Strings.Left("1", 1).PadRight(1, " ")

                ' The identity field is at most 8 characters of the document, left-padded to 9;
                ' e.g. '12 345 678 9' loses its spaces, is cut to '12345678' and becomes '
                ' 12345678'. An empty document leaves the field as 9 blanks.
                Select Case aluno.Id_TipoDocIdent
                    'BI
                    Case 1
                        If aluno.OutroDocIdent.Trim().Replace(" ", "") <> "" Then _
                            strBI = Strings.Left(aluno.OutroDocIdent.Trim().Replace(" ", "") _
                                    , 8).PadLeft(9, " ")

                    ' Visa and citizen-card types export a blank number and a blank type.
                    Case 2 'Visto
                        strBI = Strings.Left("", 8).PadLeft(9, " ")
                        strTipoDoc = " "
                    Case 3 'Cartao de Cidadao 
                        strBI = Strings.Left("", 8).PadLeft(9, " ")
                        strTipoDoc = " "
                    ' Type 5 takes the first 8 cleaned characters as the number and, when the
                    ' cleaned text is longer than 8, its last 4 characters into strEscola.
                    Case 5 'Numero de Processo
                        If aluno.OutroDocIdent <> "" Then
                            strBI =
                                Strings.Left(aluno.OutroDocIdent.Trim().Replace(" ", "") _
                                    , 8).PadLeft(9, " ")
                            If aluno.OutroDocIdent.Trim().Replace(" ", "").Length > 8 Then
                                strEscola =
                                    Strings.Right(aluno.OutroDocIdent.Trim().Replace(" ", "") _
                                        , 4).PadRight(4, " ")
                            End If
                        End If
                    ' Type 9 sets the type field to '9' even when the document text is empty.
                    Case 9 'Numero Interno
                        strTipoDoc = Strings.Left("9", 1).PadRight(1, " ")
                        If aluno.OutroDocIdent.Trim().Replace(" ", "") <> "" Then _
                            strBI = Strings.Left(aluno.OutroDocIdent.Trim().Replace(" ", "") _
                                    , 8).PadLeft(9, " ")
                    Case Else 'outro documento
                        strTipoDoc = " "

                End Select


                'Caso seja de Numero Interno vamos ao ENE descobrir o n interno de Exame para aquele ano lectivo
                If aluno.Id_TipoDocIdent <> 5 Then
                    ' For every type except 5, a stored internal number for this pupil and school
                    ' year overrides whatever was set above and forces the type to '9'; type 5
                    ' never consults this table.
                    Dim nEne As NumeroInternoENE =
                            DALENSINOBASICO.DB.Select().From(NumeroInternoENE.Schema).
                                Where(NumeroInternoENE.Columns.AnoLectivo).
                                IsEqualTo(anoLectivo).And(NumeroInternoENE.Columns.Fk_Aluno).IsEqualTo(ex.PK_Aluno).
                                ExecuteSingle(Of NumeroInternoENE)()

                    If Not nEne Is Nothing Then
                        strBI = Strings.Left(nEne.Codigo, 8).PadLeft(9, " ")
                        strTipoDoc = "9"
                    End If
                End If


                'String de Ano de Conclusao
                Dim strAnoCon As String = ""
                Dim idAno As Integer = 0

                If ex.Ano = "12º Ano" Then
                    idAno = 16
                Else
                    idAno = 15
                End If


                ' Enrolment lines with their term grade for the pupil in the given year, excluding
                ' situation 7; when expAlunosTR is False a further situation filter is appended.
                ' Each row yields at most one export line.
                strSql = "select FK_Ano, FK_Disciplina, FK_GrupoOpcaoDisciplinar, FK_Curso, Fk_TipoDisciplina, Nota3P, ComplementoCurricular, FK_SituacaoMatricula, codigo_interno "
                strSql += "from M_Matricula "
                strSql += "join M_LinhaMatricula on PK_Matricula = FK_Matricula "
                strSql += "join M_LinhaMatriculaNotas on pk_linhamatricula = fk_linhamatricula "
                strSql += "join M_OfertaTurno on FK_OfertaTurno = PK_OfertaTurno "
                strSql += "join M_OfertaCurricular oc on FK_OfertaCurricular = PK_OfertaCurricular "
                strSql += "join M_Turma on oc.FK_Turma = PK_Turma "
                strSql += "join C_MatrizCurricular on FK_MatrizCurricular = PK_MatrizCurricular "
                strSql += "left join C_CorrespondenciaTipoDisciplinasSecundario c on PK_MatrizCurricular = c.fk_matrizcurricular "
                strSql += "join C_Curso cc on FK_Curso = PK_Curso "
                strSql += "where FK_Aluno = @PK_Aluno And anoLectivo = @anoLectivo and FK_SituacaoMatricula <> 7 "
                If Not expAlunosTR Then
                    strSql += " and FK_SituacaoDaMatricula <> 3"
                End If

                Dim dtDisciplinas As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strSql, SQL.Parameter("PK_Aluno", ex.PK_Aluno), SQL.Parameter("anoLectivo", anoLectivo))
                For Each row As DataRow In dtDisciplinas.Rows

                    Dim idAnoMatricula As Integer = DataRows.Try(row, "Fk_Ano", 0)
                    Dim idDisciplina As Integer = DataRows.Try(row, "Fk_Disciplina", 0)
                    Dim idGrupo As Integer = DataRows.Try(row, "FK_GrupoOpcaoDisciplinar", 0)
                    Dim idCurso As Integer = DataRows.Try(row, "FK_Curso", 0)
                    Dim codigoCurso As Integer = DataRows.Try(row, "codigo_interno", 0)
                    Dim idTipoDisciplina As Integer = DataRows.Try(row, "FK_TipoDisciplina", 0)
                    Dim nota3P As String = DataRows.Try(Of String)(row, "Nota3P", "")
                    Dim complemento As Boolean = DataRows.Try(Of Boolean)(row, "ComplementoCurricular", False)
                    Dim idSituacaoMatricula As Integer = DataRows.Try(row, "FK_SituacaoMatricula", 0)
                    ' An absent term grade is exported as ' 0'.
                    If nota3P = "" Then nota3P = " 0"

                    ' Disciplines 9 and 11 are never exported.
                    If {9, 11}.Contains(idDisciplina) Then Continue For

                    Dim anosQueDisciplinaNaoTem As List(Of Integer) = _
                        New SecundarioService().DaListaAnosQueDisciplinaNaoTem(idCurso, idDisciplina, idTipoDisciplina)

                    ' Completion year defaults to school year plus one, as 4 characters; a year-15
                    ' row whose discipline is still offered in year 16 gets plus two. E.g. school
                    ' year N, enrolment year 15, 16 not in the missing-years list: N+2.
                    strAnoCon = Strings.Left((anoLectivo + 1).ToString(), 4).PadRight(4, " ")
                    If idAnoMatricula = 15 AndAlso Not anosQueDisciplinaNaoTem.Contains(16) Then
                        strAnoCon = Strings.Left((anoLectivo + 2).ToString(), 4).PadRight(4, " ")
                    End If

                    ' se não for EXT.EDUCAÇÃO
                    Dim listaTiposDisciplinas As New List(Of Integer) From {idTipoDisciplina}

                    ' The row's own type is always first; equivalent types from dic are appended
                    ' so earlier grades recorded under a related type still match.
                    If dic.ContainsKey(idTipoDisciplina) Then
                        listaTiposDisciplinas.AddRange(dic.Item(idTipoDisciplina))
                    End If

                    Dim dtHabSec As DataRow = Nothing

                    'Busca de Notas
                    If idTipoDisciplina <> 0 Then
                        ' Only active qualifications for the same pupil, discipline and option
                        ' group (a null group counts as 0) are considered, and only the first
                        ' returned row is used.
                        strSql =
                            "SELECT Pk_HabilitacoesSecundarioNotas, Nota10Ano, Nota11Ano FROM D_HabilitacoesSecundario" _
                            & " JOIN D_HabilitacoesSecundarioNotas ON PK_HabilitacoesSecundario = FK_HabilitacoesSecundario " _
                            & "WHERE FK_Aluno = @PK_Aluno AND FK_Disciplina = @idDisciplina " _
                            & "And FK_TipoDisciplina in (" & String.Join(", ", listaTiposDisciplinas) & ") " _
                            & "And ISNULL(FK_GrupoOpcaoDisciplinar, 0) = @idGrupo " _
                            & "And " & DALIDENT.HabilitacoesSecundario.Columns.Activo & " <> 0"

                        Dim dtHabilitacoes As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, strSql,
                                                  SQL.Parameter("PK_Aluno", ex.PK_Aluno),
                                                  SQL.Parameter("idDisciplina", idDisciplina),
                                                  SQL.Parameter("idTipo", idTipoDisciplina),
                                                  SQL.Parameter("idGrupo", idGrupo))

                        If dtHabilitacoes.Rows.Count > 0 Then dtHabSec = dtHabilitacoes.Rows(0)

                    End If

                    'Caso não encontre, e a linha de matricula for de ext educação, tenta buscar por idDisciplina e idGrupo apenas,
                    'pois o tipo de ext.educação vai contra a paridade na restante legislação
                    If idTipoDisciplina = 0 AndAlso dtHabSec Is Nothing Then
                        ' A row with type 0 cannot match by type, so this lookup drops that
                        ' filter; a hit supplies the type and curriculum, and codigoCurso is
                        ' recomputed, which changes the DisciplinaENE lookup, the grade-slot
                        ' pattern and the artistic check below.
                        strSql = "SELECT Pk_HabilitacoesSecundarioNotas, Nota10Ano, Nota11Ano, Fk_TipoDisciplina, Fk_Curriculo FROM D_HabilitacoesSecundario" _
                                  & " JOIN D_HabilitacoesSecundarioNotas ON PK_HabilitacoesSecundario = FK_HabilitacoesSecundario " _
                                  & "WHERE FK_Aluno = @PK_Aluno AND FK_Disciplina = @idDisciplina " _
                                  & "And ISNULL(FK_GrupoOpcaoDisciplinar, 0) = @idGrupo " _
                                  & "And " & DALIDENT.HabilitacoesSecundario.Columns.Activo & " <> 0"

                        Dim dtHabilitacoes As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, strSql,
                                                  SQL.Parameter("PK_Aluno", ex.PK_Aluno),
                                                  SQL.Parameter("idDisciplina", idDisciplina),
                                                  SQL.Parameter("idGrupo", idGrupo))

                        If dtHabilitacoes.Rows.Count > 0 Then dtHabSec = dtHabilitacoes.Rows(0)

                        If Not dtHabSec Is Nothing Then
                            idTipoDisciplina = DataRows.Try(dtHabSec, "Fk_TipoDisciplina", 0)
                            idCurso = DataRows.Try(dtHabSec, "Fk_Curriculo", 0)
                            codigoCurso = EnsinoBasico.CurriculosService.GetCodigoInternoCurso(idCurso)
                        End If
                    End If


                    'Cursos do 9128
                    If Not dtHabSec Is Nothing Then
                        Dim pkHabSecNotas As Integer = DataRows.Try(dtHabSec, "Pk_HabilitacoesSecundarioNotas", 0)
                        ' For courses recognised by Cursos9128, the completion year is recomputed
                        ' from the years in the qualification's distribution; with no distribution
                        ' record the default above stands.
                        If Cursos9128.IsCurso9128(codigoCurso) Then
                            Dim habSec As HabSecundarioDistribuicacao = HabSecundarioDistribuicaoFactory.GetByIdHabilitacaoSecundarioNotas(pkHabSecNotas)

                            If Not habSec Is Nothing Then
                                strAnoCon = GetAnoLetivoFimDisciplina(idAnoMatricula, anoLectivo, habSec.GetListaIdAno()).PadRight(4, " ")
                            End If

                        End If

                    End If

                    ' Each grade slot is 2 characters; a blank pair means no grade for that year.
                    Dim strNota10 As String = "  "
                    Dim strNota11 As String = "  "
                    Dim strNota12 As String = "  "
                    Dim strNotaAcesso As String = "  "


                    'Nº Anos que disciplina não tem(este determina o nº de A's ou 0's nas notas
                    Dim anos As List(Of Integer) = _
                        New SecundarioService().DaListaAnosQueDisciplinaNaoTem(idCurso, idDisciplina, idTipoDisciplina)
                    ' Recomputed because the fallback above may have changed idCurso and
                    ' idTipoDisciplina. The count of missing years picks which slots start as '
                    ' 0': none missing fills 10, 11 and 12; one fills 10 and 11; two fills only
                    ' 12; any other count leaves all blank. Real grades below may overwrite these.
                    Select Case anos.Count
                        Case 0
                            strNota10 = " 0"
                            strNota11 = " 0"
                            strNota12 = " 0"

                        Case 1
                            strNota10 = " 0"
                            strNota11 = " 0"

                        Case 2
                            strNota12 = " 0"
                    End Select

                    Dim idDisciplinaSC As String = "   "

                    ''verifica se é disciplina EXTRACURRICULAR EXTERNA
                    If idDisciplina = 12 Then
                        idDisciplinaSC = "N046"
                    Else ''vai á tabela de disciplinas

                        ' The code is looked up by discipline and option group, adding the type
                        ' filter only when the group is non-zero. With no match the row is skipped
                        ' and nothing is added for it.
                        Dim dsc As SqlQuery = DALENSINOBASICO.DB.Select().From(DisciplinaENE.Schema) _
                            .Where(DisciplinaENE.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                            .And(DisciplinaENE.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(idGrupo)

                        If idGrupo <> 0 Then
                            dsc.And(DisciplinaENE.Columns.Fk_TipoDisciplina).IsEqualTo(idTipoDisciplina)
                        End If

                        Dim discEne As DisciplinaENE = dsc.ExecuteSingle(Of DisciplinaENE)()
                        If discEne Is Nothing Then
                            Continue For
                        End If
                        idDisciplinaSC = discEne.Codigo
                    End If

                    ' Earlier-year grades fill the slots before the enrolment year: a year-15 row
                    ' takes Nota10Ano, a year-16 row takes Nota10Ano and Nota11Ano. Values are cut
                    ' or right-padded to 2, e.g. '9' becomes '9 '; a missing column falls back to
                    ' ' 0'.
                    If Not dtHabSec Is Nothing Then
                        If idAnoMatricula = 15 Then
                            strNota10 =
                                Strings.Left(DataRows.Try(Of String)(dtHabSec, "Nota10Ano", " 0"), 2).PadRight(2, " ")
                        ElseIf idAnoMatricula = 16 Then
                            strNota10 =
                                Strings.Left(DataRows.Try(Of String)(dtHabSec, "Nota10Ano", " 0"), 2).PadRight(2, " ")
                            strNota11 =
                                Strings.Left(DataRows.Try(Of String)(dtHabSec, "Nota11Ano", " 0"), 2).PadRight(2, " ")
                        End If
                    End If

                    ' The term grade goes into the slot after the history: year 15 into the 11
                    ' slot, year 16 into the 12 slot; other years keep the pattern set above.
                    If idAnoMatricula = 15 Then
                        strNota11 = Strings.Left(nota3P, 2).PadRight(2, " ")
                    ElseIf idAnoMatricula = 16 Then
                        strNota12 = Strings.Left(nota3P, 2).PadRight(2, " ")
                    End If

                    ' These remaining fields are exported as fixed-width blanks.
                    Dim strEscGanhoPela As String = "  "
                    Dim strAnoCon2 = "   "
                    Dim strNotaPerd As String = "   "
                    Dim strFlagEstado As String = "  "
                    Dim strSiglaPI As String = "  "

                    ' In artistic courses, code N118 is exported as N120 with the 10 slot blank,
                    ' the 11 slot taken from the qualification and the term grade placed as above.
                    If CodigosCursoSecundario.IsArtistico(codigoCurso) Then
                        'Caso seja disciplina da FIGU para olhar só do 11ºAno em diante
                        If idDisciplinaSC = "N118" Then
                            idDisciplinaSC = "N120"
                            strNota10 = "  "
                            strNota11 = " 0"
                            strNota12 = " 0"

                            If Not dtHabSec Is Nothing Then
                                strNota11 = Strings.Left(DataRows.Try(Of String)(dtHabSec, "Nota11Ano", " 0"), 2).PadRight(2, " ")
                            End If

                            If idAnoMatricula = 15 Then
                                strNota11 = Strings.Left(nota3P, 2).PadRight(2, " ")
                            ElseIf idAnoMatricula = 16 Then
                                strNota12 = Strings.Left(nota3P, 2).PadRight(2, " ")
                            End If

                        End If

                    End If

                    ' Situation 2 flags 'AM' and 4 flags 'EF'; any other leaves two blanks.
                    If idSituacaoMatricula = 2 Then strFlagEstado = "AM" Else If idSituacaoMatricula = 4 Then strFlagEstado = "EF"

                    Dim strComp As String = "N"
                    If complemento = True Then strComp = "S"

                    ' Field order and widths: identity 9, document type 1, discipline code,
                    ' completion year 4, four 2-character grades (10, 11, 12, access), flag 2,
                    ' then 2, 3, 3 and 2 blank characters, and 'S' or 'N' for the curricular
                    ' complement. Line length follows the code, which is 'N046' or whatever
                    ' DisciplinaENE holds.
                    expo.Add(
                        strBI & strTipoDoc & idDisciplinaSC & strAnoCon & strNota10 & strNota11 &
                        strNota12 & strNotaAcesso & strFlagEstado & strEscGanhoPela & strAnoCon2 & strNotaPerd &
                        strSiglaPI & strComp)
                Next
            Next

            Return expo
        End Function

        ''' <summary>
        ''' Completion year = start year + (highest offered year − enrolment year) + 1. E.g.
        ''' enrolment year 15, offered years {15, 16, 17}, start year N: 17 − 15 = 2, giving N+3.
        ''' Max on an empty sequence throws InvalidOperationException, so at least one year must be
        ''' passed.
        ''' </summary>
        Public Function GetAnoLetivoFimDisciplina(anoMatricula As Integer, anoLetivoInicio As Integer, anosOfertaDisciplina As IEnumerable(Of Integer)) As String
            Dim anoMaximo = anosOfertaDisciplina.Max()
            Dim diferencaAnoMaximoDaDisciplina = anoMaximo - anoMatricula
            Dim anoLetivoAlteracao = anoLetivoInicio + diferencaAnoMaximoDaDisciplina

            Return $"{anoLetivoAlteracao + 1}"
        End Function

        ''' <summary>
        ''' Carrega Numero Interno de Exame do Ensino Secundario para 
        ''' Exportação de ficheiros
        ''' </summary>
        ''' <param name="idAluno"></param>
        ''' <param name="anolectivo"></param>
        ''' <returns></returns>
        Public Function CarregaNInterno(ByVal idAluno As Integer, ByVal anolectivo As Integer) As NumeroInternoENE
            ' Matches by school year and pupil; when none exists a new, unsaved entity is returned
            ' instead of Nothing.
            Dim n As NumeroInternoENE =
                    DALENSINOBASICO.DB.Select().From(NumeroInternoENE.Schema).
                        Where(NumeroInternoENE.Columns.AnoLectivo).
                        IsEqualTo(anolectivo).And(NumeroInternoENE.Columns.Fk_Aluno).IsEqualTo(idAluno).
                        ExecuteSingle(Of NumeroInternoENE)()

            If n Is Nothing Then Return New NumeroInternoENE
            Return n
        End Function

        ''' <summary>
        ''' Gravação de Numero Interno de Exame do Ensino Secundario para
        ''' Os alunos que não tenham BI
        ''' </summary>
        ''' <param name="n"></param>
        ''' <param name="user"></param>
        ''' <param name="ip"></param>
        Public Sub GuardaNInterno(ByVal n As NumeroInternoENE, ByVal user As String, ByVal ip As String)
            ' Loads the record by the key carried on n and copies code, pupil and year onto it
            ' before saving, so only those three fields are taken from n. The save runs with an
            ' audit context built from user and ip.
            Dim nQuery As NumeroInternoENE = New NumeroInternoENE(n.Pk_NumeroInternoEnes)
            nQuery.Codigo = n.Codigo
            nQuery.Fk_Aluno = n.Fk_Aluno
            nQuery.AnoLectivo = n.AnoLectivo
            nQuery.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))
        End Sub

        Public Function GetStudentName(internalCode As String, schoolYear As Integer) As String
            ' Reverse lookup from internal code plus school year to pupil; an unknown code yields
            ' an empty string rather than Nothing.
            Dim nQuery As NumeroInternoENE =
                DALENSINOBASICO.DB.Select().From(NumeroInternoENE.Schema).Where(NumeroInternoENE.Columns.Codigo).IsEqualTo(
                internalCode).And(NumeroInternoENE.Columns.AnoLectivo).IsEqualTo(schoolYear).ExecuteSingle(Of NumeroInternoENE)()

            If nQuery Is Nothing Then Return ""
            Dim ident As IdentAluno = New IdentAluno(nQuery.Fk_Aluno)

            Dim svcUt As GLOBAL_.UtilService = New GLOBAL_.UtilService()
            Return svcUt.TryGetValue(Of String)(ident.Nome, "")
        End Function


#End Region


#Region "METODOS AUXILIARES"
        ''' <summary>
        ''' Devolve as Turmas de 10 º ou 12º Ano
        ''' </summary>
        ''' <param name="anoLectivo"></param>
        ''' <returns></returns>
        Public Function DaTurmasSujeitasAExames(anoLectivo As Integer) As List(Of Turma)
            ' Classes of the given school year whose year id is 15 or 16.
            Return DALENSINOBASICO.DB.Select().From(Turma.Schema).Where(Turma.Columns.AnoLectivo) _
                .IsEqualTo(anoLectivo).And(Turma.Columns.Fk_Ano).In(15, 16) _
                .ExecuteAsCollection(Of TurmaCollection)().GetList()
        End Function

        ''' <summary>
        ''' Escolhe os alunos de uma turma que são sujeitos a exame
        ''' </summary>
        ''' <param name="idTurma"></param>
        ''' <returns></returns>
        Public Function DaListaAlunosTurmaParaExame(idTurma As Integer) As List(Of DTOAlunoParaExame)
            Dim alunos As New List(Of DTOAlunoParaExame)

            ' Distinct enrolment, pupil and course-code rows for the class; a pupil with more than
            ' one enrolment in it yields more than one DTO below.
            Dim dt As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & Matricula.Columns.Pk_Matricula, Matricula.Columns.Fk_Aluno,
                                      Curso.Columns.Codigo_Interno) _
                .From(OfertaCurricular.Schema) _
                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).ExecuteDataSet().Tables(0)

            Dim idsAluno As List(Of Integer) = dt.Distinct(Of Integer)(Matricula.Columns.Fk_Aluno)
            ' All pupils are loaded in one query and matched in memory; each pupil id from the
            ' enrolments is expected to have an IdentAluno row, as the Find result is used without
            ' a check.
            Dim identsAluno As List(Of IdentAluno) =
                    DALIDENT.DB.Select().From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).In(
                        idsAluno).ExecuteAsCollection(Of IdentAlunoCollection)().GetList()

            For Each row As DataRow In dt.Rows
                Dim idMatricula As Integer = row.Item(Matricula.Columns.Pk_Matricula)
                Dim idAluno As Integer = row.Item(Matricula.Columns.Fk_Aluno)
                Dim codigoCurso As Integer = DataRows.Try(row, Curso.Columns.Codigo_Interno, 0)
                Dim sigla As String = ""

                ' Paired course codes share an abbreviation; any other code leaves it empty.
                Select Case codigoCurso
                    Case 200, 278
                        sigla = "CT"
                    Case 201, 279
                        sigla = "CS"
                    Case 202, 280
                        sigla = "LH"
                    Case 203, 281
                        sigla = "AV"
                End Select

                Dim aluno = identsAluno.Find(Function(findId) findId.Pk_IdentAluno = idAluno)
                alunos.Add(New DTOAlunoParaExame(idAluno, aluno.NumeroProcesso.ToString(), aluno.Nome,
                                                 idMatricula, sigla))
            Next

            Return alunos
        End Function

        ''' <summary>
        ''' Escolhe os alunos que estiveram na escola em qualquer ano,mas não frequentam 10 ou 12
        ''' </summary>
        ''' <param name="anoLectivo"></param>
        ''' <returns></returns>
        Public Function DaListaAlunosExternosParaExame(anoLectivo As Integer) As List(Of DTOAlunoParaExame)
            Dim alunos As New List(Of DTOAlunoParaExame)

            ' Pupils enrolled in year-15 or year-16 classes of this school year; these are the
            ' internal pupils excluded below.
            Dim dt As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno) _
                .From(OfertaCurricular.Schema) _
                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                .Where(Turma.Columns.Fk_Ano).In(15, 16).And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                .ExecuteDataSet().Tables(0)

            Dim idsAluno As List(Of Integer) = dt.Distinct(Of Integer)(Matricula.Columns.Fk_Aluno)

            ' Externals are pupils with an exam record for the year who are not in that enrolled
            ' set.
            Dim examesAluno As ExameSecundarioCollection = DALENSINOBASICO.DB.Select().From(ExameSecundario.Schema) _
                .Where(ExameSecundario.Columns.Fk_Aluno).NotIn(idsAluno).And(ExameSecundario.Columns.AnoLectivo).
                IsEqualTo(anoLectivo).ExecuteAsCollection(Of ExameSecundarioCollection)()

            Dim idsAlunoExterno As IEnumerable(Of Integer) =
                    examesAluno.Distinct(Of Integer)(ExameSecundario.Columns.Fk_Aluno)

            Dim identsAluno As List(Of IdentAluno) =
                    DALIDENT.DB.Select().From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).In(
                        idsAlunoExterno).ExecuteAsCollection(Of IdentAlunoCollection)().GetList()


            ' External DTOs carry enrolment id 0 and no abbreviation.
            For Each idAluno As Integer In idsAlunoExterno
                Dim aluno As IdentAluno = identsAluno.Find(Function(findId) findId.Pk_IdentAluno = idAluno)
                alunos.Add(New DTOAlunoParaExame(aluno.Pk_IdentAluno, aluno.NumeroProcesso.ToString(),
                                                 aluno.Nome, 0, ""))
            Next

            Return alunos
        End Function

        ''' <summary>
        '''     Devolve uma lista de Disciplinas sujeitas a exame de uma determinada turma
        ''' </summary>
        ''' <param name="idTurma"></param>
        ''' <returns></returns>
        Public Function DaListaDisciplinasTurmasSujeitasExame(idTurma As Integer) As List(Of String)
            Dim lista As List(Of String) = New List(Of String)
            Dim t = New Turma(idTurma)

            ' Classes below year 15 return an empty list without querying.
            If (t.Fk_Ano < 15) Then Return lista

            ' The select and joins are built by SubSonic; the WHERE clause is appended as text,
            ' with the class passed as a parameter.
            Dim sqlDisc As String = DALENSINOBASICO.DB.Select(Disciplina.Columns.NomeExtenso) _
                .From(MatrizCurricular.Schema) _
                .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                .InnerJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn,
                           MatrizCurricular.Pk_MatrizCurricularColumn) _
                .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                .BuildSqlStatement() & " Where  " & OfertaCurricular.Columns.Fk_Turma & " = @idTurma"

            ' Year 15 keeps type 4 or discipline 185; any other year from 16 up keeps type 3 or
            ' discipline 168.
            If t.Fk_Ano = 15 Then ''Turmas de 10ºAno
                sqlDisc &= " And  ( " & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & "  = 4 " _
                               & " Or " & MatrizCurricular.Columns.Fk_Disciplina & " =  185) "
            Else
                sqlDisc &= " And  ( " & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " = 3" _
                          & " Or " & MatrizCurricular.Columns.Fk_Disciplina & "  = 168 ) " ''CT
            End If

            Dim tab As DataTable =
                    SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlDisc, SQL.Parameter("idTurma", idTurma))

            ' Names repeated through several offers or type rows collapse to one each.
            Return _
                tab.Distinct(Of String)().ToList()

        End Function

#End Region

    End Class
End Namespace
