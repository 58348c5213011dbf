' Prepares and checks data before a personnel file is exported. It lists inactive employees still
' marked for export, and builds a warning from the log of earlier send attempts for a period. It
' also checks that the school record holds the required identity, director, autonomy, parallelism
' and email data, and collects per-employee rule violations into one table. Every query runs on
' the VencimentosP connection, and none of the methods shown reads or writes the instance fields,
' so they can be called in any order. ValidaDadosExportacao reports a blocking problem by throwing
' an exception with a message for the user, while VerificacoesFundamentaisExportacao returns the
' offending employees as rows.
Imports InovarDal
Imports InovarDal.DALVENC
Imports SubSonic
Imports TalroZo.GLOBAL_
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions.Data
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Newtonsoft
Namespace Pessoal
    ''' <summary>
    ''' Criado em 20/1/2021 para tratar da exportação dos dados para o Ministério Simplificado
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class ExportacaoMISIService

        Dim Reader As Xml.XmlTextReader
        Private CaminhoXML As String = ""
        Dim ListaErros As New List(Of String)
        Dim ListaErrosComXml As New List(Of String)
        Dim NumeroLinhasParaErrosXML As Integer = 0


        ''' <summary>
        ''' Returns one "process number - name" string for each non-deleted employee whose Activo is
        ''' 0 but whose ExportarME is still set, ordered by process number. A missing number falls
        ''' back to 0 and a missing name to an empty string, so a row with Numproc 42 and no name
        ''' gives "42 - ". An empty list means no such employee exists.
        ''' </summary>
        Public Function DevFuncionariosDesactivadosComVistoExportarME() As List(Of String)
            Dim Resultado As New List(Of String)
            Dim dt As DataTable
            dt = DB.Select(DALVENC.Pessoal.Columns.Numproc, DALVENC.Pessoal.Columns.Nome) _
                .From(DALVENC.Pessoal.Schema) _
                .Where(DALVENC.Pessoal.Columns.Deleted).IsEqualTo(0) _
                .And(DALVENC.Pessoal.Columns.ExportarME).IsNotEqualTo(0) _
                .And(DALVENC.Pessoal.Columns.Activo).IsEqualTo(0) _
               .OrderAsc(DALVENC.Pessoal.Columns.Numproc).ExecuteDataSet.Tables(0)

            For Each row As DataRow In dt.Rows
                Resultado.Add(CStr(DataRows.Try(row, DALVENC.Pessoal.Columns.Numproc, 0)) & " - " & DataRows.Try(Of String)(row, DALVENC.Pessoal.Columns.Nome, ""))
            Next

            Return Resultado
        End Function

        ''' <summary>
        ''' Builds a confirmation prompt from the export log for the given year and send type, or
        ''' returns an empty string when the log has no matching rows. Callers can therefore read an
        ''' empty result as "nothing sent or attempted yet". Ano filters the log, while AnoLect only
        ''' appears in the message text.
        ''' </summary>
        Public Overloads Function GetMensagemSeMandouFicheiro(TipoEnvio As Integer, Ano As Integer, AnoLect As String) As String
            Dim PeriodoDescr As String = ""
            ' Send types 1, 2 and 3 map to the start of the school year, the end of the first term
            ' and the end of the school year. Any other value leaves PeriodoDescr empty, so the
            ' message shows ''.
            Select Case TipoEnvio
                Case 1
                    PeriodoDescr = "Ínicio do Ano Lectivo"
                Case 2
                    PeriodoDescr = "Final do 1º Período"
                Case 3
                    PeriodoDescr = "Final do Ano Lectivo"
            End Select

            Dim Resulado As String

            Dim Msg As String = "Atenção." & vbCrLf &
            "Já foram feitos envios ou tentativas de envio do Ficheiro Pessoal de '" & PeriodoDescr & "' de " & AnoLect & ", com o(s) seguinte(s) resultado(s), "

            Dim MsgSucesso As String = "   Envio com Sucesso:"
            Dim MsgErro As String = "   Tentativa de Envio:"

            ' Tipo is compared as quoted text while Ano is compared as a number. Ordering by ID
            ' lists the attempts in the order they were logged.
            Dim SQL As String = "SELECT * FROM RelatorioExportacaoFicheiros WHERE (Ano = " & Ano & ") And (Tipo = '" & TipoEnvio & "') ORDER BY ID"

            Dim dt As DataTable = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SQL, EmptyParam)
            Dim ExisteBase As Boolean = False
            Dim ExisteSucesso As Boolean = False
            Dim ExisteErro As Boolean = False

            ' Every row sets ExisteBase. The Sucesso flag then sends the row's date and time to
            ' the success block, or sends them with its error text to the attempt block, as one
            ' indented line per row.
            For Each row As DataRow In dt.Rows
                ExisteBase = True
                If CBool(row.Item("Sucesso")) Then
                    ExisteSucesso = True
                    MsgSucesso = MsgSucesso & vbCrLf &
                    "      No dia " & DataRows.Try(Of String)(row, "Data", "") & " ás " & DataRows.Try(Of String)(row, "Hora", "")
                Else
                    ExisteErro = True
                    MsgErro = MsgErro & vbCrLf &
                    "      No dia " & DataRows.Try(Of String)(row, "Data", "") & " ás " & DataRows.Try(Of String)(row, "Hora", "") & " com o erro '" & DataRows.Try(Of String)(row, "Erro", "") & "'"
                End If
            Next

            ' A block's header is added only when at least one row went into it. For example, two
            ' failed rows and no successful one yield the intro, the "Tentativa de Envio:" header
            ' with two lines under it, and the closing overwrite question.
            If ExisteBase Then
                If ExisteSucesso Then
                    Msg = Msg & vbCrLf & vbCrLf & MsgSucesso
                End If
                If ExisteErro Then
                    Msg = Msg & vbCrLf & vbCrLf & MsgErro
                End If
                Msg = Msg & vbCrLf & vbCrLf & "Ao submeter novamente o ficheiro irá sobrepor os dados que já possam existir." & vbCrLf &
                          "Pretende continuar?"
                Resulado = Msg
            Else
                Resulado = ""
            End If

            Return Resulado
        End Function

        ''' <summary>
        ''' Returns True when at least one school contract-type link joins to a ministry contract
        ''' whose CodContratoME is 1. The WHERE and GROUP BY clauses are appended as text to the
        ''' built SELECT, so that statement must end right after the join.
        ''' </summary>
        Public Function EscolaTemContratoAssociacao() As Boolean

            Dim sql As String = DB.Select(DALVENC.EscolaTipoContratoME.IdColumn.QualifiedName).From(DALVENC.EscolaTipoContratoME.Schema) _
                 .InnerJoin(DALVENC.Me_ContratoME.IdColumn, DALVENC.EscolaTipoContratoME.IDTipoContratoColumn).BuildSqlStatement
            sql = sql & " WHERE " & DALVENC.Me_ContratoME.Columns.CodContratoME & "=1 "
            sql = sql & " GROUP BY " & DALVENC.EscolaTipoContratoME.IdColumn.QualifiedName
            Dim dt = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, sql, EmptyParam)
            If dt.Rows.Count = 0 Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Checks school-level data and throws on the first problem, in this order: school record,
        ''' school NIF, director NIFs (from 2021), pedagogical autonomy, pedagogical parallelism,
        ''' email. It returns True only when every check passes; the exception message tells the
        ''' user what to fill in.
        ''' </summary>
        Public Function ValidaDadosExportacao(Ano As Integer, Mes As Integer, AnoLect As String, TipoEnvio As Integer) As Boolean

            Dim SQL As String = ""

            'Pegar os contratos que a escola tem associado
            Dim TemLinhaContrato As Boolean = EscolaTemContratoAssociacao()

            '--------------------------------------------------------------------------------------------------------------
            ' ELIMINAÇÃO DE ERROS ABORTAR ENVIO
            '--------------------------------------------------------------------------------------------------------------
            Dim DadosEscola As New Escola(1)
            ' The school is loaded as record 1, and IsNew being True means no such record was
            ' found, so nothing else can be checked.
            If DadosEscola.IsNew Then
                Throw New Exception("Não existe informação sobre os Dados da Escola")
            Else
                ' The Nc value is converted with CInt before being validated as the school's NIF,
                ' so it has to hold a number.
                If Not GLOBAL_.UtilService.ValidaNIF(CInt(DadosEscola.Nc)) Then
                    Throw New Exception("NIF da Escola não é válido")
                End If
            End If

            'NIF do Diretor / Diretor Pedagogico OBRIGATORIO a partir de 2021/2022
            If Mid(AnoLect, 1, 4) >= 2021 Then
                If String.IsNullOrEmpty(DadosEscola.NIFDiretor) Then
                    Throw New Exception("Não indicou o NIF do Diretor (Menu: Diversos/Escola/Caracterização ME)")
                End If
                If String.IsNullOrEmpty(DadosEscola.NIFDiretorPedagogico) Then
                    Throw New Exception("Não indicou o NIF do Diretor Pedagógico (Menu: Diversos/Escola/Caracterização ME)")
                End If
            End If

            '--------------------------------------------------------------------------------------------------------------
            'Verifica se a escola indicou a Autonoma Pedagogico
            SQL = DB.Select(DALVENC.EscolaAutonomiaPedagogico.Columns.Id, DALVENC.EscolaAutonomiaPedagogico.Columns.IDAutonomia, DALVENC.EscolaAutonomiaPedagogico.Columns.DataAutonomia) _
                            .From(DALVENC.EscolaAutonomiaPedagogico.Schema).BuildSqlStatement
            ' The GROUP BY over all selected columns collapses duplicate rows, and only the first
            ' row is inspected. A row with IDAutonomia 3 and no DataAutonomia blocks the export,
            ' while IDAutonomia 0 with no date passes. Because `And` evaluates both sides, both
            ' values are always read.
            SQL = SQL & " GROUP BY " & DALVENC.EscolaAutonomiaPedagogico.Columns.Id & "," & DALVENC.EscolaAutonomiaPedagogico.Columns.IDAutonomia &
             "," & DALVENC.EscolaAutonomiaPedagogico.Columns.DataAutonomia
            Dim dt = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SQL, EmptyParam)
            If dt.Rows.Count = 0 Then
                Throw New Exception("Não indicou a Autonomia Pedagógico da Escola")
            Else
                If IsDBNull(dt.Rows(0).Item("DataAutonomia")) And DataRows.Try(dt.Rows(0), "IDAutonomia", 0) <> 0 Then
                    Throw New Exception("Não indicou a Autonomia Pedagógico da Escola")
                End If
            End If

            'Verifica se a escola indicou o Paralelissmo Pedagogico
            SQL = DB.Select(DALVENC.EscolaParalelismoPedagogico.Columns.Id, DALVENC.EscolaParalelismoPedagogico.Columns.IDPararelismo, DALVENC.EscolaParalelismoPedagogico.Columns.DataParalelismo) _
                            .From(DALVENC.EscolaParalelismoPedagogico.Schema).BuildSqlStatement
            ' This is the same rule as for autonomy. No rows at all blocks the export, and so does
            ' a first row with a non-zero IDPararelismo but no DataParalelismo.
            SQL = SQL & " GROUP BY " & DALVENC.EscolaParalelismoPedagogico.Columns.Id & "," & DALVENC.EscolaParalelismoPedagogico.Columns.IDPararelismo &
             "," & DALVENC.EscolaParalelismoPedagogico.Columns.DataParalelismo
            dt = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SQL, EmptyParam)
            If dt.Rows.Count = 0 Then
                Throw New Exception("Não indicou o Paralelismo Pedagógico da Escola")
            Else
                If IsDBNull(dt.Rows(0).Item("DataParalelismo")) And DataRows.Try(dt.Rows(0), "IDPararelismo", 0) <> 0 Then
                    Throw New Exception("Não indicou o Paralelismo Pedagógico da Escola")
                End If
            End If

            '------------------------------------------------------------------------------------------------------------------------------------------------------
            'Verifica se preencheu aquele campo que faltou ser pedido pela pessoa da Camara Municipal e Sub-Directora Regional
            If DadosEscola.Email = "" Then
                Throw New Exception("Não indicou o Email da Escola")
            End If
            '------------------------------------------------------------------------------------------------------------------------------------------------------

            Return True

        End Function

        ''' <summary>
        ''' Verifica indo na Base de Dados diversas tipo de informação que NÂO pode faltar na informação a exportar, o que até poderia dar erro conforma a regra a coincidir com o funcionário respetivo
        ''' Estas regras usam muita informação na Tabela Pessoal e Tabelas auxiliares da Tabela Pessoal
        ''' As verificações apresentado abortam o envio da informação
        ''' </summary>
        ''' <param name="Ano"></param>
        ''' <param name="Mes"></param>
        ''' <param name="NomeMes"></param>
        ''' <param name="AnoLectivo"></param>
        ''' <returns></returns>
        Public Function VerificacoesFundamentaisExportacao(ByRef Ano As Integer, ByRef Mes As Integer, ByRef NomeMes As String, ByRef AnoLectivo As String, LPKSFunc As List(Of Integer)) As DataTable

            '--------------------------------------------------------------------------------------------------------------
            Dim DT_VerificaRegras As New DataTable
            ' Each query returns Processo, Nome, Tipo and Observacoes for non-deleted employees
            ' marked for export who break one rule, with Tipo naming the rule. The results are
            ' stacked into one table, so an employee appears once for each rule broken. An empty
            ' table means no problems were found.
            Dim SQL As String

            'Nacionalidade
            SQL = "SELECT NUMPROC AS Processo, Pessoal.Nome, 'FUNCIONÁRIOS/DOCENTES SEM NACIONALIDADE' AS Tipo,'' As Observacoes "
            SQL = SQL & "FROM Pessoal "
            SQL = SQL & "WHERE (Deleted = 0) AND (ExportarME <> 0) AND ((Nacionalidade = 0) OR (Nacionalidade IS NULL)) "
            SQL = SQL & "ORDER BY NUMPROC"
            DT_VerificaRegras = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SQL, EmptyParam)
            ' Tipo is given a MaxLength of 100 so that every rule text added below, all shorter
            ' than that, fits the column.
            DT_VerificaRegras.Columns("Tipo").MaxLength = 100

            'Distrito
            SQL = "SELECT NUMPROC AS Processo, Pessoal.Nome, 'FUNCIONÁRIOS/DOCENTES SEM DISTRITO' AS Tipo,'' As Observacoes "
            SQL = SQL & "FROM Pessoal "
            SQL = SQL & "WHERE (Deleted = 0) AND (ExportarME <> 0) AND ((Distrito = 0) OR (Distrito IS NULL)) "
            SQL = SQL & "ORDER BY NUMPROC"
            ' The table has no primary key, so Merge appends these rows instead of combining them
            ' with existing ones.
            DT_VerificaRegras.Merge(Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SQL, EmptyParam))

            'Concelho
            SQL = "SELECT NUMPROC AS Processo, Pessoal.Nome, 'FUNCIONÁRIOS/DOCENTES SEM CONCELHO' AS Tipo,'' As Observacoes "
            SQL = SQL & "FROM Pessoal "
            SQL = SQL & "WHERE (Deleted = 0) AND (ExportarME <> 0) AND ((Concelho = 0) OR (Concelho IS NULL)) "
            SQL = SQL & "ORDER BY NUMPROC"
            DT_VerificaRegras.Merge(Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SQL, EmptyParam))

            'Freguesia
            SQL = "SELECT NUMPROC AS Processo, Pessoal.Nome, 'FUNCIONÁRIOS/DOCENTES SEM FREGUESIA' AS Tipo,'' As Observacoes "
            SQL = SQL & "FROM Pessoal "
            SQL = SQL & "WHERE (Deleted = 0) AND (ExportarME <> 0) AND ((Freguesia = 0) OR (Freguesia IS NULL)) "
            SQL = SQL & "ORDER BY NUMPROC"
            DT_VerificaRegras.Merge(Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SQL, EmptyParam))

            'Protecção Social
            SQL = "select XX.processo, XX.Nome, XX.Tipo, XX.Observacoes from (SELECT NUMPROC AS Processo, Pessoal.Nome, 'FUNCIONÁRIOS/DOCENTES SEM PROTECÇÃO SOCIAL' AS Tipo,'' As Observacoes,  SUM(CASE WHEN (Descontos.TipoDesconto IN (4, 12, 60)) THEN 1 ELSE 0 END) AS TT "
            SQL = SQL & "FROM Pessoal LEFT OUTER JOIN "
            SQL = SQL & "PessoalDescontos ON PessoalDescontos.FK_Pessoal = Pessoal.Pk_Pessoal LEFT OUTER JOIN "
            SQL = SQL & "Descontos ON PessoalDescontos.FK_Desconto = Descontos.ID "
            SQL = SQL & "WHERE (Deleted = 0) AND (ExportarME <> 0)  "
            SQL = SQL & "group by Pessoal.NUMPROC, Pessoal.NOME) AS XX "
            SQL = SQL & "WHERE (XX.TT = 0) "
            SQL = SQL & "order by xx.Processo "
            DT_VerificaRegras.Merge(Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SQL, EmptyParam))

            'Inicio Vinculo
            SQL = "SELECT NUMPROC AS Processo, Pessoal.Nome, 'FUNCIONÁRIOS/DOCENTES SEM DATA INÍCIO VINCULO' AS Tipo,'' As Observacoes "
            SQL = SQL & "FROM Pessoal "
            SQL = SQL & "WHERE (Deleted = 0) AND (ExportarME <> 0) AND (InicioVinculo IS NULL) "
            SQL = SQL & "ORDER BY NUMPROC"
            DT_VerificaRegras.Merge(Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SQL, EmptyParam))

            'Habilt Docencia
            SQL = "SELECT NUMPROC AS Processo, Pessoal.Nome, 'DOCENTES SEM HABILITAÇÃO P/ DOCÊNCIA' AS Tipo,'' As Observacoes "
            SQL = SQL & "FROM Pessoal "
            ' Only teachers (Docente 'S') whose HabilitDocencia is 0 are listed.
            SQL = SQL & "WHERE (Deleted = 0) AND (ExportarME <> 0) AND (Docente ='S') AND (HabilitDocencia = 0) "
            SQL = SQL & "ORDER BY NUMPROC"
            DT_VerificaRegras.Merge(Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SQL, EmptyParam))

            'Disciplinas Invalidas na Actividade Lectiva
            SQL = "SELECT NUMPROC AS Processo, Pessoal.Nome, 'DOCENTES COM DISCIPLINAS INVÁLIDAS NA ACTIVIDADE LECTIVA' AS Tipo,'' As Observacoes "
            SQL = SQL & "FROM PessoalActivLectiva INNER JOIN Pessoal ON PessoalActivLectiva.IDFuncionario = Pessoal.Pk_Pessoal "
            ' Single quotes in the school year are doubled so that it can sit inside the SQL
            ' literal. A teacher is flagged when a lesson row has a course but discipline 0, and
            ' the GROUP BY lists that teacher once however many such rows exist.
            SQL = SQL & "WHERE (Deleted = 0) AND (ExportarME <> 0) AND (PessoalActivLectiva.IDDisciplina = 0) AND (PessoalActivLectiva.IDCurso <> 0) AND (PessoalActivLectiva.AnoLectivo = '" & Replace(AnoLectivo, "'", "''") & "') "
            SQL = SQL & "GROUP BY Pessoal.NUMPROC, Pessoal.NOME "
            SQL = SQL & "ORDER BY NUMPROC"
            DT_VerificaRegras.Merge(Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SQL, EmptyParam))

            SQL = "SELECT Pessoal.NUMPROC AS Processo, Pessoal.Nome, 'DOCENTES COM DISPENSA DE SITUAÇÃO INVÁLIDA' AS Tipo,'' As Observacoes "
            ' The inner joins limit this rule to employees with at least one situation record. Any
            ' situation whose code is not 801, 802, 804 or 805 flags the employee.
            SQL = SQL & "FROM Pessoal INNER JOIN PessoalDispensasSituacoes ON Pessoal.Pk_Pessoal = PessoalDispensasSituacoes.IDFuncionario INNER JOIN ME_DispensaSituacao_PD ON PessoalDispensasSituacoes.IDMEDispensaSituacoes = ME_DispensaSituacao_PD.ID "
            SQL = SQL & "WHERE (NOT (ME_DispensaSituacao_PD.CodSituacao IN (801, 802, 804, 805))) AND (Deleted = 0) AND (ExportarME <> 0)  "
            SQL = SQL & "GROUP BY Pessoal.NUMPROC, Pessoal.NOME"
            DT_VerificaRegras.Merge(Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SQL, EmptyParam))

            '-------------------------------NOVA REGRA-------------------------------------------
            SQL = "SELECT Pessoal.NUMPROC AS Processo, Pessoal.Nome, 'FUNCIONÁRIOS SEM TIPO DE CONTRATO MINISTÉRIO DA EDUCAÇÃO' AS Tipo,'' As Observacoes "
            ' The LEFT JOIN keeps employees with no PessoalContratoME row, whose ID is then NULL.
            ' These are flagged together with those whose contract type is 0.
            SQL = SQL & "FROM Pessoal LEFT OUTER JOIN  PessoalContratoME ON Pessoal.Pk_Pessoal = PessoalContratoME.Processo "
            SQL = SQL & "WHERE (Deleted = 0) AND (ExportarME <> 0) AND ((PessoalContratoME.ID IS NULL) OR (IDTipoContratoME = 0)) "
            SQL = SQL & "GROUP BY Pessoal.NUMPROC, Pessoal.NOME"

            Dim DT_NCF As DataTable = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SQL, EmptyParam)

            ' These rows are copied one by one with ImportRow, which fills the columns whose names
            ' match the destination table.
            For Each Row As DataRow In DT_NCF.Rows
                DT_VerificaRegras.ImportRow(Row)
            Next

            ' The school-year prefix is compared as a number, so these qualification rules apply
            ' from 2011 onward.
            If Mid(AnoLectivo, 1, 4) > 2010 Then

                'NOVAS REGRAS PARA QUANDO PASSAREM A EXIGIR RELATIVAMENTE AO ANO CORRENTE
                'Validar Qualificacoes sem data de conclusão porque é campo obrigatório (Ano Lectivo superior 2011) *******
                SQL = "SELECT Pessoal.NUMPROC AS Processo, Pessoal.Nome, 'FUNCIONÁRIOS/DOCENTES SEM HABILITAÇÕES ACADÉMICAS' AS Tipo,'' As Observacoes "
                SQL = SQL & "FROM Pessoal "
                ' Excluding NULL Fk_Pessoal from the subquery matters, because NOT IN against a
                ' list containing NULL matches no rows and would hide every employee.
                SQL = SQL & "WHERE (ExportarME <> 0) AND (Deleted = 0) AND (Pk_Pessoal NOT IN (SELECT Fk_Pessoal FROM PessoalHabilitacoes WHERE (NOT (Fk_Pessoal IS NULL)))) "
                SQL = SQL & "GROUP BY Pessoal.NUMPROC, Pessoal.NOME"
                DT_VerificaRegras.Merge(Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SQL, EmptyParam))

                SQL = "SELECT Pessoal.NUMPROC AS Processo, Pessoal.Nome, 'FUNCIONÁRIOS/DOCENTES SEM DATA CONCLUSÃO HABILITAÇÕES ACADÉMICAS' AS Tipo,'' As Observacoes "
                SQL = SQL & "FROM Pessoal INNER JOIN PessoalHabilitacoes ON Pessoal.Pk_Pessoal = PessoalHabilitacoes.Fk_Pessoal "
                ' A conclusion date of NULL or 1900-01-01 is treated as missing.
                SQL = SQL & "WHERE (Pessoal.ExportarME <> 0) AND (Pessoal.Deleted = 0) AND (PessoalHabilitacoes.DataConclusao IS NULL OR PessoalHabilitacoes.DataConclusao=Convert(Datetime,'1900-01-01',105)) "
                SQL = SQL & "GROUP BY Pessoal.NUMPROC, Pessoal.NOME"
                DT_VerificaRegras.Merge(Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SQL, EmptyParam))

            End If

            'Validar se os Docentes têm Horas Distribuídas sem a Cl_Prep, C1Ciclo...C4Ciclo, HorasLectivas, CLSec e HorasLectivasDC *******
            If Mid(AnoLectivo, 1, 4) >= 2021 Then
                SQL = "SELECT Pessoal.NUMPROC AS Processo, Pessoal.Nome, 'DOCENTES SEM DISTRIBUIÇÃO DE HORAS POR CICLOS' AS Tipo,'' As Observacoes "
                SQL = SQL & "FROM Pessoal left outer join PessoalHorasSemanais on PessoalHorasSemanais.IDFuncionario = Pessoal.Pk_Pessoal "
                SQL = SQL & "WHERE (ExportarME <> 0) AND (Deleted = 0) AND (Pessoal.Docente = 'S') AND (Pk_Pessoal IN " & UtilService.BuildIN(LPKSFunc, "") & ") "
                SQL = SQL & " AND  (iSNULL(Pessoal.CLPre, 0) + ISNULL(Pessoal.CL1Ciclo, 0) + ISNULL(Pessoal.CL2Ciclo, 0) + ISNULL(Pessoal.CL3Ciclo, 0) + ISNULL(Pessoal.CLSec, 0) + ISNULL(pessoal.horaslectivas, 0) + ISNULL(PessoalHorasSemanais.HorasLectivasDC,0) + "
                SQL = SQL & "ISNULL(HorasLectivasPrat,0) + ISNULL(HorasLectivasPCT, 0) = 0) "
                SQL = SQL & "GROUP BY Pessoal.NUMPROC, Pessoal.NOME"
                DT_VerificaRegras.Merge(Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SQL, EmptyParam))
            End If

            ' AcceptChanges marks every merged or imported row as Unchanged, so the returned table
            ' carries no pending additions.
            DT_VerificaRegras.AcceptChanges()

            Return DT_VerificaRegras

        End Function


    End Class


End Namespace
