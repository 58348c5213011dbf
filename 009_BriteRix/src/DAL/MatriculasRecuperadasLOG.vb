Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_MatriculasRecuperadasLOG table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatriculasRecuperadasLOG
		Inherits ActiveRecord(Of MatriculasRecuperadasLOG)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank row. The schema is built first because SetDefaults and MarkNew work on
		''' the column layout that GetTableSchema registers. MarkNew runs last, which flags the
		''' instance as a new record rather than one read from D_MatriculasRecuperadasLOG.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			' Defaults are applied before MarkNew, so the new record starts out already holding
			' them.
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. When
		''' useDatabaseDefaults is True, ForceDefaults runs instead. When it is False, no default
		''' step runs at all before the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by three of the constructors so they all apply SetDefaults the same way. The
		''' useDatabaseDefaults constructor skips it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row whose primary key equals keyID. Defaults are set before LoadByKey
		''' runs. MarkNew is not called here, unlike the two constructors above.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row where columnName equals columnValue. columnName is a database column name
		''' such as the strings held in the Columns structure, for example Columns.Fk_Turma1Nova,
		''' which is "FK_Turma1Nova".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. It only delegates to GetTableSchema, whose
		''' IsSchemaInitialized guard means the column list is built once for the type and then
		''' reused.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily builds the schema if BaseSchema is still Nothing. This lets CreateQuery and the
		''' typed column properties work before any instance has been constructed.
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
		''' Describes table D_MatriculasRecuperadasLOG in schema dbo as ten Int32 columns, added in
		''' a fixed order from 0 to 9. The typed column properties below read Schema.Columns by
		''' those positions, so moving an Add call changes what they return. For example,
		''' Fk_Turma1NovaColumn reads index 7.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named "SubSonicProvider". The same name is
				' used below when the finished schema is registered.
				Dim schema As New TableSchema.Table("D_MatriculasRecuperadasLOG", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Primary key: auto-increment and not nullable. MaxLength is 0, as it is for every
				' numeric column here.
				Dim colvarPk_MatriculaRecuperadaLOG As New TableSchema.TableColumn(schema)
				colvarPk_MatriculaRecuperadaLOG.ColumnName = "PK_MatriculaRecuperadaLOG"
				colvarPk_MatriculaRecuperadaLOG.DataType = DbType.Int32
				colvarPk_MatriculaRecuperadaLOG.MaxLength = 0
				colvarPk_MatriculaRecuperadaLOG.AutoIncrement = True
				colvarPk_MatriculaRecuperadaLOG.IsNullable = False
				colvarPk_MatriculaRecuperadaLOG.IsPrimaryKey = True
				colvarPk_MatriculaRecuperadaLOG.IsForeignKey = False
				colvarPk_MatriculaRecuperadaLOG.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatriculaRecuperadaLOG)

				' Each of the nine non-key columns is nullable and has IsForeignKey set to False
				' with no ForeignKeyTableName. The schema therefore records no link to another
				' table, despite the FK_ prefix in the names.
				Dim colvarFk_Matricula1Antiga As New TableSchema.TableColumn(schema)
				colvarFk_Matricula1Antiga.ColumnName = "FK_Matricula1Antiga"
				colvarFk_Matricula1Antiga.DataType = DbType.Int32
				colvarFk_Matricula1Antiga.MaxLength = 0
				colvarFk_Matricula1Antiga.AutoIncrement = False
				colvarFk_Matricula1Antiga.IsNullable = True
				colvarFk_Matricula1Antiga.IsPrimaryKey = False
				colvarFk_Matricula1Antiga.IsForeignKey = False
				colvarFk_Matricula1Antiga.IsReadOnly = False
				schema.Columns.Add(colvarFk_Matricula1Antiga)

				Dim colvarFk_Matricula1Nova As New TableSchema.TableColumn(schema)
				colvarFk_Matricula1Nova.ColumnName = "FK_Matricula1Nova"
				colvarFk_Matricula1Nova.DataType = DbType.Int32
				colvarFk_Matricula1Nova.MaxLength = 0
				colvarFk_Matricula1Nova.AutoIncrement = False
				colvarFk_Matricula1Nova.IsNullable = True
				colvarFk_Matricula1Nova.IsPrimaryKey = False
				colvarFk_Matricula1Nova.IsForeignKey = False
				colvarFk_Matricula1Nova.IsReadOnly = False
				schema.Columns.Add(colvarFk_Matricula1Nova)

				Dim colvarFk_Matricula2Antiga As New TableSchema.TableColumn(schema)
				colvarFk_Matricula2Antiga.ColumnName = "FK_Matricula2Antiga"
				colvarFk_Matricula2Antiga.DataType = DbType.Int32
				colvarFk_Matricula2Antiga.MaxLength = 0
				colvarFk_Matricula2Antiga.AutoIncrement = False
				colvarFk_Matricula2Antiga.IsNullable = True
				colvarFk_Matricula2Antiga.IsPrimaryKey = False
				colvarFk_Matricula2Antiga.IsForeignKey = False
				colvarFk_Matricula2Antiga.IsReadOnly = False
				schema.Columns.Add(colvarFk_Matricula2Antiga)

				Dim colvarFk_Matricula2Nova As New TableSchema.TableColumn(schema)
				colvarFk_Matricula2Nova.ColumnName = "FK_Matricula2Nova"
				colvarFk_Matricula2Nova.DataType = DbType.Int32
				colvarFk_Matricula2Nova.MaxLength = 0
				colvarFk_Matricula2Nova.AutoIncrement = False
				colvarFk_Matricula2Nova.IsNullable = True
				colvarFk_Matricula2Nova.IsPrimaryKey = False
				colvarFk_Matricula2Nova.IsForeignKey = False
				colvarFk_Matricula2Nova.IsReadOnly = False
				schema.Columns.Add(colvarFk_Matricula2Nova)

				Dim colvarFk_Matricula3Antiga As New TableSchema.TableColumn(schema)
				colvarFk_Matricula3Antiga.ColumnName = "FK_Matricula3Antiga"
				colvarFk_Matricula3Antiga.DataType = DbType.Int32
				colvarFk_Matricula3Antiga.MaxLength = 0
				colvarFk_Matricula3Antiga.AutoIncrement = False
				colvarFk_Matricula3Antiga.IsNullable = True
				colvarFk_Matricula3Antiga.IsPrimaryKey = False
				colvarFk_Matricula3Antiga.IsForeignKey = False
				colvarFk_Matricula3Antiga.IsReadOnly = False
				schema.Columns.Add(colvarFk_Matricula3Antiga)

				Dim colvarFk_Matricula3Nova As New TableSchema.TableColumn(schema)
				colvarFk_Matricula3Nova.ColumnName = "FK_Matricula3Nova"
				colvarFk_Matricula3Nova.DataType = DbType.Int32
				colvarFk_Matricula3Nova.MaxLength = 0
				colvarFk_Matricula3Nova.AutoIncrement = False
				colvarFk_Matricula3Nova.IsNullable = True
				colvarFk_Matricula3Nova.IsPrimaryKey = False
				colvarFk_Matricula3Nova.IsForeignKey = False
				colvarFk_Matricula3Nova.IsReadOnly = False
				schema.Columns.Add(colvarFk_Matricula3Nova)

				' The Turma columns exist only in a Nova form; there is no Antiga counterpart,
				' unlike the three Matricula pairs above.
				Dim colvarFk_Turma1Nova As New TableSchema.TableColumn(schema)
				colvarFk_Turma1Nova.ColumnName = "FK_Turma1Nova"
				colvarFk_Turma1Nova.DataType = DbType.Int32
				colvarFk_Turma1Nova.MaxLength = 0
				colvarFk_Turma1Nova.AutoIncrement = False
				colvarFk_Turma1Nova.IsNullable = True
				colvarFk_Turma1Nova.IsPrimaryKey = False
				colvarFk_Turma1Nova.IsForeignKey = False
				colvarFk_Turma1Nova.IsReadOnly = False
				schema.Columns.Add(colvarFk_Turma1Nova)

				Dim colvarFk_Turma2Nova As New TableSchema.TableColumn(schema)
				colvarFk_Turma2Nova.ColumnName = "FK_Turma2Nova"
				colvarFk_Turma2Nova.DataType = DbType.Int32
				colvarFk_Turma2Nova.MaxLength = 0
				colvarFk_Turma2Nova.AutoIncrement = False
				colvarFk_Turma2Nova.IsNullable = True
				colvarFk_Turma2Nova.IsPrimaryKey = False
				colvarFk_Turma2Nova.IsForeignKey = False
				colvarFk_Turma2Nova.IsReadOnly = False
				schema.Columns.Add(colvarFk_Turma2Nova)

				Dim colvarFk_Turma3Nova As New TableSchema.TableColumn(schema)
				colvarFk_Turma3Nova.ColumnName = "FK_Turma3Nova"
				colvarFk_Turma3Nova.DataType = DbType.Int32
				colvarFk_Turma3Nova.MaxLength = 0
				colvarFk_Turma3Nova.AutoIncrement = False
				colvarFk_Turma3Nova.IsNullable = True
				colvarFk_Turma3Nova.IsPrimaryKey = False
				colvarFk_Turma3Nova.IsForeignKey = False
				colvarFk_Turma3Nova.IsReadOnly = False
				schema.Columns.Add(colvarFk_Turma3Nova)

				' BaseSchema is set before the schema is registered with the provider under the
				' table name. Schema returns this same object from then on.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_MatriculasRecuperadasLOG", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema rather than BaseSchema, so the schema is built on demand if no
		''' instance exists yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a plain Integer, not a Nullable, which matches its IsNullable False
		''' setting in GetTableSchema.
		''' </summary>
		<XmlAttribute("Pk_MatriculaRecuperadaLOG")> _
		Public Property Pk_MatriculaRecuperadaLOG() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaRecuperadaLOG)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaRecuperadaLOG, value)
			End Set
		End Property

		''' <summary>
		''' Maps a database null to 0. A stored 0 and a null therefore look the same through this
		''' getter; use Fk_Matricula1AntigaHasValue to tell them apart. The setter can only write a
		''' non-null value.
		''' </summary>
		<XmlAttribute("Fk_Matricula1Antiga")> _
		Public Property Fk_Matricula1Antiga() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula1Antiga)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Matricula1Antiga, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. Setting False writes Nothing to the column. Setting True writes 0
		''' only when the column is currently null and otherwise leaves the value alone. For
		''' example, 42 stays 42, while null becomes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Matricula1AntigaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula1Antiga) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula1Antiga)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula1Antiga, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula1Antiga, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 mapping as Fk_Matricula1Antiga; the paired HasValue property is the only
		''' way to see a null.
		''' </summary>
		<XmlAttribute("Fk_Matricula1Nova")> _
		Public Property Fk_Matricula1Nova() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula1Nova)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Matricula1Nova, value)
			End Set
		End Property

		''' <summary>
		''' Same clear-or-seed rule as Fk_Matricula1AntigaHasValue, applied to FK_Matricula1Nova.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Matricula1NovaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula1Nova) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula1Nova)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula1Nova, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula1Nova, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0; write through Fk_Matricula2AntigaHasValue to store a null.
		''' </summary>
		<XmlAttribute("Fk_Matricula2Antiga")> _
		Public Property Fk_Matricula2Antiga() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula2Antiga)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Matricula2Antiga, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_Matricula2AntigaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula2Antiga) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula2Antiga)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula2Antiga, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula2Antiga, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0; Fk_Matricula2NovaHasValue distinguishes it from a real 0.
		''' </summary>
		<XmlAttribute("Fk_Matricula2Nova")> _
		Public Property Fk_Matricula2Nova() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula2Nova)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Matricula2Nova, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_Matricula2NovaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula2Nova) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula2Nova)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula2Nova, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula2Nova, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, the same as the other nullable columns.
		''' </summary>
		<XmlAttribute("Fk_Matricula3Antiga")> _
		Public Property Fk_Matricula3Antiga() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula3Antiga)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Matricula3Antiga, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_Matricula3AntigaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula3Antiga) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula3Antiga)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula3Antiga, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula3Antiga, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0; the setter always stores a concrete value.
		''' </summary>
		<XmlAttribute("Fk_Matricula3Nova")> _
		Public Property Fk_Matricula3Nova() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula3Nova)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Matricula3Nova, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_Matricula3NovaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula3Nova) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula3Nova)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula3Nova, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula3Nova, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0; Fk_Turma1NovaHasValue reports whether a value is stored.
		''' </summary>
		<XmlAttribute("Fk_Turma1Nova")> _
		Public Property Fk_Turma1Nova() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma1Nova)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Turma1Nova, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_Turma1NovaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma1Nova) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma1Nova)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma1Nova, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma1Nova, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, following the same pattern.
		''' </summary>
		<XmlAttribute("Fk_Turma2Nova")> _
		Public Property Fk_Turma2Nova() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma2Nova)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Turma2Nova, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_Turma2NovaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma2Nova) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma2Nova)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma2Nova, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma2Nova, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0; this is the last of the nullable column properties.
		''' </summary>
		<XmlAttribute("Fk_Turma3Nova")> _
		Public Property Fk_Turma3Nova() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma3Nova)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Turma3Nova, value)
			End Set
		End Property

		''' <summary>
		''' False stores Nothing. True seeds 0 only if FK_Turma3Nova is null and keeps any existing
		''' value.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Turma3NovaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma3Nova) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma3Nova)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma3Nova, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma3Nova, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column accessor indexes Schema.Columns by position, so each index must match
		''' the Add order in GetTableSchema. Position 0 is the primary key.
		''' </summary>
		Public Shared ReadOnly Property Pk_MatriculaRecuperadaLOGColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Matricula1AntigaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Matricula1NovaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Matricula2AntigaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Matricula2NovaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Matricula3AntigaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Matricula3NovaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Turma1NovaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Turma2NovaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Turma3NovaColumn() As TableSchema.TableColumn
			Get
				' Index 9 is the last column added, FK_Turma3Nova. A tenth Add call would need a
				' new index 10 here.
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column name strings that the property accessors pass to GetColumnValue and
		''' SetColumnValue. Each value must equal the ColumnName given in GetTableSchema. The field
		''' names use Pk_/Fk_, while the strings use PK_/FK_. For example, Columns.Fk_Matricula3Nova
		''' holds "FK_Matricula3Nova".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member, which x
			''' provides. The structure is otherwise used only through its Shared fields.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_MatriculaRecuperadaLOG As String = "PK_MatriculaRecuperadaLOG"
			Public Shared Fk_Matricula1Antiga As String = "FK_Matricula1Antiga"
			Public Shared Fk_Matricula1Nova As String = "FK_Matricula1Nova"
			Public Shared Fk_Matricula2Antiga As String = "FK_Matricula2Antiga"
			Public Shared Fk_Matricula2Nova As String = "FK_Matricula2Nova"
			Public Shared Fk_Matricula3Antiga As String = "FK_Matricula3Antiga"
			Public Shared Fk_Matricula3Nova As String = "FK_Matricula3Nova"
			Public Shared Fk_Turma1Nova As String = "FK_Turma1Nova"
			Public Shared Fk_Turma2Nova As String = "FK_Turma2Nova"
			Public Shared Fk_Turma3Nova As String = "FK_Turma3Nova"
		End Structure
#End Region
	End Class
End Namespace
