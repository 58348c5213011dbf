' Persisted map, shared by all years, from an external teacher code or taxpayer number to
' PK_Professor. GetFor tries the stored map first. It then falls back to a database search by
' taxpayer number and stores any id it finds, so later calls skip the query.
Imports System.Linq
Imports System.Web
Imports System.Data.SqlClient
Imports MilaLia.Core.SQL
Imports SubSonic
Imports MilaLia.Core.Extensions.Data

Namespace Profissional.Map
Public Class Professor
    Inherits BdMapBase

    Sub New()
        LoadData()
    End Sub
    Protected Overrides ReadOnly Property MasterKey As String
        Get
            Return "Professores"
        End Get
    End Property

    ''' <summary>
    ''' Deleted teachers are excluded, and the number is passed as a parameter.
    ''' </summary>
    Private Const qProf As String = "select PK_Professor from d_Professor where Apagado = 0 and NumeroContribuinte = @nif"

    Public Function GetFor(professorInOuNif As String) As Integer
        Dim prof As Integer = 0
        TryGetFor(professorInOuNif, prof)
        If prof > 0 Then Return prof
        ' Codes that are not numeric cannot be taxpayer numbers, so 0 is returned without a query.
        If Not IsNumeric(professorInOuNif) Then Return prof
        prof = CalcularIdPeloNif(professorInOuNif)
        ' Only positive ids are stored, so a failed search is tried again on the next call.
        If prof > 0 Then SetCorrespondencia(professorInOuNif, prof)
        Return prof
    End Function
    Public Sub SetCorrespondencia(professorInOuNif As String, professorOut As Integer)
        SetFor(professorInOuNif, professorOut)
    End Sub

    Private Function CalcularIdPeloNif(nif As String) As Integer
        ' "0" short-circuits to 0.
        If nif = "0" Then Return 0

        Dim dt As New DataTable()
        ' Uses the SubSonicProviderIdentificacao connection, not the one BdMapBase uses.
        Using conn As New SqlConnection(DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString)
            Using cmd As New SqlCommand(qProf, conn)
                cmd.Parameters.AddWithValue("@nif", nif)
                Using da As New SqlDataAdapter(cmd)
                    da.Fill(dt)
                End Using
            End Using
        End Using
        ' Returns the first matching id, or 0 when there is none.
        Return dt.FirstCell(Of Integer)(0)
    End Function

    Public Sub Snapshot(data As String)
        TakeSnapshot(data)
    End Sub
    Public Sub LoadSnapshot(data As String)
        UpdateToSnapshot(data)
    End Sub
End Class
End Namespace
