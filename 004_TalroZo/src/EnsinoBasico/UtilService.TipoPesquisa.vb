' Declares a search-kind enumeration inside the partial UtilService class, plus a module function
' that copies any sequence into a list pairing each element with its zero-based position.
Imports System.Data.Entity.Migrations
Imports System.Data.Objects.SqlClient
Imports System.Web
Imports System.Web.Configuration
Imports ICSharpCode.SharpZipLib.Zip
Imports Ionic.Zip
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography
Imports InovarDal
Imports MilaLia.Auxilio.ShortStatement
Imports MilaLia.Core.Entities
Imports MilaLia.Core.Extensions.Collections
Imports Newtonsoft.Json
Imports Telerik.Reporting.Processing

Namespace EnsinoBasico
    Partial Public Class UtilService

#Region "Pesquisar"
        ''' <summary>
        ''' Members take the default values 0 to 3 in declaration order.
        ''' </summary>
        Public Enum TipoPesquisa
            Normal
            CC
            BI
            CCBI
        End Enum

#End Region

    End Class

    Public Module UiExtensions

        ''' <summary>
        ''' Reads the sequence once, eagerly. Empty input gives an empty list, and {"a","b"} gives
        ''' (0,"a"),(1,"b").
        ''' </summary>
        Public Function WithIndex(Of T)(ByVal values As IEnumerable(Of T)) As List(Of Tuple(Of Integer, T))
            Dim result = New List(Of Tuple(Of Integer, T))()
            Dim index = 0
            For Each v As T In values
                result.Add(Tuple.Create(index, v))
                ' The index is increased after adding, so the first element gets index 0.
                index += 1
            Next
            Return result

        End Function
    End Module
End Namespace
