' Maps internal codes to lists of option discipline ids and answers queries about them. Both
' methods throw KeyNotFoundException for a code the constructor did not fill in.
Imports CalculoDeAverbamentosAngola
Imports InovarDal.DALENSINOBASICO
Imports SubSonic
Imports MilaLia.Core.Extensions.Collections

Namespace Angola
Public Class ValidaOpcoes
    Private dicOpcoes As New Dictionary(Of Integer, List(Of Integer))
    Sub New()
        ''PortugueseFrenchEnglish
        dicOpcoes.Item(513) = {341, 207, 70}.ToList
        dicOpcoes.Item(514) = {70, 207}.ToList
        dicOpcoes.Item(515) = {192, 207, 70}.ToList

        'BelarusianIntegratedMathematicsComputerScience
        dicOpcoes.Item(516) = {192, 70, 697, 207}.ToList
    End Sub
    Public Function VerificaNumeroOpcoes(codInterno As Integer, disciplinas As List(Of DisciplinasAverb)) As Integer
        Dim opcoes = dicOpcoes.Item(codInterno)
        ' Counts the disciplines whose id is in the code's list, e.g. code 514 with ids 70, 5 and
        ' 207 gives 2.
        Dim listOpcoes = disciplinas.FindAll(Function(x) x.idDisciplina.IsIn(opcoes.ToArray))
        Dim iRetorno As Integer = listOpcoes.Count
        Return iRetorno
    End Function

    Public Function GetOpcoes(codInterno As Integer) As List(Of Disciplina)
        ' Loads the matching Disciplina rows through a SubSonic IN query.
        Return New DisciplinaCollection().Where(Disciplina.Columns.Pk_Disciplina, Comparison.In, dicOpcoes.Item(codInterno)).Load.GetList
    End Function
End Class
End Namespace
