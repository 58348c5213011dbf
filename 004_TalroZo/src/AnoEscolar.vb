''' <summary>
''' Fixed catalogue of school years, each with a short name, long name, numeric ID and teaching
''' level. The IDs set the order used by AbaixoDe and Entre. The PT set runs from 5 to 16, and Y10
''' to Y12 use 78 to 80, so every Y year sorts above every PT year. The private constructor means
''' the shared fields are the only instances, and the arrays group them by level for callers.
''' </summary>
Public Structure AnoEscolar

    Public Property NomeReduzido As String
    Public Property NomeLongo As String
    Public Property ID As Integer
    Public Property NivelDeEnsino As NivelEnsinoAN

    Public Shared Y10 As New AnoEscolar("10ª", "10ª Classe", 78, NivelEnsinoAN.SegundoCicloEnsinoSecundario)
    Public Shared Y11 As New AnoEscolar("11ª", "11ª Classe", 79, NivelEnsinoAN.SegundoCicloEnsinoSecundario)
    Public Shared Y12 As New AnoEscolar("12ª", "12ª Classe", 80, NivelEnsinoAN.SegundoCicloEnsinoSecundario)
    Public Shared PT1 As New AnoEscolar("1ª", "1º Ano", 5, NivelEnsinoAN.PrimeiroCicloEnsinoBasico)
    Public Shared PT2 As New AnoEscolar("2ª", "2º Ano", 6, NivelEnsinoAN.PrimeiroCicloEnsinoBasico)
    Public Shared PT3 As New AnoEscolar("3ª", "3º Ano", 7, NivelEnsinoAN.PrimeiroCicloEnsinoBasico)
    Public Shared PT4 As New AnoEscolar("4ª", "4º Ano", 8, NivelEnsinoAN.PrimeiroCicloEnsinoBasico)
    Public Shared PT5 As New AnoEscolar("5ª", "5º Ano", 9, NivelEnsinoAN.SegundoCicloEnsinoBasico)
    Public Shared PT6 As New AnoEscolar("6ª", "6º Ano", 10, NivelEnsinoAN.SegundoCicloEnsinoBasico)
    Public Shared PT7 As New AnoEscolar("7ª", "7º Ano", 11, NivelEnsinoAN.TerceiroCicloEnsinoBasico)
    Public Shared PT8 As New AnoEscolar("8ª", "8º Ano", 12, NivelEnsinoAN.TerceiroCicloEnsinoBasico)
    Public Shared PT9 As New AnoEscolar("9ª", "9º Ano", 13, NivelEnsinoAN.TerceiroCicloEnsinoBasico)
    Public Shared PT10 As New AnoEscolar("10º", "10º Ano", 14, NivelEnsinoAN.EnsinoSecundario)
    Public Shared PT11 As New AnoEscolar("11ª", "11º Ano", 15, NivelEnsinoAN.EnsinoSecundario)
    Public Shared PT12 As New AnoEscolar("12ª", "12º Ano", 16, NivelEnsinoAN.EnsinoSecundario)

    ''' <summary>
    ''' The lookup methods below search only this array, so a year left out of it cannot be found by
    ''' any of them.
    ''' </summary>
    Public Shared ReadOnly Todos As AnoEscolar() = {PT1, PT2, PT3, PT4, PT5, PT6, PT7, PT8, PT9, PT10, PT11, PT12, Y10, Y11, Y12}
    Public Shared ReadOnly AnosSegundoCicloSecundario As AnoEscolar() = {Y10, Y11, Y12}
    Public Shared ReadOnly AnosEnsinoSecundario As AnoEscolar() = {PT10, PT11, PT12}
    Public Shared ReadOnly AnosTerceiroCicloEnsinoBasico As AnoEscolar() = {PT7, PT8, PT9}
    Public Shared ReadOnly AnosSegundoCicloEnsinoBasico As AnoEscolar() = {PT5, PT6}
    Public Shared ReadOnly AnosPrimeiroCicloEnsinoBasico As AnoEscolar() = {PT1, PT2, PT3, PT4}

    Public Shared Function AbaixoDe(ano As AnoEscolar) As List(Of AnoEscolar)
        ' The comparison is strict. AbaixoDe(PT5), with ID 9, returns PT1 to PT4. AbaixoDe(Y10),
        ' with ID 78, returns all twelve PT years.
        Return Todos.Where(Function(x) x.ID < ano.ID).ToList
    End Function

    Public Shared Function Entre(first As AnoEscolar, last As AnoEscolar) As List(Of AnoEscolar)
        ' Both ends are inclusive. Entre(PT7, PT9) covers IDs 11 to 13 and returns three years.
        Return Todos.Where(Function(x) x.ID >= first.ID And x.ID <= last.ID).ToList
    End Function

    Public Shared Function AnosNivel(nivel As NivelEnsinoAN) As AnoEscolar()
        Return Todos.Where(Function(x) x.NivelDeEnsino = nivel).ToArray
    End Function

    Public Shared Function AnosNivel(idAno As Integer) As AnoEscolar
        Return Todos.Where(Function(x) x.ID = idAno).First
    End Function

    ''' <summary>
    ''' The ordem argument becomes ID, which drives the ordering comparisons.
    ''' </summary>
    Private Sub New(reduzido As String, longo As String, ordem As Integer, nivel As NivelEnsinoAN)
        NomeReduzido = reduzido
        NomeLongo = longo
        ID = ordem
        NivelDeEnsino = nivel
    End Sub

End Structure
