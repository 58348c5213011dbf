' Bundles a circular with its attachments, target-audience rows and per-reader flags and counters,
' and builds its audience text by matching each audience row against a supplied list of classes.
Imports InovarDal.AlunosOrmModel
Imports TalroZo.PublicoAlvo
Imports System.Web

Namespace Circulares


Public Class CicularBundleConsulta


End Class

Public Class CircularesBunde
    Public Circular As InovarDal.AlunosOrmModel.Circular
    Public Ficheiros As List(Of InovarDal.AlunosOrmModel.AnexosCircular)
    Public PublicoAlvoDaCircular As List(Of InovarDal.AlunosOrmModel.CircularPublicoAlvo)
    Public Lida As Boolean
    Public Participa As Boolean
    Public TotalParticipantes As Integer
    Public TotalLeituras As Integer
    Public JaRespondeu As Boolean
    Public ListaIDsFicheirosRemover As New List(Of String)
    Public DentroDaDataDeValidade As Boolean

    Public Function PublicoAlvoToShow(l As List(Of Turma)) As String
        Dim turmasToShow As New List(Of String)
        For Each publico In PublicoAlvoDaCircular
            Dim iDTurma = publico.FK_Turma
            Dim app = publico.Aplicacao
            ' A class counts only when both its id and application equal the audience row's; rows
            ' with no match are dropped without notice.
            Dim t = l.FirstOrDefault(Function(x) x.idTurma = iDTurma AndAlso x.app = app)
            If t Is Nothing Then
                Continue For
            End If
            Dim turma = String.Format("{0}-{1}", t.ano, t.nome)
            turmasToShow.Add(turma)
        Next

        Dim bb As String = String.Join(",", turmasToShow)

        Dim c = PublicoAlvoDaCircular.FirstOrDefault
        ' With no audience rows the result is an empty string rather than a bare label.
        If c Is Nothing Then Return ""

        ' The audience kind comes from the first row only: 0 gives "Alunos" and any other value
        ' gives the guardians label. For example, two type-0 rows matching classes 10-A and 10-B
        ' yield "Alunos", a newline, then "10-A,10-B".
        Dim tipo = c.TipoDePublicoAlvo

        Dim txt As String = If(tipo = 0, "Alunos", "Encarregados de educação")

        txt &= vbNewLine & bb


        Return txt
    End Function



End Class



End Namespace
