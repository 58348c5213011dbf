''' <summary>
''' Exposes the short names (NomeReduzido) of ContabilidadeDAL.OrigemLancamento entries as shared
''' String fields with matching names, so code here can use a posting origin's short code without
''' going through that library's objects. Each field is read once, when the class's shared fields
''' are initialised, which happens no later than the first access to any of them. The field keeps
''' the string it got at that moment, so later changes to what the library returns are not
''' reflected. The fields are public and writable, so an assignment anywhere changes the value every
''' later reader in the process sees.
''' </summary>
Public Class OrigemLancamento
    Public Shared RDF As String = ContabilidadeDAL.OrigemLancamento.RDF.NomeReduzido
    Public Shared RDFAUT As String = ContabilidadeDAL.OrigemLancamento.RDFAUT.NomeReduzido
    Public Shared FCPRDF As String = ContabilidadeDAL.OrigemLancamento.FCPRDF.NomeReduzido
    Public Shared FCDEPB As String = ContabilidadeDAL.OrigemLancamento.FCDEPB.NomeReduzido
    Public Shared FCDEPT As String = ContabilidadeDAL.OrigemLancamento.FCDEPT.NomeReduzido
    Public Shared FCLEVC As String = ContabilidadeDAL.OrigemLancamento.FCLEVC.NomeReduzido
    Public Shared FCLEVT As String = ContabilidadeDAL.OrigemLancamento.FCLEVT.NomeReduzido
    Public Shared FCRECCOL5 As String = ContabilidadeDAL.OrigemLancamento.FCRECCOL5.NomeReduzido
    Public Shared FCRECCOL6 As String = ContabilidadeDAL.OrigemLancamento.FCRECCOL6.NomeReduzido
    Public Shared FOLHASV As String = ContabilidadeDAL.OrigemLancamento.FOLHASV.NomeReduzido
    Public Shared REQMATE As String = ContabilidadeDAL.OrigemLancamento.REQMATE.NomeReduzido
    Public Shared REQPES As String = ContabilidadeDAL.OrigemLancamento.REQPES.NomeReduzido
    Public Shared GUIASCOMPREC As String = ContabilidadeDAL.OrigemLancamento.GUIASCOMPREC.NomeReduzido
    Public Shared GUIASREPSALDO As String = ContabilidadeDAL.OrigemLancamento.GUIASREPSALDO.NomeReduzido
    Public Shared GUIASPES As String = ContabilidadeDAL.OrigemLancamento.GUIASPES.NomeReduzido
    Public Shared FOLHASVAUTPAG As String = ContabilidadeDAL.OrigemLancamento.FOLHASVAUTPAG.NomeReduzido
    Public Shared GUIASPAUTPAG As String = ContabilidadeDAL.OrigemLancamento.GUIASPAUTPAG.NomeReduzido
    Public Shared GUIASMCRAUTPAG As String = ContabilidadeDAL.OrigemLancamento.GUIASMCRAUTPAG.NomeReduzido
    Public Shared GUIASMRPSAUTPAG As String = ContabilidadeDAL.OrigemLancamento.GUIASMRPSAUTPAG.NomeReduzido
    Public Shared FCPAGFOLHASV As String = ContabilidadeDAL.OrigemLancamento.FCPAGFOLHASV.NomeReduzido
    Public Shared FCREQMATE As String = ContabilidadeDAL.OrigemLancamento.FCREQMATE.NomeReduzido
    Public Shared FCREQPES As String = ContabilidadeDAL.OrigemLancamento.FCREQPES.NomeReduzido
    Public Shared FCGUIASCOMPREC As String = ContabilidadeDAL.OrigemLancamento.FCGUIASCOMPREC.NomeReduzido
    Public Shared FCGUIASREPSALDO As String = ContabilidadeDAL.OrigemLancamento.FCGUIASREPSALDO.NomeReduzido
    Public Shared FCGUIASPES As String = ContabilidadeDAL.OrigemLancamento.FCGUIASPES.NomeReduzido
    Public Shared ORCRECINIC As String = ContabilidadeDAL.OrigemLancamento.ORCRECINIC.NomeReduzido
    Public Shared ORCRECREF As String = ContabilidadeDAL.OrigemLancamento.ORCRECREF.NomeReduzido
    Public Shared ORCRECANUL As String = ContabilidadeDAL.OrigemLancamento.ORCRECANUL.NomeReduzido
    Public Shared ORCDESPINIC As String = ContabilidadeDAL.OrigemLancamento.ORCDESPINIC.NomeReduzido
    Public Shared ORCDESPREF As String = ContabilidadeDAL.OrigemLancamento.ORCDESPREF.NomeReduzido
    Public Shared ORCDESPANUL As String = ContabilidadeDAL.OrigemLancamento.ORCDESPANUL.NomeReduzido
    Public Shared RELNEC As String = ContabilidadeDAL.OrigemLancamento.RELNEC.NomeReduzido
    Public Shared RELNECENCERR As String = ContabilidadeDAL.OrigemLancamento.RELNECENCERR.NomeReduzido
    Public Shared RDFRELNEC As String = ContabilidadeDAL.OrigemLancamento.RDFRELNEC.NomeReduzido
    Public Shared RDFREPSALDO As String = ContabilidadeDAL.OrigemLancamento.RDFREPSALDO.NomeReduzido
    Public Shared RDFLIBERTMONT As String = ContabilidadeDAL.OrigemLancamento.RDFLIBERTMONT.NomeReduzido
    Public Shared REGMANUAL As String = ContabilidadeDAL.OrigemLancamento.REGMANUAL.NomeReduzido
    Public Shared ORCDESPCRED As String = ContabilidadeDAL.OrigemLancamento.ORCDESPCRED.NomeReduzido
    Public Shared ORCDESPDOTCAT As String = ContabilidadeDAL.OrigemLancamento.ORCDESPDOTCAT.NomeReduzido
    Public Shared ORCDESPDOTDESCAT As String = ContabilidadeDAL.OrigemLancamento.ORCDESPDOTDESCAT.NomeReduzido
    Public Shared FOLHASVCAB As String = ContabilidadeDAL.OrigemLancamento.FOLHASVCAB.NomeReduzido
    Public Shared FOLHASVCOMP As String = ContabilidadeDAL.OrigemLancamento.FOLHASVCOMP.NomeReduzido
    Public Shared RDFTRANSFARM As String = ContabilidadeDAL.OrigemLancamento.RDFTRANSFARM.NomeReduzido
    Public Shared RECEITANAOCOBRADA As String = ContabilidadeDAL.OrigemLancamento.RECEITANAOCOBRADA.NomeReduzido
    Public Shared FCPRDFSASE As String = ContabilidadeDAL.OrigemLancamento.FCPRDFSASE.NomeReduzido
    Public Shared BALANCCMV As String = ContabilidadeDAL.OrigemLancamento.BALANCCMV.NomeReduzido
    Public Shared BALANCREG As String = ContabilidadeDAL.OrigemLancamento.BALANCREG.NomeReduzido
    Public Shared ANALIAMORT As String = ContabilidadeDAL.OrigemLancamento.ANALIAMORT.NomeReduzido
    Public Shared ANALIVENC As String = ContabilidadeDAL.OrigemLancamento.ANALIVENC.NomeReduzido
    Public Shared RECEITAARR As String = ContabilidadeDAL.OrigemLancamento.RECEITAARR.NomeReduzido
    Public Shared CONTCARTOES As String = ContabilidadeDAL.OrigemLancamento.CONTCARTOES.NomeReduzido
    Public Shared IMOBILIZADO As String = ContabilidadeDAL.OrigemLancamento.IMOBILIZADO.NomeReduzido
    Public Shared SIEXIST As String = ContabilidadeDAL.OrigemLancamento.SIEXIST.NomeReduzido
    Public Shared DIVIDASTERC As String = ContabilidadeDAL.OrigemLancamento.DIVIDASTERC.NomeReduzido
    Public Shared SALDOSFF As String = ContabilidadeDAL.OrigemLancamento.SALDOSFF.NomeReduzido
    Public Shared ORCRECCRED As String = ContabilidadeDAL.OrigemLancamento.ORCRECCRED.NomeReduzido
    Public Shared ANALITICA As String = ContabilidadeDAL.OrigemLancamento.ANALITICA.NomeReduzido
    Public Shared ANALITICAREG As String = ContabilidadeDAL.OrigemLancamento.ANALITICAREG.NomeReduzido
End Class
