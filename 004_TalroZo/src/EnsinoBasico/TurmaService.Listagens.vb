' Answers class-level queries over the curricular tables: the subjects offered to a class or
' taught by a teacher, shift offerings mapped to subjects, shift-offering key lookups, enrollment
' lists and counts of students who advance, plus a bulk update of two settings kept in each
' class's extra-data text. Each query is built with DB.Select, run, and read from the first table
' of the returned DataSet through the Try and FirstCell helpers, which fall back to 0, an empty
' string or False. Several methods have a single-class form that wraps a multi-class form. The
' multi-class form runs one IN query and then splits its rows per class in memory, so every
' requested class key gets its own entry.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DataStructRegular
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Namespace EnsinoBasico
Partial Public Class TurmaService

    ''' <summary>
    ''' Define os valores das configurações comuns (Que estão dentro do config "Geral") para cada turmas de um determinado ano letivo
    ''' </summary>
    ''' <param name="schoolyear"></param>
    Public Sub SetCommonSettingsOnGeral(ByVal schoolyear As Integer, ByVal user As String, ByVal ip As String, Optional ByVal useProposal As Integer = -1, Optional ByVal useSummary As Integer = -1)
        ' A single service instance parses and stores every class's settings objects in the loop
        ' below.
        Dim dadosExtraSrv As New DadosExtraTurmaService
        ' Reads every class of the given school year, taking only its key and the extra-data text
        ' the settings are parsed from.
        For Each row As DataRow In DB.Select(Turma.Columns.Pk_Turma, Turma.Columns.DadosExtra).From(Turma.Schema).Where(Turma.Columns.AnoLectivo).IsEqualTo(schoolyear).ExecuteDataSet.Tables(0).Rows
            ' A missing key falls back to 0, and that value is passed on to the Set calls below.
            Dim pkTurma = row.Try(Of Integer)(Turma.Columns.Pk_Turma, 0)

            ' Lê o dadoExtra
            Dim dadosExtra = row.Try(Of String)(Turma.Columns.DadosExtra, "")

            ' Lê as configurações das avaliações
            Dim config As ConfigTurmaAvaliacao = dadosExtraSrv.Get(Of ConfigTurmaAvaliacao)(dadosExtra)

            ' Lê as configurações dos sumários
            Dim configSumarios As ConfigTurmaSumario = dadosExtraSrv.Get(Of ConfigTurmaSumario)(dadosExtra)

            'Se os valores foram enviados
            If (Not useProposal = -1) Then
                'Modifica o valor config
                config.UsaProposta = (useProposal = 1)
                'Define o config e grava
                dadosExtraSrv.Set(Of ConfigTurmaAvaliacao)(pkTurma, config, user, ip)
            End If

            ' Caso tenha sido enviadas
            If (Not useSummary = -1) Then
                'Modifica o valor config
                configSumarios.CalculaAulasPelosSumarios = (useSummary = 1)
                'Define o config e grava
                dadosExtraSrv.Set(Of ConfigTurmaSumario)(pkTurma, configSumarios, user, ip)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Verifica se a turma do alunos pode usar sua possibilidade de usar sumários para a pontualidade e assiduidade
    ''' </summary>
    ''' <param name="pkDisciplina"></param>
    ''' <param name="pkTurma"></param>
    ''' <returns></returns>
    Public Function VerificaExcepcaoSumarioPontualidade(ByVal pkDisciplina As Integer, ByVal pkTurma As Integer) As Boolean

        ' Joins the curricular offer to its matrix row so it can filter by subject (on the matrix)
        ' and class (on the offer) at the same time.
        Using dt = DB.Select(
            OfertaCurricular.Columns.ExcepcaoPontualidade
            ).From(MatrizCurricular.Schema
            ).InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn
            ).Where(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina
            ).And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma
            ).ExecuteDataSet.Tables(0)
            ' Gives False when no offer matches. If several rows match, only the first row's value
            ' counts.
            Return dt.FirstCell(Of Boolean)(False)
        End Using
    End Function

    ''' <summary>
    ''' Builds the printable subject list of a class from enrollments whose Fk_Nivel equals 8. Each
    ''' entry carries its option-group name, and the constructor's remaining numeric and text
    ''' arguments are filled with zeros and an empty string.
    ''' </summary>
    Public Function GetDisciplinasAlunos4NivelParaImpressao(pkTurma As Integer, periodo As Integer) As List(Of TalroZo.DALDTOs.DTODisciplina)
        Dim retorno As New List(Of TalroZo.DALDTOs.DTODisciplina)

        ' The DISTINCT prefix on the first column makes the whole select distinct. The aliases let
        ' the loop read columns by short names. Ordem stays in the list because a DISTINCT query
        ' ordered by a column needs that column selected.
        Dim qy As SubSonic.SqlQuery = DB.Select(
                                              "DISTINCT " & Disciplina.Columns.Pk_Disciplina & " Pk_Disciplina",
                                         Disciplina.Columns.NomeExtenso & " NomeExtenso",
                                         Disciplina.Columns.NomeReduzido & " NomeReduzido",
                                         Disciplina.Columns.Sigla & " Sigla",
                                         MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                                         OfertaCurricular.Columns.Pk_OfertaCurricular & " Pk_OfertaCurricular",
                                         MatrizCurricular.Columns.Ordem
               ).From(OfertaCurricular.Schema)
        qy.InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn)
        qy.InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn)
        qy.InnerJoin(Matricula.Fk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn)
        ' Keeps only subjects marked to appear on the grade sheet (any non-zero value) and classes
        ' with at least one enrollment at the given level.
        qy.Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).And(MatrizCurricular.Columns.MostraDisciplinaNaPauta).IsNotEqualTo(0).And(Matricula.Columns.Fk_Nivel).IsEqualTo(8)
        ' For periods 1 and 2, the list is cut down to the three fixed subject keys. From period 3
        ' on, every matching subject is kept.
        If periodo < 3 Then
            qy.And(Disciplina.Columns.Pk_Disciplina) _
                .In(4, 168, 5)

        End If
        qy.OrderAsc(MatrizCurricular.Columns.Ordem)
        Using dt As DataTable = qy.ExecuteDataSet.Tables(0)
            For Each dr As DataRow In dt.Rows
                ' The name, option group and subject and offer keys are read by direct indexing,
                ' without a fallback. Only the short name and acronym use Try with an empty-string
                ' default.
                Dim nome As String = dr("NomeExtenso")
                Dim fkGrupoOpcao As Integer = dr("FK_GrupoOpcaoDisciplinar")
                Dim NomeGrupoOpcaoDisciplinar As String = UtilService.ConstroiGrupoOpcaoDisciplinar(fkGrupoOpcao, False)
                retorno.Add(New DALDTOs.DTODisciplina(dr("Pk_Disciplina"), nome, dr.Try("NomeReduzido", ""), dr.Try("Sigla", ""), fkGrupoOpcao, dr("Pk_OfertaCurricular"), 0, 0, NomeGrupoOpcaoDisciplinar, 0, 0, ""))
            Next
        End Using
        Return retorno
    End Function

    ''' <summary>
    ''' Thin public wrapper over the class-to-year lookup DaIDAnoPeloIDTurma.
    ''' </summary>
    Public Function GetFKAnoDaTurma(pkTurma As Integer) As Integer
        Return DaIDAnoPeloIDTurma(pkTurma)
    End Function

    ''' <summary>
    ''' Maps shift-offering key to subject key, but only for subjects that the class has split into
    ''' more than one shift number within the same option group.
    ''' </summary>
    Public Function Get_DisciplinasDaTurmaComTurnos(pkTurma As Integer) As Dictionary(Of Integer, Integer)
        Dim result As New Dictionary(Of Integer, Integer)
        Using dt As DataTable = DB.Select(
        "DISTINCT " & MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina",
        MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
        OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaTurno",
        OfertaTurno.Columns.Numero & " Numero"
      ).From(MatrizCurricular.Schema
      ).InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn
      ).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn
      ).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma
      ).ExecuteDataSet().Tables(0)
            For Each dr As DataRow In dt.Rows
                ' Looks for a sibling row with the same subject and option group but a different
                ' shift number. Example: subject 12, group 0, shifts 1 and 2 finds one sibling
                ' from each row, so both shift offerings are kept. A subject with only shift 1
                ' finds none.
                Dim drs = dt.Select(String.Format("{0} = {1} AND {2} = {3} AND {4} <> {5}", "Fk_Disciplina", dr("Fk_Disciplina"), "Fk_GrupoOpcaoDisciplinar", dr("Fk_GrupoOpcaoDisciplinar"), "Numero", dr("Numero")))
                ' The empty branch drops single-shift subjects on purpose, so the dictionary holds
                ' only split subjects.
                If drs.Length = 0 Then

                Else
                    result(dr.Try("Pk_OfertaTurno", 0)) = dr.Try("Fk_Disciplina", 0)
                End If
            Next
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Resolves the class's school-year key first, then loads that year's record through
    ''' AnoLectivoService.
    ''' </summary>
    Public Function Get_AnoLectivo(pkTurma As Integer) As DALIDENT.AnoLectivo
        Dim anoLetivo = GetAnoLectivoTurma(pkTurma)
        Dim anoletivoService As New AnoLectivoService
        Return anoletivoService.Get_AnoLectivo(anoLetivo)
    End Function

    ''' <summary>
    ''' All three Get_PKOfertaTurno overloads return 0 when nothing matches, and the first row's key
    ''' when several match. This one finds the shift by class, subject and shift number.
    ''' </summary>
    Public Function Get_PKOfertaTurno(pkTurma As Integer, pkDisciplina As Integer, turno As Integer) As Integer
        Using dt As DataTable = DB.Select(
        OfertaTurno.Columns.Pk_OfertaTurno
      ).From(OfertaTurno.Schema
      ).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn
      ).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn
      ).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma
      ).And(OfertaTurno.Columns.Numero).IsEqualTo(turno
      ).And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina
      ).ExecuteDataSet().Tables(0)
            Return dt.FirstCell(Of Integer)(0)
        End Using
    End Function

    ''' <summary>
    ''' Needs no joins because the curricular offer key already pins both the class and the subject.
    ''' </summary>
    Public Function Get_PKOfertaTurno(pkOfertaCurricular As Integer, turno As Integer) As Integer
        Using dt As DataTable = DB.Select(
        OfertaTurno.Columns.Pk_OfertaTurno
      ).From(OfertaTurno.Schema
      ).Where(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(pkOfertaCurricular
      ).And(OfertaTurno.Columns.Numero).IsEqualTo(turno
      ).ExecuteDataSet().Tables(0)
            Return dt.FirstCell(Of Integer)(0)
        End Using
    End Function

    ''' <summary>
    ''' Adds the option group to the filter, which narrows the result when the same subject sits in
    ''' more than one option group of the class.
    ''' </summary>
    Public Function Get_PKOfertaTurno(pkTurma As Integer, pkDisciplina As Integer, pkGrupoOpcao As Integer, turno As Integer) As Integer
        Using dt As DataTable = DB.Select(
        OfertaTurno.Columns.Pk_OfertaTurno
      ).From(OfertaTurno.Schema
      ).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn
      ).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn
      ).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma
      ).And(OfertaTurno.Columns.Numero).IsEqualTo(turno
      ).And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina
      ).And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(pkGrupoOpcao
      ).ExecuteDataSet().Tables(0)
            Return dt.FirstCell(Of Integer)(0)
        End Using
    End Function
    Public Function ListarIDsMatriculasDaTurma(pkTurma As Integer) As List(Of Integer)
        ' The multi-class form always returns exactly one entry for a one-element input, so First
        ' is that class's list, which may be empty.
        Return ListarIDsMatriculasDaTurma({pkTurma}).First().Value
    End Function
    ''' <summary>
    ''' A single IN query covers all classes. The rows are then split per class, so a class with no
    ''' enrollments maps to an empty list. A repeated key just overwrites its own entry.
    ''' </summary>
    Public Function ListarIDsMatriculasDaTurma(pkTurma As IEnumerable(Of Integer)) As Dictionary(Of Integer, List(Of Integer))
        Dim result As New Dictionary(Of Integer, List(Of Integer))
        Using dt As DataTable = DB.Select(Matricula.Columns.Pk_Matricula & " PK_Matricula", Matricula.Columns.Fk_Turma & " FK_Turma"
                              ).From(Matricula.Schema
                              ).Where(Matricula.Columns.Fk_Turma).In(pkTurma
                              ).ExecuteDataSet.Tables(0)

            For Each pk As Integer In pkTurma
                ' Each filtered row is projected to its enrollment key, and a missing value
                ' becomes 0.
                result(pk) = dt.Select("FK_Turma = " & pk).Select(Function(x) x.Try(Of Integer)("PK_Matricula", 0)).ToList
            Next
        End Using

        Return result
    End Function

    Public Function ListarContagemAlunosTransitados(pkTurma As Integer) As Integer
        Return ListarContagemAlunosTransitados({pkTurma}).First().Value
    End Function

    ''' <summary>
    ''' Counts, per class, the students who advance. It combines the enrollment lists from
    ''' ListarIDsMatriculasDaTurma, per-class level flags and the advance flag per enrollment from
    ''' MatriculaService.
    ''' </summary>
    Public Function ListarContagemAlunosTransitados(pkTurma As IEnumerable(Of Integer)) As Dictionary(Of Integer, Integer)
        Dim result As New Dictionary(Of Integer, Integer)

        Dim ms As New MatriculaService
        Dim matriculas = ListarIDsMatriculasDaTurma(pkTurma)

        Dim tsnl As TurmaServiceNovoLayout = New TurmaServiceNovoLayout
        ' Gives, per class, one flag per teaching level. Only the Pre flag is used below.
        Dim niveisPorTurma As Dictionary(Of Integer, Dictionary(Of NivelEnsino, Boolean)) = tsnl.VerificaAnoTurmaPelasTurmas(pkTurma)

        For Each Pk As Integer In pkTurma
            Dim res = matriculas(Pk)

            ' Returns one True/False advance flag per enrollment key of the class.
            Dim transitados As Dictionary(Of Integer, Boolean) = ms.VerificaTransitaParaVariosAlunos(res)
            ' For Pre classes every enrollment counts; otherwise only the True flags count.
            ' Example: 20 enrollments with 17 True gives 20 for a Pre class and 17 otherwise. A
            ' class missing from the level map is counted as non-Pre.
            If niveisPorTurma.ContainsKey(Pk) AndAlso niveisPorTurma(Pk)(NivelEnsino.Pre) Then
                result(Pk) = transitados.Count
            Else
                result(Pk) = transitados.Where(Function(x) x.Value).Count
            End If

        Next

        Return result
    End Function

    Public Function ListarDisciplinasDaTurma(pkTurma As Integer) As List(Of DTODisciplinaDaTurma)
        ' Indexes the result by the requested key, which the multi-class form always fills, even
        ' with an empty list.
        Return ListarDisciplinasDaTurma({pkTurma})(pkTurma)
    End Function
    ''' <summary>
    ''' Lists every subject, shift and class the teacher is assigned to, by walking from subject
    ''' through matrix, offer and shift to the teacher assignment, ordered by the matrix Ordem.
    ''' </summary>
    Public Function ListarDisciplinasDoTurmasDoProfessor(pkProfessor As Integer) As List(Of DTODisciplinasTurmasDoProfessor)
        Dim result As List(Of DTODisciplinasTurmasDoProfessor) = New List(Of DTODisciplinasTurmasDoProfessor)

        ' The school-year list is loaded once and used below to turn each row's year key into a
        ' display name.
        Dim anosEscolares As List(Of NomeAnoEscolar) = New GLOBAL_.UtilService().DaListaAnosEscolares(False)

        ' Because the shift number is selected, the same subject in the same class appears once
        ' per shift the teacher holds. DISTINCT removes repeats caused by several assignment rows
        ' for the same shift.
        Using dt As DataTable = DB.Select(" distinct " & Turma.Columns.Designacao & " Turma", Turma.Columns.Fk_Ano & " IDAno", OfertaTurno.Columns.Numero & " Turno ",
                                          OfertaCurricular.Columns.Fk_Turma & " FK_Turma",
                                          MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " FK_GrupoOpcaoDisciplinar",
                                          Disciplina.Columns.Pk_Disciplina & " PK_Disciplina",
                                          Disciplina.Columns.NomeExtenso & " Disciplina",
                                          Disciplina.Columns.NomeReduzido & " Abreviatura",
                                          MatrizCurricular.Columns.Pk_MatrizCurricular & " PK_MatrizCurricular",
                                          MatrizCurricular.Columns.Ordem & " Ordem",
                                          OfertaCurricular.Columns.Pk_OfertaCurricular & " PK_OfertaCurricular",
                                          MatrizCurricular.Columns.Categoria & " Componente"
                                         ).From(Disciplina.Schema).InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn).InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).Where(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor).OrderAsc(MatrizCurricular.Columns.Ordem).ExecuteDataSet().Tables(0)

            For Each dr As DataRow In dt.Rows
                Dim idAno = dr.Try("IDAno", 0)
                Dim anoEscolar = anosEscolares.FirstOrDefault(Function(x) x.PK_AnoEscolar = idAno)
                ' A row whose class year is not in the school-year list is left out of the result
                ' instead of being given an empty year name.
                If anoEscolar Is Nothing Then
                    Continue For
                End If
                result.Add(New DTODisciplinasTurmasDoProfessor With {.PK_Turma = dr.Try("FK_Turma", 0),
                                   .Turma = dr.Try("Turma"),
                                   .PK_GrupoOpcaoDisciplinar = dr.Try("FK_GrupoOpcaoDisciplinar", 0),
                                   .PK_Disciplina = dr.Try("PK_Disciplina", 0),
                                   .PK_MatrizCurricular = dr.Try("PK_MatrizCurricular", 0),
                                   .Disciplina = dr.Try("Disciplina"),
                                   .GrupoOpcaoDisciplinar = UtilService.ConstroiGrupoOpcaoDisciplinar(dr.Try("FK_GrupoOpcaoDisciplinar", 0), False),
                                   .Ordem = dr.Try("Ordem", 0),
                                   .Turno = dr.Try("Turno"),
                                   .Ano = anoEscolar.Designacao,
                                   .PK_OfertaCurricular = dr.Try("PK_OfertaCurricular", 0),
                                   .Componente = dr.Try("Componente"),
                                   .Abreviatura = dr.Try("Abreviatura")})
            Next
        End Using
        Return result
    End Function

    ''' <summary>
    ''' There is no join to shift offerings, so each class yields one row per curricular offer. The
    ''' query is ordered by the matrix Ordem before the rows are split per class.
    ''' </summary>
    Public Function ListarDisciplinasDaTurma(pkTurma As IEnumerable(Of Integer)) As Dictionary(Of Integer, List(Of DTODisciplinaDaTurma))
        Dim result As New Dictionary(Of Integer, List(Of DTODisciplinaDaTurma))

        Using dt As DataTable = DB.Select(OfertaCurricular.Columns.Fk_Turma & " FK_Turma",
                                          MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " FK_GrupoOpcaoDisciplinar",
                                          Disciplina.Columns.Pk_Disciplina & " PK_Disciplina",
                                          Disciplina.Columns.NomeExtenso & " Disciplina",
                                          Disciplina.Columns.NomeReduzido & " Abreviatura",
                                          MatrizCurricular.Columns.Pk_MatrizCurricular & " PK_MatrizCurricular",
                                          MatrizCurricular.Columns.Ordem & " Ordem",
                                          OfertaCurricular.Columns.Pk_OfertaCurricular & " PK_OfertaCurricular",
                                          MatrizCurricular.Columns.Categoria & " Componente"
                                         ).From(Disciplina.Schema
                                         ).InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn
                                         ).InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn
                                         ).Where(OfertaCurricular.Columns.Fk_Turma
                                         ).In(pkTurma
                                         ).OrderAsc(MatrizCurricular.Columns.Ordem
                                         ).ExecuteDataSet.Tables(0)
            For Each pk As Integer In pkTurma
                ' Each requested class starts with an empty list, so a class with no offers still
                ' appears in the dictionary.
                result(pk) = New List(Of DTODisciplinaDaTurma)
                Dim [select] = dt.Select("FK_Turma = " & pk)
                For i As Integer = 0 To [select].Length - 1
                    Dim dr As DataRow = [select](i)
                    result(pk).Add(New DTODisciplinaDaTurma With {.PK_Turma = pk,
                                                              .PK_GrupoOpcaoDisciplinar = dr.Try("FK_GrupoOpcaoDisciplinar", 0),
                                                              .PK_Disciplina = dr.Try("PK_Disciplina", 0),
                                                              .PK_MatrizCurricular = dr.Try("PK_MatrizCurricular", 0),
                                                              .Disciplina = dr.Try("Disciplina"),
                                                              .GrupoOpcaoDisciplinar = UtilService.ConstroiGrupoOpcaoDisciplinar(dr.Try("FK_GrupoOpcaoDisciplinar", 0), False),
                                                              .Ordem = dr.Try("Ordem", 0),
                                                              .PK_OfertaCurricular = dr.Try("PK_OfertaCurricular", 0),
                                                              .Componente = dr.Try("Componente"),
                                                              .Abreviatura = dr.Try("Abreviatura")})
                Next
            Next
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Maps every shift-offering key of the class to its subject key. A subject split into two
    ''' shifts therefore appears as the value of two keys.
    ''' </summary>
    Public Function ListarIDsOfertaTurnoEDisciplinaDaTurma(pkTurma As Integer) As Dictionary(Of Integer, Integer)
        Using dt As DataTable = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno & " PK_OfertaTurno", MatrizCurricular.Columns.Fk_Disciplina & " FK_Disciplina"
                            ).From(OfertaTurno.Schema
                            ).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn
                            ).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn
                            ).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma
                            ).ExecuteDataSet.Tables(0)
            Return dt.ToDictionary(Of Integer, Integer)("PK_OfertaTurno", "FK_Disciplina")
        End Using
    End Function

End Class
End Namespace
