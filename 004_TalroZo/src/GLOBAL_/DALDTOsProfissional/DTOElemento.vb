' Keeps the old type name as a thin forwarder: every constructor passes its arguments to the base
' DTOElemento and fills omitted ones with zeros and empty strings.
Namespace GLOBAL_.DALDTOsProfissional
''' <summary>
''' With the error flag True, any use of this class is a compile error that points to the base type.
''' </summary>
<Obsolete("Usar DALDTOs.DTOElemento", True)>
Public Class DTOElemento
    Inherits DALDTOs.DTOElemento
   
    Public Sub New()
        MyBase.New(0, "", "", 0, "")
    End Sub

    Public Sub New(idElemento As Integer, nomeElemento As String, nomedisciplina As String)
        MyBase.New(idElemento, nomeElemento, nomedisciplina, 0, "")
    End Sub

    Public Sub New(idElemento As Integer, nomeElemento As String, nomedisciplina As String, fkUtilizador As Integer, eMail As String)
        MyBase.New(idElemento, nomeElemento, nomedisciplina, fkUtilizador, eMail)
    End Sub
End Class
End Namespace
