''' <summary>
''' Holds one stock line for a manual: entry and exit quantities, a stock figure, a date and a
''' return date, ids for the manual, student and candidature, and a text that is either a student
''' name or a description. The full constructor takes its arguments in a different order from the
''' property list, with idmanual first and Devolucao last. The copy constructor copies each field of
''' another instance; all of them are value types or strings, so later edits to the copy leave the
''' source unchanged. Stock is stored exactly as given and is never computed here.
''' </summary>
Public Class DTOManuaisStock

    Property Data As Date
    Property Devolucao As Date
    Property QtEntrada As Integer
    Property QtSaida As Integer
    Property Stock As Integer
    Property idaluno As Integer
    Property idmanual As Integer
    Property NomeAlunoOuDescricao As String
    Property idCandidatura As Integer


    Sub New()

    End Sub

    Sub New(ByVal idmanual As Integer, ByVal idcanditatura As Integer, ByVal idaluno As Integer, ByVal nome As String, ByVal data As Date, ByVal entrada As Integer, ByVal saida As Integer, ByVal stock As Integer, ByVal Devolucao As Date)
        Me.Data = data
        Me.QtEntrada = entrada
        Me.QtSaida = saida
        Me.Stock = stock
        Me.Devolucao = Devolucao
        Me.idmanual = idmanual
        Me.idCandidatura = idcanditatura
        Me.idaluno = idaluno
        Me.NomeAlunoOuDescricao = nome
    End Sub

    Sub New(ByVal s As DTOManuaisStock)
        Me.Data = s.Data
        Me.QtEntrada = s.QtEntrada
        Me.QtSaida = s.QtSaida
        Me.Stock = s.Stock
        Me.Devolucao = s.Devolucao
        Me.idmanual = s.idmanual
        Me.idCandidatura = s.idCandidatura
        Me.idaluno = s.idaluno
        Me.NomeAlunoOuDescricao = s.NomeAlunoOuDescricao
    End Sub
End Class
