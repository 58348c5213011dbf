Imports System.ComponentModel

''' <summary>
''' The guardian's framing with the student that IGeFE's forms ask for (the co-financing of the student's course).
''' </summary>
Public Enum EnumEnquadramento
    ' The one member callers use (the renewal forms select it), valued in their order.
    <Description("Co-financiamento")> CoFinanciamento = 1
End Enum

''' <summary>
''' IGeFE's lists that the forms print, as the project's own code lists.
''' </summary>
Public Class EnumsIgefe

    ''' <summary>A framing option: its id and description.</summary>
    Public Class Enquadramento
        Public Property Id As EnumEnquadramento
        Public Property Descricao As String

        ''' <summary>Every framing option, in the enum's order, described by its Description.</summary>
        Public Shared Function Lista() As List(Of Enquadramento)
            Return [Enum].GetValues(GetType(EnumEnquadramento)).Cast(Of EnumEnquadramento)().
                Select(Function(e) New Enquadramento With {.Id = e, .Descricao = DescricaoDe(e)}).ToList()
        End Function

        Private Shared Function DescricaoDe(e As EnumEnquadramento) As String
            Dim attr = GetType(EnumEnquadramento).GetField(e.ToString()).GetCustomAttributes(GetType(DescriptionAttribute), False).Cast(Of DescriptionAttribute)().FirstOrDefault()
            Return If(attr Is Nothing, e.ToString(), attr.Description)
        End Function

        ''' <summary>The option as the forms' legend shows it (its number and description).</summary>
        Public Shared Widening Operator CType(e As Enquadramento) As Relatorios.Profissional.SubLegenda.Legenda
            Return New Relatorios.Profissional.SubLegenda.Legenda(CInt(e.Id).ToString(), e.Descricao)
        End Operator
    End Class

    ''' <summary>A consent IGeFE's forms ask the guardian for: its id and description.</summary>
    Public Class Consentimento
        Public Property Id As String
        Public Property Descricao As String

        ''' <summary>
        ''' The consents the forms list (only those of the ids given, when any is). No file gives IGeFE's list, so it
        ''' is read from appSettings "EnumsIgefe.Consentimentos" as "id|description" pairs split by ";";
        ''' none set: no consent.
        ''' </summary>
        Public Shared Function Lista(ids As List(Of String)) As List(Of Consentimento)
            Dim texto = If(Configuration.ConfigurationManager.AppSettings("EnumsIgefe.Consentimentos"), "")
            Dim todos = texto.Split({";"c}, StringSplitOptions.RemoveEmptyEntries).
                Select(Function(par) par.Split({"|"c}, 2)).
                Select(Function(p) New Consentimento With {.Id = p(0).Trim(), .Descricao = If(p.Length > 1, p(1).Trim(), "")}).ToList()
            If ids IsNot Nothing AndAlso ids.Count > 0 Then todos = todos.Where(Function(c) ids.Contains(c.Id)).ToList()
            Return todos
        End Function
    End Class

End Class
