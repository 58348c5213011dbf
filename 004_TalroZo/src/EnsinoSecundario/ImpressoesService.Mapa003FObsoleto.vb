' Adds to the partial printing service a deprecated overload of ImprimirMapa003FComAlineas that
' takes a list of period dates rather than explicit dates. It asks a helper to work out the start,
' end and maximum-status dates for the class and period. It then hands those dates, with every
' other argument, to the overload that takes explicit dates, and returns that overload's DataTable
' unchanged. Because the Obsolete flag is False, calls to it still compile and raise only a
' warning.
Imports MilaLia.Reporting
Imports System.Data.SqlClient
Imports Telerik.Reporting.Processing
Imports Telerik.Reporting
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports MilaLia.Core.Web
Imports TalroZo.DALDTOs
Imports MilaLia.Core
Imports TalroZo.DatasetsNotasTableAdapters
Imports TalroZo.Properties.Resources
Imports Relatorios.Alunos
Imports MilaLia.Alunos.Reports.DalDTOs
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip
Imports TalroZo.EnsinoBasico

Namespace EnsinoSecundario

    Partial Public Class ImpressoesService

#Region "Mapa 003 f"


        ''' <summary>
        ''' Imprime o Mapa 003 F.
        ''' </summary>
        ''' <param name="lDisciplinas">Lista de Disciplinas a mostrar na pauta.</param>
        ''' <param name="ordenarAlfa">Vai incluir alíneas, logo não deve ordenar alfabeticamente.
        ''' Tem que ser pela ordem de Processo (período), de modo a mostrar as alíneas seguidas.</param>
        ''' <param name="soMatriculados">Só mostra os alunos matriculados.</param>
        ''' <param name="comCifPositivosNasReprov">Mostra nos alunos reprovados tb os CIFs positivos.</param>
        <Obsolete("Usar ImprimirMapa003FComAlineas com as datas do período explicitas. Este overload carrega as configurações da Turma para verificar se usa semestres e usar as datas configuradas", False)>
        Public Function ImprimirMapa003FComAlineas(ByVal pkTurma As Integer, ByVal periodo As Integer,
                                                   ByVal lDisciplinas As List(Of DTODisciplinasTurma),
                                                   ByVal ordemProcesso As Boolean,
                                                   faltasPorPeriodo As Boolean,
                                                   ByVal anoLectivo As Integer, ByVal lDatasPeriodo As List(Of Date),
                                                   ByVal ordenarAlfa As Boolean, ByVal soMatriculados As Boolean,
                                                   ByVal comAverb As Boolean, ByVal semAverb As Boolean,
                                                   ByVal semAverbPositivos As Boolean, ByVal semAverNegativos As Boolean,
                                                   eTecnologico As Boolean, comCifPositivosNasReprov As Boolean,
                                                   formatoNome As FormatoNomeAluno,
                                                   mostraFaltasSeExcuidoPorFaltas As Boolean, mostraCIFNegativo As Boolean) As DataTable
            ' The helper takes the class key, the period, the caller's date list and the
            ' absences-per-period flag. It returns one result holding DataInicio, DataTermo and
            ' DataMaxSituacaoEF, which replace lDatasPeriodo in the next call.
            Dim r = EnsinoBasico.Impressao.Helper.GetDatasSemestresOuPeriodos(pkTurma, periodo, lDatasPeriodo, faltasPorPeriodo)
            ' faltasPorPeriodo is used only for the date lookup and is not passed on. The
            ' remaining arguments move in their original order, with the three dates placed
            ' between periodo and lDisciplinas.
            Return ImprimirMapa003FComAlineas(pkTurma, periodo, r.DataInicio, r.DataTermo, r.DataMaxSituacaoEF, lDisciplinas, ordemProcesso, anoLectivo, ordenarAlfa, soMatriculados, comAverb, semAverb, semAverbPositivos, semAverNegativos, eTecnologico, comCifPositivosNasReprov, formatoNome, mostraFaltasSeExcuidoPorFaltas, mostraCIFNegativo)
        End Function

#End Region

    End Class
End Namespace
