' Holds one record's key, type flag, NIF, Processo number, name and export flag as settable
' properties, all filled at once by the constructor.
Namespace Garredex

Public Class DTOPessoalExportaSIGA

    Public Property _FKPessoal() As Integer
    Public Property _TipoDocente() As Boolean
    Public Property _NIF() As String
    Public Property _Processo() As Integer
    Public Property _Nome() As String
    Public Property _Exportar() As Boolean


    ''' <summary>
    ''' Copies each argument unchanged into its matching property, with no checks, so a Nothing NIF
    ''' or Nome is stored as given.
    ''' </summary>
    Public Sub New(FKPessoal As Integer, _
                   TipoDocente As Boolean, _
                   NIF As String, _
                   Processo As Integer, _
                   Nome As String, _
                   Exportar As Boolean)
        Me._FKPessoal = FKPessoal
        Me._TipoDocente = TipoDocente
        Me._NIF = NIF
        Me._Processo = Processo
        Me._Nome = Nome
        Me._Exportar = Exportar
    End Sub


End Class

End Namespace
