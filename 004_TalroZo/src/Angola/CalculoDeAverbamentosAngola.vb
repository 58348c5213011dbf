Imports CalculoDeAverbamentosAngola

Namespace Global.CalculoDeAverbamentosAngola
    ''' <summary>
    ''' One subject's result of a student at a moment, as the Angola averbamento reads it
    ''' (ValidaOpcoes counts the option subjects among them). A namespace of its own at the top,
    ''' where ValidaOpcoes's Imports line finds it.
    ''' </summary>
    Public Class DisciplinasAverb
        Public Property idDisciplina As Integer
        Public Property Nota As String = ""
        Public Property Positiva As Boolean
    End Class
End Namespace

Namespace Angola
    ''' <summary>
    ''' The transition of an Angola enrolment at a moment: the student's subject results at that
    ''' moment, as Avaliacao stores them in the assessment service (Momento "1" to "3"; the final
    ''' moment reads the third). Transita when every subject passes, NaoTransita otherwise, the
    ''' default given when there is no result.
    ''' </summary>
    Public Class CalculoDeAverbamentosAngola

        ''' <summary>The pass mark of the 0-20 scale the Angola grades use (MF rounded as AvaliacaoPorAluno2021 rounds).</summary>
        Public Const NotaMinimaPositiva As Double = 10
        ''' <summary>Negative subjects a student may have and still pass: no file of Angola/ allows one.</summary>
        Public Const NegativasPermitidas As Integer = 0

        Public Function GetAverbamento(pkMatricula As Integer, pkTurma As Integer, momento As MomentoAverbamento, porDefeito As AverbAngola) As AverbAngola
            Dim disciplinas = GetDisciplinas(pkMatricula, pkTurma, momento)
            If disciplinas.Count = 0 Then Return porDefeito
            Dim negativas = disciplinas.Where(Function(x) Not x.Positiva).Count()
            Return If(negativas <= NegativasPermitidas, AverbAngola.Transita, AverbAngola.NaoTransita)
        End Function

        ''' <summary>
        ''' The student's graded subjects of the class at the moment (one per subject, the first
        ''' stored result where there are several).
        ''' </summary>
        Public Function GetDisciplinas(pkMatricula As Integer, pkTurma As Integer, momento As MomentoAverbamento) As List(Of DisciplinasAverb)
            Dim res As New List(Of DisciplinasAverb)
            Dim matricula As New InovarDal.DALENSINOBASICO.Matricula(pkMatricula)
            If matricula.IsNew Then Return res
            If pkTurma = 0 Then pkTurma = matricula.Fk_Turma
            Dim m As Integer = If(momento = MomentoAverbamento.final, CInt(MomentoAverbamento.terceiro), CInt(momento))

            Dim api As New MilaLia.Avaliacoes.V3.API("", MilaLia.Core.[Shared].AppItem.Inovar)
            Dim avaliacoes = api.ListarAvaliacoesDoAlunoETurma(CStr(matricula.Fk_Aluno), CStr(pkTurma)).
                Where(Function(x) x.Momento = CStr(m) AndAlso Not String.IsNullOrWhiteSpace(x.NotaValor))
            For Each grupo In avaliacoes.GroupBy(Function(x) x.Disciplina)
                Dim idDisciplina As Integer
                If Not Integer.TryParse(grupo.Key, idDisciplina) Then Continue For
                Dim av = grupo.First()
                res.Add(New DisciplinasAverb With {.idDisciplina = idDisciplina, .Nota = av.NotaValor, .Positiva = Passa(av)})
            Next
            Return res
        End Function

        Private Shared Function Passa(av As MilaLia.Avaliacoes.V3.Avaliacao) As Boolean
            If av.NotaPositiva Then Return True
            Dim valor As Double
            If Not Double.TryParse(av.NotaValor.Replace(",", "."), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, valor) Then Return False
            Return Math.Round(valor, MidpointRounding.AwayFromZero) >= NotaMinimaPositiva
        End Function

    End Class
End Namespace
