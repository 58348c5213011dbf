Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_CalendarioEquipaPedagogicaActa table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CalendarioEquipaPedagogicaActa
		Inherits ActiveRecord(Of CalendarioEquipaPedagogicaActa)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record for insertion. The schema is built first so that SetDefaults and
		''' MarkNew have column definitions to work with. Column defaults are then applied, and the
		''' record is flagged new so that a save inserts a row rather than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Blank-record constructor that skips SetDefaults. When useDatabaseDefaults is True it
		''' calls ForceDefaults instead. When False, no defaults are applied before MarkNew, so
		''' every column starts unset.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps the inherited SetDefaults so that the blank constructor and both loading
		''' constructors share one defaults step.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row whose primary key equals keyID. Defaults are applied first, and
		''' whatever LoadByKey reads into the record then overwrites them.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row where columnName equals columnValue. columnName must be a database column
		''' name, such as the strings held in the Columns structure, not a property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point used by every constructor and by Schema. It only delegates to
		''' GetTableSchema, which returns at once after the first build.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access. Because of this, shared members such as CreateQuery
		''' and the typed column properties work before any instance exists.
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
		''' Builds the column definitions once for this table. The result is published as BaseSchema
		''' and registered with the named provider. Later calls see IsSchemaInitialized and skip the
		''' rebuild.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table is bound to the provider SubSonicProviderIdentificacao. The same name
				' is used again when registering the schema below, so the two must stay in step.
				Dim schema As New TableSchema.Table("P_CalendarioEquipaPedagogicaActa", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order: the key at index 0, Anexo at 1, the three
				' foreign keys at 2 to 4 and NomeFicheiroAnexo at 5. The typed column properties
				' read the columns by these positions.
				Dim colvarPk_CalendarioEquipaPedagogicaActa As New TableSchema.TableColumn(schema)
				colvarPk_CalendarioEquipaPedagogicaActa.ColumnName = "PK_CalendarioEquipaPedagogicaActa"
				colvarPk_CalendarioEquipaPedagogicaActa.DataType = DbType.Int32
				colvarPk_CalendarioEquipaPedagogicaActa.MaxLength = 0
				colvarPk_CalendarioEquipaPedagogicaActa.AutoIncrement = True
				colvarPk_CalendarioEquipaPedagogicaActa.IsNullable = False
				' This is the only column with IsPrimaryKey set, so it is the column that
				' LoadByKey matches against.
				colvarPk_CalendarioEquipaPedagogicaActa.IsPrimaryKey = True
				colvarPk_CalendarioEquipaPedagogicaActa.IsForeignKey = False
				colvarPk_CalendarioEquipaPedagogicaActa.IsReadOnly = False
				schema.Columns.Add(colvarPk_CalendarioEquipaPedagogicaActa)

				Dim colvarAnexo As New TableSchema.TableColumn(schema)
				colvarAnexo.ColumnName = "Anexo"
				colvarAnexo.DataType = DbType.String
				' MaxLength is 0 on every column in this schema, string columns included, so no
				' length limit is declared here.
				colvarAnexo.MaxLength = 0
				colvarAnexo.AutoIncrement = False
				colvarAnexo.IsNullable = True
				colvarAnexo.IsPrimaryKey = False
				colvarAnexo.IsForeignKey = False
				colvarAnexo.IsReadOnly = False
				schema.Columns.Add(colvarAnexo)

				Dim colvarFk_CalendarioReunioesProfissional As New TableSchema.TableColumn(schema)
				colvarFk_CalendarioReunioesProfissional.ColumnName = "FK_CalendarioReunioesProfissional"
				colvarFk_CalendarioReunioesProfissional.DataType = DbType.Int32
				colvarFk_CalendarioReunioesProfissional.MaxLength = 0
				colvarFk_CalendarioReunioesProfissional.AutoIncrement = False
				colvarFk_CalendarioReunioesProfissional.IsNullable = True
				colvarFk_CalendarioReunioesProfissional.IsPrimaryKey = False
				colvarFk_CalendarioReunioesProfissional.IsForeignKey = True
				colvarFk_CalendarioReunioesProfissional.IsReadOnly = False
				' A foreign key records only the name of the referenced table; no referenced
				' column is named.
				colvarFk_CalendarioReunioesProfissional.ForeignKeyTableName = "P_CalendarioReunioesProfissional"
				schema.Columns.Add(colvarFk_CalendarioReunioesProfissional)

				Dim colvarFk_EquipaPedagogicaActa As New TableSchema.TableColumn(schema)
				colvarFk_EquipaPedagogicaActa.ColumnName = "FK_EquipaPedagogicaActa"
				colvarFk_EquipaPedagogicaActa.DataType = DbType.Int32
				colvarFk_EquipaPedagogicaActa.MaxLength = 0
				colvarFk_EquipaPedagogicaActa.AutoIncrement = False
				colvarFk_EquipaPedagogicaActa.IsNullable = True
				colvarFk_EquipaPedagogicaActa.IsPrimaryKey = False
				colvarFk_EquipaPedagogicaActa.IsForeignKey = True
				colvarFk_EquipaPedagogicaActa.IsReadOnly = False
				colvarFk_EquipaPedagogicaActa.ForeignKeyTableName = "D_EquipaPedagogicaActa"
				schema.Columns.Add(colvarFk_EquipaPedagogicaActa)

				Dim colvarFk_Sala As New TableSchema.TableColumn(schema)
				colvarFk_Sala.ColumnName = "FK_Sala"
				colvarFk_Sala.DataType = DbType.Int32
				colvarFk_Sala.MaxLength = 0
				colvarFk_Sala.AutoIncrement = False
				colvarFk_Sala.IsNullable = True
				colvarFk_Sala.IsPrimaryKey = False
				colvarFk_Sala.IsForeignKey = True
				colvarFk_Sala.IsReadOnly = False
				colvarFk_Sala.ForeignKeyTableName = "H_Sala"
				schema.Columns.Add(colvarFk_Sala)

				Dim colvarNomeFicheiroAnexo As New TableSchema.TableColumn(schema)
				colvarNomeFicheiroAnexo.ColumnName = "NomeFicheiroAnexo"
				colvarNomeFicheiroAnexo.DataType = DbType.String
				colvarNomeFicheiroAnexo.MaxLength = 0
				colvarNomeFicheiroAnexo.AutoIncrement = False
				colvarNomeFicheiroAnexo.IsNullable = True
				colvarNomeFicheiroAnexo.IsPrimaryKey = False
				colvarNomeFicheiroAnexo.IsForeignKey = False
				colvarNomeFicheiroAnexo.IsReadOnly = False
				schema.Columns.Add(colvarNomeFicheiroAnexo)

				' BaseSchema is assigned before the provider registration. From this point on,
				' Schema returns the finished table without rebuilding it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("P_CalendarioEquipaPedagogicaActa", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over this table. It goes through Schema, so it builds the schema
		''' first if that has not happened yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute is spelled Pk_, while the storage key in Columns is PK_. The
		''' serialized name and the database column name therefore differ in case.
		''' </summary>
		<XmlAttribute("Pk_CalendarioEquipaPedagogicaActa")> _
		Public Property Pk_CalendarioEquipaPedagogicaActa() As Integer
			Get
				' Read as a plain Integer, not a nullable one, because the key column is declared
				' non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_CalendarioEquipaPedagogicaActa)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CalendarioEquipaPedagogicaActa, value)
			End Set
		End Property

		<XmlAttribute("Anexo")> _
		Public Property Anexo() As String
			Get
				' A nullable text column with no null mapping, so a database null comes back as
				' Nothing.
				Return GetColumnValue(Of String)(Columns.Anexo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Anexo, value)
			End Set
		End Property

		<XmlAttribute("Fk_CalendarioReunioesProfissional")> _
		Public Property Fk_CalendarioReunioesProfissional() As Integer
			Get
				' A null foreign key is returned as 0, so a real 0 cannot be told apart from a
				' missing value. Check Fk_CalendarioReunioesProfissionalHasValue for that.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CalendarioReunioesProfissional)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Assigning any Integer, including 0, stores a value. Only the HasValue setter can
				' put the column back to null.
				SetColumnValue(Columns.Fk_CalendarioReunioesProfissional, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so only the Integer property is serialized. A null foreign key
		''' therefore serializes as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_CalendarioReunioesProfissionalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CalendarioReunioesProfissional) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to null. Setting True writes 0 only when the
				' column is currently null, so an existing value such as 12 stays 12.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CalendarioReunioesProfissional)
				If Not value Then
					SetColumnValue(Columns.Fk_CalendarioReunioesProfissional, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_CalendarioReunioesProfissional, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_EquipaPedagogicaActa")> _
		Public Property Fk_EquipaPedagogicaActa() As Integer
			Get
				' Same mapping as the other foreign keys: a null is returned as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagogicaActa)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EquipaPedagogicaActa, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EquipaPedagogicaActaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagogicaActa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null column gives 0. Setting True on a value leaves it
				' unchanged. Setting False always stores null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagogicaActa)
				If Not value Then
					SetColumnValue(Columns.Fk_EquipaPedagogicaActa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EquipaPedagogicaActa, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Sala")> _
		Public Property Fk_Sala() As Integer
			Get
				' A null room key is returned as 0; Fk_SalaHasValue tells the two cases apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sala)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Sala, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_SalaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sala) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same three cases as the other HasValue setters: False stores null, True on null
				' stores 0, and True on a value changes nothing.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sala)
				If Not value Then
					SetColumnValue(Columns.Fk_Sala, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Sala, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NomeFicheiroAnexo")> _
		Public Property NomeFicheiroAnexo() As String
			Get
				' A nullable text column read without any null mapping.
				Return GetColumnValue(Of String)(Columns.NomeFicheiroAnexo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeFicheiroAnexo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_CalendarioEquipaPedagogicaActaColumn() As TableSchema.TableColumn
			Get
				' Index 0 matches the first column added in GetTableSchema. If the order of the
				' Add calls changes, every index in this region must change with it.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnexoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CalendarioReunioesProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EquipaPedagogicaActaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SalaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFicheiroAnexoColumn() As TableSchema.TableColumn
			Get
				' Index 5 is the last of the six columns added, NomeFicheiroAnexo.
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names. These strings are the keys passed to GetColumnValue and
		''' SetColumnValue, and they are valid columnName arguments for LoadByParam.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member. This field is
			''' that member; callers use only the shared names.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_CalendarioEquipaPedagogicaActa As String = "PK_CalendarioEquipaPedagogicaActa"
			Public Shared Anexo As String = "Anexo"
			Public Shared Fk_CalendarioReunioesProfissional As String = "FK_CalendarioReunioesProfissional"
			Public Shared Fk_EquipaPedagogicaActa As String = "FK_EquipaPedagogicaActa"
			Public Shared Fk_Sala As String = "FK_Sala"
			Public Shared NomeFicheiroAnexo As String = "NomeFicheiroAnexo"
		End Structure
#End Region
	End Class
End Namespace
