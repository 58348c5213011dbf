' Carries one file attached to a lesson summary: its keys, file name, description and binary
' contents. All of it is set as a single value in one constructor call.
Imports BriteRix.DALSubSonic
Imports SubSonic



Namespace DALDTOs

#Region "DTOs"


    Public Class DTODocumentosSumario
        Public Property PK_DocumentoSumario As Integer
        Public Property FK_Sumario As Integer
        Public Property Nome_Ficheiro As String
        Public Property Descricao_Documento As String
        Public Property Documento As Byte()

        ''' <summary>
        ''' Assigns the backing fields directly. Documento holds the same array the caller passed,
        ''' not a copy.
        ''' </summary>
        Sub New(ByVal PKDocumentoSumario As Integer, ByVal FKSumario As Integer, ByVal NomeFicheiro As String, ByVal DescricaoDocumento As String, ByVal DocumentoBinario As Byte())
            _PK_DocumentoSumario = PKDocumentoSumario
            _FK_Sumario = FKSumario
            _Nome_Ficheiro = NomeFicheiro
            _Descricao_Documento = DescricaoDocumento
            _Documento = DocumentoBinario

        End Sub

    End Class

#End Region

End Namespace
