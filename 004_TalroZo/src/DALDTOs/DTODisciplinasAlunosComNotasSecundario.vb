' ReSharper disable once CheckNamespace 
Namespace DALDTOs
    ''' <summary>
    ''' Holds one subject row for a student's enrollment: the grades for three periods, the exams,
    ''' the CIF and the final grade, along with the enrollment-line keys and status. Because the
    ''' only constructor takes parameters, VB adds no parameterless one, so the class cannot be
    ''' created with New and no arguments or with an initializer alone.
    ''' </summary>
    Public Class DTODisciplinasAlunosComNotasSecundario
        ''' <summary>
        ''' FK_Nota1P, FK_Nota2P and FK_Nota3P are not set by the constructor. They stay 0 until a
        ''' caller assigns them after construction.
        ''' </summary>
        Public Property FK_Nota1P As Integer
        Public Property FK_Nota2P As Integer
        Public Property FK_Nota3P As Integer
        Public Property PK_Disciplina As Integer
        Public Property NomeDisciplina As String
        Public Property FK_TipoAvaliacao As Integer
        ''' <summary>
        ''' Each grade is kept as a String and never parsed here, so it may hold Nothing, an empty
        ''' string or non-numeric text. Any numeric work belongs to the caller.
        ''' </summary>
        Public Property Nota1P As String
        Public Property FK_Alinea1P As Integer
        Public Property Nota2P As String
        Public Property FK_Alinea2P As Integer
        Public Property Nota3P As String
        Public Property FK_Alinea3P As Integer
        Public Property PK_LinhaMatriculaNota As Integer
        Public Property PK_LinhaMatricula As Integer
        Public Property FK_SituacaoLinhaMatricula As Integer
        Public Property Descricao_SituacaoLinhaMatricula As String
        Public Property AdicaoCurricular As Boolean
        Public Property CIF As String
        Public Property Exame1Fase As String
        Public Property Exame2Fase As String
        Public Property NotaFinal As String
        Public Property Avaliacao As Integer
        Public Property Pk_LinhaMatriculaNotaSecundario As Integer
        Public Property FK_GrupoOpcaoDisciplinar As Integer
        Public Property FK_TipoDisciplina As Integer
        Public Property Nota1PDescricao As String
        ''' <summary>
        ''' The Positiva flags are passed in separately and are never worked out from the matching
        ''' Nota or Descricao values, so nothing here keeps them consistent.
        ''' </summary>
        Public Property Nota1PPositiva As Boolean
        Public Property Nota2PDescricao As String
        Public Property Nota2PPositiva As Boolean
        Public Property Nota3PDescricao As String
        Public Property Nota3PPositiva As Boolean
        ''' <summary>
        ''' None of the six exam properties from here down is set by the constructor. They stay
        ''' Nothing until assigned.
        ''' </summary>
        Public Property NotaExameExt1 As String
        Public Property NotaExameExt2 As String
        Public Property NotaExame1Pontos As String
        Public Property NotaExame2Pontos As String
        Public Property NotaExameExt1Pontos As String
        Public Property NotaExameExt2Pontos As String
        ''' <summary>
        ''' All arguments are positional, and many neighbouring parameters share a type (Integer or
        ''' String). If a caller swaps, for example, pkLinhaMatriculaNota and pkLinhaMatricula, the
        ''' code still compiles but fills the wrong properties.
        ''' </summary>
        Public Sub New(pkDisciplina As Integer, nomeDisciplina As String, fkTipoAvaliacao As Integer, nota1P As String, fkAlinea1P As Integer, nota2P As String, fkAlinea2P As Integer, nota3P As String, fkAlinea3P As Integer, pkLinhaMatriculaNota As Integer, pkLinhaMatricula As Integer, fkSituacaoLinhaMatricula As Integer, DescricaoSituacaoLinhaMatricula As String, adicaoCurricular As Boolean, notaCIF As String, ex1Fase As String, ex2Fase As String, final As String, aval As Integer, idLinhaMatriculaNotaSecundario As Integer, idGrupo As Integer, idTipo As Integer, nota1PDescricao As String, nota1PPositiva As Boolean, nota2PDescricao As String, nota2PPositiva As Boolean, nota3PDescricao As String, nota3PPositiva As Boolean)
            ' Me. is required here because VB names are case-insensitive. A parameter such as
            ' nomeDisciplina hides the property NomeDisciplina, so without Me. the line would
            ' assign the parameter to itself.
            Me.PK_Disciplina = pkDisciplina
            Me.NomeDisciplina = nomeDisciplina
            Me.FK_TipoAvaliacao = fkTipoAvaliacao
            Me.Nota1P = nota1P
            Me.FK_Alinea1P = fkAlinea1P
            Me.Nota2P = nota2P
            Me.FK_Alinea2P = fkAlinea2P
            Me.Nota3P = nota3P
            Me.FK_Alinea3P = fkAlinea3P
            Me.PK_LinhaMatriculaNota = pkLinhaMatriculaNota
            Me.PK_LinhaMatricula = pkLinhaMatricula
            Me.FK_SituacaoLinhaMatricula = fkSituacaoLinhaMatricula
            Me.Descricao_SituacaoLinhaMatricula = DescricaoSituacaoLinhaMatricula
            Me.AdicaoCurricular = adicaoCurricular
            ' Some parameter names differ from their properties: notaCIF sets CIF, final sets
            ' NotaFinal and aval sets Avaliacao. Keep this in mind when matching call sites.
            Me.CIF = notaCIF
            Me.Exame1Fase = ex1Fase
            Me.Exame2Fase = ex2Fase
            Me.NotaFinal = final
            Me.Avaliacao = aval
            ' idGrupo sets FK_GrupoOpcaoDisciplinar and idTipo sets FK_TipoDisciplina.
            Me.Pk_LinhaMatriculaNotaSecundario = idLinhaMatriculaNotaSecundario
            Me.FK_GrupoOpcaoDisciplinar = idGrupo
            Me.FK_TipoDisciplina = idTipo
            Me.Nota1PDescricao = nota1PDescricao
            Me.Nota1PPositiva = nota1PPositiva
            Me.Nota2PDescricao = nota2PDescricao
            Me.Nota2PPositiva = nota2PPositiva
            Me.Nota3PDescricao = nota3PDescricao
            Me.Nota3PPositiva = nota3PPositiva
        End Sub
    End Class
End Namespace
