' Holds one row of Integer counters and a Boolean per IdFuncionario, which start at zero or False.
' No property is derived from another, so paired values such as FaltasInjustificadas and
' FaltasInjustificadasTempos are each set by the caller.
Namespace DALDTOs
    Public Class DTOMapaLicencasFaltas
        Property IdFuncionario As Integer
        Property NumProc As Integer
        Property Nome As String
        Property CategoriaProfissional As String
        Property FeriasAcumuladas As Integer
        Property FeriasConcedidas As Integer
        Property DescAnoSeguinte As Integer
        Property DescAnoSeguinteTempos As Integer
        Property FeriasDescProprio As Integer
        Property FeriasDescProprioTempos As Integer
        Property FaltasInjustificadas As Integer
        Property FaltasInjustificadasTempos As Integer
        Property Contratado As Boolean
        Property FormulaTempos As Integer
    End Class
End Namespace
