' Builds one list of classes for a school year by merging basic-education classes with
' professional-education classes, the latter only when SubSistema.TemProfissional(False) returns
' True. Each source row is joined in memory to its school and, for basic classes, to its year
' name. Rows with no match are dropped. Both kinds are mapped to the same Turma shape, tagged by
' app, and the merged list is sorted at the end.
Option Strict On
Imports InovarDal.DALENSINOBASICO

Namespace PublicoAlvo

    Public Class PublicoAlvoService

        Public Function GetListaTurmasParaPublicoAlvo(anoLetivo As Integer) As List(Of Turma)
            Dim lista As New List(Of Turma)
            Dim turmasEB = New InovarDal.DALENSINOBASICO.TurmaCollection().Where(InovarDal.DALENSINOBASICO.Turma.Columns.AnoLectivo, anoLetivo).Load()
            ' Year names and school groupings are loaded once, unfiltered, and searched with Find
            ' for each class. The school list is reused by the professional loop below.
            Dim anosEscolaresEB As List(Of InovarDal.DALIDENT.NomeAnoEscolar) = New InovarDal.DALIDENT.NomeAnoEscolarCollection().Load().ToList()
            Dim agrupamentosEB = New InovarDal.DALIDENT.EscolasAgrupamentoCollection().Load().ToList()
            For Each turma In turmasEB
                Dim anoEscolar As InovarDal.DALIDENT.NomeAnoEscolar = anosEscolaresEB.Find(Function(x) x.Pk_NomeAnoEscolar = turma.Fk_Ano)
                ' A class whose year or school is not found is skipped and never reaches the
                ' result.
                If anoEscolar Is Nothing Then Continue For
                Dim agrupamento As InovarDal.DALIDENT.EscolasAgrupamento = agrupamentosEB.Find(Function(x) x.Pk_EscolaAgrupamento = turma.Fk_Escola)
                If agrupamento Is Nothing Then Continue For
                lista.Add(New Turma() With {
                          .idTurma = turma.Pk_Turma,
                          .app = MilaLia.Core.Shared.AppItem.Ensino_Basico,
                          .idAno = turma.Fk_Ano,
                          .idEscola = turma.Fk_Escola,
                          .ano = anoEscolar.NomeAbreviadoParaTurma,
                          .nome = turma.Designacao,
                          .escola = agrupamento.NomeEscola
                    })
            Next

            If SubSistema.TemProfissional(False) Then
                Dim turmasEP = New BriteRix.DAL.TurmaCollection().Where(BriteRix.DAL.Turma.Columns.AnoLectivo, anoLetivo).Load()
                For Each turma In turmasEP
                    Dim agrupamento As InovarDal.DALIDENT.EscolasAgrupamento = agrupamentosEB.Find(Function(x) x.Pk_EscolaAgrupamento = turma.Fk_EscolaAgrupamento)
                    If agrupamento Is Nothing Then Continue For
                    Dim ano As String = ""
                    ' Only year ids 14, 15 and 16 get a label. Any other id leaves ano as an empty
                    ' string, but the class is still added.
                    Select Case turma.Fk_Ano
                        Case 14 : ano = "1(10)"
                        Case 15 : ano = "2(11)"
                        Case 16 : ano = "3(12)"
                    End Select
                    lista.Add(New Turma() With {
                              .idTurma = turma.Pk_Turma,
                              .app = MilaLia.Core.Shared.AppItem.Ensino_Profissional,
                              .idAno = turma.Fk_Ano,
                              .idEscola = turma.Fk_EscolaAgrupamento,
                              .ano = ano,
                              .nome = turma.Designacao,
                              .escola = agrupamento.NomeEscola
                        })
                Next
            End If
            ' Classes are ordered by idAno and then by nome, so basic and professional classes
            ' with the same idAno are interleaved by name.
            Return lista.OrderBy(Function(x) x.idAno).ThenBy(Function(x) x.nome).ToList()
        End Function

    End Class

    ''' <summary>
    ''' Flat shape shared by both sources. idEscola holds Fk_Escola for basic classes and
    ''' Fk_EscolaAgrupamento for professional ones.
    ''' </summary>
    Public Class Turma
        Public Property idTurma As Integer
        Public Property app As MilaLia.Core.Shared.AppItem
        Public Property idAno As Integer
        Public Property nome As String
        Public Property idEscola As Integer
        Public Property ano As String
        Public Property escola As String
    End Class

End Namespace
