Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the DocumentosSumariosRecorrente table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DocumentosSumariosRecorrente
		Inherits ActiveRecord(Of DocumentosSumariosRecorrente)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema, applies SetDefaults, then marks the record new so SubSonic inserts it
		''' on save. Defaults rely on the schema already being present, which is why SetSQLProps
		''' comes first.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This overload never calls SetDefaults. With False the record gets no defaults; with True
		''' it gets ForceDefaults. It is always marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fetches the row whose PK_DocumentoSumarioRecorrente equals keyID, after schema and
		''' defaults are in place.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' The column name must match a registered ColumnName, so take it from the Columns
		''' structure, for example Columns.NomeFicheiro.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily creates the table definition, so shared members need no prior instance.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Runs its body only while IsSchemaInitialized is false. It defines five columns in a
		''' fixed order, then stores the result in BaseSchema and in the "SubSonicProviderImagens"
		''' provider under "DocumentosSumariosRecorrente".
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("DocumentosSumariosRecorrente", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The database assigns this identity key on insert; it is the only non-nullable
				' column in this table.
				Dim colvarPk_DocumentoSumarioRecorrente As New TableSchema.TableColumn(schema)
				colvarPk_DocumentoSumarioRecorrente.ColumnName = "PK_DocumentoSumarioRecorrente"
				colvarPk_DocumentoSumarioRecorrente.DataType = DbType.Int32
				colvarPk_DocumentoSumarioRecorrente.MaxLength = 0
				colvarPk_DocumentoSumarioRecorrente.AutoIncrement = True
				colvarPk_DocumentoSumarioRecorrente.IsNullable = False
				colvarPk_DocumentoSumarioRecorrente.IsPrimaryKey = True
				colvarPk_DocumentoSumarioRecorrente.IsForeignKey = False
				colvarPk_DocumentoSumarioRecorrente.IsReadOnly = False
				schema.Columns.Add(colvarPk_DocumentoSumarioRecorrente)

				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				Dim colvarDocumento As New TableSchema.TableColumn(schema)
				colvarDocumento.ColumnName = "Documento"
				colvarDocumento.DataType = DbType.Binary
				colvarDocumento.MaxLength = 0
				colvarDocumento.AutoIncrement = False
				colvarDocumento.IsNullable = True
				colvarDocumento.IsPrimaryKey = False
				colvarDocumento.IsForeignKey = False
				colvarDocumento.IsReadOnly = False
				schema.Columns.Add(colvarDocumento)

				' This FK_Sumario points at P_ProfessorSumario, not I_Sumario. An integer written
				' here must be a key from that table. The column is nullable, so the link can be
				' absent.
				Dim colvarFk_Sumario As New TableSchema.TableColumn(schema)
				colvarFk_Sumario.ColumnName = "FK_Sumario"
				colvarFk_Sumario.DataType = DbType.Int32
				colvarFk_Sumario.MaxLength = 0
				colvarFk_Sumario.AutoIncrement = False
				colvarFk_Sumario.IsNullable = True
				colvarFk_Sumario.IsPrimaryKey = False
				colvarFk_Sumario.IsForeignKey = True
				colvarFk_Sumario.IsReadOnly = False
				colvarFk_Sumario.ForeignKeyTableName = "P_ProfessorSumario"
				schema.Columns.Add(colvarFk_Sumario)

				Dim colvarNomeFicheiro As New TableSchema.TableColumn(schema)
				colvarNomeFicheiro.ColumnName = "NomeFicheiro"
				colvarNomeFicheiro.DataType = DbType.String
				colvarNomeFicheiro.MaxLength = 0
				colvarNomeFicheiro.AutoIncrement = False
				colvarNomeFicheiro.IsNullable = True
				colvarNomeFicheiro.IsPrimaryKey = False
				colvarNomeFicheiro.IsForeignKey = False
				colvarNomeFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarNomeFicheiro)

				' Set only after the fifth and last column has been added.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("DocumentosSumariosRecorrente", schema)
			End If
		End Sub

		''' <summary>
		''' Obtains the table through Schema, which builds it on demand before the Query wraps it.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_DocumentoSumarioRecorrente")> _
		Public Property Pk_DocumentoSumarioRecorrente() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_DocumentoSumarioRecorrente)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DocumentoSumarioRecorrente, value)
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("Documento")> _
		Public Property Documento() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.Documento)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.Documento, value)
			End Set
		End Property

		''' <summary>
		''' NULL maps to 0, so reading 0 does not prove a link to row 0 exists. Check
		''' Fk_SumarioHasValue for that.
		''' </summary>
		<XmlAttribute("Fk_Sumario")> _
		Public Property Fk_Sumario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Sumario, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML because it only reflects Fk_Sumario. Setting False stores NULL.
		''' Setting True changes a NULL to 0 and leaves any existing key, such as 15, untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_SumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario)
				If Not value Then
					SetColumnValue(Columns.Fk_Sumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Sumario, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NomeFicheiro")> _
		Public Property NomeFicheiro() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeFicheiro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeFicheiro, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes by position: 0 is the first Add in GetTableSchema. Keep the Add order and these
		''' indexes in step.
		''' </summary>
		Public Shared ReadOnly Property Pk_DocumentoSumarioRecorrenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DocumentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is NomeFicheiro, the fifth Add.
		''' </summary>
		Public Shared ReadOnly Property NomeFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x satisfies the VB rule that a Structure declares an instance member. The shared strings
		''' are the keys the properties pass to GetColumnValue and SetColumnValue, so each must
		''' match its ColumnName exactly.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_DocumentoSumarioRecorrente As String = "PK_DocumentoSumarioRecorrente"
			Public Shared Descricao As String = "Descricao"
			Public Shared Documento As String = "Documento"
			Public Shared Fk_Sumario As String = "FK_Sumario"
			Public Shared NomeFicheiro As String = "NomeFicheiro"
		End Structure
#End Region
	End Class
End Namespace
