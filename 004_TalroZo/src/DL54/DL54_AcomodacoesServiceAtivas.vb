Imports InovarDal

Namespace DL54

    Partial Public Class DL54_AcomodacoesService

        ''' <summary>The highest Ordem of the category's accommodations (0 when it has none).</summary>
        Public Shared Function GetMaxOrdem(idCategoria As Integer) As Integer
            Dim ordens = IdentDataConnection.Select(Of IdentOrmModel.DL54_Acomodacao)(Function(x) x.IdCategoria = idCategoria).Select(Function(x) x.Ordem)
            Return If(ordens.Any(), ordens.Max(), 0)
        End Function

        ''' <summary>
        ''' The school year's active accommodations, and those of idsEmUso even if no longer active (so
        ''' that what a student already has is still shown).
        ''' </summary>
        Public Shared Function LoadAtivas(anoLetivo As Integer, idsEmUso As List(Of Integer)) As List(Of DL54_Medida)
            Dim ativas = Load(anoLetivo, True)
            Dim emFalta = idsEmUso.Except(ativas.Select(Function(x) x.Id)).ToList()
            ativas.AddRange(LoadByIds(emFalta))
            Return ativas
        End Function

    End Class

End Namespace
