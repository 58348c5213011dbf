' Imports namespaces and holds one ExportacaoMISIService instance for the partial AlunoPrivado
' module.
#Region " Imports "

Imports System.Web.Mail
Imports System.Math
Imports System.DateTime
Imports SubSonic
Imports System.Reflection
Imports TalroZo.GLOBAL_
Imports MilaLia.Reporting.Relatorios
#End Region

Partial Public Module AlunoPrivado
    ''' <summary>
    ''' Dim makes this private to AlunoPrivado, so all its partial declarations share one instance.
    ''' </summary>
    Dim ServicoMISI As New ExportacaoMISIService
End Module
