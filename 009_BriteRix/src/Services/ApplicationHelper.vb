Namespace Services
    ''' <summary>
    ''' The vocational school's settings, read from the settings row of school 1 (D_Configuracao).
    ''' </summary>
    Public NotInheritable Class ApplicationHelper

        ''' <summary>
        ''' How absence limits follow Portaria 235: the stored 1, 2, 3 as 0, 1, 2; 0 when unset or
        ''' when there is no settings row.
        ''' </summary>
        Public Shared Function GetConfigTipoMXPortaria235() As Integer
            Dim c As New DAL.Configuracao(1)
            If c.IsNew OrElse Not c.TipoMXPortaria235HasValue Then Return 0
            Return TipoMXPortaria235(c.TipoMXPortaria235)
        End Function

        ' Stored 1, 2, 3 map to 0, 1, 2, as GalmelioAppHelper.GetConfigsProfissional maps them.
        Public Shared Function TipoMXPortaria235(valorGuardado As Integer) As Integer
            Select Case valorGuardado
                Case 1 : Return 0
                Case 2 : Return 1
                Case 3 : Return 2
                Case Else : Return 0
            End Select
        End Function

    End Class
End Namespace
