Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
''' <summary>The MISI staff export's readers of a staff record (its DALPESSOAL tables) and its code lists.</summary>
Partial Public Class ExportacoesService

    Private Shared Function QP(ByVal S As String, ParamArray P As System.Data.SqlClient.SqlParameter()) As DataTable
        Return SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, S, P)
    End Function

    Private Shared Function DataTexto(ByVal R As DataRow, ByVal Coluna As String) As String
        Dim D As Date = R.Try(Coluna, Date.MinValue)
        Return If(D = Date.MinValue, "", D.ToString("dd-MM-yyyy"))
    End Function

#Region "Listas de códigos"
    ''' <summary>
    ''' The MISI code of each motive for leaving (D_MotivoCessacaoFuncao), by its key: the table's CodME
    ''' column where it keeps one, else the key itself.
    ''' </summary>
    Public Function GetListaCodigosME_CessacaoFuncoes() As Dictionary(Of Integer, String)
        Dim D As New Dictionary(Of Integer, String)
        For Each R As DataRow In QP("SELECT * FROM " & Tables.D_MotivoCessacaoFuncao, SQL.EmptyParam).Rows
            Dim PK As Integer = R.Try(D_MotivoCessacaoFuncao.Columns.Pk_MotivoCessacaoFuncao, 0)
            D(PK) = Trim(R.Try("CodME", PK.ToString()))
        Next
        Return D
    End Function

    ''' <summary>
    ''' The ME code of each teachers' pay index, keyed by the index as the staff record keeps it: the ten
    ''' echelons of the Teaching Career Statute (Decree-Law 41/2012), coded 1 to 10 in order.
    ''' </summary>
    Public Function DaListaIndices_D_ME() As Dictionary(Of String, Integer)
        Dim P As New ProgressaoCarreiraService
        Dim D As New Dictionary(Of String, Integer)
        Dim Indice As Integer = 0, Escalao As Integer = 0
        Do
            Dim Seguinte As Integer = P.Get_IndiceSuperiorDocente(Indice + 1, 0)
            If Seguinte <= Indice Then Exit Do
            Escalao += 1
            D(Seguinte.ToString()) = Escalao
            Indice = Seguinte
        Loop
        Return D
    End Function

    ''' <summary>
    ''' The abbreviation of an identity document kind (ME_TipoIdentificacao by its ME code): the initials
    ''' of its description's words ("Bilhete de Identidade" gives "BI", "Cartão de Cidadão" "CC"); "" when unknown.
    ''' </summary>
    Public Function DaSiglaTipoIdentificacao(ByVal CodTipoIdentificacao As Integer) As String
        Dim T As DataTable = QP("SELECT " & Me_TipoIdentificacao.Columns.Descricao & " FROM " & Tables.Me_TipoIdentificacao & " WHERE (" & Me_TipoIdentificacao.Columns.Cod & " = @Cod)",
                                SQL.Parameter("Cod", CodTipoIdentificacao.ToString()))
        If T.Rows.Count = 0 Then Return ""
        Return SiglaDaDescricao(T.Rows(0).Try(Me_TipoIdentificacao.Columns.Descricao, ""))
    End Function

    ''' <summary>The initials of the words of a description, short words ("de", "do", ...) left out, upper case.</summary>
    Public Shared Function SiglaDaDescricao(ByVal Descricao As String) As String
        Return String.Concat(If(Descricao, "").Split({" "c, "-"c, "/"c}, StringSplitOptions.RemoveEmptyEntries).
                             Where(Function(w) w.Length > 2 OrElse w = w.ToUpper).Select(Function(w) Char.ToUpper(w(0))))
    End Function
#End Region

