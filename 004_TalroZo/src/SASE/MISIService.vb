' Builds the full data set for one school's monthly MISI export and returns it as a single
' DTOExpSaseMISI. The school code is resolved from several sources, and later sources override
' earlier ones. Responsible-person data comes from this month's stored export, or else from the
' previous month's export. The remaining sections are gathered from helper methods. Auxilios,
' Transportados and ASE are recalculated only for a new export or when Recalcular is set;
' otherwise their stored totals are reused.
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.Mail
Imports System.IO.Directory
Imports System.IO.File
Imports SubSonic
Imports SubSonic.SqlQuery
Imports System.Data.SqlClient
Imports System.Math
Imports TalroZo.DALDTOsSASE
Imports MilaLia.Utilizadores.Utilizador
Imports MilaLia.Utilizadores.Funcao
Imports System.Globalization.CultureInfo
Imports MilaLia.Core.Extensions

Namespace SASE
    Partial Public Class MISIService

        ''' <summary>
        ''' Order of precedence for the code: the school's own CodigoEscola, then the grouping
        ''' Agrup_Id of a head school ("S"), then a non-blank configuration value, then the code
        ''' saved in an existing export for this month.
        ''' </summary>
        Function DaDadosExportacaoMISI(ByVal IDEscola As Integer, ByVal AnoEconomico As Integer, ByVal AnoLectivo As Integer, ByVal AnoLetivoTexto As String, ByVal Mes As Integer, ByVal EscolaUsaInovarAlunos As Boolean, ByVal EscolaUsaInovarProfissional As Boolean, ByVal Recalcular As Boolean) As DTOExpSaseMISI
            'Verifica se a escola tem ID Agrupamento (ID Código MISI)
            Dim CodigoEscolaAgrupamento As String = ""
            Dim Responsavel As String = ""
            Dim Telefone As String = ""
            Dim Fax As String = ""
            Dim Email As String = ""
            Dim Observacoes As String = ""
            Dim NifEntidade As String = ""
            Dim Escola As New InovarDal.DALIDENT.Escola(IDEscola)
            Dim IDAgrupamento As Integer = 0
            Dim Datacongelamento As Boolean = False


            ' Without a linked record IDAgrupamento stays 0, and the IsNew guard below decides
            ' whether any record was found.
            If Escola.Fk_EscolaMISIHasValue Then
                IDAgrupamento = Escola.Fk_EscolaMISI
            End If


            NifEntidade = Escola.Nif


            CodigoEscolaAgrupamento = Escola.CodigoEscola

            If Datacongelamento = False Then
                Dim EscolaMISI As New InovarDal.DALMISI.Escolas_Misi(IDAgrupamento)
                If EscolaMISI.IsNew = False Then
                    ' Only a head school with an Agrup_Id replaces the code; any other school
                    ' keeps its own CodigoEscola.
                    If EscolaMISI.Sede = "S" Then
                        If EscolaMISI.Agrup_IdHasValue Then
                            CodigoEscolaAgrupamento = EscolaMISI.Agrup_Id
                        End If
                    Else
                        CodigoEscolaAgrupamento = Escola.CodigoEscola
                    End If
                End If
            End If

            'Outra forma de determinar o Código da Escola para a Misi
            Dim ConfiguracoesSASE As New InovarDal.DALSASE.Configuraco(InovarDal.DALSASE.Configuraco.Columns.Fk_Escola, IDEscola)
            ' An empty or whitespace-only configuration value is ignored, so the code resolved
            ' above is kept.
            If ConfiguracoesSASE.CodEscolaMISI IsNot DBNull.Value Then
                If Trim(ConfiguracoesSASE.CodEscolaMISI) <> "" Then
                    CodigoEscolaAgrupamento = ConfiguracoesSASE.CodEscolaMISI
                End If
            End If

            Dim IDExportacaoMISI As Integer
            'Verifica se já existe dados sobre o responsável e outros para esta escola
            IDExportacaoMISI = DaIdExportacaoMISI(IDEscola, AnoLectivo, Mes)
            ' With no export for this month, contact data is copied from the previous month's
            ' export. Month 9 looks at August of AnoLectivo - 1, month 1 at December of the same
            ' AnoLectivo, and month 5 at month 4. Only the contact fields are copied, not the code
            ' or the observations.
            If IDExportacaoMISI = 0 Then
                'Verifica se já existe dados sobre o responsável e outros para a Escola em meses anteriores
                Dim IDEMISITentatica As Integer = 0
                If Mes = 9 Then
                    IDEMISITentatica = DaIdExportacaoMISI(IDEscola, AnoLectivo - 1, 8)
                ElseIf Mes = 1 Then
                    IDEMISITentatica = DaIdExportacaoMISI(IDEscola, AnoLectivo, 12)
                Else
                    IDEMISITentatica = DaIdExportacaoMISI(IDEscola, AnoLectivo, Mes - 1)
                End If

                If IDEMISITentatica <> 0 Then
                    'Preenche com os dados existentes para a última exportação
                    Dim ExportacaoMISI As New InovarDal.DALSASE.ExportacaoMISI(IDEMISITentatica)
                    Responsavel = ExportacaoMISI.NomeResponsavel
                    Telefone = ExportacaoMISI.TelefoneResponsavel
                    Fax = ExportacaoMISI.FaxResponsavel
                    Email = ExportacaoMISI.EmailResponsavel
                End If
            Else
                ' An existing export for this month overrides the school code resolved above with
                ' the code it saved.
                Dim ExportacaoMISI As New InovarDal.DALSASE.ExportacaoMISI(IDExportacaoMISI)
                CodigoEscolaAgrupamento = ExportacaoMISI.CodigoEscolaAgrupamento
                Responsavel = ExportacaoMISI.NomeResponsavel
                Telefone = ExportacaoMISI.TelefoneResponsavel
                Fax = ExportacaoMISI.FaxResponsavel
                Email = ExportacaoMISI.EmailResponsavel
                Observacoes = ExportacaoMISI.Observacoes
            End If

            'Logs do envio do ficheiro
            Dim LogsExportacaoMISI As List(Of DTOExpSaseMISILOG) = DaLOGExpMISI(IDExportacaoMISI)

            'Estabelecimentos de refeição da Escola
            Dim Mes_IDTrimestre As Integer = 0
            ' Only the months 3, 6, 8 and 12 map to quarters 1 to 4 of AnoEconomico. Every other
            ' month leaves Mes_IDTrimestre at 0 for GetMISI_Balanco.
            Select Case Mes
                Case 3
                    Mes_IDTrimestre = GetIDTrimestreParaBalanco(1, AnoEconomico)
                Case 6
                    Mes_IDTrimestre = GetIDTrimestreParaBalanco(2, AnoEconomico)
                Case 8
                    Mes_IDTrimestre = GetIDTrimestreParaBalanco(3, AnoEconomico)
                Case 12
                    Mes_IDTrimestre = GetIDTrimestreParaBalanco(4, AnoEconomico)
            End Select


            Dim EstabelecimentosRefeicao As List(Of DTOCantinaEscola) = GetMISI_Refeitorio(IDEscola, Mes, AnoEconomico, AnoLectivo, EscolaUsaInovarAlunos, EscolaUsaInovarProfissional)

            Dim Auxilios As DTOExpMISIAuxilios = Nothing
            ' A new export, or an explicit Recalcular, recomputes from source data; otherwise the
            ' totals stored with the export are reused. The same rule applies to Transportados and
            ' ASE below.
            If IDExportacaoMISI = 0 Or Recalcular Then
                Auxilios = GetMISI_Auxilios(IDEscola, AnoLectivo)
            Else
                Auxilios = GetMISI_AuxiliosTabelasTotais(IDExportacaoMISI)
            End If

            ' Seguro escolar, leite escolar and Mapa 7A are computed fresh on every call, whatever
            ' the value of Recalcular.
            Dim SeguroEscolar As DTOExpMISISeguroEscolar = GetMISI_SeguroEscolar(IDEscola, AnoLectivo, Mes)
            Dim LeiteEscolar As List(Of DTOExpMISILeiteEscolar) = GetMisi_LeiteEscolar(IDEscola, AnoLetivoTexto, Mes, AnoLectivo, AnoEconomico)
            Dim Mapa7A As DTOAnaliseFinanceiraMisi = GetMISI_Mapa7A(IDEscola, AnoEconomico, Mes)

            Dim Balanco As DTOBalancoMercadorias = GetMISI_Balanco(Mes_IDTrimestre)

            Dim Transportados As New List(Of DTOAlunosTransportados)
            If IDExportacaoMISI = 0 Or Recalcular Then
                Transportados = GetMISI_Transportados(IDEscola, AnoLectivo, Mes)
            Else
                Transportados = GetMISI_TransportadosTotais(IDExportacaoMISI)
            End If

            Dim ASE As New List(Of DTOAlunosAse)
            If IDExportacaoMISI = 0 Or Recalcular Then
                ASE = GetMISI_AlunosAse(IDEscola, AnoLectivo)
            Else
                ASE = GetMISI_ASETotais(IDExportacaoMISI)
            End If
            ' Because & binds more loosely than +, AnoLectivo + 1 is evaluated first, so 2023
            ' yields "2023/2024". The export date is today's date, zero-padded by the extension
            ' method.
            Return New DTOExpSaseMISI(IDExportacaoMISI, CodigoEscolaAgrupamento, Date.Now.To_ddmmyyyy_ZeroPadded, AnoEconomico, AnoLectivo & "/" & AnoLectivo + 1, Mes, NifEntidade, Responsavel, Email, Telefone, Fax, EstabelecimentosRefeicao, Auxilios, SeguroEscolar, LeiteEscolar, Mapa7A, Balanco, Transportados, ASE, LogsExportacaoMISI)


        End Function


    End Class
End Namespace
