' Reads, saves and deletes behaviour notes recorded against one student enrolment. Get loads the
' enrolment's MatriculaComportamentoAluno rows in ascending date order and turns each into a
' DadosComportamento, resolving teacher and subject names and deserialising the JSON email list.
' Save writes such an object back and serialises Envios into the same column, so the email list
' round-trips. Hora, Professor and Disciplina are filled only by Get and never written by Save.
Imports SubSonic
Imports MilaLia.Core.Extensions.Data
Imports ServiceStack

Public Class Comportamento
    Public Property Texto As String
    Public Property Data As Date
    Public Property ProfessorDisciplina As String
End Class

Public Class ComportamentoService

    ''' <summary>
    ''' Returns one DadosComportamento per row, oldest first, or an empty list when the enrolment
    ''' has no rows; each row costs two extra entity loads, one for the teacher and one for the
    ''' subject.
    ''' </summary>
    Public Shared Function [Get](ByVal IDMatricula As Integer) As List(Of DadosComportamento)

        Dim dtp = New List(Of DadosComportamento)
        Dim utilServ = New DAL.UtilService

        Dim dt = DAL.DB.Select(DAL.MatriculaComportamentoAluno.Columns.Pk_MatriculaComportamentoAluno, _
                          DAL.MatriculaComportamentoAluno.Columns.Fk_Matricula, _
                          DAL.MatriculaComportamentoAluno.Columns.Fk_Turma, _
                          DAL.MatriculaComportamentoAluno.Columns.Comportamento, _
                          DAL.MatriculaComportamentoAluno.Columns.DisponivelParaConsulta, _
                          DAL.MatriculaComportamentoAluno.Columns.EmailsEnviados, _
                          DAL.MatriculaComportamentoAluno.Columns.Grau, _
                          DAL.MatriculaComportamentoAluno.Columns.Data, _
                          DAL.MatriculaComportamentoAluno.Columns.Fk_Professor, _
                          DAL.MatriculaComportamentoAluno.Columns.Fk_Disciplina). _
                   From(DAL.MatriculaComportamentoAluno.Schema). _
                   Where(DAL.MatriculaComportamentoAluno.Columns.Fk_Matricula).IsEqualTo(IDMatricula). _
                   OrderAsc(DAL.MatriculaComportamentoAluno.Columns.Data). _
                   ExecuteDataSet.Tables(0)

        Dim dis As DAL.Disciplina
        Dim hour As String
        Dim envio As String
        Dim Envios As List(Of DadosComportamento.Envio)
        Dim resp As DALIDENT.Professor

        For Each r As DataRow In dt.Rows

            ' r.Try supplies 0 when Fk_Professor has no value, whereas the subject key below is
            ' read directly through CInt.
            resp = New DALIDENT.Professor(r.Try("Fk_Professor", 0))
            dis = New DAL.Disciplina(CInt(r("FK_Disciplina")))

            hour = ""
            ' The hour comes from the text form of Data: "12/03/2020 14:30:00" splits into two
            ' parts and gives "14:30:00", while a value with no space, or with more than one,
            ' leaves Hora empty.
            Dim data = Split(r("Data"), " ")
            If data.Length = 2 Then
                hour = data(1)
            End If

            envio = r.Try(DAL.MatriculaComportamentoAluno.Columns.EmailsEnviados)
            Envios = envio.FromJson(Of List(Of DadosComportamento.Envio))()

            ' Professor uses NomeReduzido unless it is blank after trimming, in which case
            ' DaNomeReduzido builds a name from Nome; Envios becomes an empty list when FromJson
            ' yields Nothing, and DisponivelParaConsulta defaults to False.
            dtp.Add(New DadosComportamento With {
                       .IDComportamento = r.Try("Pk_MatriculaComportamentoAluno", 0),
                       .IDTurma = r.Try(DAL.MatriculaComportamentoAluno.Columns.Fk_Turma, 0),
                       .FK_Matricula = r.Try("Fk_Matricula", 0),
                       .Texto = r.Try("Comportamento"),
                       .GrauComportamento = r.Try("Grau", 0),
                       .Hora = hour,
                       .Data = DAL.UtilService.CDateMinha(r("Data"), True),
                       .FK_Professor = r.Try("Fk_Professor", 0),
                       .Professor = If(Trim(resp.NomeReduzido) = "", utilServ.DaNomeReduzido(resp.Nome), resp.NomeReduzido),
                       .FK_Disciplina = r.Try("FK_Disciplina", 0),
                       .Disciplina = dis.NomeExtenso,
                       .Envios = If(Envios Is Nothing, New List(Of DadosComportamento.Envio), Envios),
                       .DisponivelParaConsulta = r.Try(Of Boolean)(DAL.MatriculaComportamentoAluno.Columns.DisponivelParaConsulta, False)
                   })
        Next

        Return dtp
    End Function

    Public Shared Sub Save(ByVal d As DadosComportamento, ByVal UtilizadorLOG As String)

        ' The entity is built from IDComportamento, and every persisted column is then overwritten
        ' from d before Save records UtilizadorLOG.
        Dim m = New DAL.MatriculaComportamentoAluno(d.IDComportamento)
        m.Fk_Matricula = d.FK_Matricula
        m.Comportamento = d.Texto
        m.Grau = d.GrauComportamento
        m.Data = d.Data
        m.Fk_Professor = d.FK_Professor
        m.Fk_Disciplina = d.FK_Disciplina
        m.Fk_Turma = d.IDTurma
        ' Stored as JSON so Get can read it back with FromJson.
        m.EmailsEnviados = d.Envios.ToJson
        m.DisponivelParaConsulta = d.DisponivelParaConsulta
        m.Save(UtilizadorLOG)

    End Sub

    Public Shared Sub Delete(ByVal IDComportamento As Integer)
        DAL.MatriculaComportamentoAluno.Delete(IDComportamento)
    End Sub

End Class

Public Class DadosComportamento
    Public Property IDComportamento As Integer
    Public Property Hora As String
    Public Property GrauComportamento As String
    Public Property Texto As String
    Public Property Data As Date
    ''' <summary>
    ''' Starts as an empty list, so ToJson in Save has a list to serialise unless a caller replaces
    ''' it with Nothing.
    ''' </summary>
    Public Property Envios As New List(Of Envio)

    Public Property Professor As String
    Public Property Disciplina As String

    Public Property FK_Matricula As Integer
    Public Property FK_Disciplina As Integer
    Public Property FK_Professor As Integer
    Public Property IDTurma As Integer
    Public Property DisponivelParaConsulta As Boolean

    ''' <summary>
    ''' One email sent about a note, with its recipient and date; a list of these is what
    ''' EmailsEnviados holds as JSON.
    ''' </summary>
    Public Class Envio
        Public Property EmailDetinatario As String
        Public Property Data As Date
    End Class
End Class
