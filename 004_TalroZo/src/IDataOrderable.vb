' Declares a dated record with its evaluation results and integer discipline, domain, module and
' own ids.
Imports TalroZo.EnsinoBasico

Public Interface IDataOrderable
    Property Data As Date
    Property Notas As List(Of InstrumentosDeAvaliacao.Resultados)
    Property IDDisciplina As Integer
    Property IDDominio As Integer
    Property IDModulo As Integer
    Property ID As Integer
End Interface
