Imports System.Reflection

Namespace IdentOrmModel

    ''' <summary>
    ''' The lines of the identification log: what changed between the stored and the new data of a student
    ''' (or a parent), and the readable text of the coded values.
    ''' </summary>
    Public Class LogIdentificacaoCompare

        Private Shared ReadOnly Ignorados As String() = {"Id", "CreatedBy", "CreatedOn", "ModifiedBy", "ModifiedOn", "DeletedBy", "DeletedOn", "IsNew", "User"}

        ''' <summary>
        ''' One line per field (declared by the record's own class) whose value differs, such as
        ''' "Nome alterado de 'A' para 'B'".
        ''' </summary>
        Public Shared Function BuildDiff(Of T)(antes As T, depois As T) As List(Of String)
            Dim linhas As New List(Of String)
            If antes Is Nothing OrElse depois Is Nothing Then Return linhas
            For Each p In GetType(T).GetProperties(BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
                If Not p.CanRead OrElse p.GetIndexParameters().Length > 0 OrElse Ignorados.Contains(p.Name) OrElse p.Name.EndsWith("HasValue") Then Continue For
                Dim tipo = If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)
                If Not (tipo.IsPrimitive OrElse tipo Is GetType(String) OrElse tipo Is GetType(Date) OrElse tipo Is GetType(Decimal)) Then Continue For
                Dim a = Texto(p.GetValue(antes, Nothing)), d = Texto(p.GetValue(depois, Nothing))
                If a <> d Then linhas.Add(String.Format("{0} alterado de '{1}' para '{2}'", p.Name, a, d))
            Next
            Return linhas
        End Function

        Private Shared Function Texto(v As Object) As String
            If v Is Nothing Then Return ""
            If TypeOf v Is Date Then Return DirectCast(v, Date).ToString("dd-MM-yyyy")
            If TypeOf v Is Boolean Then Return TrataBool(DirectCast(v, Boolean))
            Return v.ToString()
        End Function

        Private Shared Function OuVazio(s As String) As String
            Return If(String.IsNullOrEmpty(s), "''", s)
        End Function

        Public Shared Function TrataCodPostal(id As Integer) As String
            Dim cp As New DALMISI.T_Codigos_Postai(id)
            Return OuVazio(Trim(cp.Codigo_Postal & " " & cp.Localidade))
        End Function

        Public Shared Function TrataNaturalidadeENacionalidade(id As Integer) As String
            Return OuVazio(New DALMISI.Nacionalidade_Misi(id).Nacionalidade)
        End Function

        Public Shared Function TrataFreguesia(id As Integer) As String
            Return OuVazio(New DALMISI.Freguesias_Misi(id).Freguesia)
        End Function

        Public Shared Function TrataFormacaoAcademica(id As Integer) As String
            Return OuVazio(New DALMISI.FormacaoAcademica_Misi(id).FormacaoAcademica)
        End Function

        Public Shared Function TrataProfissao(id As Integer) As String
            Return OuVazio(New DALMISI.Profissao_Misi(id).Profissao)
        End Function

        Public Shared Function TrataSituacaoEmprego(id As Integer) As String
            Return OuVazio(New DALMISI.SituacaoEmprego_Misi(id).SituacaoEmp)
        End Function

        ''' <summary>"M" masculine, "F" feminine; anything else as given.</summary>
        Public Shared Function TrataSexo(sexo As String) As String
            Select Case If(sexo, "").Trim().ToUpperInvariant()
                Case "M" : Return "Masculino"
                Case "F" : Return "Feminino"
            End Select
            Return OuVazio(sexo)
        End Function

        ''' <summary>The code of the identification document's type (the data layer keeps no table of their names).</summary>
        Public Shared Function TrataTipoIdent(idTipoDoc As Integer) As String
            Return If(idTipoDoc > 0, idTipoDoc.ToString(), "''")
        End Function

        Public Shared Function TrataBool(valor As Boolean) As String
            Return If(valor, "Sim", "Não")
        End Function

    End Class

End Namespace
