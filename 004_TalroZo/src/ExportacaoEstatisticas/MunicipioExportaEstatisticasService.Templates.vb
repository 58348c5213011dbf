' Part of a partial service class: adds a nested partial type holding one integer key and a
' private enum whose members each map, through a Description attribute, to an SQL file name.
Imports System.ComponentModel
Imports DW
Imports DW.Entities
Imports i9.Services.Models
Imports InovarDal
Imports MilaLia.Core.Extensions.Strings
Imports MilaLia.Core.Extensions.Collections
Imports SisoDb.NCommon.Extensions
Imports MilaLia.Auxilio
Imports InovarDAL.Servicos.Interfaces
Imports InovarDAL.Servicos
Imports InovarDal.OrmModel
Imports System.Web.WebPages
Imports InovarDal.EFAOrmModel
Imports SubSonic
Namespace ExportacaoEstatisticas
Partial Public Class MunicipioExportaEstatisticasService
    Partial Public Class HabilitacoesActivas
        Public Property Fk_Curriculo As Integer
    End Class

#Region "Templates"

    ''' <summary>
    ''' Member names differ from file names, so the Description text, not the member name, must
    ''' match the file.
    ''' </summary>
    Private Enum EmbeddedFiles
        <Description("ListaAlunosRegular.sql")> Regular
        <Description("ListaAlunosProfissional.sql")> Profissional
        <Description("ListaAlunosRecorrente.sql")> Recorrente
        <Description("TotaisRegular.sql")> TotaisRegular
        <Description("TotaisPorNacionalidade.sql")> TotaisPorNacionalidade
    End Enum

#End Region

End Class
End Namespace
