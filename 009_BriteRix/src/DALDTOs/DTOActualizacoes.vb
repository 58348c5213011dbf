' Holds one version row, with the version given both as text and as a number, and the update date
' kept as text.
Option Strict On
Namespace DALDTOs
Public Class DTOActualizacoes
    
    Public Property PK_Versao As Integer

    Public Property Versao_Texto As String

    ''' <summary>
    ''' Set separately from Versao_Texto; nothing keeps the two in step.
    ''' </summary>
    Public Property Versao_Numero As Integer

    Public Property Data_Actualizou As String


    Public Sub New(
                PKVersao As Integer, 
                VersaoTexto As String, 
                VersaoNumero As Integer, 
                DataActualizou As String
                )

        Me.PK_Versao = PKVersao
        Me.Versao_Texto = VersaoTexto
        Me.Versao_Numero = VersaoNumero
        Me.Data_Actualizou = DataActualizou
    
    End Sub

End Class 
End Namespace
