' Holds one dossier entry tied to an enrolment through FK_MatriculaFCTPAP. The entry has its date
' and subject as text, plus an attached file name and contents.
Imports BriteRix.DALSubSonic
Imports SubSonic

Namespace DALDTOs

    Public Class DTODossierAlunoFCTPAP
        Property PK_DossierAluno As Integer
        Property FK_MatriculaFCTPAP As Integer
        Property Data_Registo As String
        Property Assunto_Registo As String
        Property Nome_Ficheiro As String
        Property Ficheiro_Anexo As Byte()
        ''' <summary>
        ''' Data_Registo is stored as the string given, with no parsing or format check.
        ''' Ficheiro_Anexo keeps a reference to the caller's array.
        ''' </summary>
        Public Sub New(ByVal PKDossierAluno As Integer, ByVal FKMatriculaFCTPAP As Integer, ByVal DataRegisto As String, ByVal AssuntoRegisto As String, ByVal NomeFicheiro As String, ByVal FicheiroAnexo As Byte())
            _PK_DossierAluno = PKDossierAluno
            _FK_MatriculaFCTPAP = FKMatriculaFCTPAP
            _Data_Registo = DataRegisto
            _Assunto_Registo = AssuntoRegisto
            _Nome_Ficheiro = NomeFicheiro
            _Ficheiro_Anexo = FicheiroAnexo

        End Sub

    End Class

End Namespace
