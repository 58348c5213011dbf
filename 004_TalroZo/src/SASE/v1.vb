' Applies access-configuration migration version 1 to a list of menu permission entries, changing
' them in place. Entries under the parent menus "Auxílios" and "Utilizadores" are first renamed
' with a "Diversos - " prefix. The later loops match on those prefixed names, so the rename must
' run first. For every profile other than "Supervisor", they then clear the permission flags on
' selected submenus.
Imports TalroZo.DALDTOsSASE
Imports MilaLia.Core.Extensions

Namespace SASE
''' <summary>
'''    altera correção de nomes das opções de acesso
''' </summary>
Friend Class V1
    Implements IMigrateAccess

    Sub Run(ByRef data As List(Of configuracaodeAcesso)) Implements IMigrateAccess.Run

        For Each acesso In data.Where(Function(x) New String() {"Auxílios", "Utilizadores"}.Contains(x.DescMenuPai))
            acesso.DescMenuPai = "Diversos - {0}".FormatWith(acesso.DescMenuPai)
        Next

        ' Supervisor entries keep their flags; every other profile loses read-only, delete, create
        ' and edit on this submenu.
        For Each acesso In data.Where(Function(x) x.DescMenuPai = "Diversos - Auxílios" AndAlso x.DescSubMenu = "Auxílios")
            If acesso.NomePerfil = "Supervisor" Then

            Else
                acesso.SoLeitura = False
                acesso.PApagar = False
                acesso.PCriar = False
                acesso.PEditar = False
            End If
        Next

        ' The same full reset applies to both the "Acesso Menus" and "Acessos" submenus.
        For Each acesso In data.Where(Function(x) x.DescMenuPai = "Diversos - Utilizadores" AndAlso {"Acesso Menus", "Acessos"}.Contains(x.DescSubMenu))
            If acesso.NomePerfil = "Supervisor" Then

            Else
                acesso.SoLeitura = False
                acesso.PApagar = False
                acesso.PCriar = False
                acesso.PEditar = False
            End If
        Next

        ' Unlike the loops above, non-Supervisor profiles keep edit rights here: PEditar is set to
        ' True while the other flags are cleared.
        For Each acesso In data.Where(Function(x) x.DescMenuPai = "Diversos - Utilizadores" AndAlso x.DescSubMenu = "Gestão Utilizadores")
            If acesso.NomePerfil = "Supervisor" Then

            Else
                acesso.SoLeitura = False
                acesso.PApagar = False
                acesso.PCriar = False
                acesso.PEditar = True
            End If
        Next

    End Sub

    ''' <summary>
    ''' The version number a caller can use to tell this migration apart from others.
    ''' </summary>
    Function Version() As Integer Implements IMigrateAccess.Version
        Return 1
    End Function
End Class
End Namespace
