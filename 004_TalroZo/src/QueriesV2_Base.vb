Public Class QueriesV2_Base

    ''' <summary>
    ''' Devolve a string de comando de sql com a inicialização geral dos objetos de users
    ''' O primeiro campo do select, é definido pelo parametro e serve para fornecer o "prefixo" adequado à API, a saber:
    ''' Users (Alunos) - ''
    ''' Teachers - 'p_'
    ''' Staff - 'f_'
    ''' </summary>
    ''' <param name="UsarEmailInstitucional">Indica se se deve usar o email Institucional em vez do normal</param>
    ''' <param name="fullLastName">Indica se  o sobrenome deve ser o nome completo da pessoa</param>
    Protected Shared Function Student_Select(UsarEmailInstitucional As Boolean, fullLastName As Boolean) As String
        ' '{1}' is a composite-format placeholder that the caller fills with String.Format, using
        ' the value from a GetPrefix function. givenName is the text before the first space, or
        ' the whole name when there is no space. For example, "Ana Maria Silva" gives "Ana". With
        ' fullLastName, familyName is everything after the first space ("Maria Silva"). Otherwise
        ' the XML split takes only the last word ("Silva"). COLLATE database_default keeps these
        ' columns comparable with columns from other databases.
        Dim str As String = "select distinct '{1}' + cast(PK_IdentAluno as varchar) [sourcedId], " &
                "SUBSTRING(Nome, 1,isnull(nullif(CHARINDEX(' ', Nome) - 1,-1),LEN(nome))) COLLATE database_default [givenName]," &
                 If(fullLastName, "SUBSTRING(Nome, isnull(nullif(CHARINDEX(' ', Nome) + 1,+1),1),LEN(nome)) COLLATE database_default [familyName],", "REVERSE(CAST('<a>'+REPLACE(REVERSE(Nome),' ','</a><a>')+'</a>' as xml).value('/a[1]','nvarchar(max)')) COLLATE database_default [familyName], ")
        ' Commas are stripped from the e-mail. With the institutional option, the normal EMAIL is
        ' used only when EmailInstitucional is null or empty. The fragment ends after the email
        ' column, so the caller must append FROM and any filters.
        str += "cast(NumeroProcesso as varchar) [username], cast(NumeroProcesso as varchar) COLLATE database_default [userNumber], " &
                If(UsarEmailInstitucional, "Replace(CASE WHEN (ISNULL(EmailInstitucional,'') <> '') THEN EmailInstitucional ELSE EMAIL END, ',', '') COLLATE database_default [email] ", "Replace(EMAIL, ',', '') COLLATE database_default [email] ")
        Return str
    End Function

    Protected Shared Function GetPrefixAluno(prefixo As Boolean) As Object
        Return CheckPrefix(prefixo, "a")
    End Function
    Protected Shared Function GetPrefixProf(prefixo As Boolean) As Object
        Return CheckPrefix(prefixo, "p")
    End Function
    Protected Shared Function GetPrefixFunc(prefixo As Boolean) As Object
        Return CheckPrefix(prefixo, "f")
    End Function

    Protected Shared Function CheckPrefix(comPrefixo As Boolean, prefixo As String) As Object
        ' Returns, for example, "p_" when enabled and an empty string otherwise, so callers can
        ' concatenate the result unconditionally.
        Return If(comPrefixo, prefixo & "_", "")
    End Function

End Class
