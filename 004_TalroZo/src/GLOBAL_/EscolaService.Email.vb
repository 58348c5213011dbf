Imports MilaLia.Core.Shared

Namespace GLOBAL_
    Partial Public Class EscolaService

        ''' <summary>
        ''' The SMTP settings of school 1 for the application: the professional configuration for the
        ''' professional applications, the regular one for the others.
        ''' </summary>
        Public Shared Function GetConfigEmail(app As AppItem) As DALDTOs.EmailConfig
            If app = AppItem.E_PROFISSIONAL OrElse app = AppItem.Profissional OrElse app = AppItem.EBP Then
                Return AppServices.GalmelioApp.GalmelioAppHelper.GetConfigsProfissional(1).Emailconfig
            End If
            Return AppServices.GalmelioApp.GalmelioAppHelper.GetConfigsRegular(1).Emailconfig
        End Function

    End Class
End Namespace
