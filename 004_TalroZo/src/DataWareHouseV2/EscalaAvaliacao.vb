Namespace DataWareHouseV2
    ''' <summary>
    ''' The grading scale of a warehouse grade, as the level id it is kept under (LoaderHelpers.GetNotaParaCompararPositiva
    ''' reads level 5, secondary, on the 0 to 20 scale; any other on the 1 to 5 one).
    ''' </summary>
    Public Enum EscalaAvaliacao
        Nenhum = 0
        Secundario = 5
    End Enum
End Namespace
