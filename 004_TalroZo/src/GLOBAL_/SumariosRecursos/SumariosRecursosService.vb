' Reads and writes the resources attached to lesson summaries, which are links and files. Links
' (TipoRecurso 1 or 2) are stored as SumarioRecursoLink rows through an OrmLite connection, except
' for the Profissional application, which Save hands to SaveLinkProfissional. Files are stored,
' copied and described through SumariosAnexosService. Write methods build an updatedBy string from
' user and ip and return a Result carrying the record id or an error message.
Imports System.ServiceModel
Imports InovarDal
Imports InovarDal.IdentOrmModel
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports i9.Services
Imports i9.Services.Responses
Imports ServiceStack.OrmLite
Imports SubSonic

Namespace GLOBAL_.SumariosRecursos
Partial Public Class SumariosRecursosService


    ''' <summary>
    ''' The model holds the app as an Integer, so it is compared with the enum's numeric value.
    ''' </summary>
    Private Shared Function IsProfissional(app As Integer) As Boolean
        Return app = CInt(AppItem.Profissional)
    End Function

    Public Shared Function GetRecursosSumario(appItem As AppItem,
                                          tipoSumario As TipoSumarioEnum,
                                          idSumario As Integer,
                                          Optional keyAulasConjuntas As String = Nothing) _
                                      As Result(Of List(Of SumarioRecurso))

        ' A non-blank key means a joint-lesson summary, so the query then uses only the key and no
        ' id; otherwise it uses only idSumario. Example: idSumario 7 with no key gives ids {7} and
        ' keys {}.
        Dim ids As List(Of Integer) = If(
        Not String.IsNullOrWhiteSpace(keyAulasConjuntas),
        New List(Of Integer)(),
        New List(Of Integer) From {idSumario}
    )

        Dim keys As List(Of String) = If(
        Not String.IsNullOrWhiteSpace(keyAulasConjuntas),
        New List(Of String) From {keyAulasConjuntas},
        New List(Of String)()
    )

        Dim data = GetRecursosSumarios(
        appItem,
        tipoSumario,
        ids,
        keys
    )

        ' There is no error path here, so the rows are wrapped as Ok.
        Return Result(Of List(Of SumarioRecurso)).FromOk(data)
    End Function

    Public Shared Function GetFicheiro(id As Integer, app As Integer) As Byte()
        Return SumariosAnexosService.GetAnexo(app, id)
    End Function

    Public Shared Function Save(model As SumarioRecurso,
                            user As String,
                            ip As String) As Result(Of Integer)

        ' Only link types 1 and 2 are saved here; any other type is refused with an error before
        ' any connection is opened.
        If model.TipoRecurso <> 1 AndAlso model.TipoRecurso <> 2 Then
            Return Result(Of Integer).FromError("Guardar ficheiros deve ser feito pelo endpoint de upload.")
        End If

        Dim updatedBy As String = UtilService.BuildBySubSonic(user, ip, 250)
        If IsProfissional(model.App) Then Return SaveLinkProfissional(model, updatedBy)

        Dim entity As SumarioRecursoLink

        Using cnn = IdentDataConnection.DBFactory.OpenDbConnection()
            ' Id 0 creates a new link. Any other Id must match an existing row, otherwise an error
            ' is returned and nothing is written.
            If model.Id = 0 Then
                entity = New SumarioRecursoLink()
            Else
                entity = cnn.GetById(Of SumarioRecursoLink)(model.Id)

                If entity Is Nothing Then
                    Return Result(Of Integer).FromError("Registo não encontrado.")
                End If
            End If

            entity.IdSumario = model.IdSumario
            entity.SumarioAulasConjuntas = model.IdAulasConjuntas

            AplicarCamposLink(entity, model)

            cnn.Save(entity, updatedBy)
        End Using

        Return Result(Of Integer).FromOk(entity.Id)
    End Function

    Private Shared Sub AplicarCamposLink(entity As SumarioRecursoLink, model As SumarioRecurso)
        entity.TipoSumario = CInt(model.TipoSumario)
        entity.App = model.App
        entity.Descricao = model.Descricao
        ' Type 2 marks the link as IsLusoInfo and stores no URL, while type 1 keeps model.Link.
        entity.IsLusoInfo = model.TipoRecurso = 2
        entity.Link = If(model.TipoRecurso = 2, Nothing, model.Link)
        ' An unset date, meaning the default Date, is replaced by the current time.
        entity.Data = If(model.Data = Nothing OrElse model.Data = Nothing, Date.Now, model.Data)
        entity.Origem = model.Origem
        entity.ThumbnailBase64 = model.ThumbnailBase64
    End Sub

    Public Shared Function SaveFicheiro(model As SumarioRecurso,
                                    content As Byte(),
                                    user As String,
                                    ip As String) As Result(Of Integer)

        ' Missing or empty content is rejected before anything is stored.
        If content Is Nothing OrElse content.Length = 0 Then
            Return Result(Of Integer).FromError("Ficheiro não encontrado.")
        End If

        Dim updatedBy As String = UtilService.BuildBySubSonic(user, ip, 250)

        Dim id As Integer = SumariosAnexosService.SaveAnexo(
        model.App, model.IdSumario,
        model.NomeFicheiro, model.Descricao, content,
        model.IdAulasConjuntas, updatedBy)

        Return Result(Of Integer).FromOk(id)
    End Function

    Public Shared Function CopiarFicheiro(model As SumarioRecurso,
                                      user As String,
                                      ip As String) As Result(Of Integer)

        If model.Id <= 0 Then
            Return Result(Of Integer).FromError("Ficheiro original não indicado.")
        End If

        Dim updatedBy As String = UtilService.BuildBySubSonic(user, ip, 250)

        Dim id As Integer = SumariosAnexosService.CopiarAnexo(
        model.App, model.Id,
        model.IdSumario, model.IdAulasConjuntas,
        updatedBy)

        ' A return value of 0 from CopiarAnexo is treated as the source file not being found.
        If id = 0 Then Return Result(Of Integer).FromError("Registo não encontrado.")

        Return Result(Of Integer).FromOk(id)
    End Function

    Public Shared Function UpdateDescricao(model As SumarioRecurso,
                                       user As String,
                                       ip As String) As Result
        Dim updatedBy = UtilService.BuildBySubSonic(user, ip, 250)

        ' Link types go through Save, which rewrites every link field from the model, not only the
        ' description, and creates a new record when Id is 0; its error message is passed on.
        ' Other types update only the file's name and description.
        If model.TipoRecurso = 1 OrElse model.TipoRecurso = 2 Then
            Dim sr = Save(model, user, ip)
            Return If(sr.Ok, Result.FromOk(), Result.FromError(sr.Message))
        Else
            SumariosAnexosService.UpdateDescricaoAnexo(
            model.App, model.IdSumario, model.Id,
            model.NomeFicheiro, model.Descricao,
            updatedBy)
            Return Result.FromOk()
        End If
    End Function

End Class
End Namespace
