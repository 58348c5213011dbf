Namespace DALDTOs
''' <summary>
''' A student's 2nd-cycle CEF (education and training course) qualification: course, completion and
''' diploma dates (text), ECT and PAF grades, component averages and the subject grades of the 5th and
''' 6th years.
''' </summary>
Public Class DTOHabilitacoes2CicloCEF
    ''' <summary>
    ''' The grades, dates and averages are all Strings, so an empty text or a non-numeric mark is
    ''' kept exactly as given. Only the keys are Integers.
    ''' </summary>
    Public Property PK_Habilitacao2CicloCEF As Integer
    Public Property FK_Aluno As Integer
    Public Property FK_Curso As Integer
    Public Property NomeCurso As String
    ''' <summary>
    ''' The grade rows come from the caller's list, which is stored by reference and not copied.
    ''' </summary>
    Public Property Lista_Notas As List(Of DTOHabilitacoes2CicloNotasCEF)
    Public Property ECT As String
    Public Property PAF As String
    Public Property DataConclusao As String
    Public Property DataDiploma As String
    Public Property MediaSociocultural As String
    Public Property MediaCientifica As String
    Public Property MediaTecnologica As String

    ''' <summary>
    ''' Lista_Notas is the fifth argument here but the ninth in the 3rd-cycle constructor. A call
    ''' adapted from one class to the other must move it.
    ''' </summary>
    Public Sub New(pkHabilitacao As Integer, fkAluno As Integer, fkCurso As Integer, nomeCurso As String, listaNotas As List(Of DTOHabilitacoes2CicloNotasCEF),
                   ect As String, paf As String, dataConclusao As String, dataDiploma As String,
                   mediaSociocultural As String, mediaCientifica As String, mediaTecnologica As String)
        ' Visual Basic names are case-insensitive, so each camelCase parameter hides the property
        ' of the same name. Me. is what sends the value to the property; dropping it would assign
        ' the parameter to itself.
        Me.PK_Habilitacao2CicloCEF = pkHabilitacao
        Me.FK_Aluno = fkAluno
        Me.FK_Curso = fkCurso
        Me.NomeCurso = nomeCurso
        Me.Lista_Notas = listaNotas
        Me.ECT = ect
        Me.PAF = paf
        Me.DataConclusao = dataConclusao
        Me.DataDiploma = dataDiploma
        Me.MediaSociocultural = mediaSociocultural
        Me.MediaCientifica = mediaCientifica
        Me.MediaTecnologica = mediaTecnologica
    End Sub
End Class

