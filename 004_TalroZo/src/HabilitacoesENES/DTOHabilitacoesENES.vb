' Bundles an identity, a HabilitacoesSecundario record and its list of
' DTODiferencasEntreDisciplinasENES items into one object, stored exactly as passed in.
Namespace HabilitacoesENES
    Public Class DTOHabilitacoesENES

        Property Ident As DTOInfoAluno
        Property Habilitacao As GalmelioDal.DALIDENT.HabilitacoesSecundario
        ''' <summary>
        ''' This list is shared with the caller, not copied.
        ''' </summary>
        Property HabilitacaoDisc As List(Of DTODiferencasEntreDisciplinasENES)
        Public Sub New(Ident As DTOInfoAluno, Habilitacao As GalmelioDal.DALIDENT.HabilitacoesSecundario, HabilitacaoDisc As List(Of DTODiferencasEntreDisciplinasENES))
            Me.Ident = Ident
            Me.Habilitacao = Habilitacao
            Me.HabilitacaoDisc = HabilitacaoDisc
        End Sub
    End Class
End Namespace
