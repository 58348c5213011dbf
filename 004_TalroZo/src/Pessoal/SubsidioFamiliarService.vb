Imports InovarDal
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
    ''' <summary>The family allowance data of the staff (PessoalSubsidioFamiliar), one row a person and calendar year.</summary>
    Public Class SubsidioFamiliarService

        ''' <summary>
        ''' The staff member's family allowance data of the calendar year; with no row stored, key 0 and
        ''' empty values for that person and year, which GravaPessoal then saves as a new row.
        ''' </summary>
        Public Function DaDadosSubFamiliar(ByVal IDFuncionario As Integer, ByVal AnoCivil As Integer) As DTOPessoalSubsidioFamiliar
            Dim T As DataTable = DALPESSOAL.DB.Select().From(DALPESSOAL.PessoalSubsidioFamiliar.Schema) _
                .Where(DALPESSOAL.PessoalSubsidioFamiliar.Columns.Fk_Pessoal).IsEqualTo(IDFuncionario) _
                .And(DALPESSOAL.PessoalSubsidioFamiliar.Columns.AnoCivil).IsEqualTo(AnoCivil) _
                .ExecuteDataSet().Tables(0)
            If T.Rows.Count = 0 Then Return New DTOPessoalSubsidioFamiliar(0, IDFuncionario, AnoCivil, 0, 0, "", False, False)
            Dim R As DataRow = T.Rows(0)
            Return New DTOPessoalSubsidioFamiliar(R.Try(DALPESSOAL.PessoalSubsidioFamiliar.Columns.Pk_PessoalSubsidioFamiliar, 0), IDFuncionario, AnoCivil,
                                                  R.Try(Of Double)(DALPESSOAL.PessoalSubsidioFamiliar.Columns.RendimentoAgregado, 0),
                                                  R.Try(Of Double)(DALPESSOAL.PessoalSubsidioFamiliar.Columns.RendimentoEscalao, 0),
                                                  R.Try(Of String)(DALPESSOAL.PessoalSubsidioFamiliar.Columns.Escalao, ""),
                                                  R.Try(Of Boolean)(DALPESSOAL.PessoalSubsidioFamiliar.Columns.RegimeMonoparental, False),
                                                  R.Try(Of Boolean)(DALPESSOAL.PessoalSubsidioFamiliar.Columns.Gravidez, False))
        End Function

    End Class
End Namespace
