' Manages the files attached to a student's portfolio in the image database. It lists them, reads
' one, saves one, changes a description, deletes one and copies a file into another portfolio.
' Each method converts between the file record and DtoFicheirosPortfolioAluno. The DTO constructor
' takes the key, portfolio key, name, description and file content, in that order. Apart from
' GetFilesByPortfolioAluno and GetInfoFile, the methods do not depend on one another.
Imports InovarDal

Namespace CadernetaDoAluno
    Public Class FicheirosService

        ''' <summary>
        ''' Builds one DTO per file in the portfolio, file content included. The list is empty when
        ''' the portfolio has no files.
        ''' </summary>
        Public Function GetFilesByPortfolioAluno(ByVal idPOrtofolioAluno As Integer) As List(Of DALDTOs.DtoFicheirosPortfolioAluno)
            Dim lListFiles As New List(Of DALDTOs.DtoFicheirosPortfolioAluno)
            Dim collFicheirosByPortfolioAluno As DALIMAGENS.FicheirosPortfolioAlunoCollection
            collFicheirosByPortfolioAluno = DALIMAGENS.DB.Select.From(DALIMAGENS.FicheirosPortfolioAluno.Schema) _
                                                                .Where(DALIMAGENS.FicheirosPortfolioAluno.Columns.Fk_PortfolioAluno).IsEqualTo(idPOrtofolioAluno).ExecuteAsCollection(Of DALIMAGENS.FicheirosPortfolioAlunoCollection)


            For Each file As DALIMAGENS.FicheirosPortfolioAluno In collFicheirosByPortfolioAluno

                Dim objFile As New DALDTOs.DtoFicheirosPortfolioAluno(file.Pk_FicheirosPortfolioAluno, file.Fk_PortfolioAluno, file.NomeFicheiro, file.Descricao, file.Ficheiros)
                lListFiles.Add(objFile)

            Next

            Return lListFiles
        End Function

        Public Function SaveFilePortfolio(ByVal dto As DALDTOs.DtoFicheirosPortfolioAluno) As Integer
            ' Name, description, portfolio and content are all copied from the DTO before saving.
            ' The key is returned after the save, so a new file reports its new key.
            Dim objFile As New DALIMAGENS.FicheirosPortfolioAluno(dto.IdFicheiroPortfolioAluno)
            objFile.Fk_PortfolioAluno = dto.IdPortfolioAluno
            objFile.NomeFicheiro = dto.Nome_Ficheiro
            objFile.Descricao = dto.Descricao_Ficheiro
            objFile.Ficheiros = dto.Ficheiro
            objFile.Save()
            Return objFile.Pk_FicheirosPortfolioAluno
        End Function

        Public Sub RemoveFilesPortfolio(ByVal IDFicheiroPortfolio As Integer)
            ' Deletes a single file record by its key.
            DALIMAGENS.FicheirosPortfolioAluno.Delete(IDFicheiroPortfolio)
        End Sub


        Public Function GetInfoFile(ByVal IDFicheiroPortfolio As Integer) As DALDTOs.DtoFicheirosPortfolioAluno
            ' The query filters on the primary key, so at most one row is expected. The loop keeps
            ' the last row it sees, and the method returns Nothing when the key is not found.
            Dim CollectionfileInfo As DALIMAGENS.FicheirosPortfolioAlunoCollection = DALIMAGENS.DB.Select.From(DALIMAGENS.FicheirosPortfolioAluno.Schema) _
                                                  .Where(DALIMAGENS.FicheirosPortfolioAluno.Columns.Pk_FicheirosPortfolioAluno).IsEqualTo(IDFicheiroPortfolio) _
                                                  .ExecuteAsCollection(Of DALIMAGENS.FicheirosPortfolioAlunoCollection)

            Dim fileInfo As DALDTOs.DtoFicheirosPortfolioAluno = Nothing
            For Each file As DALIMAGENS.FicheirosPortfolioAluno In CollectionfileInfo

                fileInfo = New DALDTOs.DtoFicheirosPortfolioAluno(file.Pk_FicheirosPortfolioAluno, file.Fk_PortfolioAluno,
                                                                  file.NomeFicheiro, file.Descricao, file.Ficheiros)

            Next

            Return fileInfo
        End Function

        Public Sub SaveDescricaoFicheiroPortfolio(ByVal IDFicheirosPortfolio As Integer, ByVal Descricao As String)
            Dim ficheiroChanged As New DALIMAGENS.FicheirosPortfolioAluno(IDFicheirosPortfolio)
            'brings file and change onlly descrion, cuz save a blob its too expensive in db resources
            ficheiroChanged.Descricao = Descricao
            ficheiroChanged.Save()
        End Sub

        Public Sub CopiaAnexosPortfolioAluno(ByVal IDFicheirosPortfolioBase As Integer, ByVal IDPortfolioAluno As Integer)
            Dim ficheiroToCopy As New DALIMAGENS.FicheirosPortfolioAluno(IDFicheirosPortfolioBase)
            ' Counts the files in the target portfolio that already have the source file's name.
            ' The match uses the name only, so a different file with the same name also stops the
            ' copy.
            Dim exists As Integer = DALIMAGENS.DB.Select(" count (" & DALIMAGENS.FicheirosPortfolioAluno.Columns.Pk_FicheirosPortfolioAluno & " ) ") _
                                                .From(DALIMAGENS.FicheirosPortfolioAluno.Schema) _
                                                .Where(DALIMAGENS.FicheirosPortfolioAluno.Columns.NomeFicheiro).IsEqualTo(ficheiroToCopy.NomeFicheiro) _
                                                .And(DALIMAGENS.FicheirosPortfolioAluno.Columns.Fk_PortfolioAluno).IsEqualTo(IDPortfolioAluno) _
                                                .ExecuteScalar(Of Integer)
            ' Returns early so that repeated copies into the same portfolio do not create
            ' duplicates.
            If exists > 0 Then
                Return
            End If

            'marknew to add new instead of overwrite
            ficheiroToCopy.MarkNew()
            ' After MarkNew, only the portfolio key is changed, so the name, description and
            ' content are copied unchanged into the new record.
            ficheiroToCopy.Fk_PortfolioAluno = IDPortfolioAluno
            ficheiroToCopy.Save()
        End Sub


    End Class

End Namespace