''' <summary>One subject's 5th- and 6th-year grades of a 2nd-cycle CEF qualification, with its curriculum category.</summary>
Public Class DTOHabilitacoes2CicloNotasCEF
    Public Property PK_Habilitacao2CicloNotaCEF As Integer
    ''' <summary>
    ''' This holds the parent qualification's key. The class does not compare it with the
    ''' qualification whose Lista_Notas contains this row.
    ''' </summary>
    Public Property FK_Habilitacao2CicloCEF As Integer
    Public Property FK_Disciplina As Integer
    Public Property Nome_Disciplina As String
    ''' <summary>
    ''' Both year grades are text, so a subject missing one year's grade can carry an empty string
    ''' instead of a number.
    ''' </summary>
    Public Property Nota5_Ano As String
    Public Property Nota6_Ano As String
    Public Property Categoria As String

    ''' <summary>
    ''' Categoria is the last argument here, after both grades. In the 3rd-cycle grade constructor,
    ''' notaExame follows it.
    ''' </summary>
    Public Sub New(pkNota As Integer, fkHabilitacao As Integer, fkDisciplina As Integer, nomeDisciplina As String,
                   nota5Ano As String, nota6Ano As String, categoria As String)
        Me.PK_Habilitacao2CicloNotaCEF = pkNota
        Me.FK_Habilitacao2CicloCEF = fkHabilitacao
        Me.FK_Disciplina = fkDisciplina
        Me.Nome_Disciplina = nomeDisciplina
        Me.Nota5_Ano = nota5Ano
        Me.Nota6_Ano = nota6Ano
        Me.Categoria = categoria
    End Sub
End Class

''' <summary>
''' A student's 3rd-cycle CEF qualification: as the 2nd cycle's (8th- and 9th-year grades), with the
''' registry book and page and the diploma's and certificate's documents and links.
''' </summary>
Public Class DTOHabilitacoes3CicloCEF
    Public Property PK_Habilitacao3CicloCEF As Integer
    Public Property FK_Aluno As Integer
    Public Property FK_Curso As Integer
    Public Property NomeCurso As String
    Public Property ECT As String
    Public Property PAF As String
    Public Property DataConclusao As String
    Public Property DataDiploma As String
    ''' <summary>
    ''' As in the 2nd-cycle class, the grade rows are the caller's list object, kept by reference.
    ''' </summary>
    Public Property Lista_Notas As List(Of DTOHabilitacoes3CicloNotasCEF)
    Public Property MediaSociocultural As String
    Public Property MediaCientifica As String
    Public Property MediaTecnologica As String
    ''' <summary>
    ''' The registry book and page are text. Each document, by contrast, has an Integer number
    ''' beside a String code.
    ''' </summary>
    Public Property Livro As String
    Public Property Folha As String
    ''' <summary>
    ''' The diploma and certificate fields form matching triples of number, code and PasseJovem, in
    ''' the same order here and in the constructor. Swapping the two triples in a call compiles and
    ''' exchanges them.
    ''' </summary>
    Public Property NumeroDocumentoDiploma As Integer
    Public Property CodigoDocumentoDiploma As String
    Public Property PasseJovemDiploma As String
    Public Property NumeroDocumentoCertificado As Integer
    Public Property CodigoDocumentoCertificado As String
    Public Property PasseJovemCertificado As String
    Public Property AreaExperienciasDesenvolvidasPIT As String
    ''' <summary>
    ''' The links and the DL54 field are plain Strings, stored as passed without any format check.
    ''' </summary>
    Public Property LinkDiploma As String
    Public Property LinkCertificado As String
    Public Property CertificadoDiplomaDL54 As String

    ''' <summary>
    ''' There are 24 positional arguments, most of them consecutive Strings. An argument shifted by
    ''' one place compiles and moves every later value into the wrong property.
    ''' </summary>
    Public Sub New(pkHabilitacao As Integer, fkAluno As Integer, fkCurso As Integer, nomeCurso As String,
                   ect As String, paf As String, dataConclusao As String, dataDiploma As String,
                   listaNotas As List(Of DTOHabilitacoes3CicloNotasCEF),
                   mediaSociocultural As String, mediaCientifica As String, mediaTecnologica As String, livro As String, folha As String,
                   numeroDocumentoDiploma As Integer, codigoDocumentoDiploma As String, passeJovemDiploma As String,
                   numeroDocumentoCertificado As Integer, codigoDocumentoCertificado As String, passeJovemCertificado As String,
                   areaExperienciasDesenvolvidasPIT As String, linkDiploma As String, linkCertificado As String, certificadoDiplomaDL54 As String)
        ' As in the 2nd-cycle class, Me. is required because each parameter differs from its
        ' property only in case.
        Me.PK_Habilitacao3CicloCEF = pkHabilitacao
        Me.FK_Aluno = fkAluno
        Me.FK_Curso = fkCurso
        Me.NomeCurso = nomeCurso
        Me.ECT = ect
        Me.PAF = paf
        Me.DataConclusao = dataConclusao
        Me.DataDiploma = dataDiploma
        Me.Lista_Notas = listaNotas
        Me.MediaSociocultural = mediaSociocultural
        Me.MediaCientifica = mediaCientifica
        Me.MediaTecnologica = mediaTecnologica
        Me.Livro = livro
        Me.Folha = folha
        Me.NumeroDocumentoDiploma = numeroDocumentoDiploma
        Me.CodigoDocumentoDiploma = codigoDocumentoDiploma
        Me.PasseJovemDiploma = passeJovemDiploma
        Me.NumeroDocumentoCertificado = numeroDocumentoCertificado
        Me.CodigoDocumentoCertificado = codigoDocumentoCertificado
        Me.PasseJovemCertificado = passeJovemCertificado
        Me.AreaExperienciasDesenvolvidasPIT = areaExperienciasDesenvolvidasPIT
        Me.LinkDiploma = linkDiploma
        Me.LinkCertificado = linkCertificado
        Me.CertificadoDiplomaDL54 = certificadoDiplomaDL54
    End Sub
End Class

''' <summary>One subject's 8th- and 9th-year and exam grades of a 3rd-cycle CEF qualification, with its curriculum category.</summary>
Public Class DTOHabilitacoes3CicloNotasCEF
    Public Property PK_Habilitacao3CicloNotaCEF As Integer
    Public Property FK_Habilitacao3CicloCEF As Integer
    Public Property FK_Disciplina As Integer
    Public Property Nome_Disciplina As String
    Public Property Nota8_Ano As String
    Public Property Nota9_Ano As String
    Public Property Categoria As String
    ''' <summary>
    ''' NotaExame is the only grade beyond the two school years, and it is held as text like they
    ''' are.
    ''' </summary>
    Public Property NotaExame As String

    ''' <summary>
    ''' notaExame is the last argument, after categoria, so the order differs from the 2nd-cycle
    ''' grade constructor only by this extra argument at the end.
    ''' </summary>
    Public Sub New(pkNota As Integer, fkHabilitacao As Integer, fkDisciplina As Integer, nomeDisciplina As String,
                   nota8Ano As String, nota9Ano As String, categoria As String, notaExame As String)
        Me.PK_Habilitacao3CicloNotaCEF = pkNota
        Me.FK_Habilitacao3CicloCEF = fkHabilitacao
        Me.FK_Disciplina = fkDisciplina
        Me.Nome_Disciplina = nomeDisciplina
        Me.Nota8_Ano = nota8Ano
        Me.Nota9_Ano = nota9Ano
        Me.Categoria = categoria
        Me.NotaExame = notaExame
    End Sub
End Class
End Namespace
