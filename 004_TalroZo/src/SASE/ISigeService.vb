' Declares the operations that read and update escalões through the SIGE3 web service. Each method
' takes a SIGE3WebServiceSoapClient supplied by the caller instead of creating one. The lookups
' list escalões, check one by ID and name one by ID. The two update methods work per school or per
' single candidatura, report through a ProgressReporter and return a dictionary keyed by Integer.
Option Strict On
Imports MilaLia.Core
Imports BriteRix.Sige3ws36
Imports System.Web
Imports InovarDal.DTOs

Namespace SASE
    
    Public Interface ISigeService

        Function DaListaEscaloesSige(ws3 As BriteRix.Sige3ws36.SIGE3WebServiceSoapClient) As List(Of DALDTOsSASE.DTOEscaloesSige)

        Function VerificaEscalaoSigeExiste(IDEscalao As Integer, ws3 As BriteRix.Sige3ws36.SIGE3WebServiceSoapClient) As Boolean

        Function DaNomeEscalaoSige(IDEscalao As Integer, ws3 As BriteRix.Sige3ws36.SIGE3WebServiceSoapClient) As String

        Function ActualizaEscaloesSige(IDEscola As Integer, IDEscolaFiltro As Integer, AnoLectivo As Integer, ExportaValorLivros As Boolean, ExportaValorMaterial As Boolean, EscolaContinente As Boolean, ws3 As BriteRix.Sige3ws36.SIGE3WebServiceSoapClient, PBar As MilaLia.Core.Shared.ProgressReporter, ExportaValorVisitasEstudo As Boolean, UsaE360 As Boolean) As Dictionary(Of Integer, String)

        Function ActualizaEscaloesSigeUmAluno(idcandidatura As Integer, IDEscola As Integer, AnoLectivo As Integer, ExportaValorLivros As Boolean, ExportaValorMaterial As Boolean, EscolaContinente As Boolean, ws3 As BriteRix.Sige3ws36.SIGE3WebServiceSoapClient, PBar As MilaLia.Core.Shared.ProgressReporter, ExportaValorVisitasEstudo As Boolean, UsaE360 As Boolean) As Dictionary(Of Integer, String)

    End Interface

End Namespace
