' Declares lookup tables that ServiceStack OrmLite can map. Every class has an integer primary
' key, a description column capped at 255 characters, and an integer Ordem. D_Freguesia points at
' D_Concelho through a References attribute. D_Disciplina alone adds BuildKey, which normalizes a
' description into a comparison key.
Imports System.ComponentModel.DataAnnotations
Imports ServiceStack.DataAnnotations
Imports MilaLia.Core.Extensions

Namespace BELVONO.V2
Public Class D_Freguesia
    <PrimaryKey()>
    Public Property IdFreguesia As Integer

    <StringLength(255)>
    Public Property Freguesia As String
    Public Property Ordem As Integer

    ''' <summary>
    ''' The References attribute records IdConcelho as a foreign key to the D_Concelho table in the
    ''' OrmLite mapping.
    ''' </summary>
    <References(GetType(D_Concelho))>
    Public Property IdConcelho As Integer
End Class

Public Class D_AnoEscolar
    <PrimaryKey()>
    Public Property IdAnoEscolar As Integer

    <StringLength(255)>
    Public Property AnoEscolar As String
    Public Property Ordem As Integer
End Class

Public Class D_NivelEnsino
    <PrimaryKey()>
    Public Property IdNivelEnsino As Integer

    <StringLength(255)>
    Public Property NivelEnsino As String
    Public Property Ordem As Integer
End Class

Public Class D_TipologiaEnsino
    <PrimaryKey()>
    Public Property IdTipologiaEnsino As Integer

    <StringLength(255)>
    Public Property TipologiaEnsino As String
    Public Property Ordem As Integer
End Class

Public Class D_Agrupamento
    <PrimaryKey()>
    Public Property IdAgrupamento As Integer

    <StringLength(255)>
    Public Property Agrupamento As String
    Public Property Ordem As Integer
End Class

Public Class D_Escola
    <PrimaryKey()>
    Public Property IdEscola As Integer

    <StringLength(255)>
    Public Property Escola As String
    Public Property Ordem As Integer
    ''' <summary>
    ''' This has no References attribute, unlike IdConcelho, so OrmLite declares no foreign key for
    ''' it.
    ''' </summary>
    Public Property IdAgrupamento As Integer
    Public Property IsSede As Boolean
End Class

Public Class D_Disciplina
    <PrimaryKey()>
    Public Property IdDisciplina As Integer

    <StringLength(255)>
    Public Property Disciplina As String

    Public Property Ordem As Integer
    <StringLength(50)>
    Public Property Sigla As String

    ''' <summary>
    ''' Builds the key from this row's Disciplina, so it throws if Disciplina is Nothing.
    ''' </summary>
    Public Function BuildKey() As String
        Return BuildKey(Disciplina)
    End Function

    ''' <summary>
    ''' Trim strips whitespace at both ends, Replace then drops every inner space, StripAccents
    ''' runs, and the result is lower-cased. Descriptions that differ only in spacing or case
    ''' therefore give the same key. A Nothing argument throws on Trim.
    ''' </summary>
    Public Shared Function BuildKey(ByVal descricao As String) As String
        Return descricao.Trim.Replace(" ", "").StripAccents.ToLower
    End Function
End Class

Public Class D_Momento
    <PrimaryKey()>
    Public Property IdMomento As Integer

    <StringLength(255)>
    Public Property Momento As String
    Public Property Ordem As Integer
    <StringLength(50)>
    Public Property Sigla As String
End Class

Public Class D_Avaliacao
    <PrimaryKey()>
    Public Property IdAvaliacao As Integer

    <StringLength(255)>
    Public Property Avaliacao As String
    Public Property Ordem As Integer
    Public Property Valor As Integer
    Public Property Positiva As Boolean
    Public Property QualidadeEnsino As Boolean
End Class

End Namespace
