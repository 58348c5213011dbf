' Plain data holders for the CriteriosV2 namespace: curriculum discipline rows,
' previous-to-current year mappings of instruments and domains, and a per-discipline MostraNaPauta
' flag.
Namespace CriteriosV2
Public Class HelperDisciplinasCurriculo
    Public Property Fk_Modulo As Integer
    Public Property Fk_Disciplina As Integer
    Public Property Fk_GrupoOpcaoDisciplinar As Integer
    Public Property Fk_TipoDisciplina As Integer
    Public Property Fk_Ano As Integer
    Public Property Ordem As Integer
    Public Property Modulo As String
    Public Property CodModulo As String
End Class

''' <summary>
''' Pairs a previous-year instrument with its current counterpart, both by name and by ID.
''' </summary>
Public Class MapeadorDeInstrumentos

    Public Property InstrumentoAnoAnterior As String
    Public Property Instrumento As String

    Public Property IDInstrumentoAnoAnterior As Integer
    Public Property IDInstrumento As Integer

End Class


''' <summary>
''' Same pairing shape as the instrument mapper, applied to domains.
''' </summary>
Public Class MapeadorDeDominio

    Public Property DominioAnoAnterior As String
    Public Property Dominio As String

    Public Property IDDominioAnoAnterior As Integer
    Public Property IDDominio As Integer

End Class

Public Class DisciplinasPauta
    Public Property IDDisciplina As Integer
    Public Property MostraNaPauta As Boolean
End Class

End Namespace
