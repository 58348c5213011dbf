' Two parallel records describe a school's pedagogical autonomy and its parallelism at a teaching
' level. Each holds its key, the status text, the level number and a date kept as a string. Both
' are filled through their constructors.
Imports SubSonic
Imports BriteRix.DALSubSonic

Namespace DALDTOs

    Public Class DTOEscolaAutonomiaMISI
        Property PK_EscolaAutonomia As Integer
        Property Autonomia_Pedagogica As String
        Property Nivel_Ensino As Integer
        Property Data_Autonomia As String

        Sub New(ByVal PKEscolaAutonomia As Integer, ByVal AutonomiaPedagogica As String, ByVal NivelEnsino As Integer, ByVal DataAutonomia As String)
            _PK_EscolaAutonomia = PKEscolaAutonomia
            _Autonomia_Pedagogica = AutonomiaPedagogica
            _Nivel_Ensino = NivelEnsino
            _Data_Autonomia = DataAutonomia
        End Sub
    End Class

    Public Class DTOEscolaParalelismoMISI
        Property PK_EscolaParalelismo As Integer
        Property Paralelismo_Pedagogico As String
        Property Nivel_Ensino As Integer
        Property Data_Paralelismo As String

        Sub New(ByVal PKEscolaParalelismo As Integer, ByVal ParalelismoPedagogico As String, ByVal NivelEnsino As Integer, ByVal DataParalelismo As String)
            ' Goes through the property rather than its backing field. For an auto-property this
            ' has the same effect as the other three assignments.
            PK_EscolaParalelismo = PKEscolaParalelismo
            _Paralelismo_Pedagogico = ParalelismoPedagogico
            _Nivel_Ensino = NivelEnsino
            _Data_Paralelismo = DataParalelismo
        End Sub

    End Class
End Namespace
