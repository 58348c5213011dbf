' Records and updates absence communications for staff, and reads the group counters and pending
' absence records that go with them. GravaComunicacaoFaltasDoGrupo finds every communication id in
' a group and applies the same field values to each one through the field-setting
' GravaComunicacaoFalta overload. The other GravaComunicacaoFalta overload saves a communication
' first, and only then writes its child rows, because those rows need its primary key.
' DaUltimoGrupoComunicacao and DaUltimoGrupoRegistoFalta return the highest group number in use,
' with 0 when there is none. GetFaltasFuncionarioPorDespachar joins undecided absences to their
' related tables and maps each row to a sorted list of DTOs.
Imports System.Web
Imports InovarDal
Imports System.Linq
Imports SubSonic
Imports System.Data
Imports System.Data.SqlClient

Imports InovarDal.DALPESSOAL
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.Extensions.Strings
Imports MilaLia.Core.Extensions.Data


Imports MilaLia.Core

Namespace Pessoal
    Partial Public Class FaltasService


        ''' <summary>
        ''' Loads the communication by id and moves only the statuses still pending ("P") to "A",
        ''' stamping today's date on each one it changes. For example, Autorizacao "P" with Despacho
        ''' "R" gives Autorizacao "A" and Despacho still "R". Save runs even when nothing changed,
        ''' and the method returns the record's primary key.
        ''' </summary>
        Public Function AutorizaEDefereComunicacaoFalta(ByVal idComunicacaoFalta As Integer, logUtilizadorIP As String) As Integer
            Dim faltaComunicacao As New ComunicacaoFalta(idComunicacaoFalta)

            If faltaComunicacao.Autorizacao = "P" Then
                faltaComunicacao.Autorizacao = "A"
                ' Now.Date drops the time part, so the stored authorization date is midnight of
                ' the current day.
                faltaComunicacao.DataAutorizacao = Now.Date
            End If

            If faltaComunicacao.Despacho = "P" Then
                faltaComunicacao.Despacho = "A"
                faltaComunicacao.DataDespacho = Now.Date
            End If

            faltaComunicacao.Save(logUtilizadorIP)

            Return faltaComunicacao.Pk_ComunicacaoFaltas
        End Function


        ''' <summary>
        ''' Each id in the group gets the same values through its own load and Save. If one call
        ''' throws, the loop stops and the ids saved before it stay saved.
        ''' </summary>
        Public Sub GravaComunicacaoFaltasDoGrupo(ByVal idComunicacaoFalta As Integer, ByVal cedulaMedico As String, ByVal convencao As Integer, numConvencao As String, ByVal autorizacao As String, ByVal despacho As String, obsSA As String, obsAutorizacao As String, obsDespacho As String, dataAutorizacao As Nullable(Of Date), dataDespacho As Nullable(Of Date), ByVal utilizadorSA As String, utilizadorAutorizacao As String, utilizadorDespacho As String, logUtilizadorIP As String)
            Dim ids = GetIdsComunicaFaltasDoGrupoPeloIdComunicacaoFalta(idComunicacaoFalta)
            For Each id In ids

                ' Passing id in place of idComunicacaoFalta is what makes every member of the
                ' group change, including the one the caller named.
                GravaComunicacaoFalta(id, cedulaMedico, convencao, numConvencao, autorizacao, despacho, obsSA, obsAutorizacao, obsDespacho, dataAutorizacao, dataDespacho, utilizadorSA, utilizadorAutorizacao, utilizadorDespacho, logUtilizadorIP)

            Next

        End Sub

        ''' <summary>
        ''' Observations, users, statuses and doctor fields are overwritten on every call, even with
        ''' empty values. The two dates behave differently: each is written only while the stored
        ''' date has no value, so once a date is set, later calls keep it whatever they pass.
        ''' </summary>
        Public Function GravaComunicacaoFalta(ByVal idComunicacaoFalta As Integer, ByVal cedulaMedico As String, ByVal convencao As Integer, numConvencao As String, ByVal autorizacao As String, ByVal despacho As String, obsSA As String, obsAutorizacao As String, obsDespacho As String, dataAutorizacao As Nullable(Of Date), dataDespacho As Nullable(Of Date), ByVal utilizadorSA As String, utilizadorAutorizacao As String, utilizadorDespacho As String, logUtilizadorIP As String) As Integer
            Dim faltaComunicacao As New ComunicacaoFalta(idComunicacaoFalta)

            faltaComunicacao.Observacoes = obsSA
            faltaComunicacao.UtilizadorSA = utilizadorSA

            faltaComunicacao.Autorizacao = autorizacao
            faltaComunicacao.ObservacoesAutorizacao = obsAutorizacao
            ' Guard for the first-set-only rule. A stored DataAutorizacao is never replaced here,
            ' even by a valid newer date.
            If faltaComunicacao.DataAutorizacaoHasValue = False Then
                If dataAutorizacao.HasValue Then
                    ' Dates before 1900 count as no date. For example, Date.MinValue (year 1)
                    ' leaves the authorization date unset rather than storing it.
                    If dataAutorizacao.Value.Year >= 1900 Then
                        faltaComunicacao.DataAutorizacao = dataAutorizacao.Value
                    Else
                        faltaComunicacao.DataAutorizacaoHasValue = False
                    End If
                Else
                    faltaComunicacao.DataAutorizacaoHasValue = False
                End If
            End If


            faltaComunicacao.UtilizadorAutorizacao = utilizadorAutorizacao

            faltaComunicacao.Despacho = despacho
            faltaComunicacao.ObservacoesDespacho = obsDespacho
            ' Same first-set-only rule and 1900 threshold as the authorization date. An empty
            ' stored DataDespacho with dataDespacho = Nothing stays empty.
            If faltaComunicacao.DataDespachoHasValue = False Then
                If dataDespacho.HasValue Then
                    If dataDespacho.Value.Year >= 1900 Then
                        faltaComunicacao.DataDespacho = dataDespacho.Value
                    Else
                        faltaComunicacao.DataDespachoHasValue = False
                    End If
                Else
                    faltaComunicacao.DataDespachoHasValue = False
                End If
            End If

            faltaComunicacao.UtilizadorDespacho = utilizadorDespacho

            ' The doctor and convention fields are replaced unconditionally, so passing empty
            ' strings or 0 clears what was stored.
            faltaComunicacao.CedulaMedico = cedulaMedico
            faltaComunicacao.Convencao = convencao
            faltaComunicacao.NumConvencao = numConvencao

            faltaComunicacao.Save(logUtilizadorIP)

            Return faltaComunicacao.Pk_ComunicacaoFaltas
        End Function

        ''' <summary>
        ''' Builds a communication for a single day (NumDias is fixed at 1) from the absence data.
        ''' It then writes the row of lesson periods and the disciplines against the saved key.
        ''' Despacho is always set to "A" here, while Autorizacao comes from the caller.
        ''' </summary>
        Public Function GravaComunicacaoFalta(ByVal PKComunicacao As Integer, ByVal GrupoComunicacao As Integer, ByVal PKPessoal As Integer, _
                                                ByVal Dia As Date, ByVal Tempos As Integer, ByVal TemposLectivosFalta As DTOComunicacaoFaltasTempos, ByVal SegFaltaDia As Boolean, ByVal Motivo As String, ByVal Horas As Integer, _
                                                ByVal MeioDia As Boolean, ByVal Autorizacao As String, lDTODisciplinas As List(Of DALDTOsPESSOAL.DTOComunicacaoFaltaDisciplina), _
                                                EntregouPlano As Boolean, FKDocenteRecebeuPlano As Integer, ByVal LogUtilizadorIP As String, ByVal ObservacoesAutorizacao As String, ByVal ObservacoesComunicacao As String) As Integer


            ' The record comes from PKComunicacao, and every field below is reassigned. A resave
            ' therefore replaces earlier values instead of merging with them.
            Dim ComunicacaoFalta As New ComunicacaoFalta(PKComunicacao)
            ComunicacaoFalta.Fk_Funcionario = PKPessoal
            ComunicacaoFalta.TipoFalta = "" ' pode ser Letiva ou Não letiva
            ComunicacaoFalta.MotivoFalta = Motivo
            ComunicacaoFalta.DiaFalta = Dia
            ComunicacaoFalta.NumDias = 1
            ComunicacaoFalta.Tempos = Tempos
            ComunicacaoFalta.SegFaltaDia = SegFaltaDia
            ComunicacaoFalta.Horas = Horas
            ComunicacaoFalta.MeioDia = MeioDia
            ComunicacaoFalta.HoraDisciplina = ""
            ' IDFalta, the doctor fields and Convencao are written with fixed blank or zero
            ' values, so this path never carries doctor or convention data.
            ComunicacaoFalta.IDFalta = 0 'servia para sinalizar o placeholder Falta.Pk_Falta, agora não interessa
            ComunicacaoFalta.CedulaMedico = ""
            ComunicacaoFalta.Convencao = 0 'afinal não foi feito, ficam por enquanto aqui para adiar a alteração do DAL. 
            ComunicacaoFalta.NumConvencao = ""
            ComunicacaoFalta.Autorizacao = Autorizacao
            ComunicacaoFalta.Despacho = "A"
            ComunicacaoFalta.Observacoes = ObservacoesComunicacao 'agora este campo é usado para observações da Secretaria, mas como este campo é necessário, por acreditar que será utilizado 'apenas' para isso, é onde tenho guardado as tais observacçoes, pedidas por alguns PMA
            ComunicacaoFalta.GrupoComunicacao = GrupoComunicacao
            ComunicacaoFalta.ObservacoesAutorizacao = ObservacoesAutorizacao
            ComunicacaoFalta.EntregouPlano = EntregouPlano
            ComunicacaoFalta.Fk_DocenteRecebeuPlano = FKDocenteRecebeuPlano

            ' Saving must come before the child rows, since Pk_ComunicacaoFaltas is read from this
            ' record right after Save and used as their foreign key.
            ComunicacaoFalta.Save(LogUtilizadorIP)

            'Da mesma forma que no DTOFaltasAluno, ComunicacaoFaltasDocentesTempo deveria ser um único objeto e uma falta funcionário seria apenas um dia, para ter a falta em vários tempos teria varias faltas. Ou seja guardar num objeto apenas o primeiro tempo.
            If Not TemposLectivosFalta Is Nothing And Tempos > 0 Then

                ' The periods row is looked up by Fk_ComunicacaoFalta equal to the communication
                ' key. Saving the same communication again therefore updates its one periods row
                ' rather than adding a second one. The row is written only when
                ' TemposLectivosFalta is given and Tempos is above zero.
                Dim tempoFalta As New ComunicacaoFaltasDocentesTempo(ComunicacaoFaltasDocentesTempo.Columns.Fk_ComunicacaoFalta, ComunicacaoFalta.Pk_ComunicacaoFaltas)
                tempoFalta.Fk_ComunicacaoFalta = ComunicacaoFalta.Pk_ComunicacaoFaltas ' para prevenir os casos em que já existia a comunicação mas as faltas foram eliminadas.
                ' The seven period flags are copied one to one from the DTO. No count of them is
                ' checked against Tempos.
                tempoFalta.Falta1Tempo = TemposLectivosFalta.Falta_1Tempo
                tempoFalta.Falta2Tempo = TemposLectivosFalta.Falta_2Tempo
                tempoFalta.Falta3Tempo = TemposLectivosFalta.Falta_3Tempo
                tempoFalta.Falta4Tempo = TemposLectivosFalta.Falta_4Tempo
                tempoFalta.Falta5Tempo = TemposLectivosFalta.Falta_5Tempo
                tempoFalta.Falta6Tempo = TemposLectivosFalta.Falta_6Tempo
                tempoFalta.Falta7Tempo = TemposLectivosFalta.Falta_7Tempo

                tempoFalta.Save(LogUtilizadorIP)

            End If

            ' Disciplines are written only when a list is given. A Nothing list leaves any
            ' existing discipline rows untouched.
            If lDTODisciplinas IsNot Nothing Then
                GravaComunicacaoFaltaDisciplinas(lDTODisciplinas, ComunicacaoFalta.Pk_ComunicacaoFaltas, LogUtilizadorIP)
            End If

            Return ComunicacaoFalta.Pk_ComunicacaoFaltas
        End Function

        ''' <summary>
        ''' Funçao que verifica o ultimo grupo de Comunicação pela PK de Desiguais MilaLia (faltas de funcionarios) e MilaLia Imagens(Justificação de faltas de Pais).
        ''' E Devolve o ultimo grupo. 
        ''' Serve para validar erros fatais, pois pode haver um atraso na replicação e duas pessoas a pedir Comunicação de Falta ao mesmo tempo.
        ''' escopo das 12h20 às 12H30 a meio de 2012-07-24 se não me engano.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>
        ''' Criada a 20130328
        ''' </remarks>
        Public Function DaUltimoGrupoComunicacao() As Integer
            ' Starting at 0 means that empty or all-null tables in both databases produce 0.
            Dim ultimoGrupoComunicacao As Integer = 0

            'PESSOAL
            Dim q1 As String = "SELECT MAX(Ultimo) AS Ultimo FROM ( "
            ' UNION ALL returns one MAX per table, and the outer MAX skips the NULL from an empty
            ' table. For example, a ComunicacaoFalta maximum of 40 with JustificacaoFaltas empty
            ' gives NULL and 40, which yields 40.
            q1 &= "SELECT MAX(" & DALPESSOAL.ComunicacaoFalta.Columns.GrupoComunicacao & ") AS Ultimo FROM " & DALPESSOAL.Tables.ComunicacaoFalta & " "
            q1 &= "UNION ALL "
            q1 &= "SELECT MAX(" & DALPESSOAL.JustificacaoFalta.Columns.GrupoComunicacao & ") AS Ultimo FROM JustificacaoFaltas "
            q1 &= ") AS T "

            Dim dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, q1, SQL.EmptyParam)

            If dt.Rows.Count > 0 Then
                If Not IsDBNull(dt.Rows(0)(0)) Then
                    ultimoGrupoComunicacao = CInt(dt.Rows(0)(0))
                End If
            End If

            'IMAGENS
            Dim q1Imagens As String = "SELECT MAX(" & DALIMAGENS.JustificacaoFaltas_Pessoal.Columns.GrupoComunicacao & ") AS Ultimo FROM JustificacaoFaltas_Pessoal "
            ' The Imagens table sits behind a separate connection, so it cannot join the UNION
            ' above. Its maximum is fetched on its own and compared in code.
            Dim dtImagens = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Imagens, q1Imagens, SQL.EmptyParam)

            If dtImagens.Rows.Count > 0 Then
                If Not IsDBNull(dtImagens.Rows(0)(0)) Then
                    Dim ultimoGrupoComunicacaoImagens As Integer = CInt(dtImagens.Rows(0)(0))

                    ' Keeps the larger of the two results. For example, 40 from Pessoal and 52
                    ' from Imagens returns 52. A lower or equal Imagens value leaves 40.
                    If ultimoGrupoComunicacaoImagens > ultimoGrupoComunicacao Then
                        ultimoGrupoComunicacao = ultimoGrupoComunicacaoImagens
                    End If
                End If
            End If

            Return ultimoGrupoComunicacao
        End Function


        ''' <summary>
        ''' Returns the highest GrupoRegistoFalta in FaltasFuncionario. It returns 0 when the query
        ''' gives no row or a NULL maximum, as with an empty table.
        ''' </summary>
        Public Function DaUltimoGrupoRegistoFalta() As Integer
            Dim gService As New GLOBAL_.UtilService()

            Dim q1 As String = "SELECT MAX(" & DALPESSOAL.FaltasFuncionario.Columns.GrupoRegistoFalta & ") AS Ultimo "
            q1 &= "FROM " & DALPESSOAL.Tables.FaltasFuncionario & "  "


            Dim dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, q1, SQL.EmptyParam)

            If dt.Rows.Count = 0 Then Return 0
            If dt.Rows(0)(0) Is DBNull.Value Then Return 0

            Return CInt(dt.Rows(0)(0))
        End Function


        ''' <summary>
        ''' Loads the given absence to read its GrupoRegistoFalta. It then counts the other records
        ''' in that group that have no DataDeferido. For example, group 7 holds ids 10, 11 and 12,
        ''' and only 12 has a deferral date. A call with 10 counts only id 11 and returns 1. The
        ''' given id is never included in the count.
        ''' </summary>
        Public Function DaTotalFaltasComGrupoRegistoSemDataDeferimento(ByVal IDFuncionarioFalta As Integer) As Integer
            Dim RegistoFalta As New DALPESSOAL.FaltasFuncionario(IDFuncionarioFalta)

            Dim TotalFaltas As DataSet = DALPESSOAL.DB.Select(DALPESSOAL.FaltasFuncionario.Columns.Pk_FaltaFuncionario). _
                From(DALPESSOAL.FaltasFuncionario.Schema). _
                Where(DALPESSOAL.FaltasFuncionario.Columns.Pk_FaltaFuncionario).IsNotEqualTo(IDFuncionarioFalta). _
                And(DALPESSOAL.FaltasFuncionario.Columns.GrupoRegistoFalta).IsEqualTo(RegistoFalta.GrupoRegistoFalta). _
                And(DALPESSOAL.FaltasFuncionario.Columns.DataDeferido).IsNull.ExecuteDataSet()

            Return TotalFaltas.Tables(0).Rows.Count
        End Function

        Public Function GetFaltasFuncionarioPorDespachar(dataInicio As DateTime, DataFim As DateTime, Docente As String) As List(Of DTORegistoFaltasFuncionario)
            Dim ListaFaltasRegisto As New List(Of DTORegistoFaltasFuncionario)
            Dim gService As New GLOBAL_.UtilService()


            ' The SubSonic builder produces only the SELECT and JOIN text, and the WHERE and ORDER
            ' BY are appended as raw SQL below. The inner join to Pessoal drops absences with no
            ' matching staff record. The left joins keep absences that have no web justification,
            ' absence code, convention, communication or salary record.
            Dim q As String = DALPESSOAL.DB.Select(DALPESSOAL.FaltasFuncionario.Columns.Pk_FaltaFuncionario, DALPESSOAL.Tables.FaltasFuncionario & "." & DALPESSOAL.FaltasFuncionario.Columns.Data_Falta & " AS Data_Falta", DALPESSOAL.Tables.FaltasFuncionario & "." & DALPESSOAL.FaltasFuncionario.Columns.Tempo, DALPESSOAL.Tables.FaltasFuncionario & "." & DALPESSOAL.FaltasFuncionario.Columns.FaltaSegDia, DALPESSOAL.Tables.FaltasFuncionario & "." & DALPESSOAL.FaltasFuncionario.Columns.Horas, DALPESSOAL.Tables.FaltasFuncionario & "." & DALPESSOAL.FaltasFuncionario.Columns.MeioDia, DALPESSOAL.Falta.Columns.Pk_Falta, DALPESSOAL.Falta.Columns.Letra, DALPESSOAL.Falta.Columns.Descr,
                                                DALPESSOAL.ConvencaoMedico.Columns.Pk_Convencao, DALPESSOAL.ConvencaoMedico.Columns.Tipo, DALPESSOAL.Tables.ConvencaoMedico & "." & DALPESSOAL.ConvencaoMedico.Columns.Convencao & " AS Convencao ",
                                                DALPESSOAL.Tables.JustificacoesWeb & "." & DALPESSOAL.JustificacoesWeb.Columns.NumConvencao, DALPESSOAL.Tables.JustificacoesWeb & "." & DALPESSOAL.JustificacoesWeb.Columns.CedulaMedico,
                                                DALPESSOAL.Tables.FaltasFuncionario & "." & DALPESSOAL.FaltasFuncionario.Columns.MotivoFalta, DALPESSOAL.FaltasFuncionario.Columns.Fk_ComunicacaoFalta, DALPESSOAL.Tables.ComunicacaoFalta & "." & DALPESSOAL.ComunicacaoFalta.Columns.CreatedOn, DALPESSOAL.Tables.ComunicacaoFalta & "." & DALPESSOAL.ComunicacaoFalta.Columns.DiaFalta, DALPESSOAL.ComunicacaoFalta.Columns.DataAutorizacao, DALPESSOAL.ComunicacaoFalta.Columns.Autorizacao, DALPESSOAL.ComunicacaoFalta.Columns.ObservacoesAutorizacao,
                                                DALPESSOAL.FaltasFuncionario.Columns.Deferido, DALPESSOAL.FaltasFuncionario.Columns.RectificarRegistoFalta, DALPESSOAL.FaltasFuncionario.Columns.Fk_Vencimento, DALPESSOAL.Vencimento.Columns.Mes, DALPESSOAL.FaltasFuncionario.Columns.FaltaComponenteLetiva,
                                                DALPESSOAL.Pessoal.NumprocColumn.QualifiedName, DALPESSOAL.Pessoal.NomeColumn.QualifiedName, DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName, DALPESSOAL.ComunicacaoFalta.ObservacoesColumn.QualifiedName).From(DALPESSOAL.FaltasFuncionario.Schema). _
                                                 InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.FaltasFuncionario.Id_FuncionarioColumn). _
                                                 LeftOuterJoin(DALPESSOAL.JustificacoesWeb.Id_FaltaFuncionarioColumn, DALPESSOAL.FaltasFuncionario.Pk_FaltaFuncionarioColumn). _
                                                 LeftOuterJoin(DALPESSOAL.Falta.Pk_FaltaColumn, DALPESSOAL.FaltasFuncionario.Id_FaltaColumn). _
                                                 LeftOuterJoin(DALPESSOAL.ConvencaoMedico.Pk_ConvencaoColumn, DALPESSOAL.JustificacoesWeb.ConvencaoColumn). _
                                                 LeftOuterJoin(DALPESSOAL.ComunicacaoFalta.Pk_ComunicacaoFaltasColumn, DALPESSOAL.FaltasFuncionario.Fk_ComunicacaoFaltaColumn). _
                                                 LeftOuterJoin(DALPESSOAL.Vencimento.Pk_VencimentoColumn, DALPESSOAL.FaltasFuncionario.Fk_VencimentoColumn).BuildSqlStatement()
            ' Only records with Deferido NULL are returned, meaning absences not yet decided, with
            ' Data_Falta between the two parameters.
            q &= "WHERE (" & gService.SQLIsBetweenParam(DALPESSOAL.FaltasFuncionario.Data_FaltaColumn.QualifiedName, "dataInicio", "DataFim") & ") AND (" & DALPESSOAL.FaltasFuncionario.DeferidoColumn.QualifiedName & " IS NULL) "
            ' The Docente filter is added only for a non-blank value. The @Docente parameter is
            ' still always sent, with "" standing in for Nothing, so the SQL text and parameter
            ' list stay consistent.
            If Trim(Docente) <> "" Then q &= "AND (" & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " = @Docente) "
            q &= "ORDER BY " & DALPESSOAL.FaltasFuncionario.Columns.Data_Falta & " "


            ' Both bounds are cut to their date part before binding, so any time of day passed in
            ' by the caller is ignored.
            Dim dt1 As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, q, SQL.Parameter("dataInicio", dataInicio.Date), New SqlParameter() {SQL.Parameter("DataFim", DataFim.Date), SQL.Parameter("Docente", If(Docente, ""))})

            Dim Deferida As Boolean

            For Each Registo As DataRow In dt1.Rows

                ' The date is turned into a String through an implicit conversion, so its text
                ' format follows the current culture.
                Dim DataFalta As String = CDate(Registo("Data_Falta")).Date

                Dim IdConvencao As Integer = 0
                Dim TipoConvencao As String = ""
                Dim Convencao As String = ""
                Dim NumConvencao As String = ""
                Dim CedulaMedico As String = ""


                Dim FaltaComponenteLetiva As Boolean = gService.TryGetValue(Of Boolean)(Registo("FaltaComponenteLetiva"), False)

                If Registo("Deferido") IsNot DBNull.Value Then
                    If CBool(Registo("Deferido")) Then
                        Deferida = True
                    End If
                End If

                ' The convention columns are read only when the left join found a ConvencaoMedico
                ' row. Otherwise IdConvencao stays 0 and the four strings stay empty.
                If Registo("PK_Convencao") IsNot DBNull.Value Then
                    IdConvencao = CInt(Registo("PK_Convencao"))
                    TipoConvencao = CStr(Registo("Tipo"))
                    Convencao = CStr(Registo("Convencao"))
                    NumConvencao = CStr(Registo("NumConvencao"))
                    CedulaMedico = CStr(Registo("CedulaMedico"))
                End If

                Dim DiaFalta As String = ""
                Dim DataRegisto As String = ""
                Dim DataAutorizacao As String = ""
                Dim Autorizacao As String = ""
                Dim ObservacoesFalta As String = ""
                Dim RectificarRegistoFalta As Boolean = False
                Dim NomeMes As String = "--"

                ' Each optional date is formatted as a zero-padded day-month-year string, and it
                ' is left as "" when the column is NULL.
                If Registo("DiaFalta") IsNot DBNull.Value Then DiaFalta = CDate(Registo("DiaFalta")).To_ddmmyyyy_ZeroPadded
                If Registo("CreatedOn") IsNot DBNull.Value Then DataRegisto = CDate(Registo("CreatedOn")).To_ddmmyyyy_ZeroPadded
                If Registo("DataAutorizacao") IsNot DBNull.Value Then DataAutorizacao = CDate(Registo("DataAutorizacao")).To_ddmmyyyy_ZeroPadded
                If Registo("Autorizacao") IsNot DBNull.Value Then Autorizacao = CStr(Registo("Autorizacao"))
                If Registo("ObservacoesAutorizacao") IsNot DBNull.Value Then ObservacoesFalta = CStr(Registo("ObservacoesAutorizacao"))
                If Registo("RectificarRegistoFalta") IsNot DBNull.Value Then RectificarRegistoFalta = CBool(Registo("RectificarRegistoFalta"))
                ' NomeMes stays "--" when FK_Vencimento is NULL or 0, and becomes "N/A" for
                ' negative keys. For a positive key it becomes the month name from Mes. For
                ' example, FK_Vencimento 15 with Mes 3 calls DaNomeMes(3, True), and a NULL Mes
                ' keeps "--".
                If Registo("FK_Vencimento") IsNot DBNull.Value Then
                    If CInt(Registo("FK_Vencimento")) <> 0 Then
                        If CInt(Registo("FK_Vencimento")) < 0 Then 'Dos Abonos
                            NomeMes = "N/A"
                        Else
                            If Registo("Mes") IsNot DBNull.Value Then NomeMes = gService.DaNomeMes(CInt(Registo("Mes")), True)
                        End If
                    End If
                End If

                Dim FKFalta As Integer = 0
                Dim FKTempo As Integer = 0
                Dim FKHoraFalta As Integer = 0
                Dim DescricaoFaltaFuncionario As String = ""
                Dim LetraFaltaFuncionario As String = ""

                ' These columns come from left joins or are nullable, so each falls back to 0 or
                ' "" when absent.
                If Registo("PK_Falta") IsNot DBNull.Value Then FKFalta = CInt(Registo("PK_Falta"))
                If Registo("Tempo") IsNot DBNull.Value Then FKTempo = CInt(Registo("Tempo"))
                If Registo("Horas") IsNot DBNull.Value Then FKHoraFalta = CInt(Registo("Horas"))
                If Registo("Letra") IsNot DBNull.Value Then LetraFaltaFuncionario = CStr(Registo("Letra"))
                If Registo("Descr") IsNot DBNull.Value Then DescricaoFaltaFuncionario = CStr(Registo("Descr"))

                ' FaltaSegDia, MeioDia, MotivoFalta, PK_FaltaFuncionario and FK_ComunicacaoFalta
                ' are converted without DBNull checks, so these columns must hold values for the
                ' row to map. NumProc, Nome, PK_Pessoal and Observacoes go through Registo.Try
                ' with the defaults shown. The Docente filter argument is passed into each DTO as
                ' given.
                ListaFaltasRegisto.Add(New DTORegistoFaltasFuncionario(CInt(Registo("PK_FaltaFuncionario")), FKFalta, LetraFaltaFuncionario, DescricaoFaltaFuncionario, DataFalta, FKTempo, False, False, CBool(Registo("FaltaSegDia")), Deferida, Docente, "", "", False, CBool(Registo("MeioDia")), FKHoraFalta, IdConvencao, TipoConvencao, Convencao, NumConvencao, CedulaMedico, CStr(Registo("MotivoFalta")), CInt(Registo("FK_ComunicacaoFalta")), DataRegisto, DiaFalta, DataAutorizacao, Autorizacao, ObservacoesFalta, RectificarRegistoFalta, NomeMes, FaltaComponenteLetiva, Registo.Try("NumProc", "0"), Registo.Try("Nome", ""), False, Registo.Try("PK_Pessoal", 0)) With {.Observacoes = Registo.Try("Observacoes", "")})
            Next

            ' The comparer sets the final order, not the SQL ORDER BY. List.Sort is not stable, so
            ' entries the comparer treats as equal need not keep their date order.
            ListaFaltasRegisto.Sort(New ComparadorDTORegistoFaltasFuncionario)

            Return ListaFaltasRegisto
        End Function


    End Class

End Namespace
