' Contract for a step that may replace an access configuration list, tagged by an integer Version.
Namespace SASE
Friend Interface IMigrateAccess

    Sub Run(ByRef data As List(Of DALDTOsSASE.configuracaodeAcesso))

    Function Version() As Integer

End Interface

End Namespace
