' Pairs a qualification record from the DALIDENT data layer with its list of subject rows. There
' is one wrapper for each of four levels: primary, first secondary cycle, second secondary cycle
' and Retep.
Imports InovarDal

Namespace Angola
Public Class HabilitacaoPrimaria
    Public Property Habs As DALIDENT.HabilitacaoPrimario
    Public Property Disciplinas As List(Of DALIDENT.HabilitacaoPrimarioDisciplina)
End Class

Public Class Habilitacao1CicloSec
    Public Property Habs As DALIDENT.Habilitacao1CicloSecundario
    Public Property Disciplinas As List(Of DALIDENT.Habilitacao1CicloSecundarioDisciplina)
End Class

Public Class Habilitacao2CicloSec
    Public Property Habs As DALIDENT.Habilitacao2CicloSecundario
    Public Property Disciplinas As List(Of DALIDENT.Habilitacao2CicloSecundarioDisciplina)
End Class

Public Class HabilitacaoRetep
    Public Property Habs As DALIDENT.HabilitacaoRetep
    Public Property Disciplinas As List(Of DALIDENT.HabilitacaoRetepDisciplina)
End Class
End Namespace
