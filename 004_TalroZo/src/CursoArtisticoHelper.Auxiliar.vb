' Supports artistic-course enrollment with four jobs: choosing the school-year id an enrollment
' uses, mapping artistic disciplines to MISI codes and parameter text, listing a class's teachers
' and a teacher's disciplines, and deciding whether a student may enroll in another
' articulado/supletivo course in the same school year. The enrollment-id overload of
' DaIdAnoEscolaridadeMatricula loads the Matricula and hands its fields to the parameter overload.
' That overload looks up the class's course internal code and tests it with
' IsCursoArtisticoSupletivo. The teacher and discipline lookups both collect ids through the same
' join chain and then load full records with an IN query.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports SubSonic
Imports TalroZo.Cursos

Imports Disciplina = InovarDal.ArtisticoDisciplinasHelper.Disciplina
Imports InovarDal.ArtisticoDisciplinasHelper

Partial Public Class CursoArtisticoHelper

#Region "Auxiliar"

    ''' <summary>
    ''' Builds the whole list of articulado/supletivo artistic courses on every call, then looks for
    ''' an entry whose ID equals the given internal code.
    ''' </summary>
    Public Shared Function IsCursoArtisticoSupletivo(ByVal codigoInterno As Integer) As Boolean
        Dim lst = New Cursos.Curso().ListaCursosArtisticosArticuladosSupletivos()
        Return lst.Any(Function(x) x.ID = codigoInterno)
    End Function

    Public Shared Function DaIdAnoEscolaridadeMatricula(ByVal idAnoPorOmissao As Integer, ByVal fkTipoEnsino As Integer, ByVal fkAnoRegular As Integer, ByVal idTurma As Integer) As Integer
        ' A regular year of zero or below means none is set, and a value equal to the default
        ' changes nothing, so the default is returned without any lookup.
        If fkAnoRegular <= 0 OrElse fkAnoRegular = idAnoPorOmissao Then
            Return idAnoPorOmissao
        End If
        ' Teaching types 1 and 3 always keep the default year, whatever the class's course is.
        If (fkTipoEnsino = 1) OrElse (fkTipoEnsino = 3) Then
            Return idAnoPorOmissao
        End If
        ' The class's course decides the remaining cases: with default 10, regular year 12 and
        ' type 2, the result is 12 only if the course is in the supletivo list, otherwise 10.
        Dim codigoInterno = TalroZo.EnsinoBasico.CurriculosService.GetCodigoInternoCursoDaTurma(idTurma)
        Dim ehAnoCurso As Boolean = IsCursoArtisticoSupletivo(codigoInterno)
        If Not ehAnoCurso Then
            Return idAnoPorOmissao
        End If
        Return fkAnoRegular
    End Function

    Public Shared Function DaIdAnoEscolaridadeMatricula(ByVal idMatricula As Integer, ByVal idAnoPorOmissao As Integer, ByVal idTurma As Integer) As Integer
        ' A non-positive enrollment id skips loading the record and gives the default.
        If idMatricula <= 0 Then
            Return idAnoPorOmissao
        End If
        ' Loads the enrollment so its teaching type and regular year can feed the overload above.
        Dim m = New Matricula(idMatricula)
        Return DaIdAnoEscolaridadeMatricula(idAnoPorOmissao, m.Fk_TipoEnsino, m.Fk_AnoRegular, idTurma)
    End Function

#End Region

