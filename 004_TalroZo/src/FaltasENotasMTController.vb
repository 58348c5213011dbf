' Gathers the grades and absences a student has in other enrollments of the same school year whose
' situation equals MT, so they can be shown alongside the current class. The constructors find
' those enrollment ids and load the current class's evaluation configuration. They then call
' LoadData, which turns each query row into a Disciplina carrying its grades, its absences and a
' tooltip. GetDadosDisciplina returns one Disciplina per discipline, group and type, merging rows
' that come from several enrollments. Disciplina splits absences by evaluation period using the
' shared configuration dates, and Nota treats an empty or "0" grade as missing.
Imports InovarDAL.DALENSINOBASICO
Imports InovarDAL.DALMISI
Imports InovarDAL.DALIDENT
Imports InovarDAL.DataStructRegular
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Public Class FaltasENotasMTController

    ''' <summary>
    ''' Value matched against Fk_SituacaoDaMatricula to pick the other enrollments; the same marker
    ''' appears as the "(MT)" suffix of the per-type tooltip.
    ''' </summary>
    Const MT As Integer = 7
    Dim myIdAluno As Integer
    Dim myAnoLetivo As Integer
    ''' <summary>
    ''' Filled once in the constructor; when it holds no ids, LoadData leaves myData empty and runs
    ''' no query.
    ''' </summary>
    Dim myIdsMatriculas As List(Of Integer)
    ''' <summary>
    ''' Configuration of the current class, loaded before LoadData because every Disciplina built
    ''' there keeps a reference to it for its period dates.
    ''' </summary>
    Private config As ConfigTurmaAvaliacao
    ''' <summary>
    ''' Rebuilt from scratch on every LoadData call; both GetDadosDisciplina overloads read only
    ''' from here.
    ''' </summary>
    Dim myData As List(Of Disciplina)

    ''' <summary>
    ''' One instance per query row, that is per enrollment line, or a merged instance built by
    ''' GetDadosDisciplina when several enrollments share a discipline.
    ''' </summary>
    Public Class Disciplina

        Public Property config As ConfigTurmaAvaliacao
        Public Property Disciplina As String
        Public Property IdDisciplina As Integer
        Public Property IdGrupo As Integer
        Public Property IdTipo As Integer
        Public Property Turma As String
        Public Property GenericTooltipFaltas As String
        Public Property IdLinhaMatricula As Integer
        Public Property ListaFaltas As New List(Of Falta)
        Public Property Notas As New Nota


        ''' <summary>
        ''' Maps period 1 to 3 to a (start, end) pair from config: each period ends where the next
        ''' one starts, and period 3 ends at Fim3P. Without config, or for any other period number,
        ''' callers get the Date.MinValue pair.
        ''' </summary>
        Private Function GetDataInicioEFim(periodo As Integer) As Tuple(Of Date, Date)

            If config Is Nothing Then
                Return New Tuple(Of Date, Date)(Date.MinValue, Date.MinValue)
            End If

            Select Case periodo
                Case 1
                    Return New Tuple(Of Date, Date)(config.Inicio1P, config.Inicio2P)
                Case 2
                    Return New Tuple(Of Date, Date)(config.Inicio2P, config.Inicio3P)
                Case 3
                    Return New Tuple(Of Date, Date)(config.Inicio3P, config.Fim3P)
            End Select

            Return New Tuple(Of Date, Date)(Date.MinValue, Date.MinValue)

        End Function

        ''' <summary>
        ''' Counts absences of the type over the whole year, ignoring periods.
        ''' </summary>
        Public Function GetCount(idTipo As Integer) As Integer

            Return ListaFaltas.Where(Function(x) x.IdTipo = idTipo).Count

        End Function

        ''' <summary>
        ''' Combines the type filter with the period range from GetDataInicioEFim; whether the
        ''' bounds are included is decided by IsBetween.
        ''' </summary>
        Public Function GetCountBetweenDates(idTipo As Integer, periodo As Integer) As Integer

            Dim dataPeriodo = GetDataInicioEFim(periodo)

            Return ListaFaltas.Where(Function(x) x.IdTipo = idTipo And x.Data.IsBetween(dataPeriodo.Item1, dataPeriodo.Item2)).Count

        End Function

        Public Function GetFaltasBetweenDates(periodo As Integer) As List(Of Falta)

            Dim dataPeriodo = GetDataInicioEFim(periodo)

            Return ListaFaltas.Where(Function(x) x.Data.IsBetween(dataPeriodo.Item1, dataPeriodo.Item2)).ToList

        End Function

        Public Function GetFaltasBetweenDatesAndType(periodo As Integer, idTipo As Integer) As List(Of Falta)

            Dim dataPeriodo = GetDataInicioEFim(periodo)

            Return ListaFaltas.Where(Function(x) x.Data.IsBetween(dataPeriodo.Item1, dataPeriodo.Item2) And x.IdTipo = idTipo).ToList

        End Function

        ''' <summary>
        ''' Example: three absences of the type in the period for Turma "X" give (3, "3 - X (MT)").
        ''' </summary>
        Public Function GetCountFaltasBetweenDatesAndTypeWithTooltip(periodo As Integer, idTipo As Integer) As Tuple(Of Integer, String)

            Dim faltas = GetFaltasBetweenDatesAndType(periodo, idTipo)

            Return New Tuple(Of Integer, String)(faltas.Count, faltas.Count & " - " & Me.Turma & " (MT)")

        End Function

        ''' <summary>
        ''' Counts absences of every type in the period; the returned text is only the Turma label.
        ''' </summary>
        Public Function GetCountFaltasBetweenDatesAndTypeWithTooltip(periodo As Integer) As Tuple(Of Integer, String)

            Dim faltas = GetFaltasBetweenDates(periodo)

            'tooltips
            Dim tooltipText As String

            Dim dicTiposFaltas = (From f In New InovarDal.DALMISI.TipoFaltumCollection().Load Select key = f.Pk_TipoFalta, val = f.Letra).ToDictionary(Function(x) x.key, Function(y) y.val)

            Dim separador As String = " "
            Dim listaAbc As New List(Of String)
            listaAbc.Add(Turma)
            For Each tipo In faltas.Select(Function(x) x.IdTipo).Distinct
                listaAbc.Add(dicTiposFaltas(tipo) & " (" & ListaFaltas.FindAll(Function(x) x.IdTipo = tipo).Count & ")")
            Next

            tooltipText = String.Join(separador, listaAbc)

            Return New Tuple(Of Integer, String)(faltas.Count, Me.Turma)

        End Function


    End Class

    ''' <summary>
    ''' Absence copied from MatriculaFaltum in LoadData; Letra and Descricao come from the absence
    ''' type table, and Data decides which period it falls in.
    ''' </summary>
    Public Class Falta
        Public Property Id As Integer
        Public Property Data As Date
        Public Property IdTipo As Integer
        Public Property Inicio As String
        Public Property Fim As String
        Public Property Letra As String
        Public Property Descricao As String
    End Class

    ''' <summary>
    ''' Grades per period are kept as strings exactly as read from LinhaMatriculaNota.
    ''' </summary>
    Public Class Nota

        Public Property Id As Integer
        Public Property Nota1P As String
        Public Property Nota2P As String
        Public Property Nota3P As String

        ''' <summary>
        ''' Period numbers outside 1 to 3 give an empty string.
        ''' </summary>
        Public Function GetNota(p As Integer) As String

            Select Case p
                Case 1
                    Return Nota1P
                Case 2
                    Return Nota2P
                Case 3
                    Return Nota3P
                Case Else
                    Return ""
            End Select

        End Function

        ''' <summary>
        ''' Outside 1 to 3 the Case Else returns Nothing, which as a Boolean is False.
        ''' </summary>
        Public Function HasNota(p As Integer) As Boolean

            Select Case p
                Case 1
                    Return HasNota1P()
                Case 2
                    Return HasNota2P()
                Case 3
                    Return HasNota3P()
                Case Else
                    Return Nothing
            End Select

        End Function

        Public Function HasNota1P() As Boolean
            ' A grade of "0" counts as no grade, the same as null or empty; the merge in
            ' GetDadosDisciplina relies on this test.
            Return Not String.IsNullOrEmpty(Nota1P) AndAlso Nota1P <> "0"
        End Function

        Public Function HasNota2P() As Boolean
            Return Not String.IsNullOrEmpty(Nota2P) AndAlso Nota2P <> "0"
        End Function

        Public Function HasNota3P() As Boolean
            Return Not String.IsNullOrEmpty(Nota3P) AndAlso Nota3P <> "0"
        End Function

    End Class

    ''' <summary>
    ''' Order matters: the student id must be known before the enrollment query, and config must be
    ''' set before LoadData copies it into each item.
    ''' </summary>
    Sub New(idMatricula As Integer, anoLetivo As Integer, idTurmaAtual As Integer)

        myIdAluno = New Matricula(idMatricula).Fk_Aluno

        ' Other enrollments of the same student in the given school year with situation MT,
        ' restricted to Fk_Ano values 14, 15 and 16; the enrollment passed in is excluded.
        myIdsMatriculas = DB.Select(Matricula.Columns.Pk_Matricula).From(Turma.Schema) _
                  .InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                  .Where(Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(MT) _
                  .And(Matricula.Columns.Fk_Aluno).IsEqualTo(myIdAluno) _
                  .And(Matricula.Columns.Pk_Matricula).IsNotEqualTo(idMatricula) _
                  .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                  .And(Turma.Columns.Fk_Ano).In({14, 15, 16}) _
                  .ExecuteDataSet().Tables(0).Distinct

        Dim svc As New DadosExtraTurmaService
        config = svc.Get(Of ConfigTurmaAvaliacao)(idTurmaAtual)

        LoadData()

    End Sub

    ''' <summary>
    ''' Same steps as the other constructor, but LoadData keeps only rows of the given discipline.
    ''' </summary>
    Sub New(idMatricula As Integer, anoLetivo As Integer, idTurmaAtual As Integer, idDisciplina As Integer)

        myIdAluno = New Matricula(idMatricula).Fk_Aluno

        myIdsMatriculas = DB.Select(Matricula.Columns.Pk_Matricula).From(Turma.Schema) _
                  .InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                  .Where(Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(MT) _
                  .And(Matricula.Columns.Fk_Aluno).IsEqualTo(myIdAluno) _
                  .And(Matricula.Columns.Pk_Matricula).IsNotEqualTo(idMatricula) _
                  .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                  .And(Turma.Columns.Fk_Ano).In({14, 15, 16}) _
                  .ExecuteDataSet().Tables(0).Distinct

        Dim svc As New DadosExtraTurmaService
        config = svc.Get(Of ConfigTurmaAvaliacao)(idTurmaAtual)

        LoadData(idDisciplina)

    End Sub

    ''' <summary>
    ''' Calls the keyed overload once per combination of discipline, group and type produced by
    ''' Distinct, so rows of the same discipline from several enrollments come back as one item.
    ''' </summary>
    Public Function GetDadosDisciplina() As List(Of Disciplina)

        Dim lista As New List(Of Disciplina)

        For Each i In (From d In myData Select d.IdDisciplina, d.IdGrupo, d.IdTipo).Distinct
            lista.Add(GetDadosDisciplina(i.IdDisciplina, i.IdGrupo, i.IdTipo))
        Next

        Return lista

    End Function

    Public Function GetDadosDisciplina(idDisciplina As Integer, idGrupo As Integer, idTipo As Integer) As Disciplina

        Dim myResult As Disciplina

        'dados disciplina
        Dim dadosDisciplina As List(Of Disciplina) = myData.Where(Function(x) x.IdDisciplina = idDisciplina And x.IdGrupo = idGrupo And x.IdTipo = idTipo).ToList

        If Not dadosDisciplina.Any Then
            ' No match gives a blank Disciplina with empty grades and no absences rather than
            ' Nothing.
            myResult = New Disciplina
        ElseIf dadosDisciplina.Count = 1 Then
            ' A single match is returned as the stored instance, so changes made by the caller
            ' also show up in myData.
            myResult = dadosDisciplina.First
        Else
            'tem de ser feito um merge das notas e faltas
            myResult = New Disciplina
            ' Identity fields come from the first match; IdLinhaMatricula and Notas.Id are 0
            ' because the merged result belongs to no single enrollment line.
            myResult.IdDisciplina = dadosDisciplina.First.IdDisciplina
            myResult.IdGrupo = dadosDisciplina.First.IdGrupo
            myResult.IdTipo = dadosDisciplina.First.IdTipo
            myResult.IdLinhaMatricula = 0
            myResult.Disciplina = dadosDisciplina.First.Disciplina
            myResult.Notas.Id = 0
            ' Each period takes the first grade that passes HasNota, scanning matches in query
            ' order; for example grades "0" and "14" for period 1 give "14", and if none passes
            ' the grade is "".
            myResult.Notas.Nota1P = If(dadosDisciplina.Select(Function(x) x.Notas).FirstOrDefault(Function(x) x.HasNota1P()) IsNot Nothing, dadosDisciplina.Select(Function(x) x.Notas).FirstOrDefault(Function(x) x.HasNota1P).Nota1P,
                                       "")
            myResult.Notas.Nota2P = If(dadosDisciplina.Select(Function(x) x.Notas).FirstOrDefault(Function(x) x.HasNota2P()) IsNot Nothing, dadosDisciplina.Select(Function(x) x.Notas).FirstOrDefault(Function(x) x.HasNota2P).Nota2P,
                                       "")
            myResult.Notas.Nota3P = If(dadosDisciplina.Select(Function(x) x.Notas).FirstOrDefault(Function(x) x.HasNota3P()) IsNot Nothing, dadosDisciplina.Select(Function(x) x.Notas).FirstOrDefault(Function(x) x.HasNota3P).Nota3P,
                                       "")

            ' Absences of all matches are concatenated in match order, so period counts on the
            ' result cover every enrollment.
            For Each d In dadosDisciplina
                myResult.ListaFaltas.AddRange(d.ListaFaltas)
            Next

            ' With several enrollments, Turma lists each class label on its own line, and the
            ' absence tooltip is set to that same list.
            myResult.Turma = String.Join(vbNewLine, (From x In dadosDisciplina Select x.Turma).ToList)
            myResult.GenericTooltipFaltas = String.Join(vbNewLine, (From x In dadosDisciplina Select x.Turma).ToList)

        End If

        Return myResult

    End Function

    Private Sub LoadData(Optional idDisciplina As Integer = 0)

        ' Cleared first so a reload never mixes old rows with new ones.
        myData = New List(Of Disciplina)

        ' No other enrollments means no query is run and myData stays empty.
        If myIdsMatriculas.Count = 0 Then
            Exit Sub
        End If

        ' The left joins keep disciplines without a type correspondence or without grades; those
        ' columns then arrive null and take the fallbacks passed to Try.
        Dim qry = (DB.Select("DISTINCT " & Turma.Columns.Fk_Ano, Turma.Columns.Designacao, MatrizCurricular.Columns.Fk_Disciplina,
                             MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                             CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina,
                             LinhaMatricula.Columns.Pk_LinhaMatricula,
                             LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota, LinhaMatriculaNota.Columns.Nota1P, LinhaMatriculaNota.Columns.Nota2P, LinhaMatriculaNota.Columns.Nota3P,
                             InovarDal.DALENSINOBASICO.Disciplina.Columns.NomeExtenso).From(Turma.Schema) _
            .InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
            .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(InovarDal.DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
            .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
            .LeftOuterJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
            .Where(LinhaMatricula.Columns.Fk_Matricula).In(myIdsMatriculas))

        ' The discipline condition is appended to the same query object before it is executed.
        If idDisciplina <> 0 Then
            qry.And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina)
        End If

        Dim dt = qry.ExecuteDataSet.Tables(0)

        ' All absences of all listed enrollments are fetched in one query and matched to rows in
        ' memory by enrollment line.
        Dim faltas As List(Of MatriculaFaltum) = DB.Select(Tables.MatriculaFaltum & ".*").From(Turma.Schema) _
                         .InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                         .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                         .InnerJoin(MatriculaFaltum.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
                         .Where(LinhaMatricula.Columns.Fk_Matricula).In(myIdsMatriculas) _
                         .ExecuteAsCollection(Of MatriculaFaltumCollection).GetList

        'anos escolares
        Dim anoEscolares As Dictionary(Of Integer, String) = ((New NomeAnoEscolarCollection().Load).ToDictionary(Function(x) x.Pk_NomeAnoEscolar, Function(f) f.NomeAbreviadoParaTurma))

        'tipo de faltas
        Dim faltasDic = (From f In New InovarDal.DALMISI.TipoFaltumCollection().Load Select key = f.Pk_TipoFalta, val = f).ToDictionary(Function(x) x.key, Function(y) y.val)

        ' Each row becomes one Disciplina; rows are not grouped here, so one discipline can appear
        ' several times.
        For Each r As DataRow In dt.Rows

            Dim item As New Disciplina
            ' Every item shares the controller's config, so all periods use the current class's
            ' dates.
            item.config = config

            Dim idAno As Integer = r.Try(Turma.Columns.Fk_Ano, 0)
            Dim nomeTurma As String = r.Try(Turma.Columns.Designacao)
            item.Disciplina = r.Try(InovarDal.DALENSINOBASICO.Disciplina.Columns.NomeExtenso)

            item.IdDisciplina = r.Try(MatrizCurricular.Columns.Fk_Disciplina, 0)
            item.IdGrupo = r.Try(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
            item.IdTipo = r.Try(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)

            item.IdLinhaMatricula = r.Try(LinhaMatricula.Columns.Pk_LinhaMatricula, 0)

            item.Notas.Id = r.Try(LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota, 0)
            item.Notas.Nota1P = r.Try(LinhaMatriculaNota.Columns.Nota1P)
            item.Notas.Nota2P = r.Try(LinhaMatriculaNota.Columns.Nota2P)
            item.Notas.Nota3P = r.Try(LinhaMatriculaNota.Columns.Nota3P)

            'faltas da disciplina
            Dim faltasDisciplina = faltas.FindAll(Function(x) x.Fk_LinhaMatricula = item.IdLinhaMatricula)
            faltasDisciplina.ForEach(Sub(x)

                                         Dim f As New Falta
                                         f.Id = x.Pk_MatriculaFalta
                                         f.Data = x.DataFalta
                                         f.Inicio = x.HoraInicio
                                         f.Fim = x.HoraTermo
                                         f.IdTipo = x.Fk_TipoFalta
                                         ' The dictionary indexer requires every absence type to
                                         ' exist in the type table, otherwise a
                                         ' KeyNotFoundException is thrown.
                                         f.Letra = faltasDic(x.Fk_TipoFalta).Letra
                                         f.Descricao = faltasDic(x.Fk_TipoFalta).Descricao
                                         item.ListaFaltas.Add(f)

                                     End Sub)

            'tooltips
            item.Turma = anoEscolares.Try(idAno, "") & " " & nomeTurma

            ' The tooltip holds one entry per absence type, letter and count, separated by spaces;
            ' two absences of type X and one of type Y read "X (2) Y (1)", with X and Y being the
            ' type letters.
            Dim separador As String = " "
            Dim listaAbc As New List(Of String)
            For Each tipo In item.ListaFaltas.Select(Function(x) x.IdTipo).Distinct
                listaAbc.Add(faltasDic(tipo).Letra & " (" & item.ListaFaltas.FindAll(Function(x) x.IdTipo = tipo).Count & ")")
            Next

            item.GenericTooltipFaltas = String.Join(separador, listaAbc)

            myData.Add(item)

        Next


    End Sub

End Class
