' Maps each class (turma) to an artistic course code from one of two fixed catalogues, chosen by
' school year, and stores the chosen code per class. GetCursos builds the catalogue in memory, and
' GetCursoDaTurma reads the class's non-deleted stored code and resolves it against the catalogue
' for that class's year, falling back to the code 99 entry. SetCurso writes the code for a class
' and clears any earlier deletion, while SetCursoComoApagado marks the stored row deleted, after
' which GetCursoDaTurma returns the fallback.
Imports InovarDal
Imports InovarDal.DALMISI

Namespace GLOBAL_.MISI

Public Class CursoArtistico

    ''' <summary>
    ''' Immutable catalogue entry: its properties are read-only and set only through the
    ''' constructor.
    ''' </summary>
    Public Class CursoArtisticoDetalhes

        Public ReadOnly Property CodCurso As Integer
        Public ReadOnly Property Curso As String
        Public ReadOnly Property Area As String

        Public Sub New(codCurso As Integer, curso As String, area As String)
            _CodCurso = codCurso
            _Curso = curso
            _Area = area
        End Sub

    End Class

    ''' <summary>
    ''' Builds a new list from hard-coded entries on each call, with no database access. Years from
    ''' 2015 on get the first catalogue and earlier years the second. Codes 1 to 7, 10 and 20 to 23
    ''' are in both, codes 8, 9, 11 and 50 to 52 only in the later one, and codes 24 to 42 and 99
    ''' only in the earlier one. Code 20 has a different area in each.
    ''' </summary>
    Public Function GetCursos(ByVal anoLetivo As Integer) As List(Of CursoArtisticoDetalhes)
        Dim Lista As New List(Of CursoArtisticoDetalhes)


        ' Example: anoLetivo 2015 takes this branch and yields 18 entries, while 2014 takes the
        ' Else branch and yields 32.
        If Not anoLetivo < 2015 Then
            Lista.Add(New CursoArtisticoDetalhes(1, "Secundário de Canto Gregoriano", "Música"))
            Lista.Add(New CursoArtisticoDetalhes(2, "Secundário de Composição", "Música"))
            Lista.Add(New CursoArtisticoDetalhes(3, "Secundário de Canto", "Música"))
            Lista.Add(New CursoArtisticoDetalhes(4, "Secundário de Formação Musical", "Música"))
            Lista.Add(New CursoArtisticoDetalhes(5, "Secundário de Instrumento", "Música"))
            Lista.Add(New CursoArtisticoDetalhes(6, "Básico de Música", "Música"))
            Lista.Add(New CursoArtisticoDetalhes(7, "Iniciação", "Música"))
            Lista.Add(New CursoArtisticoDetalhes(8, "Básico de Canto Gregoriano", "Música"))
            Lista.Add(New CursoArtisticoDetalhes(9, "Secundário de Música", "Música"))

            ' Codes jump to 50 here, so list order is not code order and entries must be looked up
            ' by CodCurso, not by index.
            Lista.Add(New CursoArtisticoDetalhes(50, "Curso de Instrumento Monódico", "Música"))
            Lista.Add(New CursoArtisticoDetalhes(51, "Curso de Instrumento Harmónico", "Música"))
            Lista.Add(New CursoArtisticoDetalhes(52, "Curso de Percussão", "Música"))

            Lista.Add(New CursoArtisticoDetalhes(10, "Dança", "Dança"))

            Lista.Add(New CursoArtisticoDetalhes(11, "Básico de Teatro", "Teatro"))

            Lista.Add(New CursoArtisticoDetalhes(20, "Comunicação Audiovisual", "Audiovisuais"))

            Lista.Add(New CursoArtisticoDetalhes(21, "Design de Comunicação", "Artes Visuais"))
            Lista.Add(New CursoArtisticoDetalhes(22, "Design de Produto", "Artes Visuais"))
            Lista.Add(New CursoArtisticoDetalhes(23, "Produção Artística", "Artes Visuais"))
        Else
            Lista.Add(New CursoArtisticoDetalhes(1, "Secundário de Canto Gregoriano", "Música"))
            Lista.Add(New CursoArtisticoDetalhes(2, "Secundário de Composição", "Música"))
            Lista.Add(New CursoArtisticoDetalhes(3, "Secundário de Canto", "Música"))
            Lista.Add(New CursoArtisticoDetalhes(4, "Secundário de Formação Musical", "Música"))
            Lista.Add(New CursoArtisticoDetalhes(5, "Secundário de Instrumento", "Música"))
            Lista.Add(New CursoArtisticoDetalhes(6, "Básico de Música", "Música"))
            Lista.Add(New CursoArtisticoDetalhes(7, "Iniciação", "Música"))

            Lista.Add(New CursoArtisticoDetalhes(10, "Dança", "Dança"))
            Lista.Add(New CursoArtisticoDetalhes(20, "Comunicação Áudio-visual", "Artes Visuais"))

            Lista.Add(New CursoArtisticoDetalhes(21, "Design de Comunicação", "Artes Visuais"))
            Lista.Add(New CursoArtisticoDetalhes(22, "Design de Produto", "Artes Visuais"))
            Lista.Add(New CursoArtisticoDetalhes(23, "Producção Artística", "Artes Visuais"))

            Lista.Add(New CursoArtisticoDetalhes(24, "Desenho de Arquitectura", "Artes Visuais"))
            Lista.Add(New CursoArtisticoDetalhes(25, "Imagem Interactiva", "Artes Visuais"))
            Lista.Add(New CursoArtisticoDetalhes(26, "Conservação e Restauro de Património", "Artes Visuais"))
            Lista.Add(New CursoArtisticoDetalhes(27, "Geral de Artes", "Artes Visuais"))
            Lista.Add(New CursoArtisticoDetalhes(28, "Geral de Artes Visuais", "Artes Visuais"))
            Lista.Add(New CursoArtisticoDetalhes(29, "Arte e Tecnologias da Comunicação Áudio-visual", "Artes Visuais"))
            Lista.Add(New CursoArtisticoDetalhes(30, "Arte e Tecnologias da Comunicação Gráfica", "Artes Visuais"))
            Lista.Add(New CursoArtisticoDetalhes(31, "Arte e Técnicas de Ourivesaria e Metais", "Artes Visuais"))
            Lista.Add(New CursoArtisticoDetalhes(32, "Arte e Design Cerâmico", "Artes Visuais"))
            Lista.Add(New CursoArtisticoDetalhes(33, "Arte e Design Têxtil", "Artes Visuais"))
            Lista.Add(New CursoArtisticoDetalhes(34, "Design de Equipamento", "Artes Visuais"))
            Lista.Add(New CursoArtisticoDetalhes(35, "Imagem e Comunicação", "Artes Visuais"))
            Lista.Add(New CursoArtisticoDetalhes(36, "Artes Gráficas", "Artes Visuais"))
            Lista.Add(New CursoArtisticoDetalhes(37, "Ourivesaria", "Artes Visuais"))

            Lista.Add(New CursoArtisticoDetalhes(38, "Cerâmica", "Artes Visuais"))
            Lista.Add(New CursoArtisticoDetalhes(39, "Equipamento", "Artes Visuais"))
            Lista.Add(New CursoArtisticoDetalhes(40, "Artes Têxteis", "Artes Visuais"))
            Lista.Add(New CursoArtisticoDetalhes(41, "Desenhador de Arquitectura", "Artes Visuais"))
            Lista.Add(New CursoArtisticoDetalhes(42, "Design de Equipamentos e Produtos", "Artes Visuais"))

            ' Code 99 has an empty area and exists only in this catalogue, yet GetCursoDaTurma
            ' uses it as the fallback for every year.
            Lista.Add(New CursoArtisticoDetalhes(99, "Ensino Artístico - sem curso definido", ""))
        End If

        Return Lista
    End Function

    ''' <summary>
    ''' The stored code is looked up in the catalogue of the class's own school year, so the same
    ''' stored code can yield a different entry, or none, depending on that year.
    ''' </summary>
    Public Function GetCursoDaTurma(pkTurma As Integer) As CursoArtisticoDetalhes
        ' Only rows with a null DeletedOn count, so a class marked by SetCursoComoApagado behaves
        ' as if it had no stored code.
        Dim record As CursosArtisticos_CodigoMISI = DB.Select().From(CursosArtisticos_CodigoMISI.Schema).Where(CursosArtisticos_CodigoMISI.Columns.Fk_Turma).IsEqualTo(pkTurma).And(CursosArtisticos_CodigoMISI.Columns.DeletedOn).IsNull().ExecuteSingle(Of CursosArtisticos_CodigoMISI)()
        Dim t As New DALENSINOBASICO.Turma(pkTurma)

        Dim Lista As List(Of CursoArtisticoDetalhes) = GetCursos(t.AnoLectivo)
        ' Fallback entry; taken from the pre-2015 list when the year's list has no code 99.
        Dim curso As CursoArtisticoDetalhes = Lista.Find(Function(x) x.CodCurso = 99)
        If curso Is Nothing Then curso = GetCursos(2015 - 1).Find(Function(x) x.CodCurso = 99)


        If record Is Nothing Then
            Return curso
        Else
            ' A stored code absent from this year's catalogue also falls back to code 99; for
            ' example, code 24 stored for a 2016 class returns the fallback entry.
            Dim encontrado As CursoArtisticoDetalhes = Lista.FirstOrDefault(Function(x) x.CodCurso = record.CodCurso)

            If encontrado Is Nothing Then
                Return curso
            Else
                Return encontrado
            End If
        End If
    End Function

    ''' <summary>
    ''' The record is built from the row matching Fk_Turma, so repeated calls for one class
    ''' overwrite that class's code instead of adding another row.
    ''' </summary>
    Public Sub SetCurso(codCurso As Integer, pkTurma As Integer, user As String, ip As String)
        Dim record As CursosArtisticos_CodigoMISI = New CursosArtisticos_CodigoMISI(CursosArtisticos_CodigoMISI.Columns.Fk_Turma, pkTurma)
        record.Fk_Turma = pkTurma
        record.CodCurso = codCurso
        ' Clearing DeletedBy and DeletedOn revives a row earlier marked deleted, so
        ' GetCursoDaTurma sees its code again.
        record.DeletedBy = ""
        record.DeletedOnHasValue = False
        ' The saving user string is built from user, ip and 250, the same call SetCursoComoApagado
        ' uses for DeletedBy.
        record.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 250))
    End Sub

    ''' <summary>
    ''' Soft delete: the row stays in the table with DeletedOn set, and when no row exists for the
    ''' class nothing is written.
    ''' </summary>
    Public Sub SetCursoComoApagado(pkTurma As Integer, user As String, ip As String)
        Dim record As CursosArtisticos_CodigoMISI = New CursosArtisticos_CodigoMISI(CursosArtisticos_CodigoMISI.Columns.Fk_Turma, pkTurma)
        If record.IsNew Then
            Return
        End If

        record.DeletedBy = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 250)
        record.DeletedOn = Now
        ' DeletedBy doubles as the user string passed to Save.
        record.Save(record.DeletedBy)
    End Sub
End Class

End Namespace
