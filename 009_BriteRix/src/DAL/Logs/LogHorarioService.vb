Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALDTOs.Logs

Namespace DAL.Logs

    ''' <summary>
    ''' The timetable's logs: the D_Log entries of a kind with the details of each (D_LogHorario: application, the
    ''' deleted lessons as JSON, teacher, class, class year and period), where details were recorded.
    ''' </summary>
    Public Class LogHorarioService

        Private Const PROVIDER As String = "SubSonicProvider"
        ' The details of the timetable's log entries, one row per D_Log entry; the table is created when missing.
        ' An entry without details is one of this (the professional) application.
        Private Const TABELA_DETALHES As String = "D_LogHorario"

        Private ReadOnly user As String
        Private ReadOnly ip As String

        Public Sub New(user As String, ip As String)
            Me.user = user
            Me.ip = ip
        End Sub

        ''' <summary>The entries of the kind, oldest first, with their details.</summary>
        Public Function GetLogWithDetails(tipo As String) As List(Of LogHorarioItem)
            CriaTabelaSeNaoExiste()
            Dim cmd As New QueryCommand("SELECT l.PK_Log, l.Tipo, l.Descricao, l.IP, l.CreatedBy, l.CreatedOn, d.Aplicacao, d.Obj, d.Professor, d.Turma, d.AnoTurma, d.DataInicio, d.DataTermo " &
                                        "FROM D_Log l LEFT JOIN " & TABELA_DETALHES & " d ON d.FK_Log = l.PK_Log WHERE l.Tipo = @tipo ORDER BY l.PK_Log", PROVIDER)
            cmd.AddParameter("@tipo", tipo, DbType.String)
            Dim res As New List(Of LogHorarioItem)
            For Each r As DataRow In DataService.GetDataSet(cmd).Tables(0).Rows
                res.Add(New LogHorarioItem With {
                    .Id = r.Try("PK_Log", 0), .Tipo = r.Try("Tipo", ""), .Description = r.Try("Descricao", ""), .IP = r.Try("IP", ""),
                    .CreatedBy = r.Try("CreatedBy", ""), .CreatedOn = r.Try("CreatedOn", Date.MinValue),
                    .Aplicacao = CType(r.Try("Aplicacao", CInt(AppItem.MILALIA_PROFISSIONAL)), AppItem),
                    .Obj = If(r.IsNull("Obj"), Nothing, CObj(r("Obj").ToString())),
                    .Professor = r.Try("Professor", ""), .Turma = r.Try("Turma", ""), .AnoTurma = r.Try("AnoTurma", ""),
                    .DataInicio = If(r.IsNull("DataInicio"), CType(Nothing, Date?), CDate(r("DataInicio"))),
                    .DataTermo = If(r.IsNull("DataTermo"), CType(Nothing, Date?), CDate(r("DataTermo")))})
            Next
            Return res
        End Function

        Private Shared tabelaVerificada As Boolean

        Private Shared Sub CriaTabelaSeNaoExiste()
            If tabelaVerificada Then Exit Sub
            Dim cmd As New QueryCommand("IF OBJECT_ID('dbo." & TABELA_DETALHES & "') IS NULL CREATE TABLE dbo." & TABELA_DETALHES & " (" &
                                        "PK_LogHorario int IDENTITY(1,1) PRIMARY KEY, FK_Log int NOT NULL, Aplicacao int NOT NULL, Obj nvarchar(max), " &
                                        "Professor nvarchar(255), Turma nvarchar(255), AnoTurma nvarchar(255), DataInicio datetime NULL, DataTermo datetime NULL)", PROVIDER)
            DataService.GetDataSet(cmd)
            tabelaVerificada = True
        End Sub

    End Class

End Namespace
