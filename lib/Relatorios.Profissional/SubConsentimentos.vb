Namespace SubConsentimentos
    ''' <summary>
    ''' A consent on the form: its text and whether it was given.
    ''' </summary>
    Public Class Consentimento
        Public Property Name As String
        Public Property Checked As Boolean

        Public Sub New()
        End Sub

        Public Sub New(name As String, checked As Boolean)
            Me.Name = name
            Me.Checked = checked
        End Sub

        ''' <summary>
        ''' A consent of the list (anything with an Id and a Descricao), printed as "Id - Descricao"
        ''' and checked when its Id is among the ids given.
        ''' </summary>
        Public Sub New(idsDados As IEnumerable, consentimento As Object)
            Dim id = Campo(consentimento, "Id")
            Name = id & " - " & Campo(consentimento, "Descricao")
            If idsDados Is Nothing Then Return
            For Each dado In idsDados
                If CStr(dado) = CStr(id) Then Checked = True
            Next
        End Sub

        Private Shared Function Campo(item As Object, nome As String) As Object
            Return item.GetType().GetProperty(nome).GetValue(item, Nothing)
        End Function
    End Class
End Namespace
