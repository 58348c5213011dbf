Imports MilaLia.Core.Shared

Namespace Pessoal
    ''' <summary>
    ''' The staff department's own settings that its Config row does not hold: the process-number
    ''' prefixes of the SIGE export (teachers and other staff) and the file attached to the birthday
    ''' e-mails.
    ''' </summary>
    Partial Public Class ConfiguracoesService

        ' No record of the staff database holds these settings: they sit in a one-row table named after
        ' the model in that database, created when missing (as Utils.CheckTabelaLoginAunoExiste does).
        Private Const CriaTabela As String =
            "IF OBJECT_ID(N'dbo.ConfiguracoesPessoal', N'U') IS NULL " &
            "CREATE TABLE dbo.ConfiguracoesPessoal (PK_ConfiguracoesPessoal INT IDENTITY(1,1) NOT NULL PRIMARY KEY, " &
            "PrefixoProcessoDocentesSige NVARCHAR(20) NULL, PrefixoProcessoNaoDocentesSige NVARCHAR(20) NULL, " &
            "NomeAnexoEmailAniversario NVARCHAR(255) NULL, FicheiroAnexoEmailAniversario VARBINARY(MAX) NULL)"

        Private Shared Function LeConfiguracoes() As DataRow
            MilaLia.Core.SQL.X(BdItem.Pessoal, CriaTabela, MilaLia.Core.SQL.EmptyParam)
            Dim dt = MilaLia.Core.SQL.Q(BdItem.Pessoal, "SELECT TOP 1 * FROM dbo.ConfiguracoesPessoal ORDER BY PK_ConfiguracoesPessoal", MilaLia.Core.SQL.EmptyParam)
            Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0))
        End Function

        ''' <summary>
        ''' The prefixes put before the process numbers exported to SIGE: Item1 the teachers', Item2
        ''' the other staff's; empty when none is set.
        ''' </summary>
        Public Function GetPrefixoProcessoExportarSige() As Tuple(Of String, String)
            Dim row = LeConfiguracoes()
            If row Is Nothing Then Return Tuple.Create("", "")
            Return Tuple.Create(row.Try("PrefixoProcessoDocentesSige", ""), row.Try("PrefixoProcessoNaoDocentesSige", ""))
        End Function

        ''' <summary>The file attached to the birthday e-mails; an empty name when there is none.</summary>
        Public Function GetDadosAnexoEmail() As BriteRix.DALDTOs.DTOAnexoEmail
            Dim row = LeConfiguracoes()
            If row Is Nothing Then Return New BriteRix.DALDTOs.DTOAnexoEmail(0, 0, "", Nothing)
            Dim ficheiro = If(row.IsNull("FicheiroAnexoEmailAniversario"), Nothing, CType(row("FicheiroAnexoEmailAniversario"), Byte()))
            Return New BriteRix.DALDTOs.DTOAnexoEmail(0, 0, row.Try("NomeAnexoEmailAniversario", ""), ficheiro)
        End Function

    End Class
End Namespace
