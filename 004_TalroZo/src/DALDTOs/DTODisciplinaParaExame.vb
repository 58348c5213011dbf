' Holds one exam row tied to a subject: text codes and names, a situation, up to three phases of
' exam results and the subject grade. It also carries integer keys, a phase number and an entry
' flag. The single constructor copies each argument into the matching public property with no
' validation or conversion. Every grade therefore keeps whatever string the caller supplied,
' including empty ones.
Namespace DALDTOs
Public Class DTODisciplinaParaExame
    Public Property CodigoENESExames As String
    Public Property NomeExame As String

    Public Property CodigoENESDisciplina As String
    Public Property CIF As String
    Public Property Situacao As String
    ''' <summary>
    ''' Each phase uses four strings in the same order (exam grade, Reapreciacao, Outra, final
    ''' grade), repeated for 1F, 2F and 3F.
    ''' </summary>
    Public Property NotaExame1F As String
    Public Property Reapreciacao1F As String
    Public Property Outra1F As String
    Public Property NotaFinal1F As String
    Public Property NotaExame2F As String
    Public Property Reapreciacao2F As String
    Public Property Outra2F As String
    Public Property NotaFinal2F As String
    Public Property NotaExame3F As String
    Public Property Reapreciacao3F As String
    Public Property Outra3F As String
    Public Property NotaFinal3F As String
    Public Property NotaCFD As String
    Public Property Pk_Disciplina As Integer
    Public Property Fk_Grupo As Integer
    Public Property Fk_Tipo As Integer
    Public Property Ingresso As Boolean
    Public Property Pk_Exame As Integer
    Public Property Fase As Integer

    ''' <summary>
    ''' Parameter order differs from property order: the third-phase strings come after pkExame and
    ''' fase is last. Most arguments are adjacent Strings, so a misplaced positional argument still
    ''' compiles and silently lands in the wrong property; named arguments avoid that.
    ''' </summary>
    Public Sub New(ByVal codExameENES As String, ByVal exame As String, ByVal codDisciplinaENES As String, ByVal cif As String, ByVal sit As String,
                   ByVal nExame1f As String, ByVal reap1f As String, ByVal o1f As String, ByVal nFinal1f As String,
                   ByVal nExame2f As String, ByVal reap2f As String, ByVal o2f As String, ByVal nFinal2f As String,
                   ByVal nCFD As String,
                   ByVal idDisciplina As Integer, ByVal idGrupo As Integer, ByVal idTipo As Integer, ByVal ingresso As Boolean, ByVal pkExame As Integer,
                   ByVal nExame3f As String, ByVal reap3f As String, ByVal o3f As String, ByVal nFinal3f As String,
                   ByVal fase As Integer)

        Me.Fase = fase
        Me.CodigoENESExames = codExameENES
        Me.NomeExame = exame
        Me.CodigoENESDisciplina = codDisciplinaENES
        Me.CIF = cif
        Me.Situacao = sit
        Me.NotaExame1F = nExame1f
        Me.Reapreciacao1F = reap1f
        Me.Outra1F = o1f
        Me.NotaFinal1F = nFinal1f
        Me.NotaExame2F = nExame2f
        Me.Reapreciacao2F = reap2f
        Me.Outra2F = o2f
        Me.NotaFinal2F = nFinal2f
        Me.NotaCFD = nCFD
        Me.Pk_Disciplina = idDisciplina
        Me.Fk_Grupo = idGrupo
        Me.Fk_Tipo = idTipo
        Me.Ingresso = ingresso
        Me.Pk_Exame = pkExame
        Me.NotaExame3F = nExame3f
        Me.Reapreciacao3F = reap3f
        Me.Outra3F = o3f
        Me.NotaFinal3F = nFinal3f
    End Sub
End Class
End Namespace
