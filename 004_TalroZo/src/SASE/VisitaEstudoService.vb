' Reads, saves and deletes study-visit records for a school through SubSonic data-access classes
' in DALSASE, using DTOVisitaEstudo objects as the exchange format. The loader filters by school
' year, term and school, then turns each row into a DTO. It fills the three context values from
' its own arguments, not from the row. SaveVisitas goes the other way, copying every DTO field
' onto a DAL object and writing them all in one batch, and ApagaVisitaEstudo removes a single
' record by key.
Imports System.Collections.Generic
Imports System.Data
Imports InovarDal
Imports SubSonic
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOsSASE

Namespace SASE
Public Class VisitaEstudoService

    Public Function DaListaVisitasEstudoTrimestre(idtrimestre As Integer, ano As Integer, idescola As Integer) As List(Of DALDTOsSASE.DTOVisitaEstudo)
        Dim lvisitas As New List(Of DALDTOsSASE.DTOVisitaEstudo)

        ' The three filters are joined with And, so only rows matching the school year, term and
        ' school at once come back; the first table of the result set holds them.
        Dim dt As DataTable = DALSASE.DB.Select.From(DALSASE.VisitasEstudo.Schema).Where(DALSASE.VisitasEstudo.Columns.AnoLectivo).IsEqualTo(ano).And(DALSASE.VisitasEstudo.Columns.Fk_Trimestre).IsEqualTo(idtrimestre).And(DALSASE.VisitasEstudo.Columns.Fk_EscolaAgrupamento).IsEqualTo(idescola).ExecuteDataSet.Tables(0)

        DataTables.UnNullify(dt)

        For Each dr As DataRow In dt.Rows
            ' Each column read has a fallback value of its own: 0, an empty string, 1 January 1900
            ' or 0.0. The school, term and year passed to the DTO are the method's arguments, so
            ' they always match the filter used above.
            lvisitas.Add(New DALDTOsSASE.DTOVisitaEstudo(dr.[Try]("Pk_VisitaEstudo", 0), dr.[Try]("Local", ""), dr.[Try]("Data", New DateTime(1900, 1, 1)), dr.[Try]("Ano", 0),
                         dr.[Try]("TotalEscA", 0),
                         dr.[Try]("TotalEscB", 0),
                         dr.[Try]("TotalAlunosSubsidiados", 0),
                         dr.[Try]("DespesaAlunoEscA", 0.0),
                         dr.[Try]("DespesaAlunoEscB", 0.0),
                         dr.[Try]("DespesaPrevistaEscA", 0.0),
                         dr.[Try]("DespesaPrevistaEScB", 0.0),
                         dr.[Try]("TotalDespesa", 0.0),
                          dr.[Try]("TipoDespesa", ""),
                         idescola, idtrimestre, ano, dr.[Try]("Turmas", "")))

        Next

        Return lvisitas

    End Function

    ''' <summary>
    ''' Builds one DAL object per DTO, each created from the DTO's PkVisitaEstudo, and collects
    ''' them. Nothing reaches the database until BatchSave, so an exception inside the loop leaves
    ''' every visit unsaved.
    ''' </summary>
    Public Sub SaveVisitas(ByRef lVisitas As List(Of DALDTOsSASE.DTOVisitaEstudo))
        Dim lvisitasdal As New DALSASE.VisitasEstudoCollection()
        For Each ativ In lVisitas
            Dim visdal As New DALSASE.VisitasEstudo(ativ.PkVisitaEstudo)
            visdal.Local = ativ.Local
            visdal.Data = ativ.Data
            ' Ano is numeric on the DTO but assigned as text here, through CStr.
            visdal.Ano = CStr(ativ.Ano)
            visdal.TotalEscA = ativ.TAEscA
            visdal.TotalEscB = ativ.TAEscB
            visdal.TotalAlunosSubsidiados = ativ.TotalAlunos
            visdal.DespesaAlunoEscA = ativ.DAEscA
            visdal.DespesaALunoEscB = ativ.DAEscB
            visdal.DespesaPrevistaEscA = ativ.DPEscA
            visdal.DespesaPrevistaEscB = ativ.DPEscB
            visdal.TotalDespesa = ativ.TotalD
            visdal.TipoDespesa = ativ.TipoDespesa
            visdal.Fk_EscolaAgrupamento = ativ.IdEscola
            visdal.Fk_Trimestre = ativ.IDTrimestre
            visdal.AnoLectivo = ativ.AnoLectivo
            visdal.Turmas = ativ.Turma

            lvisitasdal.Add(visdal)

        Next
        lvisitasdal.BatchSave()

    End Sub

    ''' <summary>
    ''' A key of zero returns at once without calling Delete; zero is also the fallback key the
    ''' loader uses when Pk_VisitaEstudo has no value.
    ''' </summary>
    Public Sub ApagaVisitaEstudo(IDVisita As Integer)

        If IDVisita = 0 Then Exit Sub

        DALSASE.VisitasEstudo.Delete(IDVisita)

    End Sub

End Class

End Namespace
