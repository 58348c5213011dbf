' Loads the discipline table from an embedded semicolon-separated resource in the constructor and
' maps up to 26 columns of each row onto a DisciplinasUpdate.Disciplina. Save passes the whole
' list to DisciplinasUpdate. The list is public and filled before any caller can reach it, so
' callers may inspect or change it between construction and Save. Rows are split on CR only, so
' each field is cleaned of LF and CR before trimming.
Imports BriteRix.DisciplinasUpdate
Imports MilaLia.Core

Public Class DisciplinasMisiUpdate

    ''' <summary>
    ''' Holds every parsed row in file order. LoadDisciplinas appends without clearing, so calling
    ''' it again after construction adds each row a second time, and Save would then send both
    ''' copies.
    ''' </summary>
    Public l As List(Of DisciplinasUpdate.Disciplina) = New List(Of DisciplinasUpdate.Disciplina)

    Sub LoadDisciplinas()

        Dim s As String = EmbeddedResourceLoader.LoadEmbeddedText("Disciplinas_14_15.csv")

        ' Chr(13) splitting means a CRLF file leaves a leading LF on every line after the first,
        ' and a final CRLF produces a trailing fragment holding just LF.
        For Each linha As String In s.Split(Chr(13))

            ' VB Trim removes spaces only, so a fragment holding just LF passes this check and is
            ' dropped instead by the one-column test in GetDisciplina.
            If Trim(linha) = "" Then
                Continue For
            End If

            Dim a As DisciplinasUpdate.Disciplina = GetDisciplina(linha)

            If Not a Is Nothing Then
                l.Add(a)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns Nothing for a row with no semicolon. Otherwise it returns a Disciplina whose
    ''' properties are all non-null strings, empty where the row had no such column.
    ''' </summary>
    Private Function GetDisciplina(ByVal dados As String) As DisciplinasUpdate.Disciplina


        ' Splitting on ";" does no quote handling, so a semicolon inside a field shifts every
        ' later column by one.
        Dim vs As String() = dados.Split(";")

        ' One element means the row had no semicolon, as with the lone LF left after the final CR.
        ' LoadDisciplinas skips the Nothing this returns.
        If vs.Length <= 1 Then
            Return Nothing
        End If

        ' Every column defaults to the empty string, so Disciplina never receives Nothing for a
        ' missing column.
        Dim CodDisc As String = ""
        Dim NomeDisciplina As String = ""
        Dim TemParametro As String = ""
        Dim Observacoes As String = ""
        Dim PreEscolar As String = ""
        Dim BasReg1C As String = ""
        Dim BasReg2C As String = ""
        Dim BasReg3C As String = ""
        Dim BasRec1C As String = ""
        Dim BasRec2C As String = ""
        Dim BasRec3C As String = ""
        Dim Artistico_Musica As String = ""
        Dim Artistico_Danca As String = ""
        Dim BasVocacional As String = ""
        Dim Sec_Regular_CursosCH As String = ""
        Dim Sec_Artistico_ArtesVisuaisEAudioVisuais As String = ""
        Dim Sec_Artistico_Musica As String = ""
        Dim Sec_Artistico_Danca As String = ""
        Dim Sec_Profissional As String = ""
        Dim Sec_Recorrente_CursosCH As String = ""
        Dim Sec_Recorrente_CursosTecnologicos As String = ""
        Dim Sec_Recorrente_ArtesVisuaisEAudioVisuais As String = ""
        Dim Sec_Vocacional As String = ""
        Dim CEF As String = ""
        Dim EFA As String = ""
        Dim CET As String = ""


        ' Each guard fills one column only if the row reaches it, so short rows leave later
        ' columns as "". For example, "\nM1;Mat;S" gives CodDisc "M1", NomeDisciplina "Mat" and TemParametro
        ' "S", and the other 23 fields "".
        Try
            If vs.Length >= 1 Then
                ' Replace removes LF and CR anywhere in the field, not only at the ends, and Trim
                ' then strips surrounding spaces, so "\n M1 " becomes "M1".
                CodDisc = Trim(Replace(Replace(vs(0), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 2 Then
                NomeDisciplina = Trim(Replace(Replace(vs(1), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 3 Then
                TemParametro = Trim(Replace(Replace(vs(2), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 4 Then
                Observacoes = Trim(Replace(Replace(vs(3), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 5 Then
                PreEscolar = Trim(Replace(Replace(vs(4), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 6 Then
                BasReg1C = Trim(Replace(Replace(vs(5), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 7 Then
                BasReg2C = Trim(Replace(Replace(vs(6), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 8 Then
                BasReg3C = Trim(Replace(Replace(vs(7), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 9 Then
                BasRec1C = Trim(Replace(Replace(vs(8), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 10 Then
                BasRec2C = Trim(Replace(Replace(vs(9), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 11 Then
                BasRec3C = Trim(Replace(Replace(vs(10), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 12 Then
                Artistico_Musica = Trim(Replace(Replace(vs(11), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 13 Then
                Artistico_Danca = Trim(Replace(Replace(vs(12), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 14 Then
                BasVocacional = Trim(Replace(Replace(vs(13), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 15 Then
                Sec_Regular_CursosCH = Trim(Replace(Replace(vs(14), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 16 Then
                Sec_Artistico_ArtesVisuaisEAudioVisuais = Trim(Replace(Replace(vs(15), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 17 Then
                Sec_Artistico_Musica = Trim(Replace(Replace(vs(16), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 18 Then
                Sec_Artistico_Danca = Trim(Replace(Replace(vs(17), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 19 Then
                Sec_Profissional = Trim(Replace(Replace(vs(18), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 20 Then
                Sec_Recorrente_CursosCH = Trim(Replace(Replace(vs(19), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 21 Then
                Sec_Recorrente_CursosTecnologicos = Trim(Replace(Replace(vs(20), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 22 Then
                Sec_Recorrente_ArtesVisuaisEAudioVisuais = Trim(Replace(Replace(vs(21), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 23 Then
                Sec_Vocacional = Trim(Replace(Replace(vs(22), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 24 Then
                CEF = Trim(Replace(Replace(vs(23), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 25 Then
                EFA = Trim(Replace(Replace(vs(24), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 26 Then
                ' Columns beyond the 26th are ignored, so a row with extra separators still maps
                ' only indices 0 to 25.
                CET = Trim(Replace(Replace(vs(25), Chr(10), ""), Chr(13), ""))
            End If

        Catch ex As Exception
        End Try

        ' NomeDisciplina is assigned to the member yz, and every other local goes to the property
        ' of the same name.
        Return New DisciplinasUpdate.Disciplina() With {.CodDisc = CodDisc, _
                                         .yz = NomeDisciplina, _
                                     .TemParametro = TemParametro, _
                                     .Observacoes = Observacoes, _
                                     .PreEscolar = PreEscolar, _
                                     .BasReg1C = BasReg1C, _
                                     .BasReg2C = BasReg2C, _
                                     .BasReg3C = BasReg3C, _
                                     .BasRec1C = BasRec1C, _
                                     .BasRec2C = BasRec2C, _
                                     .BasRec3C = BasRec3C, _
                                     .Artistico_Musica = Artistico_Musica, _
                                     .Artistico_Danca = Artistico_Danca, _
                                     .BasVocacional = BasVocacional, _
                                     .Sec_Regular_CursosCH = Sec_Regular_CursosCH, _
                                     .Sec_Artistico_ArtesVisuaisEAudioVisuais = Sec_Artistico_ArtesVisuaisEAudioVisuais, _
                                     .Sec_Artistico_Musica = Sec_Artistico_Musica, _
                                     .Sec_Artistico_Danca = Sec_Artistico_Danca, _
                                     .Sec_Profissional = Sec_Profissional, _
                                     .Sec_Recorrente_CursosCH = Sec_Recorrente_CursosCH, _
                                     .Sec_Recorrente_CursosTecnologicos = Sec_Recorrente_CursosTecnologicos, _
                                     .Sec_Recorrente_ArtesVisuaisEAudioVisuais = Sec_Recorrente_ArtesVisuaisEAudioVisuais, _
                                     .Sec_Vocacional = Sec_Vocacional, _
                                     .CEF = CEF, _
                                     .EFA = EFA, _
                                     .CET = CET}
    End Function

    ''' <summary>
    ''' Builds a DisciplinasUpdate with the provider name "SubSonicProvider" and hands it the whole
    ''' list in one call. Nothing here filters duplicates or empty codes.
    ''' </summary>
    Sub Save()
        Dim e As DisciplinasUpdate = New DisciplinasUpdate("SubSonicProvider")
        e.Save(l)
    End Sub

    ''' <summary>
    ''' Parsing happens during construction, so an exception while reading the resource is raised
    ''' from New and no instance is returned.
    ''' </summary>
    Public Sub New()
        LoadDisciplinas()
    End Sub

End Class
