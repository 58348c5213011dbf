' Carries one minutes row of a pedagogical team: president and secretary keys with their names,
' date and hour as text, and lock and attachment flags. The longer constructor chains to the
' shorter one before setting Numero, so both give the same values apart from Numero.
Option Strict On
Namespace DALDTOs
Public Class DTOActasEquipaPedagogica
    
    Public Property PK_EquipaPedagogicaActas As Integer

    Public Property Data As String

    Public Property Hora As String

    Public Property FK_Presidente As Integer


    ''' <summary>
    ''' Set from its own argument, separately from FK_Presidente; nothing here checks that the two
    ''' agree.
    ''' </summary>
    Public Property Presidente As String

    Public Property FK_Secretario As Integer

    Public Property Secretario As String

    Public Property ActaBloqueada As Boolean

    Public Property Tem_Anexos As Boolean

    Public Sub New(
                PKEquipaPedagogicaActas As Integer, 
                DataActa As String, 
                HoraActa As String, 
                FKPresidente As Integer, 
                PresidenteActa As String, 
                FKSecretario As Integer, 
                SecretarioActa As String, 
                Bloqueada As Boolean,
                TemAnexos As Boolean 
                )

        Me.PK_EquipaPedagogicaActas = PKEquipaPedagogicaActas
        Me.Data = DataActa
        Me.Hora = HoraActa
        Me.FK_Presidente = FKPresidente
        Me.Presidente = PresidenteActa
        Me.FK_Secretario = FKSecretario
        Me.Secretario = SecretarioActa
        Me.ActaBloqueada = Bloqueada
        Me.Tem_Anexos = TemAnexos
    
    End Sub

    ''' <summary>
    ''' The minute's number as the list reads it (text).
    ''' </summary>
    Public Property Numero As String

    Public Sub New(PKEquipaPedagogicaActas As Integer, DataActa As String, HoraActa As String, FKPresidente As Integer, PresidenteActa As String,
                   FKSecretario As Integer, SecretarioActa As String, Bloqueada As Boolean, TemAnexos As Boolean, Numero As String)
        ' Chaining keeps the nine shared assignments in one place, so a field added there reaches
        ' both constructors alike.
        Me.New(PKEquipaPedagogicaActas, DataActa, HoraActa, FKPresidente, PresidenteActa, FKSecretario, SecretarioActa, Bloqueada, TemAnexos)
        Me.Numero = Numero
    End Sub

End Class 
End Namespace
