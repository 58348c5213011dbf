Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL

Namespace Pessoal
''' <summary>
''' The staff absences' records (FaltasFuncionario), the notices they come from (ComunicacaoFaltas) and their
''' justifications (JustificacaoFaltas, with the attachments kept in the images database).
''' </summary>
Partial Public Class FaltasService

    Private Shared ReadOnly CnFaltas As String = SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal

#Region "Registo"
    ''' <summary>
    ''' Records (or, given its key, rewrites) an absence of a person on a day: its type, periods or hours or
    ''' half day, the notice and registration group it belongs to, its reason, and whether it was granted
    ''' (with the date). The medical convention, doctor and health centre go to the notice when there is one.
    ''' Returns the record's key.
    ''' </summary>
    Public Function GravaFaltasNormal(ByVal PKFaltaFuncionario As Integer, ByVal FKPessoal As Integer, ByVal DiaFalta As String, ByVal Tempos As Integer, ByVal FKFalta As Integer,
                                      ByVal SegundaFaltaDia As Boolean, ByVal FKConvencao As Integer, ByVal NumeroConvencao As String, ByVal CedulaMedico As String, ByVal MeioDia As Boolean,
                                      ByVal Horas As Integer, ByVal DataDeferimento As String, ByVal MotivoFalta As String, ByVal IDComunicacaoFalta As Integer, ByVal GrupoRegistoFalta As Integer,
                                      ByVal RectificarRegistoFalta As Boolean, ByVal CentroSaudeCodigo As String, ByVal CentroSaudeDescricao As String, ByVal LogUtilizadorIP As String,
                                      ByVal Deferido As Boolean, ByVal UtilizadorConverteuPedidoEmFalta As String) As Integer
        Dim Dia As Date = GLOBAL_.UtilService.CDateMinha(DiaFalta)
        Dim F As New FaltasFuncionario(PKFaltaFuncionario)
        F.Id_Funcionario = FKPessoal
        F.Data_Falta = Dia
        F.AnoCivil = Dia.Year
        F.Tempo = Tempos
        F.Horas = Horas
        F.MeioDia = MeioDia
        F.Id_Falta = FKFalta
        F.FaltaSegDia = SegundaFaltaDia
        F.MotivoFalta = MotivoFalta
        If IDComunicacaoFalta > 0 Then F.Fk_ComunicacaoFalta = IDComunicacaoFalta
        If GrupoRegistoFalta > 0 Then F.GrupoRegistoFalta = GrupoRegistoFalta
        F.RectificarRegistoFalta = RectificarRegistoFalta
        F.Deferido = Deferido
        If Trim(DataDeferimento) <> "" Then F.DataDeferido = GLOBAL_.UtilService.CDateMinha(DataDeferimento)
        If Trim(UtilizadorConverteuPedidoEmFalta) <> "" Then F.InformServicos = UtilizadorConverteuPedidoEmFalta
        F.Save(LogUtilizadorIP)

        If IDComunicacaoFalta > 0 AndAlso (FKConvencao <> 0 OrElse Trim(NumeroConvencao) <> "" OrElse Trim(CedulaMedico) <> "") Then
            Dim C As New ComunicacaoFalta(IDComunicacaoFalta)
            If Not C.IsNew Then
                C.Convencao = FKConvencao
                C.NumConvencao = NumeroConvencao
                C.CedulaMedico = CedulaMedico
                C.Save(LogUtilizadorIP)
            End If
        End If
        Return F.Pk_FaltaFuncionario
    End Function

    ''' <summary>
    ''' Whether an absence can be recorded on the day: 1 when the person has none that day; 2 when the day has
    ''' part-day absences and this one still fits in it; 3 on a weekend or holiday; 4 when the day is already
    ''' taken whole (a whole-day absence, or the part-day ones and this one make more than a day).
    ''' </summary>
    Public Function VerificaPodeGravarFaltaNoDia(ByVal FKPessoal As Integer, ByVal Dia As Date, ByVal Docente As Boolean, ByVal Tempos As Integer, ByVal SegundaFaltaDia As Boolean,
                                                 ByVal Horas As Integer, ByVal MeioDia As Boolean) As Integer
        If Dia.DayOfWeek = DayOfWeek.Saturday OrElse Dia.DayOfWeek = DayOfWeek.Sunday OrElse New TabelasGeraisService().CheckFeriado(Dia, Dia.Year) Then Return 3
        Dim T As DataTable = SQL.Q(CnFaltas, "SELECT " & FaltasFuncionario.Columns.Tempo & ", " & FaltasFuncionario.Columns.Horas & ", " & FaltasFuncionario.Columns.MeioDia & " FROM " & Tables.FaltasFuncionario &
                                   " WHERE (" & FaltasFuncionario.Columns.Id_Funcionario & " = @FKPessoal) AND (" & FaltasFuncionario.Columns.Data_Falta & " = @Dia)",
                                   SQL.Parameter("FKPessoal", FKPessoal), SQL.Parameter("Dia", Dia.Date))
        If T.Rows.Count = 0 Then Return 1
        ' A working day: the 35-hour week over five days (7 hours), a teacher's five class periods.
        Dim Dia1 As Double = If(Docente, 5, 7)
        Dim Ocupado As Double = 0
        For Each R As DataRow In T.Rows
            Dim Parte As Double = If(Docente, R.Try(Of Double)(FaltasFuncionario.Columns.Tempo, 0), R.Try(Of Double)(FaltasFuncionario.Columns.Horas, 0))
            If R.Try(FaltasFuncionario.Columns.MeioDia, False) Then Parte = Dia1 / 2
            If Parte = 0 Then Return 4
            Ocupado += Parte
        Next
        Dim Nova As Double = If(MeioDia, Dia1 / 2, If(Docente, Tempos, Horas))
        If Nova = 0 OrElse Ocupado + Nova > Dia1 Then Return 4
        Return 2
    End Function

    ''' <summary>A stored absence notice as the screens show it.</summary>
    Public Function LeDadosComunicacaoFaltas(ByVal PKComunicacaoFalta As Integer) As DTOComunicacaoFaltas
        Dim C As New ComunicacaoFalta(PKComunicacaoFalta)
        Dim D As New DTOComunicacaoFaltas()
        If C.IsNew Then Return D
        D.PK_ComunicacaoFalta = C.Pk_ComunicacaoFaltas
        D.FK_Funcionario = C.Fk_Funcionario
        D.Tipo_Falta = C.TipoFalta
        D.Motivo_Falta = C.MotivoFalta
        D._DiaFaltaDate = C.DiaFalta
        D.Dia_Falta = C.DiaFalta.ToString("dd-MM-yyyy")
        D.NumDias_Falta = C.NumDias
        D.Tempos_Falta = C.Tempos
        D.SegundaFalta_Dia = C.SegFaltaDia
        D.Horas_Falta = CInt(C.Horas)
        D.Meio_Dia = C.MeioDia
        D.Hora_Disciplina = C.HoraDisciplina
        D.Entregou_Plano = C.EntregouPlano
        D.FK_Falta = C.IDFalta
        D.Cedula_Medico = C.CedulaMedico
        D.FK_Convencao = C.Convencao
        D.Num_Convencao = C.NumConvencao
        D.Autorizacao_Falta = C.Autorizacao
        D.Despacho_Falta = C.Despacho
        D.Data_Despacho = If(C.DataDespachoHasValue, C.DataDespacho.ToString("dd-MM-yyyy"), "")
        D.Observacoes_Falta = C.Observacoes
        D._ObservacoesAutorizacao = C.ObservacoesAutorizacao
        D._FKClassificacaoFalta = C.Fk_ClassificacaoFalta
        D._FKDocenteRecebeuPlano = C.Fk_DocenteRecebeuPlano
        Return D
    End Function
