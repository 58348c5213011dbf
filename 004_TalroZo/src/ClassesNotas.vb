Imports TalroZo.DALDTOs

''' <summary>
''' A class of grades of the statistics charts: its name, its place among the classes, whether it
''' is a pass, the grades it holds (as text) and the kind of success it counts as.
''' </summary>
Public Class ClassesNotas

    Public Property Nome As String
    Public Property Ordem As Integer
    Public Property Positiva As Boolean
    Public Property Gama As List(Of String)
    Public Property TipoSucesso As ClassesNotasTipoSucesso

    Public Sub New(nome As String, ordem As Integer, positiva As Boolean, gama As List(Of String), tipoSucesso As ClassesNotasTipoSucesso)
        Me.Nome = nome
        Me.Ordem = ordem
        Me.Positiva = positiva
        Me.Gama = gama
        Me.TipoSucesso = tipoSucesso
    End Sub

    ''' <summary>The kind of success of a range of the charts' configuration.</summary>
    Public Shared Function TipoSucessoFrom(tipo As ConfiguracaoGraficosTipoSucesso) As ClassesNotasTipoSucesso
        Select Case tipo
            Case ConfiguracaoGraficosTipoSucesso.Sucesso
                Return ClassesNotasTipoSucesso.Sucesso
            Case ConfiguracaoGraficosTipoSucesso.SucessoQualidade
                Return ClassesNotasTipoSucesso.SucessoQualidade
            Case Else
                Return ClassesNotasTipoSucesso.Insucesso
        End Select
    End Function

    ''' <summary>
    ''' The basic education's levels 1 to 5, one class each: 1 and 2 fail, 3 is a pass, 4 and 5
    ''' are quality success.
    ''' </summary>
    Public Shared Function GetNotasBasico() As List(Of ClassesNotas)
        Return Enumerable.Range(1, 5).Select(Function(n) New ClassesNotas(CStr(n), n, n >= 3, New List(Of String) From {CStr(n)},
            If(n < 3, ClassesNotasTipoSucesso.Insucesso, If(n = 3, ClassesNotasTipoSucesso.Sucesso, ClassesNotasTipoSucesso.SucessoQualidade)))).ToList()
    End Function

End Class
