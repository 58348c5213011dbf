Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the Pessoal_AvaliacaoDesempenho table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Pessoal_AvaliacaoDesempenho
		Inherits ActiveRecord(Of Pessoal_AvaliacaoDesempenho)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record for inserting. The schema is built before defaults are applied so
		''' that column values have a schema to attach to. MarkNew then makes the next save insert a
		''' row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips the code-side SetDefaults step. Database defaults come in through ForceDefaults
		''' only when the flag is True; otherwise the new record carries no defaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared defaults step used by the parameterless constructor and both loading
		''' constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads one row by primary key, after the schema is in place and defaults are set.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row whose named column equals the given value. Pass one of the Columns strings
		''' so that the name matches the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Single entry point for schema setup, called by each constructor and by the Schema
		''' getter.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand if BaseSchema is Nothing. This lets static members such as
		''' CreateQuery and the typed column properties run before any record exists.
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
		''' Guarded by IsSchemaInitialized, so the seven columns below are described only once per
		''' type.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Binds the table to the SubSonicProviderImagens provider, the same name used for
				' registration when the method finishes.
				Dim schema As New TableSchema.Table("Pessoal_AvaliacaoDesempenho", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Auto-increment, non-nullable Int32 key whose value comes from the database on
				' insert.
				Dim colvarPk_Pessoal_AvaliacaoDesempenho As New TableSchema.TableColumn(schema)
				colvarPk_Pessoal_AvaliacaoDesempenho.ColumnName = "PK_Pessoal_AvaliacaoDesempenho"
				colvarPk_Pessoal_AvaliacaoDesempenho.DataType = DbType.Int32
				colvarPk_Pessoal_AvaliacaoDesempenho.MaxLength = 0
				colvarPk_Pessoal_AvaliacaoDesempenho.AutoIncrement = True
				colvarPk_Pessoal_AvaliacaoDesempenho.IsNullable = False
				colvarPk_Pessoal_AvaliacaoDesempenho.IsPrimaryKey = True
				colvarPk_Pessoal_AvaliacaoDesempenho.IsForeignKey = False
				colvarPk_Pessoal_AvaliacaoDesempenho.IsReadOnly = False
				' The Add order fixes the positions used by the Typed Columns region: PK 0,
				' DeletedBy 1, DeletedOn 2, Ficheiro 3, FK_AvaliacaoDesempenho 4,
				' FK_PessoalAvalDesempMobilizaEsc 5 and NomeFicheiro 6. Reordering these calls or
				' inserting a column before the end changes those indexes.
				schema.Columns.Add(colvarPk_Pessoal_AvaliacaoDesempenho)

				Dim colvarDeletedBy As New TableSchema.TableColumn(schema)
				colvarDeletedBy.ColumnName = "DeletedBy"
				colvarDeletedBy.DataType = DbType.String
				colvarDeletedBy.MaxLength = 0
				colvarDeletedBy.AutoIncrement = False
				colvarDeletedBy.IsNullable = True
				colvarDeletedBy.IsPrimaryKey = False
				colvarDeletedBy.IsForeignKey = False
				colvarDeletedBy.IsReadOnly = False
				schema.Columns.Add(colvarDeletedBy)

				Dim colvarDeletedOn As New TableSchema.TableColumn(schema)
				colvarDeletedOn.ColumnName = "DeletedOn"
				colvarDeletedOn.DataType = DbType.DateTime
				colvarDeletedOn.MaxLength = 0
				colvarDeletedOn.AutoIncrement = False
				colvarDeletedOn.IsNullable = True
				colvarDeletedOn.IsPrimaryKey = False
				colvarDeletedOn.IsForeignKey = False
				colvarDeletedOn.IsReadOnly = False
				schema.Columns.Add(colvarDeletedOn)

				Dim colvarFicheiro As New TableSchema.TableColumn(schema)
				colvarFicheiro.ColumnName = "Ficheiro"
				' Nullable binary column read and written as Byte() through the Ficheiro property.
				colvarFicheiro.DataType = DbType.Binary
				colvarFicheiro.MaxLength = 0
				colvarFicheiro.AutoIncrement = False
				colvarFicheiro.IsNullable = True
				colvarFicheiro.IsPrimaryKey = False
				colvarFicheiro.IsForeignKey = False
				colvarFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarFicheiro)

				Dim colvarFk_AvaliacaoDesempenho As New TableSchema.TableColumn(schema)
				colvarFk_AvaliacaoDesempenho.ColumnName = "FK_AvaliacaoDesempenho"
				colvarFk_AvaliacaoDesempenho.DataType = DbType.Int32
				colvarFk_AvaliacaoDesempenho.MaxLength = 0
				colvarFk_AvaliacaoDesempenho.AutoIncrement = False
				colvarFk_AvaliacaoDesempenho.IsNullable = True
				colvarFk_AvaliacaoDesempenho.IsPrimaryKey = False
				colvarFk_AvaliacaoDesempenho.IsForeignKey = True
				colvarFk_AvaliacaoDesempenho.IsReadOnly = False
				' First foreign key, pointing to I_AvaliacaoDesempenho. It is nullable and does
				' not depend on the second foreign key below.
				colvarFk_AvaliacaoDesempenho.ForeignKeyTableName = "I_AvaliacaoDesempenho"
				schema.Columns.Add(colvarFk_AvaliacaoDesempenho)

				Dim colvarFk_PessoalAvalDesempMobilizaEsc As New TableSchema.TableColumn(schema)
				colvarFk_PessoalAvalDesempMobilizaEsc.ColumnName = "FK_PessoalAvalDesempMobilizaEsc"
				colvarFk_PessoalAvalDesempMobilizaEsc.DataType = DbType.Int32
				colvarFk_PessoalAvalDesempMobilizaEsc.MaxLength = 0
				colvarFk_PessoalAvalDesempMobilizaEsc.AutoIncrement = False
				colvarFk_PessoalAvalDesempMobilizaEsc.IsNullable = True
				colvarFk_PessoalAvalDesempMobilizaEsc.IsPrimaryKey = False
				colvarFk_PessoalAvalDesempMobilizaEsc.IsForeignKey = True
				colvarFk_PessoalAvalDesempMobilizaEsc.IsReadOnly = False
				' Second foreign key, pointing to I_PessoalAvalDesempMobilizaEsc. It is also
				' nullable, so a record may carry either link, both links or neither.
				colvarFk_PessoalAvalDesempMobilizaEsc.ForeignKeyTableName = "I_PessoalAvalDesempMobilizaEsc"
				schema.Columns.Add(colvarFk_PessoalAvalDesempMobilizaEsc)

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

				' BaseSchema is set before registration, and from then on the Schema getter stops
				' calling SetSQLProps.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("Pessoal_AvaliacaoDesempenho", schema)
			End If
		End Sub

		''' <summary>
		''' Creates a Query bound to this table. It reads through Schema so the schema is built
		''' first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML name uses "Pk_" while the database column string in Columns uses "PK_". Reads
		''' and writes go through the Columns string.
		''' </summary>
		<XmlAttribute("Pk_Pessoal_AvaliacaoDesempenho")> _
		Public Property Pk_Pessoal_AvaliacaoDesempenho() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Pessoal_AvaliacaoDesempenho)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Pessoal_AvaliacaoDesempenho, value)
			End Set
		End Property

		<XmlAttribute("DeletedBy")> _
		Public Property DeletedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.DeletedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBy, value)
			End Set
		End Property

		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				' Null DeletedOn comes back as 1 Jan 1900. A stored 1900-01-01 gives the same
				' result, so DeletedOnHasValue is the only way to tell them apart.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DeletedOn, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML because it only reflects whether DeletedOn is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes 1 Jan 1900 only if the column is null, so a real
				' date is never overwritten. For example, True on a null column reads back as
				' 1900-01-01.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Ficheiro")> _
		Public Property Ficheiro() As Byte()
			Get
				' Nothing when no file is stored.
				Return GetColumnValue(Of Byte())(Columns.Ficheiro)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.Ficheiro, value)
			End Set
		End Property

		<XmlAttribute("Fk_AvaliacaoDesempenho")> _
		Public Property Fk_AvaliacaoDesempenho() As Integer
			Get
				' A null FK_AvaliacaoDesempenho is returned as 0. Use
				' Fk_AvaliacaoDesempenhoHasValue to tell it from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoDesempenho)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AvaliacaoDesempenho, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AvaliacaoDesempenhoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoDesempenho) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears to null. True fills 0 only when the column is null and otherwise
				' leaves the current key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoDesempenho)
				If Not value Then
					SetColumnValue(Columns.Fk_AvaliacaoDesempenho, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AvaliacaoDesempenho, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_PessoalAvalDesempMobilizaEsc")> _
		Public Property Fk_PessoalAvalDesempMobilizaEsc() As Integer
			Get
				' Returns 0 for a null link, the same as for a stored 0.
				' Fk_PessoalAvalDesempMobilizaEscHasValue tells the two apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalAvalDesempMobilizaEsc)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_PessoalAvalDesempMobilizaEsc, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_PessoalAvalDesempMobilizaEscHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalAvalDesempMobilizaEsc) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same pattern as the other HasValue setters: False stores null, and True stores 0
				' only when no value is present.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalAvalDesempMobilizaEsc)
				If Not value Then
					SetColumnValue(Columns.Fk_PessoalAvalDesempMobilizaEsc, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_PessoalAvalDesempMobilizaEsc, 0)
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
		''' Typed accessors index Schema.Columns by position, so this region runs from 0 to 6 in the
		''' same order as the Add calls in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_Pessoal_AvaliacaoDesempenhoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property FicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AvaliacaoDesempenhoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalAvalDesempMobilizaEscColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name strings used by every property getter and setter. Each must match the
		''' ColumnName given in GetTableSchema exactly, including the "PK_" and "FK_" capitals.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Pessoal_AvaliacaoDesempenho As String = "PK_Pessoal_AvaliacaoDesempenho"
			Public Shared DeletedBy As String = "DeletedBy"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared Ficheiro As String = "Ficheiro"
			Public Shared Fk_AvaliacaoDesempenho As String = "FK_AvaliacaoDesempenho"
			Public Shared Fk_PessoalAvalDesempMobilizaEsc As String = "FK_PessoalAvalDesempMobilizaEsc"
			Public Shared NomeFicheiro As String = "NomeFicheiro"
		End Structure
#End Region
	End Class
End Namespace
