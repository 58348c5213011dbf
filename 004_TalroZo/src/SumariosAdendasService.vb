Imports InovarDal
Imports InovarDal.IdentOrmModel
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports ServiceStack.OrmLite

''' <summary>
''' Writes to the lesson-summary addenda (S_SumarioAdenda) and to the students' reads of them
''' (S_SumarioAdendaConsulta). An addendum belongs to a summary of one application: Aplicacao 2 for
''' regular teaching, 1 for the professional subsystem (as AdendaConsultaService reads them).
''' </summary>
Public Class SumariosAdendasService

    ''' <summary>
    ''' Deletes the addenda of the given summaries of one application, with the students' reads of
    ''' them, and logs the summary keys. An empty or missing list does nothing.
    ''' </summary>
    Public Shared Sub DeleteAdenda(idsSumarios As IEnumerable(Of Integer), aplicacao As Integer, user As String, ip As String)
        If idsSumarios Is Nothing OrElse Not idsSumarios.Any() Then Exit Sub
        Dim ids As List(Of Integer) = idsSumarios.Distinct().ToList()
        Dim idsAdendas As List(Of Integer)
        Using db = IdentDataConnection.DBFactory.OpenDbConnection()
            idsAdendas = db.Select(Of SumarioAdenda)(Function(x) ids.Contains(x.IdSumario) AndAlso x.Aplicacao = aplicacao).Select(Function(x) x.Id).ToList()
            If Not idsAdendas.Any() Then Exit Sub
            db.Delete(Of SumarioAdendaConsulta)(Function(x) idsAdendas.Contains(x.IdSumarioAdenda))
            db.Delete(Of SumarioAdenda)(Function(x) idsAdendas.Contains(x.Id))
        End Using
        Dim log As New EnsinoBasico.LogService(user, ip)
        log.SetLog("Adendas apagadas", "Aplicacao: '{0}' Sumarios: '{1}' Adendas: '{2}'".FormatWith(aplicacao, ids.ToCsv(), idsAdendas.ToCsv()), "")
    End Sub

    ''' <summary>
    ''' Records that the student read the addendum now: the student's read row gets the current
    ''' time, and is created when the student has none. A read row without a time is one still
    ''' unread (AdendaConsultaService.AlunoJaConsultou). The enrolment names no column of the row.
    ''' </summary>
    Public Shared Sub MarcaAdendaComoConsultada(idAdenda As Integer, idAluno As Integer, idMatricula As Integer)
        Using db = IdentDataConnection.DBFactory.OpenDbConnection()
            Dim consulta = db.Select(Of SumarioAdendaConsulta)(Function(x) x.IdSumarioAdenda = idAdenda AndAlso x.IdAluno = idAluno).FirstOrDefault()
            If consulta Is Nothing Then consulta = New SumarioAdendaConsulta With {.IdSumarioAdenda = idAdenda, .IdAluno = idAluno}
            consulta.DataConsulta = Now
            db.Save(consulta)
        End Using
    End Sub

End Class
