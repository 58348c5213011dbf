' Groups six integer grades with a HabilitacoesSecundarioNota record and the
' DTORegistoDisciplinaENES lines paired with it. The constructor fills every property from its
' arguments unchanged and does no checks.
Namespace HabilitacoesENES
    Public Class DTODiferencasEntreDisciplinasENES


        Property Nota10ENES As Integer
        Property Nota11ENES As Integer
        Property Nota12ENES As Integer
        Property NotaCIFENES As Integer
        Property NotaExameENES As Integer
        Property NotaFinalENES As Integer
        Property Habilitacao As GalmelioDal.DALIDENT.HabilitacoesSecundarioNota
        ''' <summary>
        ''' The list is a reference type, so it is shared with the caller. Lines the caller later
        ''' adds to or removes from it also show up here.
        ''' </summary>
        Property LinhasFicheiroENES As List(Of DTORegistoDisciplinaENES)

        Public Sub New(Nota10ENES As Integer, Nota11ENES As Integer, Nota12ENES As Integer, NotaCIFENES As Integer, NotaExameENES As Integer, NotaFinalENES As Integer, Habilitacao As GalmelioDal.DALIDENT.HabilitacoesSecundarioNota, LinhasFicheiroENES As List(Of DTORegistoDisciplinaENES))
            ' The properties are independent, so the order of these assignments does not matter. A
            ' Nothing Habilitacao or list is stored as Nothing.
            Me.NotaCIFENES = NotaCIFENES
            Me.Nota10ENES = Nota10ENES
            Me.Nota11ENES = Nota11ENES
            Me.Nota12ENES = Nota12ENES
            Me.NotaExameENES = NotaExameENES
            Me.NotaFinalENES = NotaFinalENES
            Me.Habilitacao = Habilitacao
            Me.LinhasFicheiroENES = LinhasFicheiroENES
        End Sub

    End Class
End Namespace
