' Manages lesson summaries (sumários) of one modular training group and the per-student absence
' records tied to each summary, through SubSonic DAL classes. SaveSumario inserts or updates a
' summary and, when that summary has no absence rows yet, creates one row per enrolled student.
' LoadAlunosPorTurma joins those rows back to the students and SaveAusencia edits one of them.
' LoadSumariosPorTurma lists the summaries with a running number, ApagaSumario removes a summary
' together with its absences, and LoadLable builds the header data for the module.
Imports SubSonic
Imports TalroZo.DALDTOs
Imports InovarDal

Namespace Formacoes
Public Class SumariosService

    Public Function LoadSumariosPorTurma(Fk_FModular As Integer) As List(Of DTOSumarioFModulares)

        Dim listSumario As New List(Of DTOSumarioFModulares)

        Dim mysumarios As DALFormacoes.SumarioCollection

        ' Loads every summary of the module, requesting descending order on Data and then on
        ' HoraInicio so the newest lesson comes first.
        mysumarios = New DALFormacoes.SumarioCollection().Where(DALFormacoes.Sumario.Columns.Fk_FormacaoModular_FModular, Fk_FModular).OrderByDesc(DALFormacoes.Sumario.Columns.Data).OrderByDesc(DALFormacoes.Sumario.Columns.HoraInicio).Load


        ' The number shown is derived from list position, not from the stored NumeroSumario: with
        ' 3 summaries the newest gets 3, the next 2 and the oldest 1.
        Dim Contador As Integer
        Contador = mysumarios.Count

        For Each sumario In mysumarios
            listSumario.Add(New DTOSumarioFModulares(sumario.Pk_Sumario, sumario.Data, sumario.DataEscritaSumario,
                                          sumario.HoraInicio, sumario.HoraFim, sumario.SumarioX, Contador))
            Contador -= 1
        Next

        Return listSumario

    End Function

    Public Function LoadAlunosPorTurma(Fk_FModular As Integer, Pk_Sumario As Integer) As List(Of DTOAlunosSumarios)

        Dim listAlunosSumarios As New List(Of DTOAlunosSumarios)
        Dim ausenciaText As String


        Dim turma As DALFormacoes.AlunosTurmaCollection
        ' All students enrolled in the module; each of them produces exactly one output row,
        ' whether or not an absence exists.
        turma = New DALFormacoes.AlunosTurmaCollection().Where(DALFormacoes.AlunosTurma.Columns.Fk_FormacaoModular_FModular, Fk_FModular).Load

        For Each aluno In turma

            Dim Pk_Ausencia As Integer = 0
            ' NumeroFalta is not computed here and goes out as 0 on every row.
            Dim NumeroFalta As Integer = 0
            ausenciaText = ""

            ' One query per student, matching both the student link and the summary; ExecuteSingle
            ' gives Nothing when no absence row exists.
            Dim ausencia = DALFormacoes.DB.Select().From(DALFormacoes.Ausencium.Schema).
                                          Where(DALFormacoes.Ausencium.Columns.Fk_AlunoTurma_FModular).IsEqualTo(aluno.Pk_AlunosTurmas).
                                          And(DALFormacoes.Ausencium.Columns.Fk_Sumario_FModular).IsEqualTo(Pk_Sumario).
                                          ExecuteSingle(Of DALFormacoes.Ausencium)()

            ' Without a matching row the DTO carries Pk_Ausencia 0 and empty absence text, which
            ' tells callers there is no record to update.
            If Not ausencia Is Nothing Then
                Pk_Ausencia = ausencia.Pk_Ausencia
                Pk_Sumario = ausencia.Fk_Sumario_FModular
                ausenciaText = ausencia.Ausencia
            End If

            listAlunosSumarios.Add(New DTOAlunosSumarios(Pk_Ausencia, aluno.Pk_AlunosTurmas, NumeroFalta, aluno.Processo, aluno.Nome, aluno.Presencas, ausenciaText))

        Next

        Return listAlunosSumarios

    End Function

    Public Sub SaveSumario(Pk_Sumario As Integer, Data As String, DataEscritaSumario As String, HoraInicio As String, _
                           HoraFim As String, Sumario As String, NumeroSumario As Integer, Fk_Fmodular As Integer)

        ' The constructor loads the row with this key; when none is found the object stays new and
        ' Save inserts it instead of updating.
        Dim mySumario As New DALFormacoes.Sumario(Pk_Sumario)

        mySumario.Pk_Sumario = Pk_Sumario
        mySumario.Data = Data
        mySumario.DataEscritaSumario = DataEscritaSumario
        mySumario.HoraInicio = HoraInicio
        mySumario.HoraFim = HoraFim
        mySumario.SumarioX = Sumario
        mySumario.NumeroSumario = NumeroSumario
        mySumario.Fk_FormacaoModular_FModular = Fk_Fmodular

        mySumario.Save()

        ' Looks up an absence row by summary key, so it depends on Pk_Sumario holding the saved
        ' row's key after Save; IsNew means no absence exists for this summary yet.
        Dim validador As New DALFormacoes.Ausencium(DALFormacoes.Ausencium.Columns.Fk_Sumario_FModular, mySumario.Pk_Sumario)

        ' Absence rows are created only on the first save; later edits of times or text leave the
        ' existing rows untouched.
        If validador.IsNew Then
            Dim alunosTurmaList As DALFormacoes.AlunosTurmaCollection

            alunosTurmaList = New DALFormacoes.AlunosTurmaCollection().Where(DALFormacoes.AlunosTurma.Columns.Fk_FormacaoModular_FModular, mySumario.Fk_FormacaoModular_FModular).Load

            ' Lesson length as a TimeSpan parsed from the time strings: "09:00" to "12:30" gives
            ' 03:30:00, which is stored as text on every student's row.
            Dim Presenca = CDate(mySumario.HoraFim) - CDate(mySumario.HoraInicio)

            For Each aluno In alunosTurmaList

                Dim ausenciaALunos As New DALFormacoes.Ausencium()

                ausenciaALunos.Fk_Sumario_FModular = mySumario.Pk_Sumario
                ausenciaALunos.Fk_AlunoTurma_FModular = aluno.Pk_AlunosTurmas
                ausenciaALunos.Presenca = Presenca.ToString
                ausenciaALunos.Fk_FormacaoModular_FModular = mySumario.Fk_FormacaoModular_FModular

                ausenciaALunos.Save()

            Next

        End If

    End Sub

    Public Sub SaveAusencia(Pk_Ausencia As Integer, Ausencia As String, Presenca As String)

        ' Loads the absence by key and overwrites both its text and its presence value before
        ' saving.
        Dim myAusencia As New DALFormacoes.Ausencium(Pk_Ausencia)

        myAusencia.Ausencia = Ausencia
        myAusencia.Presenca = Presenca
        myAusencia.Save()

    End Sub

    Public Sub ApagaSumario(Linhas As DTOSumarioFModulares)

        ' Absences are deleted before the summary so none is left pointing at a removed summary.
        DALFormacoes.Ausencium.Delete(DALFormacoes.Ausencium.Columns.Fk_Sumario_FModular, Linhas.Pk_Sumario)
        DALFormacoes.Sumario.Delete(Linhas.Pk_Sumario)

    End Sub
    Public Function LoadLable(Fk_FModular As Integer) As DTOFormacoesModularesAlunos

        ' Loads the module by key; HorasFormacao is passed as text and the last DTO argument is
        ' always an empty string.
        Dim myFModulares As New DALFormacoes.FModulare(Fk_FModular)

        Return New DTOFormacoesModularesAlunos(myFModulares.CodigoUnidadeFormacaoCurtaDuracao, myFModulares.UnidadeFormacaoCurtaDuracao,
                                               CStr(myFModulares.HorasFormacao), myFModulares.Turma, myFModulares.Inicio, myFModulares.Fim,
                                               myFModulares.Fk_Docente_Diversos, myFModulares.Termo, myFModulares.Pk_FModulares, "")
    End Function

End Class
End Namespace
