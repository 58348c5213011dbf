' Helper functions for fixed-format text and XML: boolean and date text, zero and space padding,
' decimal normalisation, and namespace cleanup on LINQ to XML elements. Apart from the date mask,
' the functions share no state. The decimal conversion reads its separators from
' GLOBAL_.UtilService on every call. The namespace helpers modify the elements passed to them as
' well as returning them.
Imports System.Xml.Serialization
Imports System.Web
Imports System.Web.Mail
Imports System.Web.Security
Imports System.Data.SqlClient
Imports Telerik.Reporting.Charting.Styling
Imports Telerik.Reporting.Processing
Imports System.Xml.Linq
Imports OfficeOpenXml.FormulaParsing.Excel.Functions
Imports ServiceStack.Redis.Generic

Public Module UtilXml

    ''' <summary>
    ''' Declared without an initializer, so these dictionaries hold Nothing until something assigns
    ''' them.
    ''' </summary>
    Public _ListaCodigosTurmaMisiRegular As Dictionary(Of Int32, String)
    Public _ListaCodigosTurmaMisiEFA As Dictionary(Of Int32, String)
    Public _ListaCodigosTurmaMisiProfissional As Dictionary(Of Int32, String)
    Public _ListaCodigosTurmaMisiRecorrente As Dictionary(Of Int32, String)

    Private dateMask As String = "{0}-{1}-{2}"

    Public Function ConvertBooleanParaTexto(ByVal valor As Boolean) As String

        If valor Then
            Return "true"
        End If
        Return "false"

    End Function

    ''' <summary>
    ''' The year is written without padding. Month and day get a leading zero below 10, so month 3
    ''' and day 5 become "03" and "05", joined with hyphens through dateMask.
    ''' </summary>
    Public Function FormataData(ByVal valor As Date) As String
        Return String.Format(dateMask,
                             valor.Year,
                             (If(valor.Month < 10, "0", "") & valor.Month),
                             (If(valor.Day < 10, "0", "") & valor.Day))
    End Function

    ''' <summary>
    ''' Len is read once, when the loop starts, so "42" with size 5 runs three times and gives
    ''' "00042". A longer value is returned unchanged, not cut, and Nothing counts as length 0.
    ''' </summary>
    Public Function ColocaZerosAEsquerda(ByVal Valor As String, ByVal TamanhoCampo As Integer) As String
        Dim ContCaracteres As Integer
        ' Procedimento que coloca zeros até atingir o tamanho máximo do campo
        For ContCaracteres = Len(Valor) To TamanhoCampo - 1

            Valor = "0" & Valor
        Next
        Return Valor
    End Function


    ''' <summary>
    ''' Appends NumeroZeros zeros. A count of zero or less returns Valor unchanged.
    ''' </summary>
    Public Function ColocaZerosADireita(ByVal Valor As String, ByVal NumeroZeros As Integer) As String
        'Procedimento que coloca zeros à direita
        Dim Cont As Integer = 0
        With Cont
            For Cont = 1 To NumeroZeros
                Valor = Valor & "0"
            Next
        End With
        Return Valor
    End Function
    ''' <summary>
    ''' The count comes first and the text second. Spaces are appended on the right.
    ''' </summary>
    Public Function InsereEspacos(ByVal NumEspacos As Integer, ByVal Texto As String) As String
        Dim Cont As Integer = 0
        With Cont
            For Cont = 1 To NumEspacos
                Texto = Texto & " "
            Next
        End With
        Return Texto
    End Function
    ''' <summary>With the decimal separator given: the services' UtilService version.</summary>
    Public Function ColocaZerosNasCasasDecimais(ByVal Valor As Object, ByVal Separador As String) As String
        Return GLOBAL_.UtilService.ColocaZerosNasCasasDecimais(Valor, Separador)
    End Function
    ''' <summary>
    ''' Rewrites a number string with a dot as the decimal mark and exactly two decimals, truncating
    ''' rather than rounding. The thousands separator is removed from the whole-number part only.
    ''' </summary>
    Public Function ColocaZerosNasCasasDecimais(ByVal Valor As String) As String
        Dim CasasDecimais() As String
        Dim DecAux As String
        Dim Centena As String
        Dim TempTexto As String
        DecAux = GLOBAL_.UtilService.DaCaracterSeparadorDecimal()
        Centena = GLOBAL_.UtilService.DaCaracterSeparadorCentenas()
        ' Example, if the service returns "," and ".": "1.234,5" splits into "1.234" and "5" and
        ' becomes "1234.50". "7,129" becomes "7.12", and "1.234", which has no decimal part,
        ' becomes "1234.00".
        CasasDecimais = Split(Valor, DecAux)

        ' Only the first two parts are used, so any text after a second decimal separator is
        ' dropped.
        If UBound(CasasDecimais) <> 0 Then
            Select Case Len(CasasDecimais(1))

                Case 1
                    TempTexto = Replace(CasasDecimais(0), Centena, "") & "." & CasasDecimais(1) & "0"

                Case 2
                    TempTexto = Replace(CasasDecimais(0), Centena, "") & "." & CasasDecimais(1)

                Case Else
                    TempTexto = Replace(CasasDecimais(0), Centena, "") & "." & Mid(CasasDecimais(1), 1, 2)
            End Select
        Else
            TempTexto = Replace(Valor, Centena, "") & ".00"
        End If
        Return TempTexto
    End Function

    ''' <summary>
    ''' Works on this element alone, not its descendants, and returns the same instance after
    ''' changing it. Attributes are visited from last to first.
    ''' </summary>
    Public Function CleanUpNS(ByVal el As XElement) As XElement
        Dim attr As XAttribute = el.LastAttribute
        While attr IsNot Nothing
            ' Read before any removal, because a removed attribute no longer links to its siblings
            ' and the walk would stop early.
            Dim prevAttr = attr.PreviousAttribute
            If attr.IsNamespaceDeclaration AndAlso el.Name.NamespaceName = attr.Value Then

                'If the xmlns attribute has the same value as the namespace of the element, remove it
                attr.Remove()

            End If
            attr = prevAttr
        End While
        Return el
    End Function

    ''' <summary>
    ''' Elements with children are rebuilt under their local name with their attributes, and each
    ''' child is processed recursively. Leaf elements are changed in place and returned with their
    ''' Name unchanged; only their namespace-declaration attributes are dropped. An element whose
    ''' name equals RootNode keeps its declarations.
    ''' </summary>
    Public Function RemoveAllNamespaces(element As XElement, RootNode As String) As XElement
        If element.HasElements Then
            ' The rebuilt element has no children yet, so this call only strips its namespace
            ' declarations, unless its name is RootNode.
            Dim newElem = RemoveAllNamespaces(New XElement(element.Name.LocalName, element.Attributes), RootNode)
            newElem.Add(element.Elements.Select(Function(el) RemoveAllNamespaces(el, RootNode)))
            Return newElem
        Else
            Dim attributes = element.Attributes.Where(Function(attr) Not attr.IsNamespaceDeclaration)
            If element.Name <> RootNode Then element.ReplaceAttributes(attributes)
            Return element
        End If
    End Function

End Module
