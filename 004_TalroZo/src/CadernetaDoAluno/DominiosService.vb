' Shared helpers that store learning domains and the state of descriptors per school year. Both
' domain save paths first run an existence query on the same fields they are about to store. When
' a matching domain is found, they return 0 instead of saving. Otherwise they save and return the
' domain's key. The creche variant adds the age range both to the stored fields and to the match.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO

Namespace CadernetaDoAluno
    Public Class DominiosService

        ''' <summary>
        ''' Loads the record by idAnoDescritor, sets the year, descriptor and Estado, and always
        ''' saves it, with no IsDirty check.
        ''' </summary>
        Public Shared Sub GravaAnosDescritores(ByVal idAnoDescritor As Integer, ByVal idDescritor As Integer, ByVal idAnoEscolar As Integer, ByVal estado As Boolean)


            Dim objAnoDominio As New AnosDescritore(idAnoDescritor)
            objAnoDominio.Fk_AnoNome = idAnoEscolar
            objAnoDominio.Fk_Descritivo = idDescritor
            objAnoDominio.Estado = estado
            objAnoDominio.Save()

        End Sub

        Public Shared Function GravaDominio(ByVal id As Integer, ByVal descricao As String, ByVal idNivelEnsino As Integer, ByVal idDisciplina As Integer, ByVal ano As Integer) As Integer
            ' The existence check also runs when id refers to an existing domain. Example: saving
            ' domain 7 again with its current description, subject, level and year matches domain
            ' 7 itself, so the method returns 0 and nothing is written.
            If Not DominioExiste(descricao, idNivelEnsino, idDisciplina, ano) Then
                Dim objDominio As New Dominio(id)
                objDominio.Descricao = descricao
                objDominio.Fk_Disciplina = idDisciplina
                objDominio.Fk_NivelDeEnsino = idNivelEnsino
                objDominio.AnoLectivo = ano
                ' Only a domain whose fields changed is written. An existing domain with identical
                ' values would already have been stopped by the existence check.
                If objDominio.IsDirty Then
                    objDominio.Save()
                End If

                Return objDominio.Pk_Dominio

            End If
            Return 0
        End Function

        ''' <summary>
        ''' ano is saved, and the existence check filters on it, so only a matching domain in the
        ''' same year blocks the save and 0 is returned. The arguments are passed in the check's own
        ''' order, with level first.
        ''' </summary>
        Public Shared Function GravaDominioCheche(ByVal id As Integer, ByVal descricao As String, ByVal idNivelEnsino As Integer, ByVal idDisciplina As Integer, ByVal ano As Integer, ByVal idadeMinina As Integer, ByVal idadeMaxima As Integer) As Integer
            If Not DominioCrecheExiste(idNivelEnsino, descricao, idDisciplina, ano, idadeMinina, idadeMaxima) Then
                Dim objDominio As New Dominio(id)
                objDominio.Descricao = descricao
                objDominio.Fk_Disciplina = idDisciplina
                objDominio.Fk_NivelDeEnsino = idNivelEnsino
                ' The age range is stored alongside the other fields, so two creche domains that
                ' differ only in their ages can both exist.
                objDominio.IdadeMinima = idadeMinina
                objDominio.IdadeMaxima = idadeMaxima
                objDominio.AnoLectivo = ano
                If objDominio.IsDirty Then
                    objDominio.Save()
                End If

                Return objDominio.Pk_Dominio

            End If
            Return 0
        End Function

        Public Shared Sub ApagaDominio(ByVal idDominio As Integer)
            ' Deletes only the domain row identified by idDominio.
            Dominio.Delete(idDominio)
        End Sub

        ''' <summary>
        ''' All four fields must be equal for a match. The description comes first here, while in
        ''' DominioCrecheExiste the level comes first.
        ''' </summary>
        Public Shared Function DominioExiste(ByVal descricao As String, ByVal idNivel As Integer, ByVal idDisciplina As Integer, ByVal anoLectivo As Integer) As Boolean
            Return DALENSINOBASICO.DB.Select() _
                    .From(Dominio.Schema) _
                    .Where(Dominio.Columns.Descricao).IsEqualTo(descricao) _
                    .And(Dominio.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                    .And(Dominio.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                    .And(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel) _
                    .ExecuteScalar(Of Boolean)
        End Function

        ''' <summary>
        ''' Matches on subject, age range, description, level and year.
        ''' </summary>
        Public Shared Function DominioCrecheExiste(ByVal idNivel As Integer, ByVal descricao As String, ByVal idDisciplina As Integer, ByVal anoLectivo As Integer, ByVal idadeMinima As Integer, ByVal idadeMaxima As Integer) As Boolean
            Return DALENSINOBASICO.DB.Select() _
                    .From(Dominio.Schema) _
                    .Where(Dominio.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                    .And(Dominio.Columns.IdadeMinima).IsEqualTo(idadeMinima) _
                    .And(Dominio.Columns.IdadeMaxima).IsEqualTo(idadeMaxima) _
                    .And(Dominio.Columns.Descricao).IsEqualTo(descricao) _
                    .And(Dominio.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                    .And(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel) _
                    .ExecuteScalar(Of Boolean)
        End Function


    End Class

End Namespace
