' Lists the staff whose absence communications are awaiting action, and records the dispatch
' decision on one communication. Both list methods join ComunicacaoFalta to Pessoal. They keep
' rows whose DiaFalta falls in either of two date windows and whose Autorizacao and Despacho are
' both 'A', then collapse the result to one row per person, sorted by name. DespachaFalta first
' reads the communication's data. It then stores the decision and its date on the ComunicacaoFalta
' row, and finally passes the data to GravaFaltasNormal to record the absence.
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_.UtilService


Namespace Pessoal


    Partial Public Class FaltasService

#Region " DESPACHAR FALTAS "

        ''' <summary>
        ''' The two windows are joined with OR and neither is tied to the Docente column in the
        ''' query, so a person matches if any qualifying communication falls inside either window;
        ''' BETWEEN includes both end dates.
        ''' </summary>
        Public Function DaListaFuncionariosFaltasPorRegistar(DataInicioDocente As Date, DataFimDocente As Date, DataInicioNDocente As Date, DataFimNDocente As Date) As List(Of DTOPessoalFaltas)
            Dim Lista As New List(Of DTOPessoalFaltas)
            Dim Util As New GLOBAL_.UtilService
            Dim StrSql As String = DB.Select(DALPESSOAL.Pessoal.Columns.Pk_Pessoal, DALPESSOAL.Pessoal.Columns.Numproc, DALPESSOAL.Pessoal.Columns.Nome, DALPESSOAL.Pessoal.Columns.Docente, ComunicacaoFalta.Columns.Autorizacao).From(ComunicacaoFalta.Schema).InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, ComunicacaoFalta.Fk_FuncionarioColumn).BuildSqlStatement
            ' Only the dates are sent as parameters; the status values 'A' are fixed literals in
            ' the statement.
            StrSql &= "WHERE (("
            StrSql &= ComunicacaoFalta.Columns.DiaFalta & " BETWEEN @DataInicioDocente AND @DataFimDocente) OR ("
            StrSql &= ComunicacaoFalta.Columns.DiaFalta & " BETWEEN @DataInicioNDocente AND @DataFimNDocente)) AND ("
            StrSql &= ComunicacaoFalta.Columns.Autorizacao & " = 'A') AND ("
            StrSql &= ComunicacaoFalta.Columns.Despacho & " = 'A') "
            ' Every selected column is grouped, so a person with several qualifying communications
            ' yields a single row; Autorizacao is already fixed to 'A', so it never splits a
            ' person into two rows.
            StrSql &= "GROUP BY " & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Pessoal.Columns.Docente & ", " & ComunicacaoFalta.Columns.Autorizacao & " "
            StrSql &= "ORDER BY " & DALPESSOAL.Pessoal.Columns.Nome & " "
            Dim Dt As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, StrSql,
                                     SQL.Parameter("DataInicioDocente", DataInicioDocente),
                                     SQL.Parameter("DataFimDocente", DataFimDocente),
                                     SQL.Parameter("DataInicioNDocente", DataInicioNDocente),
                                     SQL.Parameter("DataFimNDocente", DataFimNDocente)
                                     )

            For Each Linha As DataRow In Dt.Rows
                ' DataRow column lookup ignores case, so "PK_Pessoal" and "NumProc" still find the
                ' Pk_Pessoal and Numproc columns; Docente is trimmed before it is stored in the
                ' DTO.
                Lista.Add(New DTOPessoalFaltas(Linha("PK_Pessoal"), Linha("Nome"), Trim(Linha("Docente")), Linha("Autorizacao"), Linha("NumProc")))
            Next

            Return Lista

        End Function

        ''' <summary>
        ''' Same query and grouping as DaListaFuncionariosFaltasPorRegistar, with one extra
        ''' condition that drops communications whose IDFalta is 0.
        ''' </summary>
        Public Function DaListaFuncionariosFaltasPorDespachar(DataInicioDocente As Date, DataFimDocente As Date, DataInicioNDocente As Date, DataFimNDocente As Date) As List(Of DTOPessoalFaltas)
            Dim Lista As New List(Of DTOPessoalFaltas)
            Dim Util As New GLOBAL_.UtilService
            Dim StrSql As String = DB.Select(DALPESSOAL.Pessoal.Columns.Pk_Pessoal, DALPESSOAL.Pessoal.Columns.Numproc, DALPESSOAL.Pessoal.Columns.Nome, DALPESSOAL.Pessoal.Columns.Docente, ComunicacaoFalta.Columns.Autorizacao).From(ComunicacaoFalta.Schema).InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, ComunicacaoFalta.Fk_FuncionarioColumn).BuildSqlStatement
            StrSql &= "WHERE (("
            StrSql &= ComunicacaoFalta.Columns.DiaFalta & " BETWEEN @DataInicioDocente AND @DataFimDocente) OR ("
            StrSql &= ComunicacaoFalta.Columns.DiaFalta & " BETWEEN @DataInicioNDocente AND @DataFimNDocente)) AND ("
            StrSql &= ComunicacaoFalta.Columns.Autorizacao & " = 'A') AND ("
            StrSql &= ComunicacaoFalta.Columns.Despacho & " = 'A') AND ("
            ' A person appears here only if at least one of their communications in the windows
            ' has a nonzero IDFalta.
            StrSql &= ComunicacaoFalta.Columns.IDFalta & " <> 0) "
            StrSql &= "GROUP BY " & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Pessoal.Columns.Docente & ", " & ComunicacaoFalta.Columns.Autorizacao & " "
            StrSql &= "ORDER BY " & DALPESSOAL.Pessoal.Columns.Nome & " "
            Dim Dt As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, StrSql,
                                     SQL.Parameter("DataInicioDocente", DataInicioDocente),
                                     SQL.Parameter("DataFimDocente", DataFimDocente),
                                     SQL.Parameter("DataInicioNDocente", DataInicioNDocente),
                                     SQL.Parameter("DataFimNDocente", DataFimNDocente)
                                     )

            For Each Linha As DataRow In Dt.Rows
                Lista.Add(New DTOPessoalFaltas(Linha("PK_Pessoal"), Linha("Nome"), Trim(Linha("Docente")), Linha("Autorizacao"), Linha("NumProc")))
            Next

            Return Lista

        End Function

        Public Sub DespachaFalta(TipoDeferimento As String, IDComunicaoFalta As Integer, RectificarRegistoFalta As Boolean, ByVal LogUtilizadorIP As String, utilizadorConverteuPedidoEmFalta As String)
            ' The data is read before the row is changed, so Dados reflects the communication as
            ' it stood before this decision.
            Dim Dados As DTOComunicacaoFaltas = LeDadosComunicacaoFaltas(IDComunicaoFalta)

            Dim classFaltas As New DALPESSOAL.ComunicacaoFalta(IDComunicaoFalta)
            classFaltas.Despacho = TipoDeferimento
            ' Only the date part is kept, so several dispatches on the same day store the same
            ' value.
            classFaltas.DataDespacho = Date.Now.Date
            ' The decision is saved before the absence is recorded; if GravaFaltasNormal then
            ' fails, the communication already carries the new Despacho value.
            classFaltas.Save(LogUtilizadorIP)

            If TipoDeferimento = "I" Then
                '---------------------------------------------------------
                '   DEFERIMENTO => INFERIDO
                '---------------------------------------------------------
                Dim TipoFalta As Integer = 2        ' INFERIDO

                ' Example: a communication with SegundaFalta_Dia set to True is recorded with type
                ' 3 instead of 2.
                If Dados.SegundaFalta_Dia Then TipoFalta = 3

                ' In this branch the convention, doctor and health-centre fields are sent as 0 or
                ' empty strings, and the communication's own FK_Falta is ignored.
                GravaFaltasNormal(0, Dados.FK_Funcionario, Dados.Dia_Falta, Dados.Tempos_Falta, TipoFalta, Dados.SegundaFalta_Dia, 0 _
                , "", "", Dados.Meio_Dia, Dados.Horas_Falta, Date.Now.Date, Dados.Motivo_Falta _
                , IDComunicaoFalta, 0, RectificarRegistoFalta, "", "", LogUtilizadorIP, False, utilizadorConverteuPedidoEmFalta)
            Else
                '---------------------------------------------------------
                '   DEFERIMENTO => PEDIDO ENTREGUE
                '---------------------------------------------------------
                GravaFaltasNormal(0, Dados.FK_Funcionario, Dados.Dia_Falta, Dados.Tempos_Falta _
                                  , Dados.FK_Falta, Dados.SegundaFalta_Dia, Dados.FK_Convencao, Dados.Num_Convencao, Dados.Cedula_Medico, Dados.Meio_Dia, Dados.Horas_Falta, Date.Now.Date, Dados.Motivo_Falta _
                                  , IDComunicaoFalta, 0, RectificarRegistoFalta, Dados._CentroSaudeCodigo, Dados._CentroSaudeDescricao, LogUtilizadorIP, False, utilizadorConverteuPedidoEmFalta)
            End If

        End Sub

#End Region

    End Class
End Namespace
