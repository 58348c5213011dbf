Imports TalroZo.EnsinoBasico
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data

Partial Public Class InstrumentosDeAvaliacao

  Partial Friend NotInheritable Class erj
    Public apvu As DataTable
    Public apvv As Dictionary(Of Integer, GalmelioDal.DALMISI.SituacaoMatricula)
    ''' <summary>
    ''' ConcurrentBag allows adds from several threads at once, but keeps no order. Callers must
    ''' sort by Ordem themselves.
    ''' </summary>
    Public apvw As Concurrent.ConcurrentBag(Of AlunoParaResultados)

    Friend Sub apvx(aln As KeyValuePair(Of Integer, GalmelioDal.DALIDENT.IdentAluno))
      Dim aluno As Integer = aln.Key
      Dim processo As Integer = aln.Value.NumeroProcesso
      Dim numero As Integer = 0
      Dim dataSituacao As Date = New Date(1900, 1, 1)
      Dim situacao As Integer = 1
      Dim fkAnoLectivo As Integer = 0


      ' Only the first row found for the student is used. With no row, the entry keeps number 0,
      ' situation 1, date 1900-01-01 and year 0.
      Dim aluMatrs = apvu.Select("FK_Aluno = " & aln.Value.Pk_IdentAluno)
      If aluMatrs.Length > 0 Then
        Dim idMatricula = DataRows.Try(aluMatrs.First, "PK_Matricula", 0)
        numero = DataRows.Try(aluMatrs.First, "Ordem", 0)
        situacao = DataRows.Try(aluMatrs.First(), "Fk_Situacao", 0)
        dataSituacao = DataRows.Try(Of Date)(aluMatrs.First(), "DataSituacao", dataSituacao)
        ' The test uses the enrolment situation. A true result replaces both the date and the
        ' situation with the discipline-level values.
        If InstrumentosDeAvaliacao.SituacaoDisciplina(situacao) = True Then
          dataSituacao = DataRows.Try(Of Date)(aluMatrs.First(), "DataSituacaoDisciplina", dataSituacao)
          situacao = DataRows.Try(aluMatrs.First(), "Fk_SituacaoDisciplina", 1)
        End If
        Dim turmaIDDisciplina = DataRows.Try(aluMatrs.First(), "TurmaDaDisciplinaId", 0)
        Dim turmaIDMatricula = DataRows.Try(aluMatrs.First(), "TurmaDaMatriculaId", 0)
        ' When the discipline is taught in a class other than the enrolment's, the number comes
        ' from the extra enrolment for that class. It is 0 when no such row exists, so the
        ' enrolment's Ordem is never kept here.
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

      ' A situation missing from apvv yields an empty abbreviation instead of an error.
      Dim situacaoNome As String = apvv.Try(situacao, New GalmelioDal.DALMISI.SituacaoMatricula With {.Abreviatura = ""}).Abreviatura

      apvw.Add(New AlunoParaResultados With {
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


  Friend NotInheritable Class erk
    Public apvy As DataTable
    Public apvz As Dictionary(Of Integer, String)
    Public apwa As Concurrent.ConcurrentBag(Of AlunoParaResultados)

    Friend Sub apwb(aln As KeyValuePair(Of Integer, GalmelioDal.DALIDENT.IdentAluno))
      Dim aluno As Integer = aln.Key
      Dim processo As Integer = aln.Value.NumeroProcesso
      Dim numero As Integer = 0
      Dim dataSituacao As Date = New Date(1900, 1, 1)
      Dim situacao As Integer = 1
      Dim situacaoNome As String = ""
      Dim aluMatrs = apvy.Select(BriteRix.DAL.Matricula.Columns.Fk_Aluno & " = " & aln.Value.Pk_IdentAluno)

      Dim avaliacao As Double = 0.0

      If aluMatrs.Length > 0 Then
        Dim idMatricula As Integer = DataRows.Try(aluMatrs.First(), BriteRix.DAL.Matricula.Columns.Pk_Matricula, 0)
        numero = DataRows.Try(aluMatrs.First(), BriteRix.DAL.Matricula.Columns.NumeroOrdemTurma, 0)
        avaliacao = DataRows.Try(Of Double)(aluMatrs.First, BriteRix.DAL.LinhaMatriculaModulo.Columns.Nota, avaliacao)
        situacao = DataRows.Try(aluMatrs.First(), BriteRix.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula, 0)
        dataSituacao = DataRows.Try(Of Date)(aluMatrs.First(), BriteRix.DAL.LinhaMatricula.Columns.DataSituacao, dataSituacao)

        situacaoNome = apvz.Try(situacao, "")
      End If

      apwa.Add(New AlunoParaResultados With {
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


  Friend NotInheritable Class erl
    Public apwc As Integer
    Public apwd As erm

    ''' <summary>
    ''' Only apwc is copied. apwd must be assigned before apwe is called.
    ''' </summary>
    Public Sub New(arg0 As erl)
      If arg0 IsNot Nothing Then
        apwc = arg0.apwc
      End If
    End Sub

    Friend Function apwe(x As EnsinoBasico.Vocacional.DTO.LinhaMatricula) As Boolean
      Return x.Fk_LinhaMatricula = apwc AndAlso x.Fk_MatrizModuloVocacional = apwd.apwf
    End Function
  End Class

  Friend NotInheritable Class erm
    Public apwf As Integer

    Public Sub New(arg0 As erm)
      If arg0 IsNot Nothing Then
        apwf = arg0.apwf
      End If
    End Sub
  End Class

  Friend NotInheritable Class ern
    Public apwg As InstrumentoParaAvaliar
    Public apwh As String
    Public apwi As String

    Friend Sub apwj(n As Resultados)
      ApagaNota(n.ID, apwg.AplicacaoOrigem, apwh, apwi)
    End Sub
  End Class

  Friend NotInheritable Class ero
    Public apwk As Integer

    ''' <summary>
    ''' Only apwk is copied from arg0; a Nothing argument leaves it 0.
    ''' </summary>
    Public Sub New(arg0 As ero)
      If arg0 IsNot Nothing Then
        apwk = arg0.apwk
      End If
    End Sub

    Friend Function apwl(X As GalmelioDal.DALENSINOBASICO.OfertaTurno) As Boolean
      Return X.Fk_OfertaCurricular = apwk
    End Function
  End Class

End Class
