' Serves stored file bytes to the web GUI resource pipeline. The base handler gets its connection
' from GetConnection and its reader from GetDataReader, which selects the Ficheiro column of the
' Ficheiros row whose Nome equals the requested qualifier.
Imports Gizmox.WebGUI.Common.Resources
Imports Gizmox.WebGUI.Forms
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports MilaLia.Gizmox.Common
Imports System.Drawing

Public Class DBFileResourceHandler : Inherits DatabaseResourceHandle
    ''' <summary>
    ''' Shared, so the string given to the two-argument constructor applies to every instance,
    ''' including ones built later with the parameterless constructor.
    ''' </summary>
    Private Shared conn As String

    Public Sub New()
        MyBase.New()
    End Sub


    Public Sub New(Key As String, con As String)
        MyBase.New(Key)
        conn = con
    End Sub
    Dim _image As Image

    Protected Overrides Function GetConnection() As IDbConnection
        Dim conn As System.String
        conn = DBFileResourceHandler.conn
        Return New SqlConnection(conn)
    End Function

    Protected Overrides Function GetDataReader(connection As System.Data.IDbConnection, qualifier As System.String) As System.Data.IDataReader
        ' ContentType comes back as an empty string, so the row supplies only the bytes.
        Dim command As New SqlCommand("SELECT Ficheiro AS Content, '' AS ContentType  FROM Ficheiros WHERE Nome = @q", CType(connection, SqlConnection))
        command.Parameters.AddWithValue("@q", qualifier)

        Return command.ExecuteReader()
    End Function

    Protected Overrides ReadOnly Property UseAuthentication() As Boolean
        Get
            Return False
        End Get
    End Property


End Class