#Region "Dados do funcionário"
    ''' <summary>The person's academic qualifications (PessoalHabilitacoes) with the ME codes of their degree, course and institution.</summary>
    Public Function DaHabilitacoesFuncionario(ByVal IDPessoal As Integer, ByVal LFormacaoAcad As List(Of Me_FormacaoAcademica), ByVal LUniversidade As List(Of Me_Universidade),
                                              ByVal LCurso As List(Of Me_CursosSuperiore)) As List(Of DTOExpPessoalMISIHabilitacao)
        Dim L As New List(Of DTOExpPessoalMISIHabilitacao)
        For Each R As DataRow In QP("SELECT * FROM " & Tables.PessoalHabilitaco & " WHERE (" & PessoalHabilitaco.Columns.Fk_Pessoal & " = @PK)", SQL.Parameter("PK", IDPessoal)).Rows
            Dim IDForm As Integer = R.Try(PessoalHabilitaco.Columns.Habilitacao, 0), IDCurso As Integer = R.Try(PessoalHabilitaco.Columns.Curso, 0), IDInst As Integer = R.Try(PessoalHabilitaco.Columns.Instituicao, 0)
            Dim F As Me_FormacaoAcademica = If(LFormacaoAcad, New List(Of Me_FormacaoAcademica)).FirstOrDefault(Function(x) x.Pk_FormacaoAcademica = IDForm)
            Dim C As Me_CursosSuperiore = If(LCurso, New List(Of Me_CursosSuperiore)).FirstOrDefault(Function(x) x.Pk_CursoSuperior = IDCurso)
            Dim U As Me_Universidade = If(LUniversidade, New List(Of Me_Universidade)).FirstOrDefault(Function(x) x.Pk_Universidade = IDInst)
            L.Add(New DTOExpPessoalMISIHabilitacao With {
                  .Codigo_FormacaoAcademica = If(F Is Nothing, "", F.CodFormacao),
                  .Codigo_Curso = If(C Is Nothing, "", IDCurso.ToString()),
                  .Descricao_Curso = If(C Is Nothing, R.Try(PessoalHabilitaco.Columns.CursoOutro, ""), C.Curso),
                  .Codigo_Universidade = If(U Is Nothing, "", U.Codigo),
                  .Descricao_Universidade = If(U Is Nothing, R.Try(PessoalHabilitaco.Columns.InstituicaoOutra, ""), U.Universidade),
                  .Classificacao_Curso = R.Try(PessoalHabilitaco.Columns.Classificacao, ""),
                  .Data_Conclusao = DataTexto(R, PessoalHabilitaco.Columns.DataConclusao)})
        Next
        Return L
    End Function

    ''' <summary>The person's professional internships (PessoalEstagios) with the ME code of their kind.</summary>
    Public Function DaEstagiosFuncionario(ByVal IDPessoal As Integer, ByVal LTipoEstagio As List(Of Me_TipoEstagio)) As List(Of DTOExpPessoalMISIEstagio)
        Dim L As New List(Of DTOExpPessoalMISIEstagio)
        For Each R As DataRow In QP("SELECT * FROM " & Tables.PessoalEstagio & " WHERE (" & PessoalEstagio.Columns.Fk_Pessoal & " = @PK)", SQL.Parameter("PK", IDPessoal)).Rows
            Dim IDTipo As Integer = R.Try(PessoalEstagio.Columns.TipoEstagio, 0)
            Dim T As Me_TipoEstagio = If(LTipoEstagio, New List(Of Me_TipoEstagio)).FirstOrDefault(Function(x) x.Pk_TipoEstagio = IDTipo)
            L.Add(New DTOExpPessoalMISIEstagio(R.Try(PessoalEstagio.Columns.Pk_PessoalEstagio, 0), If(T Is Nothing, "", T.Tipo.ToString()), IDTipo.ToString(),
                                               R.Try(PessoalEstagio.Columns.Designacao, ""), R.Try(PessoalEstagio.Columns.Classificacao, ""),
                                               DataTexto(R, PessoalEstagio.Columns.DataConclusao), R.Try(PessoalEstagio.Columns.Entidade, "")))
        Next
        Return L
    End Function

    ''' <summary>
    ''' The person's echelon and its date: the latest change (PessoalEscaloes) and its echelon (Escaloes),
    ''' the pay position in the file format from February 2014, the echelon before; always two items.
    ''' </summary>
    Public Function DaEscalaoDataEscalaoFuncionario(ByVal IDPessoal As Integer, ByVal NovoFormatoAPartirFevereiro2014 As Boolean) As List(Of String)
        Dim T As DataTable = QP("SELECT TOP 1 PE." & PessoalEscalo.Columns.DataAlteracao & ", E." & Escalo.Columns.Escalao & ", E." & Escalo.Columns.PosicaoRemuneratoria &
                                " FROM " & Tables.PessoalEscalo & " AS PE INNER JOIN " & Tables.Escalo & " AS E ON PE." & PessoalEscalo.Columns.IDEscalao & " = E." & Escalo.Columns.Pk_Escaloes &
                                " WHERE (PE." & PessoalEscalo.Columns.IDFuncionario & " = @PK) ORDER BY PE." & PessoalEscalo.Columns.DataAlteracao & " DESC", SQL.Parameter("PK", IDPessoal))
        If T.Rows.Count = 0 Then Return New List(Of String) From {"", ""}
        Dim R As DataRow = T.Rows(0)
        Dim Posicao As String = Trim(R.Try(Escalo.Columns.PosicaoRemuneratoria, ""))
        Dim Classe As String = If(NovoFormatoAPartirFevereiro2014 AndAlso Posicao <> "", Posicao, Trim(R.Try(Escalo.Columns.Escalao, "")))
        Return New List(Of String) From {Classe, DataTexto(R, PessoalEscalo.Columns.DataAlteracao)}
    End Function

    ''' <summary>
    ''' The person's service time (days) from the service-time rows (PessoalTempoServico) begun by DataFim:
    ''' retirement, seniority and the two competition counts over all of them; the progression count only
    ''' from the echelon's date (DataEscalao) on, when ProgressaoDesdeEscalao.
    ''' </summary>
    Public Function DaTempoServicoFuncionario(ByVal IDPessoal As Integer, ByVal ProgressaoDesdeEscalao As Boolean, ByVal DataEscalao As String, ByVal DataFim As Date) As DTOPessoalTempoServico
        Dim TS As New DTOPessoalTempoServico()
        Dim DesdeEscalao As Date
        Dim ComEscalao As Boolean = ProgressaoDesdeEscalao AndAlso Date.TryParseExact(DataEscalao, "dd-MM-yyyy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, DesdeEscalao)
        For Each R As DataRow In QP("SELECT * FROM " & Tables.PessoalTempoServico & " WHERE (" & PessoalTempoServico.Columns.Fk_Pessoal & " = @PK) AND (" & PessoalTempoServico.Columns.DataInicio &
                                    " IS NULL OR " & PessoalTempoServico.Columns.DataInicio & " <= @Fim)", SQL.Parameter("PK", IDPessoal), SQL.Parameter("Fim", DataFim)).Rows
            TS.Aposentacao += R.Try(PessoalTempoServico.Columns.Aposentacao, 0)
            TS.Antiguidade += R.Try(PessoalTempoServico.Columns.Antiguidade, 0)
            TS.ConcursoAntes += R.Try(PessoalTempoServico.Columns.ConcursoAntes, 0)
            TS.ConcursoDepois += R.Try(PessoalTempoServico.Columns.ConcursoDepois, 0)
            If Not ComEscalao OrElse R.Try(PessoalTempoServico.Columns.DataInicio, Date.MinValue) >= DesdeEscalao Then TS.Progressao += R.Try(PessoalTempoServico.Columns.Progressao, 0)
        Next
        Return TS
    End Function

    ' The teaching zones, read once for all the staff of an export.
    Private _QZPsProvimento As List(Of DTOQZP)

    ''' <summary>
    ''' The description of a teacher's provision: the school of provision's name (the county's schools given),
    ''' else the teaching zone's "(number) name" (ME_QZP), else "" (as the staff listings describe it).
    ''' </summary>
    Public Function DaDescricaoProvimentoFuncionario(ByVal CodProvimento As String, ByVal Docente As Boolean, ByVal IDCategoria As Integer, ByVal ListaEscolas As List(Of DTOEscolas)) As String
        Dim Cod As String = Trim(If(CodProvimento, ""))
        If Cod = "" Then Return ""
        Dim E As DTOEscolas = If(ListaEscolas, New List(Of DTOEscolas)).FirstOrDefault(Function(x) Trim(x.CodEscola) = Cod)
        If E IsNot Nothing Then Return E.Nome
        If Not Docente Then Return ""
        If _QZPsProvimento Is Nothing Then _QZPsProvimento = (New GLOBAL_.ComboBoxService).DaListaQZP(False)
        Dim Q As DTOQZP = _QZPsProvimento.FirstOrDefault(Function(x) x.CodQZP = Cod)
        Return If(Q Is Nothing, "", "(" & Q._NumeroQZP & ") " & Q.QZP)
    End Function

    ''' <summary>
    ''' The posts the person held in the period (PessoalCargos overlapping DataInicio-DataFim, with their ME
    ''' post, ME_CargoSituacao_PD), those not exported left out (by ME code).
    ''' </summary>
    Public Function DaCargosExercidosFuncionario(ByVal IDPessoal As Integer, ByVal ListaCargosNaoExportar As List(Of String), ByVal DataInicio As Date, ByVal DataFim As Date, ByVal CodSituacao As Integer) As List(Of DTOExpPessoalMISICargos)
        Dim T As DataTable = QP("SELECT PC.*, C." & Me_CargoSituacao_Pd.Columns.CodCargo & " AS CodCargoME, C." & Me_CargoSituacao_Pd.Columns.Cargo_Situacao & " AS NomeCargo, C." & Me_CargoSituacao_Pd.Columns.ECargo & " AS ECargoME" &
                                " FROM " & Tables.PessoalCargo & " AS PC INNER JOIN " & Tables.Me_CargoSituacao_Pd & " AS C ON PC." & PessoalCargo.Columns.Fk_Cargo & " = C." & Me_CargoSituacao_Pd.Columns.Pk_CargoSituacaoPD &
                                " WHERE (PC." & PessoalCargo.Columns.Fk_Pessoal & " = @PK) AND (PC." & PessoalCargo.Columns.DataInicio & " IS NULL OR PC." & PessoalCargo.Columns.DataInicio & " <= @Fim) AND (PC." &
                                PessoalCargo.Columns.DataTermo & " IS NULL OR PC." & PessoalCargo.Columns.DataTermo & " >= @Inicio)",
                                SQL.Parameter("PK", IDPessoal), SQL.Parameter("Inicio", DataInicio), SQL.Parameter("Fim", DataFim))
        Dim NaoExportar As List(Of String) = If(ListaCargosNaoExportar, New List(Of String))
        Return T.Rows.Cast(Of DataRow).Where(Function(r) Not NaoExportar.Contains(r.Try("CodCargoME", 0).ToString())).Select(
            Function(r) New DTOExpPessoalMISICargos(r.Try(PessoalCargo.Columns.Fk_Cargo, 0), Trim(r.Try("ECargoME", "")).ToUpper <> "S", r.Try("CodCargoME", 0).ToString(), r.Try("NomeCargo", ""),
                                                    CInt(r.Try(Of Double)(PessoalCargo.Columns.HorasCargo, 0)), CInt(r.Try(Of Double)(PessoalCargo.Columns.ReducaoCL, 0)))).ToList()
    End Function

    ''' <summary>The person's weekly hours by funding source, from the latest service-time row (PessoalTempoServico).</summary>
    Public Function DaHorarioFuncionario(ByVal IDPessoal As Integer) As DTOPessoalTempoServico
        Dim TS As New DTOPessoalTempoServico()
        Dim T As DataTable = QP("SELECT TOP 1 * FROM " & Tables.PessoalTempoServico & " WHERE (" & PessoalTempoServico.Columns.Fk_Pessoal & " = @PK) ORDER BY " & PessoalTempoServico.Columns.DataInicio & " DESC",
                                SQL.Parameter("PK", IDPessoal))
        If T.Rows.Count = 0 Then Return TS
        Dim R As DataRow = T.Rows(0)
        TS.PK_PessoalTempoServico = R.Try(PessoalTempoServico.Columns.Pk_PessoalTempoServico, 0)
        TS.Horario_FF111 = R.Try(Of Double)(PessoalTempoServico.Columns.HorarioFonteFinanc111, 0)
        TS.Horario_FF123 = R.Try(Of Double)(PessoalTempoServico.Columns.HorarioFonteFinanc123, 0)
        TS.Horario_FF242 = R.Try(Of Double)(PessoalTempoServico.Columns.HorarioFonteFinanc242, 0)
        TS.Horario_Completo = CInt(R.Try(Of Double)(PessoalTempoServico.Columns.HorarioCompleto, 0))
        Return TS
    End Function

    ''' <summary>
    ''' The pay data of the person's payslips of the month: {index, activity, overtime hours} (the highest
    ''' index and activity, the hours of all their overtime rows); zeros without a payslip.
    ''' </summary>
    Public Function DaIndiceActividadeHorasExtra_Vencimento(ByVal IDPessoal As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal Docente As Boolean, ByVal NIFEscola As String) As List(Of Integer)
        Dim V As String = Tables.Vencimento, H As String = Tables.VencimentosHorasExtraordinaria
        Dim Horas As String = String.Join(" + ", {VencimentosHorasExtraordinaria.Columns.Horas1D, VencimentosHorasExtraordinaria.Columns.Horas2D, VencimentosHorasExtraordinaria.Columns.Horas1N,
                                                  VencimentosHorasExtraordinaria.Columns.Horas2N, VencimentosHorasExtraordinaria.Columns.Horas1D_L, VencimentosHorasExtraordinaria.Columns.Horas2D_L,
                                                  VencimentosHorasExtraordinaria.Columns.Horas1N_L, VencimentosHorasExtraordinaria.Columns.Horas2N_L}.Select(Function(c) "ISNULL(" & H & "." & c & ", 0)"))
        Dim T As DataTable = QP("SELECT MAX(" & V & "." & Vencimento.Columns.Indice & ") AS I, MAX(" & V & "." & Vencimento.Columns.Actividade & ") AS A, SUM(" & Horas & ") AS HE FROM " & V &
                                " LEFT OUTER JOIN " & H & " ON " & H & "." & VencimentosHorasExtraordinaria.Columns.Fk_Vencimento & " = " & V & "." & Vencimento.Columns.Pk_Vencimento &
                                " WHERE (" & V & "." & Vencimento.Columns.Fk_Pessoal & " = @PK) AND (" & V & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & V & "." & Vencimento.Columns.Mes & " = @Mes)",
                                SQL.Parameter("PK", IDPessoal), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
        Dim R As DataRow = If(T.Rows.Count = 0, Nothing, T.Rows(0))
        If R Is Nothing Then Return New List(Of Integer) From {0, 0, 0}
        Return New List(Of Integer) From {CInt(R.Try(Of Double)("I", 0)), R.Try("A", 0), CInt(Math.Round(R.Try(Of Double)("HE", 0)))}
    End Function

    ''' <summary>
    ''' The person's absences by kind (ME code of the absence, FaltasFuncionario with Faltas): item 0 those of
    ''' the year up to the export's month, item 1 those of the month; days counted once a date, hours summed.
    ''' </summary>
    Public Function DaListaFaltasFuncionario(ByVal IDPessoal As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of List(Of DTOExpPessoalMISIFaltas))
        Dim MesNormal As Integer = UtilVencimentosService.GetMesNormalDoMesAdicional(Mes)
        Dim T As DataTable = QP("SELECT FF." & FaltasFuncionario.Columns.Data_Falta & " AS D, FF." & FaltasFuncionario.Columns.Tempo & " AS T, F." & Falta.Columns.Pk_Falta & " AS PK, F." & Falta.Columns.CodME & " AS COD" &
                                " FROM " & Tables.FaltasFuncionario & " AS FF INNER JOIN " & Tables.Falta & " AS F ON FF." & FaltasFuncionario.Columns.Id_Falta & " = F." & Falta.Columns.Pk_Falta &
                                " WHERE (FF." & FaltasFuncionario.Columns.Id_Funcionario & " = @PK) AND (FF." & FaltasFuncionario.Columns.Data_Falta & " >= @Inicio) AND (FF." & FaltasFuncionario.Columns.Data_Falta & " < @Fim)",
                                SQL.Parameter("PK", IDPessoal), SQL.Parameter("Inicio", New Date(Ano, 1, 1)), SQL.Parameter("Fim", New Date(Ano, MesNormal, 1).AddMonths(1)))
        Dim Linhas As List(Of DataRow) = T.Rows.Cast(Of DataRow).ToList()
        Return New List(Of List(Of DTOExpPessoalMISIFaltas)) From {FaltasPorTipo(Linhas), FaltasPorTipo(Linhas.Where(Function(r) r.Try("D", Date.MinValue).Month = MesNormal))}
    End Function

    Private Shared Function FaltasPorTipo(ByVal Linhas As IEnumerable(Of DataRow)) As List(Of DTOExpPessoalMISIFaltas)
        Return Linhas.GroupBy(Function(r) r.Try("PK", 0)).Select(Function(g) New DTOExpPessoalMISIFaltas(g.Key, Trim(g.First().Try("COD", "")), "", "",
                                                                                                       g.Select(Function(r) r.Try("D", Date.MinValue).Date).Distinct().Count(),
                                                                                                       g.Sum(Function(r) r.Try("T", 0)), "")).ToList()
    End Function
#End Region

End Class
End Namespace
