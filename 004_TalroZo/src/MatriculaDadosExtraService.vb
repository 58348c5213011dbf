' Keeps extra data for each enrollment, such as transport, payment option and registration type,
' in MatriculaDadosExtra rows. The rows are keyed by enrollment id together with AppItem.
' GetMatriculaDadosExtraOrNew returns the first row with no DeletedOn value, or an unsaved
' instance with Id 0, and callers use Id to tell the two apart. MoveDadosExtraNovaMatricula uses
' this lookup, Save and the enrollment-based delete to carry the data from one enrollment to
' another. The enums give the integer codes that these fields hold.
Imports InovarDal
Imports InovarDal.IdentDataConnection
Imports InovarDal.IdentOrmModel
Imports InovarDal.Utils
Imports ServiceStack.OrmLite
Imports MilaLia.Core.Shared
Imports TalroZo.EnsinoBasico

Public Class MatriculaDadosExtraService

    ''' <summary>
    ''' These are the stored codes for the payment option: 1 monthly, 2 quarterly, 3 yearly.
    ''' </summary>
    Public Enum OpcaoPagamento
        Mensal = 1
        Trimestral = 2
        Anual = 3
    End Enum

    Public Enum TipoInscricaoAluno
        SemiInterno = 1
        Externo = 2
    End Enum

    Public Enum TransportePrivado
        ''' <summary>
        ''' A value of 0 means no private transport.
        ''' </summary>
        Nao = 0
        Viagem1 = 1
        Viagem2 = 2
    End Enum

    Public Shared Sub MoveDadosExtraNovaMatricula(idMatriculaAntiga As Integer, idMatriculaNova As Integer, appItem As AppItem, user As String, ip As String)
        Dim oldMatriculaDadosExtra = GetMatriculaDadosExtraOrNew(idMatriculaAntiga, appItem)
        ' An Id of 0 means nothing is stored for the old enrollment, so nothing is moved and no
        ' empty row is created for the new one.
        If oldMatriculaDadosExtra Is Nothing OrElse oldMatriculaDadosExtra.Id = 0 Then
            Return
        End If

        ' Only these five data fields are carried over. Id stays unset, so saving this object
        ' never writes over the old row.
        Dim newMatriculaDadosExtra = New MatriculaDadosExtra() With {
            .IdMatricula = idMatriculaNova,
            .AppItem = appItem,
            .InicioViagem = oldMatriculaDadosExtra.InicioViagem,
            .Motorista = oldMatriculaDadosExtra.Motorista,
            .TransportePrivado = oldMatriculaDadosExtra.TransportePrivado,
            .OpcaoPagamento = oldMatriculaDadosExtra.OpcaoPagamento,
            .TipoInscricaoAluno = oldMatriculaDadosExtra.TipoInscricaoAluno
        }
        Save(newMatriculaDadosExtra, user, ip)

        ' The old data is deleted only after Save returns, so if Save throws, the old enrollment
        ' keeps its data.
        DeleteMatriculaDadosExtra(idMatriculaAntiga, appItem)
    End Sub

    Public Shared Sub DeleteMatriculaDadosExtra(idMatricula As Integer, appItem As AppItem)
        Using conn = DBFactory.OpenDbConnection()
            ' This removes every row for the enrollment and AppItem, including rows that have
            ' DeletedOn set, which the lookups ignore.
            conn.Delete(Of MatriculaDadosExtra)(Function(x) x.IdMatricula = idMatricula AndAlso x.AppItem = appItem)
        End Using
    End Sub

    Public Shared Sub DeleteMatriculaDadosExtra(idAluno As Integer, anoLetivo As Integer, appItem As AppItem)
        Using conn = DBFactory.OpenDbConnection()
            ' For AppItem.Profissional nothing is deleted. For any other value the row is found
            ' through the Regular lookup, by student and school year.
            Dim dadosExtra = If(appItem = AppItem.Profissional, Nothing, GetMatriculaDadosExtraOrNew_Regular(idAluno, anoLetivo))
            If dadosExtra Is Nothing OrElse dadosExtra.Id <= 0 Then
                Return
            End If
            conn.Delete(dadosExtra)
        End Using
    End Sub

    Public Shared Sub Save(matriculaDadosExtra As MatriculaDadosExtra, user As String, ip As String)
        Dim info = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 250)
        Using conn = DBFactory.OpenDbConnection()
            conn.Save(matriculaDadosExtra, info)
        End Using
    End Sub

    Public Shared Function GetMatriculaDadosExtraOrNew_Regular(idAluno As Integer, anoLetivo As Integer) As MatriculaDadosExtra
        ' The enrollment id for this student and school year comes from MatriculaService, and the
        ' lookup by that id then runs with AppItem.Regular.
        Dim idMatricula = New MatriculaService().DaIDMatriculaPeloAnoLectivo(idAluno, anoLetivo)
        Return GetMatriculaDadosExtraOrNew_Regular(idMatricula)
    End Function

    Public Shared Function GetMatriculaDadosExtraOrNew_Regular(idMatricula As Integer) As MatriculaDadosExtra
        Return GetMatriculaDadosExtraOrNew(idMatricula, AppItem.Regular)
    End Function

    Private Shared Function GetMatriculaDadosExtraOrNew(idMatricula As Integer, appItem As AppItem) As MatriculaDadosExtra
        Using conn = DBFactory.OpenDbConnection()
            ' DeletedOn = Nothing filters out soft-deleted rows, and FirstOrDefault keeps only the
            ' first match.
            Dim dbMatricula = conn.SelectParam(Of MatriculaDadosExtra)(Function(x) x.IdMatricula = idMatricula AndAlso x.AppItem = appItem AndAlso x.DeletedOn = Nothing).FirstOrDefault()

            If dbMatricula Is Nothing Then
                dbMatricula = New MatriculaDadosExtra() With
                    {
                        .IdMatricula = idMatricula,
                        .AppItem = appItem
                    }
            End If

            Return dbMatricula
        End Using
    End Function

End Class
