' Defines the database-mapped classes for school enrollment records and their lookup tables, using
' ServiceStack data annotations for keys, column lengths and foreign-key references. F_Inscricao
' holds one student's enrollment for a school year and points to the lookup tables by integer ids.
' F_Avaliacao and F_Ausencia each point back to an enrollment through IdInscricao, and also to a
' discipline and an assessment moment. The lookup classes D_Sexo and D_AnoLetivo add small helpers
' for turning codes and years into ids and labels.
Imports System.ComponentModel.DataAnnotations
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V2
''' <summary>
''' Each yes/no-style field is stored as a string of up to 5 characters, not as a Boolean.
''' </summary>
Public Class F_Inscricao
    <PrimaryKey()> <AutoIncrement()> Public Property Id As Integer
    Public Property AnoLetivo As Integer
    Public Property Idade15Set As Integer
    Public Property Idade31Dez As Integer
    <References(GetType(D_Sexo))> Public Property IdSexo As Integer
    <References(GetType(D_Naturalidade))> Public Property IdNaturalidade As Integer                 'freguesia
    <References(GetType(D_Nacionalidade))> Public Property IdNacionalidade As Integer               'pais/regiao autonoma
    <References(GetType(D_Freguesia))> Public Property IdFreguesiaResidencia As Integer             'freguesia
    <StringLength(5)> Public Property TamanhoAgregadoFamiliar As String
    <References(GetType(D_Agrupamento))> Public Property IdAgrupamento As Integer
    <References(GetType(D_Escola))> Public Property IdEscola As Integer
    <References(GetType(D_Curso))> Public Property IdCurso As Integer
    ''' <summary>
    ''' This and IdAnoDoAluno both reference D_AnoEscolar, so the class's school year and the
    ''' student's own year are stored separately and may differ.
    ''' </summary>
    <References(GetType(D_AnoEscolar))> Public Property IdAnoDaTurma As Integer
    Public Property Turma As String
    <References(GetType(D_AnoEscolar))> Public Property IdAnoDoAluno As Integer
    <References(GetType(D_NivelEnsino))> Public Property IdNivelNaTurma As Integer
    <References(GetType(D_TipologiaEnsino))> Public Property IdTipologiaEnsino As Integer
    <References(GetType(D_ASE))> Public Property IdEscalaoASE As Integer
    <StringLength(5)> Public Property TemComputador As String
    <StringLength(5)> Public Property TemInternet As String
    <StringLength(5)> Public Property UsaTransporteEscolar As String
    <StringLength(5)> Public Property EnsinoArticulado As String
    <StringLength(5)> Public Property NEE As String
    <StringLength(5)> Public Property AEC As String
    <StringLength(5)> Public Property ReduzTurma As String
    <StringLength(5)> Public Property PIEF As String
    <StringLength(5)> Public Property CEI As String
    <StringLength(5)> Public Property CurriculoAlternativo As String
    <StringLength(5)> Public Property Progride As String
    <References(GetType(D_Situacao))> Public Property IdSituacao As Integer
    ''' <summary>
    ''' The situation date is kept as free text of up to 50 characters, so it is not parsed or
    ''' checked as a date.
    ''' </summary>
    <StringLength(50)> Public Property DataSituacao As String
    <References(GetType(F_Mae))> Public Property IdMae As Integer
    <References(GetType(F_Pai))> Public Property IdPai As Integer
    <References(GetType(F_EncarregadoEducacao))> Public Property IdEncarregadoEducacao As Integer

    ''' <summary>
    ''' Ignored properties are not mapped to columns, so they are only filled when code loads them
    ''' from the matching Id fields or child tables.
    ''' </summary>
    <Ignore()> Public Property Mae As F_Mae
    <Ignore()> Public Property Pai As F_Pai
    <Ignore()> Public Property EE As F_EncarregadoEducacao
    <Ignore()> Public Property Avaliacoes As List(Of F_Avaliacao)
    <Ignore()> Public Property Ausencias As List(Of F_Ausencia)

End Class

''' <summary>
''' One grade per enrollment, discipline and moment; the grade itself is a reference to D_Avaliacao
''' rather than a stored value.
''' </summary>
Public Class F_Avaliacao
    <PrimaryKey()> <AutoIncrement()> Public Property Id As Integer
    <References(GetType(F_Inscricao))> Public Property IdInscricao As Integer
    <References(GetType(D_Disciplina))> Public Property IdDisciplina As Integer
    <References(GetType(D_Momento))> Public Property IdMomento As Integer
    <References(GetType(D_Avaliacao))> Public Property IdAvaliacao As Integer
End Class

Public Class F_Ausencia
    <AutoIncrement()> <PrimaryKey()> Public Property Id As Integer
    <References(GetType(F_Inscricao))> Public Property IdInscricao As Integer
    <References(GetType(D_Disciplina))> Public Property IdDisciplina As Integer
    <References(GetType(D_Momento))> Public Property IdMomento As Integer

    ''' <summary>
    ''' The three absence kinds are kept as separate counters, so any total must be summed by the
    ''' caller.
    ''' </summary>
    Public Property FaltasInjustificadas As Integer
    Public Property FaltasJustificadas As Integer
    Public Property FaltasDisciplinares As Integer
End Class


Public Class D_Sexo
    ''' <summary>
    ''' Without AutoIncrement, ids are assigned in code, as GetDefaults does.
    ''' </summary>
    <PrimaryKey()> Public Property IdSexo As Integer
    <StringLength(255)> Public Property Sexo As String
    Public Property Ordem As Integer
    <StringLength(5)> Public Property Sigla As String


    ''' <summary>
    ''' Any sigla other than "F" or "f", including "M" or an empty string, maps to 2, so 0 is never
    ''' returned; a Nothing sigla fails on ToUpper.
    ''' </summary>
    Public Shared Function GetIdFromSigla(ByVal sigla As String) As Integer
        Return If(sigla.ToUpper = "F", 1, 2)
    End Function

    Public Shared Function GetDefaults() As List(Of D_Sexo)
        Dim list As New List(Of D_Sexo)
        ' Id 0 is a blank placeholder with no Sigla; ids 1 and 2 match what GetIdFromSigla
        ' returns.
        list.Add(New D_Sexo With {
                 .IdSexo = 0,
                 .Sexo = "",
                 .Ordem = 0
                 })
        list.Add(New D_Sexo With {
                 .IdSexo = 1,
                 .Sexo = "Feminino",
                 .Sigla = "F",
                 .Ordem = 1
                 })
        list.Add(New D_Sexo With {
                 .IdSexo = 2,
                 .Sexo = "Masculino",
                 .Sigla = "M",
                 .Ordem = 2
                 })

        Return list
    End Function


End Class

Public Class D_AnoLetivo
    <PrimaryKey()> Public Property IdAnoLetivo As Integer
    <StringLength(255)> Public Property AnoLetivo As String

    Public Property Ordem As Integer

    Public Shared Function GetDescricao(ByVal ano As Integer) As String
        ' Builds the start year plus the last two digits of the next year, e.g. 1999 gives
        ' "1999/00"; Substring(2, 2) needs ano + 1 to have at least four digits.
        Return String.Format("{0}/{1}", ano, CStr(ano + 1).Substring(2, 2))
    End Function

End Class


End Namespace