#End Region

#Region "Justificações"
    ''' <summary>The justification of an absence record; 0 when it has none.</summary>
    Public Function GetPKJustificacaoFaltaDaFalta(ByVal PKFaltaFuncionario As Integer) As Integer
        Dim T As DataTable = SQL.Q(CnFaltas, "SELECT TOP 1 " & JustificacaoFalta.Columns.Pk_JustificacaoFalta & " FROM " & Tables.JustificacaoFalta & " WHERE (" & JustificacaoFalta.Columns.Fk_FaltaFuncionario &
                                   " = @PK) AND (" & JustificacaoFalta.Columns.DeletedOn & " IS NULL) ORDER BY " & JustificacaoFalta.Columns.Pk_JustificacaoFalta & " DESC", SQL.Parameter("PK", PKFaltaFuncionario))
        If T.Rows.Count = 0 Then Return 0
        Return T.Rows(0).Try(JustificacaoFalta.Columns.Pk_JustificacaoFalta, 0)
    End Function

    ''' <summary>The absence records of the list that have a justification (the period's absences justified in parts).</summary>
    Public Function CheckJustificacaoFalta(ByVal IDFuncionario As Integer, ByVal PKsFaltaFuncionario As List(Of Integer), ByVal DataInicio As Date, ByVal DataFim As Date) As List(Of Integer)
        If PKsFaltaFuncionario Is Nothing OrElse PKsFaltaFuncionario.Count = 0 Then Return New List(Of Integer)
        Dim T As DataTable = SQL.Q(CnFaltas, "SELECT DISTINCT " & JustificacaoFalta.Columns.Fk_FaltaFuncionario & " AS PK FROM " & Tables.JustificacaoFalta & " WHERE (" & JustificacaoFalta.Columns.DeletedOn & " IS NULL) AND " &
                                   JustificacaoFalta.Columns.Fk_FaltaFuncionario & " IN (" & String.Join(",", PKsFaltaFuncionario.Select(Function(x, i) "@PK" & i)) & ")",
                                   PKsFaltaFuncionario.Select(Function(x, i) SQL.Parameter("PK" & i, CInt(x))).ToArray())
        Return T.Rows.Cast(Of DataRow).Select(Function(r) r.Try("PK", 0)).ToList()
    End Function

    ''' <summary>The notice groups of the list that have a justification.</summary>
    Public Function CheckJustificacaoFaltaPorGrupoComunicacao(ByVal Grupos As List(Of Integer)) As List(Of Integer)
        If Grupos Is Nothing OrElse Grupos.Count = 0 Then Return New List(Of Integer)
        Dim T As DataTable = SQL.Q(CnFaltas, "SELECT DISTINCT " & JustificacaoFalta.Columns.GrupoComunicacao & " AS G FROM " & Tables.JustificacaoFalta & " WHERE (" & JustificacaoFalta.Columns.DeletedOn & " IS NULL) AND " &
                                   JustificacaoFalta.Columns.GrupoComunicacao & " IN (" & String.Join(",", Grupos.Select(Function(x, i) "@G" & i)) & ")",
                                   Grupos.Select(Function(x, i) SQL.Parameter("G" & i, CInt(x))).ToArray())
        Return T.Rows.Cast(Of DataRow).Select(Function(r) CInt(r.Try(Of Double)("G", 0))).ToList()
    End Function

    ''' <summary>Stores an absence's justification (its text, acceptance and group) and its new attachments.</summary>
    Public Sub SaveJustificacaoFalta(ByVal DTO As DTOJustificacaoFalta, ByVal LogUtilizadorIP As String)
        Dim PK As Integer = DTO._PKJustificacaoFalta
        If PK = 0 Then PK = GetPKJustificacaoFaltaDaFalta(DTO._FKFaltaFuncionario)
        Dim J As New JustificacaoFalta(PK)
        J.Fk_FaltaFuncionario = DTO._FKFaltaFuncionario
        J.Justificacao = DTO._Justificacao
        J.JustificacaoAceite = If(DTO._JustificacaoAceite, "S", "N")
        If DTO._DataJustificacaoAceite.HasValue Then J.DataJustificacaoAceite = DTO._DataJustificacaoAceite.Value
        If DTO.GrupoComunicacao.HasValue Then J.GrupoComunicacao = DTO.GrupoComunicacao.Value
        J.Save(LogUtilizadorIP)
        DTO._PKJustificacaoFalta = J.Pk_JustificacaoFalta
        If DTO._ListaAnexos Is Nothing Then Exit Sub
        For Each A As DTOAnexoFalta In DTO._ListaAnexos.Where(Function(x) x._PKAnexo = 0)
            Dim R As New DALIMAGENS.JustificacaoFaltas_Pessoal()
            R.Fk_JustificacaoFalta = J.Pk_JustificacaoFalta
            R.NomeFicheiro = A._NomeAnexo
            R.DescricaoFicheiro = A._DescricaoAnexo
            R.Documento = A._Anexo
            If A._IdComunicacaoFalta.HasValue Then R.Fk_ComunicacaoFalta = A._IdComunicacaoFalta.Value
            If A._GrupoComunicacao.HasValue Then R.GrupoComunicacao = A._GrupoComunicacao.Value
            R.Save(LogUtilizadorIP)
            A._PKAnexo = R.Pk_JustificacaoFaltaPessoal
        Next
    End Sub

    ''' <summary>The attachments (not deleted) of a justification.</summary>
    Public Function GetAnexosJustificacaoFalta(ByVal PKJustificacaoFalta As Integer) As List(Of DTOAnexoFalta)
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Imagens,
                                   "SELECT * FROM " & DALIMAGENS.JustificacaoFaltas_Pessoal.Schema.TableName & " WHERE (" & DALIMAGENS.JustificacaoFaltas_Pessoal.Columns.Fk_JustificacaoFalta & " = @PK) AND (" &
                                   DALIMAGENS.JustificacaoFaltas_Pessoal.Columns.DeletedOn & " IS NULL)", SQL.Parameter("PK", PKJustificacaoFalta))
        Return GetAnexosFromDT(T)
    End Function

    ''' <summary>Attachments from rows of the images database's justifications table.</summary>
    Public Function GetAnexosFromDT(ByVal T As DataTable) As List(Of DTOAnexoFalta)
        Dim L As New List(Of DTOAnexoFalta)
        Dim Col = Function(r As DataRow, c As String) As Integer?
                      If Not r.Table.Columns.Contains(c) OrElse IsDBNull(r(c)) Then Return Nothing
                      Return CInt(r(c))
                  End Function
        For Each R As DataRow In T.Rows
            Dim Doc As Byte() = If(T.Columns.Contains(DALIMAGENS.JustificacaoFaltas_Pessoal.Columns.Documento) AndAlso Not IsDBNull(R(DALIMAGENS.JustificacaoFaltas_Pessoal.Columns.Documento)),
                                   CType(R(DALIMAGENS.JustificacaoFaltas_Pessoal.Columns.Documento), Byte()), Nothing)
            L.Add(New DTOAnexoFalta(R.Try("Pk_JustificacaoFaltaPessoal", 0), R.Try(DALIMAGENS.JustificacaoFaltas_Pessoal.Columns.NomeFicheiro, ""),
                                    R.Try(DALIMAGENS.JustificacaoFaltas_Pessoal.Columns.DescricaoFicheiro, ""), Doc,
                                    Col(R, DALIMAGENS.JustificacaoFaltas_Pessoal.Columns.Fk_ComunicacaoFalta), Col(R, DALIMAGENS.JustificacaoFaltas_Pessoal.Columns.GrupoComunicacao),
                                    Col(R, DALIMAGENS.JustificacaoFaltas_Pessoal.Columns.Fk_JustificacaoFalta)))
        Next
        Return L
    End Function
#End Region

End Class
End Namespace

Namespace Pessoal
Partial Public Class FaltasService

    ''' <summary>
    ''' The absence types that take the day's meal allowance away (FaltasDescontaVencimentos: in the convergent
    ''' regime, Rc_SubRef, or in the general one, Rss_SubRef).
    ''' </summary>
    Public Function DaListaIdsFaltasDescontaSubRef() As List(Of Integer)
        Dim T As DataTable = SQL.Q(CnFaltas, "SELECT DISTINCT " & FaltasDescontaVencimento.Columns.Fk_Falta & " AS FK FROM " & Tables.FaltasDescontaVencimento & " WHERE (" &
                                   FaltasDescontaVencimento.Columns.Rc_SubRef & " = 1) OR (" & FaltasDescontaVencimento.Columns.Rss_SubRef & " = 1)")
        Return T.Rows.Cast(Of DataRow).Select(Function(r) r.Try("FK", 0)).ToList()
    End Function

End Class
End Namespace
