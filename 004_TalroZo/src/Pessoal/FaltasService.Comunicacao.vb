Imports InovarDal
Imports TalroZo.DALDTOsPESSOAL

Namespace Pessoal
    ''' <summary>The classes and disciplines an absence notice (ComunicacaoFaltas) covers.</summary>
    Partial Public Class FaltasService

        ''' <summary>
        ''' Makes the notice's disciplines those of the list: rows the list no longer holds are
        ''' deleted, the others updated, and the new ones (key 0) added. An empty list clears them.
        ''' </summary>
        Public Sub GravaComunicacaoFaltaDisciplinas(ByVal Lista As List(Of DTOComunicacaoFaltaDisciplina), ByVal PKComunicacaoFalta As Integer, ByVal LogUtilizadorIP As String)
            Dim DS As DataSet = DALPESSOAL.DB.Select(DALPESSOAL.ComunicacaoFaltaDisciplina.Columns.Pk_ComunicacaoFaltaDisciplina).From(DALPESSOAL.ComunicacaoFaltaDisciplina.Schema) _
                .Where(DALPESSOAL.ComunicacaoFaltaDisciplina.Columns.Fk_ComunicacaoFalta).IsEqualTo(PKComunicacaoFalta).ExecuteDataSet()
            Dim Manter As List(Of Integer) = Lista.Select(Function(d) d._PKComunicacaoFaltaDisciplina).ToList()
            For Each R As DataRow In DS.Tables(0).Rows
                Dim PK As Integer = CInt(R(DALPESSOAL.ComunicacaoFaltaDisciplina.Columns.Pk_ComunicacaoFaltaDisciplina))
                If Not Manter.Contains(PK) Then DALPESSOAL.ComunicacaoFaltaDisciplina.Delete(PK)
            Next
            For Each D As DTOComunicacaoFaltaDisciplina In Lista
                Dim Reg As New DALPESSOAL.ComunicacaoFaltaDisciplina(D._PKComunicacaoFaltaDisciplina)
                Reg.Fk_ComunicacaoFalta = PKComunicacaoFalta
                Reg.Turma_Ano = D._TurmaAno
                Reg.Turma_Nome = D._TurmaNome
                Reg.Turma_Disciplina = D._TurmaDisciplina
                Reg.HoraInicio = D._HoraInicio
                Reg.HoraFim = D._HoraFim
                Reg.Save(LogUtilizadorIP)
            Next
        End Sub

    End Class
End Namespace
