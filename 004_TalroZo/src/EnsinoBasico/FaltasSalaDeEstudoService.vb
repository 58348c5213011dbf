' Reads and saves rows of the SumariosFaltaSalaDeEstudo table through SubSonic queries, turning
' them into DTOFaltasSalaDeEstudo objects. The class-mode read builds one DTO per requested
' student and fills gaps with entries whose key is 0. The free-mode read returns only rows already
' stored. Per-student values come from SalaDeEstudoService.GetDicAlunos in both reads. Saving
' copies each DTO into a record, saves it and writes the resulting key back into the DTO. The
' class also looks up a student and class by process number and counts time overlaps for a student
' on a date.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.SubSonicHelper
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL
Imports TalroZo.DALDTOs
Imports System.Data.SqlClient

Namespace EnsinoBasico
Public Class FaltasSalaDeEstudoService

    ''' <summary>
    ''' Distinct removes repeated ids so ToDictionary cannot fail on duplicate keys. Students
    ''' without rows keep False, because the grouped query returns no row for them; for example, [5,
    ''' 5, 7] with two rows for 5 gives {5: True, 7: False}.
    ''' </summary>
    Public Function GetDicAlunoFaltas(lAlunos As List(Of Integer)) As Dictionary(Of Integer, Boolean)

        Dim dicAluno = lAlunos.Distinct().ToDictionary(Function(k) k, Function(v) False)

        Dim dt = DB.Select(SubsonicExtensions.Group(SumariosFaltaSalaDeEstudo.Fk_AlunoColumn, "Fk_Aluno"), _
                            SubsonicExtensions.Count(SumariosFaltaSalaDeEstudo.Fk_AlunoColumn, "Total")) _
                .From(SumariosFaltaSalaDeEstudo.Schema) _
                .Where(SumariosFaltaSalaDeEstudo.Fk_AlunoColumn).In(lAlunos) _
                .ExecuteDataSet _
                .Tables(0)

        For Each r As DataRow In dt.Rows
            ' A row whose student id is null is stored under key 0 by the Try fallback.
            dicAluno(r.Try("Fk_Aluno", 0)) = CInt(r("Total")) > 0
        Next

        Return dicAluno
    End Function

    ''' <summary>
    ''' Returns one DTO per entry of lAlunos, in that order, so a repeated id yields repeated DTOs.
    ''' Stored rows must match the discipline, the summary, the date and the exact start and end
    ''' strings.
    ''' </summary>
    Public Function GetPresencasSalaDeEstudoTurma(idDisciplinaSalaDeEstudo As Integer,
                                                idSalaDeEstudo As Integer,
                                                data As Date,
                                                horaInicio As String,
                                                horaFim As String,
                                                lAlunos As List(Of Integer),
                                                idSumario As Integer) As List(Of DTOFaltasSalaDeEstudo)

        Dim lFaltas As New List(Of DTOFaltasSalaDeEstudo)()

        Dim dicAlunos = New SalaDeEstudoService().GetDicAlunos(lAlunos)

        Dim lFaltasEmBD = DB.Select().From(SumariosFaltaSalaDeEstudo.Schema) _
                       .Where(SumariosFaltaSalaDeEstudo.Columns.Fk_DisciplinaSalaDeEstudo).IsEqualTo(idDisciplinaSalaDeEstudo) _
                       .And(SumariosFaltaSalaDeEstudo.Columns.Fk_SumariosSalaDeEstudo).IsEqualTo(idSumario) _
                      .And(SumariosFaltaSalaDeEstudo.Columns.DataSumario).IsEqualTo(data) _
                      .And(SumariosFaltaSalaDeEstudo.Columns.HoraInicio).IsEqualTo(horaInicio) _
                      .And(SumariosFaltaSalaDeEstudo.Columns.HoraFim).IsEqualTo(horaFim) _
                       .And(SumariosFaltaSalaDeEstudo.Columns.Fk_Aluno).In(lAlunos).ExecuteAsCollection(Of SumariosFaltaSalaDeEstudoCollection)()

        For Each idAluno As Integer In lAlunos
            Dim idAlunoThread = idAluno 'O thread pode ir buscar idAluno variável errada (a do IEnumerable em vez do Integer correto)
            Dim falta = lFaltasEmBD.Where(Function(x) x.Fk_Aluno = idAlunoThread)
            ' When no stored row exists, the DTO gets key 0 and type 0. SaveFaltaSalaDeEstudo
            ' later passes that key to the record constructor.
            If falta.Count = 0 Then
                lFaltas.Add(New DTOFaltasSalaDeEstudo(0, idAlunoThread, dicAlunos(idAlunoThread), data, horaInicio, horaFim, _
                                                      idSalaDeEstudo, idDisciplinaSalaDeEstudo, 0, idSumario))
            Else
                ' If several stored rows match the student, only the first is used and the rest
                ' are ignored.
                Dim primeiraFalta = falta(0)
                lFaltas.Add(New DTOFaltasSalaDeEstudo(primeiraFalta.Pk_SumariosFaltaSalaDeEstudo, primeiraFalta.Fk_Aluno, _
                                                      dicAlunos(idAlunoThread), data, horaInicio, horaFim,
                                                      idSalaDeEstudo, idDisciplinaSalaDeEstudo, _
                                                      primeiraFalta.TipoFaltaSalaDeEstudo, idSumario))
            End If
        Next

        Return lFaltas
    End Function

    ''' <summary>
    ''' Unlike the class variant, there is no student list and no summary filter. It returns every
    ''' stored row for the discipline, date and times, and each DTO takes its row's own date, times
    ''' and summary id. No rows gives an empty list.
    ''' </summary>
    Public Function GetPresencasSalaDeEstudoLivre(idDisciplinaSalaDeEstudo As Integer,
                                                idSalaDeEstudo As Integer,
                                                data As Date,
                                                horaInicio As String,
                                                horaFim As String,
                                                idSumario As Integer) As List(Of DTOFaltasSalaDeEstudo)

        Dim lFaltas As New List(Of DTOFaltasSalaDeEstudo)()

        Dim lFaltasEmBD = DB.Select().From(SumariosFaltaSalaDeEstudo.Schema) _
                .Where(SumariosFaltaSalaDeEstudo.Columns.Fk_DisciplinaSalaDeEstudo).IsEqualTo(idDisciplinaSalaDeEstudo) _
                .And(SumariosFaltaSalaDeEstudo.Columns.DataSumario).IsEqualTo(data) _
               .And(SumariosFaltaSalaDeEstudo.Columns.HoraInicio).IsEqualTo(horaInicio) _
               .And(SumariosFaltaSalaDeEstudo.Columns.HoraFim).IsEqualTo(horaFim) _
                                    .ExecuteAsCollection(Of SumariosFaltaSalaDeEstudoCollection)()


        Dim lIdAlunos As List(Of Integer) = lFaltasEmBD.Select(Function(x) x.Fk_Aluno).ToList()

        ' The lookup is built only from the students found in the stored rows, so every row's
        ' Fk_Aluno is among the ids requested.
        Dim dicAlunos = New SalaDeEstudoService().GetDicAlunos(lFaltasEmBD.Select(Function(x) x.Fk_Aluno).ToList())


        For Each f In lFaltasEmBD
            lFaltas.Add(New DTOFaltasSalaDeEstudo(f.Pk_SumariosFaltaSalaDeEstudo, f.Fk_Aluno, _
                                                  dicAlunos(f.Fk_Aluno), f.DataSumario, f.HoraInicio, f.HoraFim, _
                                                  idSalaDeEstudo, idDisciplinaSalaDeEstudo, _
                                                  f.TipoFaltaSalaDeEstudo, f.Fk_SumariosSalaDeEstudo))


        Next

        Return lFaltas
    End Function


    ''' <summary>
    ''' The record is built from the DTO's key before the fields are copied onto it. After the save,
    ''' the record's key is written back into the same DTO, so a DTO read with key 0 receives the
    ''' stored key.
    ''' </summary>
    Public Function SaveFaltaSalaDeEstudo(falta As DTOFaltasSalaDeEstudo) As DTOFaltasSalaDeEstudo

        Dim aux As New SumariosFaltaSalaDeEstudo(falta.PK_FaltaSumarioSalaDeEstudo)
        aux.Fk_SalaDeEstudo = falta.FK_SalaDeEstudo
        aux.Fk_DisciplinaSalaDeEstudo = falta.FK_DisciplinaSalaDeEstudo
        aux.Fk_Aluno = falta.FK_Aluno
        aux.HoraInicio = falta.HoraInicio
        aux.HoraFim = falta.HoraFim
        aux.DataSumario = falta.DataSumario
        aux.Fk_SumariosSalaDeEstudo = falta.FK_Sumario
        aux.TipoFaltaSalaDeEstudo = falta.TipoFaltaSalaDeEstudo

        ' Save runs only when copying changed a field, so an unchanged DTO causes no write.
        If aux.IsDirty Then
            aux.Save()
        End If

        falta.PK_FaltaSumarioSalaDeEstudo = aux.Pk_SumariosFaltaSalaDeEstudo

        Return falta
    End Function


    ''' <summary>
    ''' Saves in list order and returns the same list instance; assigning to falta inside the loop
    ''' does not replace the list's entries.
    ''' </summary>
    Public Function SaveFaltasSalaDeEstudo(faltas As List(Of DTOFaltasSalaDeEstudo)) As List(Of DTOFaltasSalaDeEstudo)
        For Each falta As DTOFaltasSalaDeEstudo In faltas
            falta = SaveFaltaSalaDeEstudo(falta)
        Next
        Return faltas
    End Function


    ''' <summary>
    ''' Returns Nothing when no student has this process number. Otherwise it returns a dictionary
    ''' with the keys IDAluno, NomeAluno and Turma, where Turma stays "--" if the student has no
    ''' enrolment.
    ''' </summary>
    Public Function GetNomeTurmaByNumeroProcesso(numeroProcesso As Integer) As Dictionary(Of String, String)
        Dim identAluno = DB.Select().From(InovarDal.DALIDENT.IdentAluno.Schema).Where(InovarDal.DALIDENT.IdentAluno.Columns.NumeroProcesso).IsEqualTo(numeroProcesso).ExecuteSingle(Of InovarDal.DALIDENT.IdentAluno)()
        If identAluno Is Nothing Then
            Return Nothing
        End If

        Dim nomeAluno As String = identAluno.Nome
        Dim idAluno As Integer = identAluno.Pk_IdentAluno

        Dim designacaoTurma As String = "--"

        Dim dtTurma = DB.Select(Turma.Columns.Designacao, Turma.Columns.Fk_Ano) _
                      .From(Matricula.Schema) _
                      .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                      .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                      .ExecuteDataSet().Tables(0)

        ' With several enrolments, only the first returned row is used, and the query sets no
        ' order. The text is the year designation, a space and the class designation; for example,
        ' "7" and "B" give "7 B".
        If dtTurma.Rows.Count > 0 Then
            ' A null Fk_Ano falls back to 0. If no year record loads, GetDesignacaoAnoEscolar
            ' returns "", giving a leading space such as " B".
            Dim fk_anoEscolar As Integer = dtTurma(0).Try(Turma.Columns.Fk_Ano, 0)
            designacaoTurma = GetDesignacaoAnoEscolar(fk_anoEscolar) & " " & dtTurma(0).Try(Turma.Columns.Designacao)
        End If

        Dim dicRetorno As New Dictionary(Of String, String)
        dicRetorno("IDAluno") = idAluno.ToString
        dicRetorno("NomeAluno") = nomeAluno
        dicRetorno("Turma") = designacaoTurma
        Return dicRetorno

    End Function

    Private Function GetDesignacaoAnoEscolar(idAnoEscolar As Integer) As String
        Dim anoEscolar As New InovarDal.DALIDENT.NomeAnoEscolar(idAnoEscolar)
        ' IsNew means no row was loaded for the id, so an empty string is returned instead of a
        ' designation.
        Return If(anoEscolar.IsNew, "", anoEscolar.Designacao)
    End Function


    ''' <summary>
    ''' Returns True when any stored row for the same student and date has a time span overlapping
    ''' the DTO's span. It does not filter by discipline, summary or key, so a stored row with this
    ''' DTO's own key also counts.
    ''' </summary>
    Public Function ExistsPresencaSalaDeEstudoOutroProfessor(d As DTOFaltasSalaDeEstudo) As Boolean
        ' Criar Select
        Dim InicioSQL = "CAST(" & SumariosFaltaSalaDeEstudo.Columns.HoraInicio & " AS TIME)"
        Dim FimSQL = "CAST(" & SumariosFaltaSalaDeEstudo.Columns.HoraFim & " AS TIME)"

        ' The three OR branches test whether the stored span contains the new start, contains the
        ' new end, or lies inside the new span. The bounds are inclusive, so 10:00-11:00 and
        ' 11:00-12:00 count as overlapping. Casting to TIME compares times rather than text, so
        ' "9:00" is earlier than "10:00".
        Dim SQL As String = DB.Select("COUNT(*)").From(SumariosFaltaSalaDeEstudo.Schema).BuildSqlStatement() & _
            " WHERE " & _
        SumariosFaltaSalaDeEstudo.Columns.Fk_Aluno & " = @FK_Aluno " & _
        " AND " & SumariosFaltaSalaDeEstudo.Columns.DataSumario & " = CONVERT(DATETIME, @DataSumario ,105) " & _
        " AND (( " & InicioSQL & " < =  CAST(@pInicio AS TIME)  AND " & FimSQL & "  > = CAST(@pInicio  AS TIME))  " & _
        " OR  (" & InicioSQL & "  < =  CAST(@pFim AS TIME)  AND " & FimSQL & "  > = CAST(@pFim  AS TIME))  " & _
        " OR  (" & InicioSQL & "  > =  CAST(@pInicio AS TIME) AND " & FimSQL & "  < = CAST(@pFim  AS TIME))) "

        'Executar SQL
        Dim countMarcacoes = Q(ConnString.SubsonicProviderHelpers.Basico, SQL, Parameter("FK_Aluno", d.FK_Aluno), _
                    Parameter("DataSumario", d.DataSumario), _
                    Parameter("pInicio", d.HoraInicio), _
                    Parameter("pFim", d.HoraFim)).FirstCell(Of Integer)(0)

        Return countMarcacoes > 0
    End Function
End Class
End Namespace
