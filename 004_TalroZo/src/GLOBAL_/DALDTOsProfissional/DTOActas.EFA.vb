Imports TalroZo.GLOBAL_.DALDTOs

Namespace GLOBAL_.DALDTOsProfissional
    ''' <summary>
    ''' The minutes as the adult-education (EFA) teaching team's meetings give them, held in a room.
    ''' </summary>
    Partial Public Class DTOActas

        ''' <summary>
        ''' The room the meeting is held in. Only the full constructor below sets it; the
        ''' parameterless one leaves it at 0.
        ''' </summary>
        Public Property idSala As Integer

        ''' <summary>
        ''' Leaves every property at its default, for callers that fill in the minutes field by
        ''' field.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Arguments are positional, and each goes into the property of the same name.
        ''' </summary>
        Public Sub New(idActa As Integer, Data As Date, Hora As String, Constituintes As List(Of TalroZo.DALDTOs.DTOElemento), OrdemTrabalhos As List(Of TalroZo.DALDTOs.DTOTrabalho),
                       idPresidente As Integer, idSecretario As Integer, NomePresidente As String, NomeSecretario As String,
                       TextoActa As String, ActaBloqueada As Boolean, idSala As Integer, idReuniao As Integer, Numero As Integer)
            Me.idActa = idActa
            Me.Data = Data
            Me.Hora = Hora
            Me.Constituintes = Constituintes
            Me.OrdemTrabalhos = OrdemTrabalhos
            Me.idPresidente = idPresidente
            Me.idSecretario = idSecretario
            Me.NomePresidente = NomePresidente
            Me.NomeSecretario = NomeSecretario
            Me.TextoActa = TextoActa
            Me.ActaBloqueada = ActaBloqueada
            Me.idSala = idSala
            Me.idReuniao = idReuniao
            ' Numero arrives as an Integer and is stored through CStr, so meeting number 7 becomes
            ' "7".
            Me.Numero = CStr(Numero)
        End Sub
    End Class
End Namespace