#Region "Cursos Artísticos"

    Public Shared Function DaInstrumentoTeclaMISI() As Dictionary(Of Integer, ConfDiscMisi)
        ' ToDictionary throws if two of these disciplines share an ID.
        Dim disciplinas = {Inst_Tecla_Orgao, Inst_Tecla_Piano, Inst_Tecla_Cravo}

        Return disciplinas.ToDictionary(Function(x) x.ID, Function(z) DisciplinaArtisticoToMisi(z))
    End Function

    Public Shared Function DaClassesdeConjunto() As Dictionary(Of Integer, ConfDiscMisi)
        Dim disciplinas = {ClassesConjunto_Coro, ClassesConjunto_EstudioDeOpera, ClassesConjunto_CoroGregoriano, ClassesConjunto_Orquestra, ClassesConjunto_MusicaCamara}

        Return disciplinas.ToDictionary(Function(x) x.ID, Function(z) DisciplinaArtisticoToMisi(z))
    End Function

    ''' <summary>
    ''' Keys 302 and 306 share MISI code 52 and differ only in the parameter text.
    ''' </summary>
    Public Shared Function DaTecnicasDeDanca() As Dictionary(Of Integer, ConfDiscMisi)
        Dim dict = New Dictionary(Of Integer, ConfDiscMisi)
        dict.Add(302, New ConfDiscMisi() With {.CODMISI = 52, .Parametro = "Clássica"})
        dict.Add(306, New ConfDiscMisi() With {.CODMISI = 52, .Parametro = "Contemporânea"})
        Return dict
    End Function

    Private Shared Function DisciplinaArtisticoToMisi(ByVal discip As Disciplina) As ConfDiscMisi
        Return New ConfDiscMisi() With {.CODMISI = discip.IDMISI, .Parametro = discip.ParametroMISI}
    End Function

    Public Shared Function DaAnoOuGrau(ByVal PK_disciplina As Integer, ByVal codigoInterno As Integer, ByVal ano As Integer) As Integer
        ' The discipline and course code are ignored; ano 7 gives 3.
        Return ano - 4

    End Function

    ''' <summary> 
    ''' Devolve um valor para o indicador de se é um curso em regime anual (ex: artístico). Nestes não é usado conceito de ano. é apenas ano curso
    ''' </summary>
    ''' <param name="codigoInterno"></param>
    ''' <returns></returns>
    Public Shared Function ApenasAnoCurso(ByVal codigoInterno As Integer) As Boolean

        ' Only these two secondary course ids return True; any other code returns False.
        If codigoInterno = CursoSecundarioCantoArticuladoSupletivo.Instance.ID Then
            Return True
        End If
        If codigoInterno = CursoSecundarioDancaArticuladoSupletivo.Instance.ID Then
            Return True
        End If
        Return False
    End Function

