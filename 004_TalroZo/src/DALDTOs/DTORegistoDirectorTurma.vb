' Holds a note written by a class director about one enrolment, with its type, text, date and
' application area. Four link keys record whether the note went out as an email, an SMS, a
' communication record or a student message. CanEdit reads these links together with the record's
' own key.
Imports MilaLia.Core.Shared

Namespace DALDTOs
    Public Class DTORegistoDirectorTurma
        Public Property PK_RegistoDirectorTurma As Integer
        Public Property Data As Date
        Public Property TipoRegisto As String
        Public Property FK_TipoRegisto As Integer
        Public Property Registo As String
        Public Property FK_Matricula As Integer
        Public Property AppItem As AppItem
        Public Property FK_EmailEnviado As Integer
        Public Property FK_SMSEnviado As Integer
        Public Property FK_RegistoComunicacao As Integer
        Public Property FK_MensagemAluno As Integer
        Public ReadOnly Property CanEdit As Boolean
            Get
                ' True only when the record has been saved (key above 0) and all four link keys
                ' are 0. For example, key 12 with FK_SMSEnviado 5 gives False. Mixing And with
                ' AndAlso does not change the result.
                Return ((Me.PK_RegistoDirectorTurma > 0 AndAlso Me.FK_EmailEnviado = 0 AndAlso Me.FK_SMSEnviado = 0) And Me.FK_RegistoComunicacao = 0) AndAlso Me.FK_MensagemAluno = 0
            End Get
        End Property

        ''' <summary>
        ''' A new, unsaved record dated now under AppItem.CCD. Its key is 0, so CanEdit stays False
        ''' until a key is assigned.
        ''' </summary>
        Sub New()
            Me.New(0, Now, "", 0, "", 0, AppItem.CCD)
        End Sub

        Public Sub New(pkRegistoDirectorTurma As Integer, data As Date, tipoRegisto As String, fkTipoRegisto As Integer, registo As String, fkMatricula As Integer, AppItem As AppItem)
            Me.PK_RegistoDirectorTurma = pkRegistoDirectorTurma
            Me.Data = data
            Me.TipoRegisto = tipoRegisto
            Me.FK_TipoRegisto = fkTipoRegisto
            Me.Registo = registo
            Me.FK_Matricula = fkMatricula
            Me.AppItem = AppItem
            ' Every construction starts with all four links at 0. A record built with a positive
            ' key is therefore editable until a link is set.
            Me.FK_EmailEnviado = 0
            Me.FK_SMSEnviado = 0
            Me.FK_RegistoComunicacao = 0
            Me.FK_MensagemAluno = 0
        End Sub
    End Class
End Namespace
