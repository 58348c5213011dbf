' Writes DocumentosSumariosModulo records through the data-layer record type. One method sets
' every stored field and saves, and the other changes only the description. Both build the record
' from the given ID before changing it.
Namespace InovarProfij
Public Class FicheirosBll
    Public Function GravaDocumentoSumarioModulo(IDDocumentoSumario As Integer, _
                                        ByVal IDSumario As Integer, _
                                      ByVal NomeFicheiro As String, _
                                      ByVal Descricao As String, _
                                      ByVal Documento As Byte(), _
                                      ByVal SumarioAulasConjuntas As String) As Integer

        Dim db As New GalmelioDal.DALIMAGENS.DocumentosSumariosModulo(IDDocumentoSumario)

        db.Fk_Sumario = IDSumario
        db.NomeFicheiro = NomeFicheiro
        db.Descricao = Descricao
        db.Documento = Documento
        db.SumarioAulasConjuntas = SumarioAulasConjuntas

        db.Save()

        ' The key is read after Save, so the caller gets the key of the record that was stored.
        Return db.Pk_DocumentoSumarioModulo
    End Function

    Public Sub GravaDescricaoSumarioModulo(ByVal IDDocumentoSumario As Integer, ByVal Descricao As String)
        Dim db As New GalmelioDal.DALIMAGENS.DocumentosSumariosModulo(IDDocumentoSumario)
        ' Only Descricao is assigned, so the other fields keep whatever the record object already
        ' holds when Save runs.
        db.Descricao = Descricao
        db.Save()
    End Sub
End Class
End Namespace