#End Region

    Public Shared Function DaProfessoresDaTurma(ByVal fkTurma As Integer) As List(Of DALIDENT.Professor)

        ' Joins enrollment lines to turn offers, curricular offers, the curricular matrix and
        ' teacher offers, filtered by class. There is one row per matching line, so a teacher id
        ' can repeat; the IN query below still returns each teacher once.
        Dim dt = DALENSINOBASICO.DB.Select(OfertaProfessor.Columns.Fk_Professor) _
            .From(LinhaMatricula.Schema) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
            .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(fkTurma) _
            .ExecuteDataSet().Tables(0)
        Dim professores = New List(Of Integer)
        For Each ROW As DataRow In dt.Rows
            professores.Add(ROW(0))
        Next

        ' An empty id list returns an empty result, so the IN query never runs with an empty set.
        If professores Is Nothing OrElse professores.Count = 0 Then
            Return New List(Of DALIDENT.Professor)
        End If

        ' Full teacher records come from the DALIDENT database, using the ids gathered from the
        ' teaching database.
        Dim profsComDados = DALIDENT.DB.Select() _
            .From(DALIDENT.Professor.Schema) _
            .Where(DALIDENT.Professor.Columns.Pk_Professor).In(professores) _
            .ExecuteAsCollection(Of DALIDENT.ProfessorCollection)().ToList()
        ' Callers get an empty list rather than Nothing.
        If profsComDados Is Nothing Then
            Return New List(Of DALIDENT.Professor)
        End If
        Return profsComDados
    End Function

    Public Shared Function DaDisciplinasDoProfessor(ByVal fkTurma As Integer, ByVal fkProfessor As Integer) As List(Of DALENSINOBASICO.Disciplina)

        ' Same join chain, selecting the matrix discipline id and keeping only lines with Grau
        ' above 0 for this class and teacher.
        Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina) _
            .From(LinhaMatricula.Schema) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
            .Where(LinhaMatricula.Columns.Grau).IsGreaterThan(0) _
            .And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(fkTurma) _
            .And(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(fkProfessor) _
            .ExecuteDataSet().Tables(0)


        Dim disciplinas = New List(Of Integer)
        For Each ROW As DataRow In dt.Rows
            disciplinas.Add(ROW(0))
        Next

        ' No ids means no IN query, and an empty list is returned.
        If disciplinas Is Nothing OrElse disciplinas.Count = 0 Then
            Return New List(Of DALENSINOBASICO.Disciplina)
        End If

        Dim discComDados = DALIDENT.DB.Select() _
            .From(DALENSINOBASICO.Disciplina.Schema) _
            .Where(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina).In(disciplinas) _
            .ExecuteAsCollection(Of DALENSINOBASICO.DisciplinaCollection)().ToList()
        If discComDados Is Nothing Then
            Return New List(Of DALENSINOBASICO.Disciplina)
        End If
        Return discComDados
    End Function

    Public Shared Function IsCursoArtisticoIniciacao(codigoInterno As Integer) As Boolean
        ' True only for the two first-cycle basic courses, dance and music.
        Return {Cursos.CursoBasicoDeDanca1CicloArticuladoSupletivo.Instance.ID, Cursos.CursoBasicoDeMusica1CicloArticuladoSupletivo.Instance.ID}.Any(Function(codigoInternoCurso) codigoInternoCurso = codigoInterno)
    End Function

    Public Shared Function ValidaMatriculaArticuladoSupletivo(idAluno As Integer, anoLetivo As Integer, codigoInternoTurmaDestino As Integer) As Boolean

        ' The student's other class enrollments in the given school year, leaving out enrollment
        ' situations 7 and 3 and classes whose year is 108.
        Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Pk_Turma, DALENSINOBASICO.Turma.Columns.Designacao) _
                .From(DALENSINOBASICO.Matricula.Schema) _
                .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                .Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                .And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).NotIn(7, 3) _
                .And(DALENSINOBASICO.Turma.Columns.Fk_Ano).IsNotEqualTo(108) _
                .ExecuteDataSet().Tables(0)

        ' No other enrollment that year means the new one is allowed.
        If dt.Rows.Count = 0 Then
            Return True
        End If
        ' Rows are checked in result order and the first decisive row ends the loop. A free
        ' course row does not end the loop, so later rows are still compared with the
        ' destination.
        Dim temCursoLivre As Boolean = False
        For Each dr As DataRow In dt.Rows

            ' A missing or unreadable Pk_Turma falls back to 0, and such rows are skipped.
            Dim idTurma As Int32 = DataRows.Try(dr, "Pk_Turma", 0)

            If idTurma <> 0 Then
                ' validar turmas artísticas
                Dim codigoInternoCursoOrigem = TalroZo.EnsinoBasico.CurriculosService.GetCodigoInternoCursoDaTurma(idTurma)
                ' Already enrolled in a class of the destination course, so the enrollment is
                ' refused at once.
                If codigoInternoCursoOrigem = codigoInternoTurmaDestino Then
                    Return False
                End If

                ' Verificar se é um Curso Livre
                Dim isCursoLivre = CursoLivreService.IsCursoLivre(codigoInternoCursoOrigem)
                If isCursoLivre Then
                    temCursoLivre = True
                    Continue For
                End If
                ' Initiation to initiation is allowed at once: origin dance first cycle and
                ' destination music first cycle gives True.
                If IsCursoArtisticoIniciacao(codigoInternoCursoOrigem) AndAlso IsCursoArtisticoIniciacao(codigoInternoTurmaDestino) Then
                    Return True
                End If
            End If

        Next
        ' Reached when no row matched the destination course or a matching initiation course;
        ' allowed only when a free course row was found.
        Return temCursoLivre
    End Function

    ''' <summary>
    ''' Carries a MISI code and its parameter text, the value type of the discipline dictionaries.
    ''' </summary>
    Public Class ConfDiscMisi
        Public Property CODMISI As Integer
        Public Property Parametro As String

    End Class
End Class
