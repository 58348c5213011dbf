' Shares one set of OrmLite columns among three record types. F_Pai and F_Mae reuse FiliacaoBase
' unchanged, while F_EncarregadoEducacao adds an IdParentesco column. Each subclass maps to its
' own table, with integer keys into the nationality, birthplace, profession, employment and
' education dimensions.
Imports System.ComponentModel.DataAnnotations
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V1
    Public Class FiliacaoBase
        <PrimaryKey>
        <AutoIncrement>
        Public Property Id As Integer

        ''' <summary>
        ''' Two ages measured on two different reference days; nothing here keeps them consistent.
        ''' </summary>
        Public Property Idade15Set As Integer
        Public Property Idade31Dez As Integer


        ''' <summary>
        ''' The name is fully qualified because both imported namespaces define a StringLength
        ''' attribute. It caps the column at 255 characters.
        ''' </summary>
        <System.ComponentModel.DataAnnotations.StringLength(255)>
        Public Property CP4CP3Localidade As String

        <References(GetType(D_Nacionalidade))>
        Public Property IdNacionalidade As Integer

        <References(GetType(D_Naturalidade))>
        Public Property IdNaturalidade As Integer

        ''' <summary>
        ''' The property name differs from its target: it stores a key into the D_ClasseProfissao
        ''' table.
        ''' </summary>
        <References(GetType(D_ClasseProfissao))>
        Public Property IdAreaProfissional As Integer

        <References(GetType(D_SituacaoEmprego))>
        Public Property IdSituacaoEmprego As Integer

        <References(GetType(D_FormacaoAcademica))>
        Public Property IdFormacaoAcademica As Integer
    End Class

    Public Class F_Pai
        Inherits FiliacaoBase
    End Class

    Public Class F_Mae
        Inherits FiliacaoBase
    End Class

    Public Class F_EncarregadoEducacao
        Inherits FiliacaoBase
        ''' <summary>
        ''' It has no References attribute, so no foreign key is declared for it.
        ''' </summary>
        Public Property IdParentesco As Integer
    End Class

End Namespace
