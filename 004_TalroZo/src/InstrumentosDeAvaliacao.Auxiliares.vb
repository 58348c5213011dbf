' Helper classes for evaluation instruments hold shared inputs in public fields and expose
' one-argument methods that are applied once per item. The two student builders find a student's
' first row in a preloaded enrolment DataTable, derive number, situation and date with fallbacks,
' and add an AlunoParaResultados to a ConcurrentBag. The filter classes carry ids and return
' Boolean matches, and their copy constructors clone those ids. The delete helper forwards each
' result to ApagaNota. The fields must be assigned before any per-item method runs.
Imports TalroZo.EnsinoBasico
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data

Partial Public Class InstrumentosDeAvaliacao

  Partial Friend NotInheritable Class AlunosRegularParaResultados
    ''' <summary>
    ''' Enrolment rows are matched on FK_Aluno, and only the first matching row is read.
    ''' </summary>
    Public matriculas As DataTable
    ''' <summary>
    ''' Maps situation ids to records whose Abreviatura becomes the displayed situation.
    ''' </summary>
    Public situacoesMatricula As Dictionary(Of Integer, GalmelioDal.DALMISI.SituacaoMatricula)
    ''' <summary>
    ''' Receives one entry per AdicionaAluno call, and a ConcurrentBag accepts adds from several
    ''' threads.
    ''' </summary>
    Public alunos As Concurrent.ConcurrentBag(Of AlunoParaResultados)

    Friend Sub AdicionaAluno(aln As KeyValuePair(Of Integer, GalmelioDal.DALIDENT.IdentAluno))
      Dim aluno As Integer = aln.Key
      Dim processo As Integer = aln.Value.NumeroProcesso
      Dim numero As Integer = 0
      ' These defaults stand when the student has no enrolment row: date 1900-01-01, situation 1,
      ' number 0 and year 0.
      Dim dataSituacao As Date = New Date(1900, 1, 1)
      Dim situacao As Integer = 1
      Dim fkAnoLectivo As Integer = 0


      ' The filter is built by concatenation, so Pk_IdentAluno 42 gives "FK_Aluno = 42". The
      ' output's IDAluno comes from aln.Key instead.
      Dim aluMatrs = matriculas.Select("FK_Aluno = " & aln.Value.Pk_IdentAluno)
      If aluMatrs.Length > 0 Then
        Dim idMatricula = DataRows.Try(aluMatrs.First, "PK_Matricula", 0)
        numero = DataRows.Try(aluMatrs.First, "Ordem", 0)
        situacao = DataRows.Try(aluMatrs.First(), "Fk_Situacao", 0)
        dataSituacao = DataRows.Try(Of Date)(aluMatrs.First(), "DataSituacao", dataSituacao)
        ' For a discipline-level situation, the discipline's date and situation replace the
        ' enrolment's. A missing Fk_SituacaoDisciplina falls back to 1.
        If InstrumentosDeAvaliacao.SituacaoDisciplina(situacao) = True Then
          dataSituacao = DataRows.Try(Of Date)(aluMatrs.First(), "DataSituacaoDisciplina", dataSituacao)
          situacao = DataRows.Try(aluMatrs.First(), "Fk_SituacaoDisciplina", 1)
        End If
        Dim turmaIDDisciplina = DataRows.Try(aluMatrs.First(), "TurmaDaDisciplinaId", 0)
        Dim turmaIDMatricula = DataRows.Try(aluMatrs.First(), "TurmaDaMatriculaId", 0)
        ' When the discipline's class differs from the enrolment's class, the number comes from
        ' the MatriculaSecundarioExtra row for that enrolment and class. With Ordem 7 and no such
        ' row, Numero ends up 0, not 7.
        If turmaIDDisciplina <> turmaIDMatricula Then
          Dim matrSec = GalmelioDal.DALENSINOBASICO.DB.Select().
           From(GalmelioDal.DALENSINOBASICO.MatriculaSecundarioExtra.Schema).
           Where(GalmelioDal.DALENSINOBASICO.MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(idMatricula).
           And(GalmelioDal.DALENSINOBASICO.MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(turmaIDDisciplina).
           ExecuteSingle(Of GalmelioDal.DALENSINOBASICO.MatriculaSecundarioExtra)()
          numero = 0
          If matrSec IsNot Nothing Then
            numero = matrSec.Numeracao
          End If
        End If

        fkAnoLectivo = DataRows.Try(aluMatrs.First(), GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_AnoNaTurma, 0)
      End If

      ' A situation missing from situacoesMatricula yields an empty abbreviation instead of an error.
      Dim situacaoNome As String = situacoesMatricula.Try(situacao, New GalmelioDal.DALMISI.SituacaoMatricula With {.Abreviatura = ""}).Abreviatura

      ' Ordem and Numero always receive the same value.
      alunos.Add(New AlunoParaResultados With {
        .IDAluno = aluno,
        .Ordem = numero,
        .Nome = aln.Value.Nome,
        .Processo = processo,
        .Numero = numero,
        .Situacao = situacaoNome,
        .DataSituacao = dataSituacao,
        .IdAnoAluno = fkAnoLectivo
      })
    End Sub
  End Class


  Friend NotInheritable Class AlunosProfissionalParaResultados
    Public matriculas As DataTable
    Public situacoes As Dictionary(Of Integer, String)
    Public alunos As Concurrent.ConcurrentBag(Of AlunoParaResultados)

    Friend Sub AdicionaAluno(aln As KeyValuePair(Of Integer, GalmelioDal.DALIDENT.IdentAluno))
      Dim aluno As Integer = aln.Key
      Dim processo As Integer = aln.Value.NumeroProcesso
      Dim numero As Integer = 0
      Dim dataSituacao As Date = New Date(1900, 1, 1)
      Dim situacao As Integer = 1
      Dim situacaoNome As String = ""
      ' The column name comes from a constant. Otherwise this follows the regular builder's
      ' first-row lookup.
      Dim aluMatrs = matriculas.Select(BriteRix.DAL.Matricula.Columns.Fk_Aluno & " = " & aln.Value.Pk_IdentAluno)

      Dim avaliacao As Double = 0.0

      If aluMatrs.Length > 0 Then
        Dim idMatricula As Integer = DataRows.Try(aluMatrs.First(), BriteRix.DAL.Matricula.Columns.Pk_Matricula, 0)
        numero = DataRows.Try(aluMatrs.First(), BriteRix.DAL.Matricula.Columns.NumeroOrdemTurma, 0)
        ' The grade is read from the same enrolment row and stays 0.0 when absent.
        avaliacao = DataRows.Try(Of Double)(aluMatrs.First, BriteRix.DAL.LinhaMatriculaModulo.Columns.Nota, avaliacao)
        situacao = DataRows.Try(aluMatrs.First(), BriteRix.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula, 0)
        dataSituacao = DataRows.Try(Of Date)(aluMatrs.First(), BriteRix.DAL.LinhaMatricula.Columns.DataSituacao, dataSituacao)

        ' No enrolment row or an unknown situation id both give an empty situation name.
        situacaoNome = situacoes.Try(situacao, "")
      End If

      ' TemAvaliacaoAoMomento is False for a grade of exactly 0.0, whether it was stored or
      ' defaulted. AvaliacaoAoMomento uses Double.ToString with the current culture.
      alunos.Add(New AlunoParaResultados With {
        .IDAluno = aluno,
        .Ordem = numero,
        .Nome = aln.Value.Nome,
        .Processo = processo,
        .Numero = numero,
        .Situacao = situacaoNome,
        .DataSituacao = dataSituacao,
        .TemAvaliacaoAoMomento = avaliacao <> 0.0,
        .AvaliacaoAoMomento = avaliacao.ToString
      })
    End Sub

  End Class


  Friend NotInheritable Class FiltroLinhaMatriculaModulo
    Public idLinhaMatricula As Integer
    Public modulo As ModuloDaMatriz

    ''' <summary>
    ''' Only idLinhaMatricula is copied. modulo must be assigned before EDaLinhaEModulo is called.
    ''' </summary>
    Public Sub New(origem As FiltroLinhaMatriculaModulo)
      If origem IsNot Nothing Then
        idLinhaMatricula = origem.idLinhaMatricula
      End If
    End Sub

    Friend Function EDaLinhaEModulo(x As EnsinoBasico.Vocacional.DTO.LinhaMatricula) As Boolean
      ' Both the line id and the module id must match for True.
      Return x.Fk_LinhaMatricula = idLinhaMatricula AndAlso x.Fk_MatrizModuloVocacional = modulo.idMatrizModulo
    End Function
  End Class

  Friend NotInheritable Class ModuloDaMatriz
    Public idMatrizModulo As Integer

    Public Sub New(origem As ModuloDaMatriz)
      ' A Nothing origem leaves idMatrizModulo 0.
      If origem IsNot Nothing Then
        idMatrizModulo = origem.idMatrizModulo
      End If
    End Sub
  End Class

  Friend NotInheritable Class ApagaNotasDoInstrumento
    Public instrumento As InstrumentoParaAvaliar
    Public user As String
    Public ip As String

    ''' <summary>
    ''' ApagaNota receives the result's ID together with the instrument's AplicacaoOrigem, user and
    ''' ip, so instrumento must be set beforehand.
    ''' </summary>
    Friend Sub ApagaNotaDoResultado(n As Resultados)
      ApagaNota(n.ID, instrumento.AplicacaoOrigem, user, ip)
    End Sub
  End Class

  Friend NotInheritable Class FiltroOfertaCurricular
    Public idOfertaCurricular As Integer

    ''' <summary>
    ''' Only idOfertaCurricular is copied from origem; a Nothing argument leaves it 0.
    ''' </summary>
    Public Sub New(origem As FiltroOfertaCurricular)
      If origem IsNot Nothing Then
        idOfertaCurricular = origem.idOfertaCurricular
      End If
    End Sub

    Friend Function EDaOferta(X As GalmelioDal.DALENSINOBASICO.OfertaTurno) As Boolean
      ' With the default idOfertaCurricular of 0, only offers whose Fk_OfertaCurricular is 0
      ' match.
      Return X.Fk_OfertaCurricular = idOfertaCurricular
    End Function
  End Class

End Class
