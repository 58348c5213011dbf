' Stores and reads image bytes in the Ficheiros table, keyed by the Nome column. The constructor
' makes sure the table exists. Callers then read with Get, clear with ApagarImagem, or upload
' through SendFileToSaveToDB, which checks the image size and chooses UpdateImagem or InsertImagem
' depending on whether a row for the key already exists.
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Public Class FicheirosDB
    Private Const DataStoreName As String = "Ficheiros"
    Private conn As String
    Private Const PkField As String = "ID"

    ''' <summary>
    ''' Shared across instances, so only the first FicheirosDB in the process runs the create-table
    ''' statement, whatever connection string later instances receive.
    ''' </summary>
    Private Shared DataStoreCreated As Boolean = False

    Public Sub New(cnn As String)
        conn = cnn
        CreateDataStore()
    End Sub
    Private Sub CreateDataStore()
        If Not DataStoreCreated Then
            SQL.X(conn, ("if not exists (select table_name from information_schema.tables where table_name = '{0}')create table dbo.{0} (" & "ID varchar(50),Ficheiro image,Nome varchar(200),Legenda varchar(400),CreatedOn datetime,CreatedBy varchar(50),ModifiedOn datetime,ModifiedBy varchar(50)" & ")").FormatWith(DataStoreName), SQL.EmptyParam)
            DataStoreCreated = True
        End If
    End Sub

    Public Function [Get](key As String) As Byte()
        ' vai buscar o ficheiro
        Dim param As New SqlParameter("@key", key)
        ' Rows whose Ficheiro is null are excluded, so a key cleared by ApagarImagem reads the
        ' same as a missing key; an empty array is supplied as FirstCell's default.
        Return SQL.Q(conn, "select Ficheiro AS Content from Ficheiros WHERE Ficheiro is not null and Nome = @key", param).FirstCell(Of Byte())(New Byte() {})
    End Function


    ''' <summary>
    ''' Nulls the bytes but keeps the row, so VerificaSeTemEspacoParaImagem stays true for the key
    ''' and the next upload goes through UpdateImagem.
    ''' </summary>
    Public Sub ApagarImagem(key As String)
        Dim param As New SqlParameter("@key", key)
        SQL.X(conn, "update Ficheiros set Ficheiro = null Where Nome = @key", param)
    End Sub

    Public Sub UpdateImagem(key As String, f As Byte(), user As String, data As DateTime)
        Dim filebytes As New SqlParameter With {
            .SqlDbType = SqlDbType.Binary,
            .Value = CType(f, Object),
            .ParameterName = "@filee"
        }

        Dim filename As New SqlParameter With {
            .SqlDbType = SqlDbType.VarChar,
            .Value = CType(key, Object),
            .ParameterName = "@nome"
        }
        Dim modifiedo As New SqlParameter With {
            .SqlDbType = SqlDbType.DateTime,
            .Value = CType(data, Object),
            .ParameterName = "@modifiedon"
        }
        Dim modifiedby As New SqlParameter With {
            .SqlDbType = SqlDbType.VarChar,
            .Value = CType(user, Object),
            .ParameterName = "@modifiedby"
        }

        ' Only the bytes and the modification stamp change, on every row whose Nome equals the
        ' key; CreatedOn and CreatedBy are left as they were.
        SQL.X(conn, "update Ficheiros set Ficheiro = @filee, ModifiedOn = @modifiedon, ModifiedBy = @modifiedby Where Nome = @nome", filebytes, New SqlParameter() {filename, modifiedo, modifiedby})


    End Sub

    Public Sub InsertImagem(key As String, f As Byte(), user As String, data As DateTime)
        Dim filebytes As New SqlParameter With {
            .SqlDbType = SqlDbType.Binary,
            .Value = CType(f, Object),
            .ParameterName = "@filee"
        }
        Dim id As New SqlParameter With {
            .SqlDbType = SqlDbType.VarChar,
            .Value = CType(key, Object),
            .ParameterName = "@id"
        }
        Dim filename As New SqlParameter With {
            .SqlDbType = SqlDbType.VarChar,
            .Value = CType(key, Object),
            .ParameterName = "@nome"
        }
        Dim modifiedo As New SqlParameter With {
            .SqlDbType = SqlDbType.DateTime,
            .Value = CType(data, Object),
            .ParameterName = "@createdon"
        }
        Dim modifiedby As New SqlParameter With {
            .SqlDbType = SqlDbType.VarChar,
            .Value = CType(user, Object),
            .ParameterName = "@createdby"
        }

        ' The key fills both id and nome; ModifiedOn, ModifiedBy and Legenda are not supplied on a
        ' new row.
        SQL.X(conn, "insert into ficheiros (id ,ficheiro,nome,createdon,createdby) values(@id,@filee,@nome, @createdon, @createdby)", filebytes, New SqlParameter() {id, filename, modifiedo, modifiedby})


    End Sub

    ''' <summary>
    ''' True only when a row for the key holds bytes, whereas VerificaSeTemEspacoParaImagem also
    ''' counts rows whose bytes were cleared.
    ''' </summary>
    Public Function VerificaSeTemImagem(key As String) As Boolean
        Dim param As New SqlParameter("@key", key)
        Dim data As DataTable = SQL.Q(conn, "select * from Ficheiros WHERE Ficheiro is not null and Nome = @key", param)
        Return data.Rows.Count > 0
    End Function
    Public Function VerificaSeTemEspacoParaImagem(key As String) As Boolean
        Dim param As New SqlParameter("@key", key)
        Dim data As DataTable = SQL.Q(conn, "select * from Ficheiros WHERE Nome = @key", param)
        Return data.Rows.Count > 0
    End Function

    ''' <summary>
    ''' Only a source image of exactly 220 by 100 pixels is saved; any other size passes a message
    ''' to MyMsg.W and returns before the database is touched. Any exception while reading or saving
    ''' is caught and a generic message is passed to MyMsg.W, so the caller sees neither an
    ''' exception nor a result.
    ''' </summary>
    Public Sub SendFileToSaveToDB(strFilePath As String, key As String)

        Try
            Using fs As New FileStream(strFilePath, FileMode.Open,
               FileAccess.Read)
                Using img As Image = Image.FromStream(fs)

                Dim width As Integer = 220
                Dim height As Integer = 100
                ' The bytes to store come from ResizeAs with JPEG and 220 by 100. They are used
                ' only when the source already has those dimensions: a 220x100 file is stored,
                ' while a 300x100 file is rejected at the check below.
                Dim myFileContent As Byte() = fs.ResizeAs(ImageFormat.Jpeg, width, height)
                If img.Width <> width OrElse img.Height <> height Then
                    MyMsg.W("A imagem que está a tentar carregar não respeita as dimensões recomendadas (220px x 100px), o que compromete a qualidade de apresentação da mesma. Deverá configurá-la corretamente antes de fazer novo carregamento.")
                    Return
                End If

                Dim ms As New MemoryStream(myFileContent)
                ' A row for the key, even one with null bytes, means update; otherwise insert. In
                ' both cases the user stamp is an empty string and the time is the server's local
                ' time.
                If VerificaSeTemEspacoParaImagem(key) = True Then
                    UpdateImagem(key, myFileContent, "", DateTime.Now)

                Else
                    InsertImagem(key, myFileContent, "", DateTime.Now)

                End If
                End Using


            End Using
        Catch
            MyMsg.W("Erro ao guardar o Logotipo na Base de Dados.")
            Return
        End Try




    End Sub


End Class
