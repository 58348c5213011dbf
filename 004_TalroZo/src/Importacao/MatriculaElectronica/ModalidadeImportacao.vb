' Enrolment import modalities; Regular is 1 and the rest follow as 2, 3 and 4.
Imports TalroZo.DALDTOs

Namespace Importacao.MatriculaElectronica
    Public Enum ModalidadeImportacao
        Regular = 1
        Profissional
        CEF
        PIEF
    End Enum
End Namespace
